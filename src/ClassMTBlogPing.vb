''' <summary>
''' Holds one ping record of a blog entry as string properties, each with a read-only label.
''' ClassMTBlogContent.ToMtString writes each label before its value inside a section that pingTag
''' opens and the entry's five-dash marker closes. As in the comment class, only the date is
''' converted when it is assigned.
''' </summary>
Public Class ClassMTBlogPing
  '■PING.title property
  Private _title As String
  ReadOnly Property titleTag() As String
    Get
      Return "TITLE: "
    End Get
  End Property
  Property title() As String
    Get
      Return _title
    End Get
    Set(value As String)
      _title = value
    End Set
  End Property
  '■PING.url property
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
  '■PING.ip property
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
  '■PING.blog_name property
  Private _blogName As String
  ReadOnly Property blogNameTag() As String
    Get
      Return "BLOG NAME: "
    End Get
  End Property
  Property blogName() As String
    Get
      Return _blogName
    End Get
    Set(value As String)
      _blogName = value
    End Set
  End Property
  '■PING.date property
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
      ' The raw text, the dateFormat current at this moment and the fixed pattern "MM/dd/yyyy
      ' HH:mm:ss" go to GetMtDateString, and only its result is kept. dateFormat must therefore be
      ' set before this value.
      _date = GetMtDateString(value, _dateFormat, "MM/dd/yyyy HH:mm:ss")
    End Set
  End Property

  '■PING.body property
  ReadOnly Property pingTag() As String
    Get
      ' This label has no trailing space because it stands alone on the line that opens a ping
      ' section.
      Return "PING:"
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
