''' <summary>
''' Holds one reader comment on a blog entry as string properties, each paired with a read-only
''' label such as "AUTHOR: ". ClassMTBlogContent.ToMtString writes that label in front of the value
''' when it outputs the comment section. Only the date is transformed on assignment; every other
''' value is stored as given.
''' </summary>
Public Class ClassMTBlogComment
  'Comment object
  '■COMMENT.author property
  Private _author As String
  ReadOnly Property authorTag() As String
    Get
      Return "AUTHOR: "
    End Get
  End Property
  Property author() As String
    Get
      Return _author
    End Get
    Set(value As String)
      _author = value
    End Set
  End Property
  '■COMMENT.email property
  Private _email As String
  ReadOnly Property emailTag() As String
    Get
      Return "EMAIL: "
    End Get
  End Property
  Property email() As String
    Get
      Return _email
    End Get
    Set(value As String)
      _email = value
    End Set
  End Property
  '■COMMENT.url property
  Private _url As String
  ReadOnly Property urlTag() As String
    Get
      Return "URL: "
    End Get
  End Property
  Property url() As String
    Get
      Return _url
    End Get
    Set(value As String)
      _url = value
    End Set
  End Property
  '■COMMENT.ip property
  Private _ip As String
  ReadOnly Property ipTag() As String
    Get
      Return "IP: "
    End Get
  End Property
  Property ip() As String
    Get
      Return _ip
    End Get
    Set(value As String)
      _ip = value
    End Set
  End Property
  '■COMMENT.date property
  Private _dateFormat As String
  Private _date As String
  ReadOnly Property dateTag() As String
    Get
      Return "DATE: "
    End Get
  End Property
  Property dateFormat() As String
    Get
      Return _dateFormat
    End Get
    Set(value As String)
      _dateFormat = value
    End Set
  End Property
  Property dateValue() As String
    Get
      Return _date
    End Get
    Set(value As String)
      ' _dateFormat is read at assignment time, so set dateFormat first; changing it afterwards
      ' does not convert the stored date again.
      _date = GetMtDateString(value, _dateFormat, "MM/dd/yyyy HH:mm:ss")
    End Set
  End Property
  '■COMMENT.body property
  ReadOnly Property commentTag() As String
    Get
      ' This label has no trailing space because it is written alone on a line to open the comment
      ' section.
      Return "COMMENT:"
    End Get
  End Property
  Private _body As String
  Property body() As String
    Get
      Return _body
    End Get
    Set(value As String)
      _body = value
    End Set
  End Property
End Class
