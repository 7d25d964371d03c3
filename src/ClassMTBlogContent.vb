' Collects the header fields, body text, images, comments and pings of one blog entry, and
' ToMtString turns them into a labelled plain-text record. Callers fill the object through the
' property setters and the add methods, which append to ArrayLists created with each instance. The
' body setter, addImage and addImageDetail clean their input as it is stored, and dateValue is
' converted using whatever dateFormat holds at that moment. ToMtString writes the fields in a
' fixed order, ends each section with tagEndTag and the whole entry with delimiterTag, and returns
' the text with LF line endings.
Imports System.IO
Public Class ClassMTBlogContent

#Region "Blog property"

  '■property of HEADER part
  '■header.author property
  Private _author As String
  ReadOnly Property authorTag As String
    Get
      Return "AUTHOR: "
    End Get
  End Property
  Property author As String
    Get
      Return _author
    End Get
    Set(value As String)
      _author = value
    End Set
  End Property

  '■header.title property
  Private _title As String
  ReadOnly Property titleTag As String
    Get
      Return "TITLE: "
    End Get
  End Property
  Property title As String
    Get
      Return _title
    End Get
    Set(value As String)
      _title = value
    End Set
  End Property

  '■header.basename property
  Private _basename As String
  ReadOnly Property basenameTag As String
    Get
      Return "BASENAME: "
    End Get
  End Property
  Property basename As String
    Get
      Return _basename
    End Get
    Set(value As String)
      _basename = value
    End Set
  End Property

  '■header.status property
  Private _status As String = "Publish"
  ReadOnly Property statusTag As String
    Get
      Return "STATUS: "
    End Get
  End Property
  Property status As String
    Get
      Return _status
    End Get
    Set(value As String)
      _status = value
    End Set
  End Property

  '■header.allowComments property
  Private _allowComments As Integer = 1
  ReadOnly Property allowCommentsTag As String
    Get
      Return "ALLOW COMMENTS: "
    End Get
  End Property
  Property allowComments As Integer
    Get
      Return _allowComments
    End Get
    Set(value As Integer)
      _allowComments = value
    End Set
  End Property

  '■header.ConvertBreaks property
  Private _convertbreaks As String = "richtext"
  ReadOnly Property convertBreaksTag As String
    Get
      Return "CONVERT BREAKS: "
    End Get
  End Property
  Property convertbreaks As String
    Get
      Return _convertbreaks
    End Get
    Set(value As String)
      _convertbreaks = value
    End Set
  End Property

  '■header.allowPings property
  Private _allowPings As Integer = 1
  ReadOnly Property allowPingsTag As String
    Get
      Return "ALLOW PINGS: "
    End Get
  End Property
  Property allowPings As Integer
    Get
      Return _allowPings
    End Get
    Set(value As Integer)
      _allowPings = value
    End Set
  End Property

  '■header.primaryCategory property
  Private _primaryCategory As String
  ReadOnly Property primaryCategoryTag As String
    Get
      Return "PRIMARY CATEGORY: "
    End Get
  End Property
  Property primaryCategory As String
    Get
      ' The getter stores "" in the field the first time it meets Nothing, so every later read,
      ' including the one in ToMtString, sees an empty string.
      If IsNothing(_primaryCategory) Then
        _primaryCategory = ""
      End If
      Return _primaryCategory
    End Get
    Set(value As String)
      _primaryCategory = value
    End Set
  End Property

  '■header.category property
  Private _category As ArrayList = New ArrayList
  ReadOnly Property categoryTag As String
    Get
      Return "CATEGORY: "
    End Get
  End Property
  ''' <summary>
  ''' Setting this replaces the whole list, so addCategory and categoryCount then work on the
  ''' caller's ArrayList rather than the one created with the instance.
  ''' </summary>
  Property category As ArrayList
    Get
      Return _category
    End Get
    Set(value As ArrayList)
      _category = value
    End Set
  End Property
  Sub addCategory(inStr As String)
    _category.Add(inStr)
  End Sub
  ReadOnly Property categoryCount As Integer
    Get
      Return _category.Count
    End Get
  End Property

  '■header.date property
  Private _dateFormat As String
  Private _date As String
  ReadOnly Property dateTag As String
    Get
      Return "DATE: "
    End Get
  End Property
  Property dateFormat As String
    Get
      Return _dateFormat
    End Get
    Set(value As String)
      _dateFormat = value
    End Set
  End Property
  Property dateValue As String
    Get
      Return _date
    End Get
    Set(value As String)
      ' _dateFormat is read when the value is assigned and passed, with the fixed pattern
      ' "MM/dd/yyyy HH:mm:ss", to GetMtDateString. Set dateFormat first, because changing it later
      ' does not convert the stored date again.
      _date = GetMtDateString(value, _dateFormat, "MM/dd/yyyy HH:mm:ss")
    End Set
  End Property

  '■header.tags property
  Private _tags As ArrayList = New ArrayList
  ReadOnly Property tagsTag As String
    Get
      Return "TAGS: "
    End Get
  End Property
  Property tags As ArrayList
    Get
      Return _tags
    End Get
    Set(value As ArrayList)
      _tags = value
    End Set
  End Property
  ReadOnly Property tagsCount As Integer
    Get
      Return _tags.Count
    End Get
  End Property

  '■body property
  ReadOnly Property bodyTag As String
    Get
      Return "BODY:"
    End Get
  End Property
  Private _body As String
  Property body As String
    Get
      Return _body
    End Get
    Set(value As String)
      ' "font" is processed before "a". Each pass turns a self-closed opening such as "<a
      ' href=x/>" into "<a href=x></a>", so stored text never holds those two tags in self-closed
      ' form.
      value = ReplaceTag(value, "font")
      value = ReplaceTag(value, "a")
      _body = value
    End Set
  End Property

  '■image property
  Private _image As ArrayList = New ArrayList
  Property image As ArrayList
    Get
      Return _image
    End Get
    Set(value As ArrayList)
      _image = value
    End Set
  End Property
  Sub addImage(inStr As String)
    ' "&#45;" is the HTML entity for a hyphen, and it is stored as a plain "-".
    inStr = inStr.Replace("&#45;", "-")
    _image.Add(inStr)
  End Sub
  ReadOnly Property imageCount As Integer
    Get
      Return _image.Count
    End Get
  End Property

  '■image detail
  Private _imageDetail As ArrayList = New ArrayList
  Property imageDetail As ArrayList
    Get
      Return _imageDetail
    End Get
    Set(value As ArrayList)
      _imageDetail = value
    End Set
  End Property
  Sub addImageDetail(value As ClassMTBlogImageDetail)
    ' Only href gets the "&#45;" to "-" replacement; src is stored as given.
    value.href = value.href.Replace("&#45;", "-")
    _imageDetail.Add(value)
  End Sub
  ReadOnly Property imageDetailCount As Integer
    Get
      Return _imageDetail.Count
    End Get
  End Property


  '■extendedBody property
  ReadOnly Property extendedBodyTag As String
    Get
      Return "EXTENDED BODY:"
    End Get
  End Property
  Private _extendedBody As String
  Property extendedBody As String
    Get
      Return _extendedBody
    End Get
    Set(value As String)
      _extendedBody = value
    End Set
  End Property

  '■excerpt property
  ReadOnly Property excerptTag As String
    Get
      Return "EXCERPT:"
    End Get
  End Property
  Private _excerpt As String
  Property excerpt As String
    Get
      Return _excerpt
    End Get
    Set(value As String)
      _excerpt = value
    End Set
  End Property

  '■keywords property
  ReadOnly Property keywordsTag As String
    Get
      Return "KEYWORDS:"
    End Get
  End Property
  Private _keywords As ArrayList = New ArrayList
  Property keywords As ArrayList
    Get
      Return _keywords
    End Get
    Set(value As ArrayList)
      _keywords = value
    End Set
  End Property
  ReadOnly Property keywordsCount As Integer
    Get
      Return _keywords.Count
    End Get
  End Property

  '■structure
  ReadOnly Property delimiterTag As String
    Get
      ' Eight dashes end a whole entry, and the five-dash tagEndTag ends each section inside it.
      Return "--------"
    End Get
  End Property
  ReadOnly Property tagEndTag As String
    Get
      Return "-----"
    End Get
  End Property

  ''COMMENT property
  Private _comment As ArrayList = New ArrayList
  Public Property comment As ArrayList
    Get
      Return _comment
    End Get
    Set(value As ArrayList)
      _comment = value
    End Set
  End Property
  ''' <summary>
  ''' Overridable, so a subclass can change how comments and pings are gathered; ToMtString reads
  ''' the lists directly.
  ''' </summary>
  Public Overridable Sub addComment(comment As ClassMTBlogComment)
    _comment.Add(comment)
  End Sub

  '■ping property
  Private _ping As ArrayList = New ArrayList
  Public Property ping As ArrayList
    Get
      Return _ping
    End Get
    Set(value As ArrayList)
      _ping = value
    End Set
  End Property
  Public Overridable Sub addPing(ping As ClassMTBlogPing)
    _ping.Add(ping)
  End Sub

#End Region

#Region "<mtStringConvert>"
  ''' <summary>
  ''' The header lines come first, followed by tagEndTag, then the body and extended body sections,
  ''' each comment and each ping as its own section, and finally delimiterTag.
  ''' </summary>
  Function ToMtString() As String
    Dim ret As String
    Dim sw As New StringWriter
    Dim buf As String
    Dim tmp As String
    Dim cmt As ClassMTBlogComment

    '■<BLOG.header> block export
    sw.WriteLine(authorTag & author)
    sw.WriteLine(titleTag & _title)
    sw.WriteLine(basenameTag & basename)
    sw.WriteLine(statusTag & status)
    sw.WriteLine(allowCommentsTag & _allowComments.ToString)
    sw.WriteLine(allowPingsTag & _allowPings.ToString)
    sw.WriteLine(convertBreaksTag & convertbreaks)
    sw.WriteLine(primaryCategoryTag & primaryCategory)
    ' A category containing a space is quoted, so My Cat is written as CATEGORY: "My Cat", while
    ' News stays bare. Every category gets its own line.
    For Each tmp In category
      If tmp.IndexOf(" ") < 0 Then
        sw.WriteLine(categoryTag & tmp)
      Else
        sw.WriteLine(categoryTag & """" & tmp & """")
      End If
    Next
    sw.WriteLine(dateTag & dateValue)
    sw.Write(tagsTag)
    buf = ""
    ' Each tag is wrapped in quotes and followed by a comma, and the final comma is cut off. For
    ' the tags a and b, buf is "a","b", and the result is TAGS: "a","b". With no tags the line is
    ' just the label.
    For Each tmp In tags
      buf &= """" & tmp & ""","
    Next
    If buf.Length > 0 Then
      sw.Write(buf.Substring(0, buf.Length - 1))
    End If
    sw.WriteLine()

    '■<BLOG.?-----> block export
    sw.WriteLine(tagEndTag)

    '■<BLOG.body...> block export
    sw.WriteLine(bodyTag)
    sw.WriteLine(body)
    sw.WriteLine(tagEndTag)

    '■<BLOG.extendedBody...> block export
    sw.WriteLine(extendedBodyTag)
    sw.WriteLine(extendedBody)
    sw.WriteLine(tagEndTag)

    '■<BLOG.COMMENT> block export
    For Each cmt In comment
      sw.WriteLine(cmt.commentTag)
      sw.WriteLine(cmt.authorTag & cmt.author)
      sw.WriteLine(cmt.urlTag & cmt.url)
      sw.WriteLine(cmt.dateTag & cmt.dateValue)
      sw.WriteLine(cmt.body)
      sw.WriteLine(tagEndTag)
    Next


    '■<BLOG.PING> block export
    Dim pin As ClassMTBlogPing
    For Each pin In Me.ping
      sw.WriteLine(pin.pingTag)
      sw.WriteLine(pin.titleTag & pin.title)
      sw.WriteLine(pin.urlTag & pin.url)
      sw.WriteLine(pin.ipTag)
      sw.WriteLine(pin.blogNameTag & pin.blogName)
      sw.WriteLine(pin.dateTag & pin.dateValue)
      sw.WriteLine(pin.body)
      sw.WriteLine(tagEndTag)
    Next

    '■<BLOG> end block export
    sw.WriteLine(delimiterTag)
    sw.Flush()
    'return the value
    ret = sw.ToString.Replace(vbCrLf, vbLf)
    sw.Close()
    Return ret
  End Function

  ''' <summary>
  ''' Works through the text left to right, finding each "&lt;" &amp; tag prefix and the next
  ''' "&gt;". For example, with "x&lt;font a/&gt;y" and tag "font", sp=1 and ep=9, so tagStr is
  ''' "&lt;font a/". It is rebuilt as "&lt;font a&gt;&lt;/font&gt;", which gives "x&lt;font
  ''' a&gt;&lt;/font&gt;y". sp becomes 1+15-1=15 and then 16, which is the "y". Empty input exits at
  ''' once and is returned unchanged.
  ''' </summary>
  Private Function ReplaceTag(inStr As String, tag As String) As String
    Dim sp As Integer = 0
    Dim ep As Integer = 0
    Dim tagStr As String
    Dim preStr As String
    Dim sufStr As String
    Dim ret As String = inStr

    While sp >= 0
      If ret.Length <= sp Then
        Exit While
      End If
      sp = ret.IndexOf("<" & tag, sp)
      If sp >= 0 Then
        ep = ret.IndexOf(">", sp)
        ' When an opening has no ">" after it, one is appended at the very end of the text and the
        ' scan stops.
        If ep = -1 Then
          ret += ">"
          Exit While
        End If
        tagStr = ret.Substring(sp, ep - sp)
        ' An opening that does not end in "/" is left alone, and the search continues one
        ' character past its "<".
        If tagStr.Substring(tagStr.Length - 1) = "/" Then
          preStr = ret.Substring(0, sp)
          tagStr = tagStr.Substring(0, tagStr.Length - 1) & "></" & tag & ">"
          sufStr = ret.Substring(ep + 1)
          ret = preStr & tagStr & sufStr
          ' With the step below, resumes right after the inserted closing tag so that it is not
          ' matched again.
          sp = preStr.Length + tagStr.Length - 1
        End If
        sp += 1
      Else
        ' When no further tag is found and the text ends with "<" & tag, a ">" is appended.
        If ret.EndsWith("<" & tag, StringComparison.Ordinal) Then
          ret += ">"
        End If
      End If
    End While

    ReplaceTag = ret
  End Function
#End Region

End Class
