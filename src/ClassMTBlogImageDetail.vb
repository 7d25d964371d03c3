''' <summary>
''' Pairs a link target (href) with an image source (src) for one image in an entry; addImageDetail
''' changes "&amp;#45;" in href to "-" before storing it.
''' </summary>
Public Class ClassMTBlogImageDetail
  Private _href As String
  Private _src As String

  Public Property href() As String
    Get
      Return _href
    End Get
    Set(value As String)
      _href = value
    End Set
  End Property

  Public Property src() As String
    Get
      Return _src
    End Get
    Set(value As String)
      _src = value
    End Set
  End Property
End Class
