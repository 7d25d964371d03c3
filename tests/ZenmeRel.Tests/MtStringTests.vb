''' <summary>
''' Checks the Movable Type text helpers. GetMtDateString trims its input before the exact parse, so
''' a leading space and a trailing LF still parse, and a date-only format gives midnight. Any other
''' layout throws FormatException. ToMtString is checked against the full text of one entry that has
''' two categories, two tags, one comment and one ping.
''' </summary>
Public Class MtStringTests

    <Theory>
    <InlineData(" 2014-03-05 12:34:56" & vbLf, "yyyy-MM-dd HH:mm:ss", "03/05/2014 12:34:56")>
    <InlineData("2014年03月05日", "yyyy年MM月dd日", "03/05/2014 00:00:00")>
    Public Sub GetMtDateString_ParsesExactlyAndWritesInvariant(value As String, fromFormat As String, expected As String)
        Assert.Equal(expected, GetMtDateString(value, fromFormat, "MM/dd/yyyy HH:mm:ss"))
    End Sub

    <Fact>
    Public Sub GetMtDateString_RejectsAnotherFormat()
        Assert.Throws(Of FormatException)(Function() GetMtDateString("2014/03/05", "yyyy-MM-dd HH:mm:ss", "MM/dd/yyyy HH:mm:ss"))
    End Sub

    <Fact>
    Public Sub ToMtString_WritesHeaderSectionsCommentsAndPings()
        Dim content As New ClassMTBlogContent
        content.author = "acct"
        content.title = "Title"
        content.basename = "first-entry"
        content.primaryCategory = "diary"
        content.addCategory("diary")
        content.addCategory("two words")
        content.tags.Add("a")
        content.tags.Add("b c")
        content.dateFormat = "yyyy-MM-dd HH:mm:ss"
        content.dateValue = "2014-03-05 12:34:56"
        ' The self-closing anchor comes out as an open and close tag pair, and the trailing CRLF
        ' comes out as LF, followed by the blank line that ends the section.
        content.body = "x<a href=""y""/>z" & vbCrLf
        Dim comment As New ClassMTBlogComment With {.author = "Hanako", .url = "u", .body = "Nice", .dateFormat = "yyyy-MM-dd HH:mm:ss"}
        comment.dateValue = "2014-03-06 08:00:00"
        content.addComment(comment)
        Dim ping As New ClassMTBlogPing With {.title = "T", .url = "p", .blogName = "B", .body = "E", .dateFormat = "yyyy-MM-dd HH:mm:ss"}
        ping.dateValue = "2014-03-07 09:10:11"
        content.addPing(ping)

        ' Each section ends with "-----" and the entry with "--------". Here the category with a
        ' space is quoted, while every tag is quoted.
        Assert.Equal(
            "AUTHOR: acct" & vbLf & "TITLE: Title" & vbLf & "BASENAME: first-entry" & vbLf & "STATUS: Publish" & vbLf &
            "ALLOW COMMENTS: 1" & vbLf & "ALLOW PINGS: 1" & vbLf & "CONVERT BREAKS: richtext" & vbLf &
            "PRIMARY CATEGORY: diary" & vbLf & "CATEGORY: diary" & vbLf & "CATEGORY: ""two words""" & vbLf &
            "DATE: 03/05/2014 12:34:56" & vbLf & "TAGS: ""a"",""b c""" & vbLf & "-----" & vbLf &
            "BODY:" & vbLf & "x<a href=""y""></a>z" & vbLf & vbLf & "-----" & vbLf &
            "EXTENDED BODY:" & vbLf & vbLf & "-----" & vbLf &
            "COMMENT:" & vbLf & "AUTHOR: Hanako" & vbLf & "URL: u" & vbLf & "DATE: 03/06/2014 08:00:00" & vbLf & "Nice" & vbLf & "-----" & vbLf &
            "PING:" & vbLf & "TITLE: T" & vbLf & "URL: p" & vbLf & "IP: " & vbLf & "BLOG NAME: B" & vbLf & "DATE: 03/07/2014 09:10:11" & vbLf & "E" & vbLf & "-----" & vbLf &
            "--------" & vbLf,
            content.ToMtString())
    End Sub
End Class
