Imports System.IO
Imports System.Text.RegularExpressions

''' <summary>
''' The "blog host" collection gives these tests one shared HostFixture, and the assembly turns off
''' parallel runs, so each test has the server and the single main window to itself while it runs.
''' </summary>
<Collection("blog host")>
Public Class ExportTests
    Private ReadOnly _host As HostFixture

    Public Sub New(host As HostFixture)
        _host = host
    End Sub

    ''' <summary>
    ''' Multiline mode lets ^ and $ match at each LF, so one match is one entry's head, where
    ''' ToMtString writes AUTHOR and then TITLE; a comment's AUTHOR line is followed by URL, so
    ''' comments are not counted.
    ''' </summary>
    Private Shared Function EntryTitles(exportFile As String) As String()
        Return Regex.Matches(File.ReadAllText(exportFile), "^AUTHOR: .*\nTITLE: (.*)$", RegexOptions.Multiline).
            Cast(Of Match)().Select(Function(m) m.Groups(1).Value).ToArray()
    End Function

    <Fact>
    Public Sub Execute_ExportsTheSampleBlogWithCommentsPingsAndImages()
        ' PrepareWindow picks a new random download folder, so files left by earlier tests cannot
        ' satisfy these checks.
        Dim form = _host.PrepareWindow()
        form.btnExecute.PerformClick()

        Dim dir As String = form.GetDownloadDir()
        Dim exportFile As String = dir & "acct.txt"
        Assert.Contains("Finished. " & exportFile, form.txtMessage.Text)
        Assert.False(form.IsExec)
        Assert.Equal({"First entry", "Second entry", "Third entry", "Fourth entry", "Fifth entry", "Sixth entry"}, EntryTitles(exportFile))

        Dim text As String = File.ReadAllText(exportFile)
        ' The first entry is cut off at the "--------" line that ends each entry, so the comment
        ' and ping checks below cannot match a later entry.
        Dim first As String = text.Substring(0, text.IndexOf("--------" & vbLf))
        Assert.Contains("AUTHOR: acct" & vbLf, first)
        ' The DATE line shows the entry date converted by GetMtDateString into MM/dd/yyyy
        ' HH:mm:ss.
        Assert.Contains("PRIMARY CATEGORY: 日記" & vbLf & "CATEGORY: 日記" & vbLf & "DATE: 03/05/2014 12:34:56" & vbLf, first)
        Assert.Contains("COMMENT:" & vbLf & "AUTHOR: Hanako" & vbLf & "URL: http://example.com/hanako" & vbLf & "DATE: 03/06/2014 08:00:00" & vbLf & "Nice post" & vbLf, first)
        Assert.Contains("COMMENT:" & vbLf & "AUTHOR: Taro" & vbLf, first)
        Assert.Contains("PING:" & vbLf & "TITLE: Reply post" & vbLf & "URL: http://example.com/other/1" & vbLf & "IP: " & vbLf & "BLOG NAME: Other Blog" & vbLf & "DATE: 03/07/2014 09:10:11" & vbLf & "An excerpt" & vbLf, first)
        Assert.DoesNotContain("share this", first)
        Assert.Contains("DATE: 03/12/2014 00:00:00" & vbLf, text)
        Assert.Contains("BODY:" & vbLf & "Aha" & vbLf, text)
        Assert.DoesNotContain("ERROR", form.txtMessage.Text)

        For Each image In {"photo1.gif", "thumb2.gif", "photo2.gif"}
            Assert.True(File.Exists(dir & image), image)
        Next
        ' The run must download photo1.gif, thumb2.gif and photo2.gif, and must not download
        ' pixel.gif.
        Assert.False(File.Exists(dir & "pixel.gif"))
    End Sub

    <Fact>
    Public Sub TestRun_StopsAfterFiveEntries()
        Dim form = _host.PrepareWindow()
        ' In a test run, Execute stops reading months once five entries are listed, so no message
        ' may name the April archive.
        form.chkTest.Checked = True
        form.btnExecute.PerformClick()

        Assert.Equal(5, EntryTitles(form.GetDownloadDir() & "acct.txt").Length)
        Assert.DoesNotContain("archive1-201404", form.txtMessage.Text)
    End Sub

    <Fact>
    Public Sub Cancel_StopsTheRunAndKeepsTheEntriesWritten()
        Dim form = _host.PrepareWindow()
        Dim handler As EventHandler =
            Sub()
                ' Execute checks IsExec before each entry, and the message for entry 2 is shown
                ' after its check, so entry 2 is still written. The check before entry 3 throws
                ' CancelException. Later text changes click Cancel again, which only sets IsExec
                ' to False again.
                If Regex.Matches(form.txtMessage.Text, "--> Entry\.").Count = 2 Then
                    form.btnCancel.PerformClick()
                End If
            End Sub
        AddHandler form.txtMessage.TextChanged, handler
        ' Finally removes the handler, so the shared window does not cancel runs in later tests.
        Try
            form.btnExecute.PerformClick()
        Finally
            RemoveHandler form.txtMessage.TextChanged, handler
        End Try

        Assert.EndsWith("Canceled." & Environment.NewLine, form.txtMessage.Text)
        Assert.False(form.IsExec)
        Assert.Equal({"First entry", "Second entry"}, EntryTitles(form.GetDownloadDir() & "acct.txt"))
    End Sub

    <Theory>
    <InlineData("account", "Enter the blog account.")>
    <InlineData("months", "The from-month is after the to-month.")>
    Public Sub Execute_ReportsInputErrorsAndStartsNothing(mistake As String, message As String)
        Dim form = _host.PrepareWindow()
        If mistake = "account" Then
            form.txtBlogAccount.Text = ""
        Else
            form.dtpFromMonth.Value = New Date(2014, 5, 1)
        End If
        form.btnExecute.PerformClick()

        ' CheckInput throws before IsExec is set and before the folder is created, so the form
        ' shows only its message and no folder exists. Months are compared as yyyyMM strings:
        ' "201405" > "201404".
        Assert.Equal(message & Environment.NewLine, form.txtMessage.Text)
        Assert.False(Directory.Exists(form.GetDownloadDir()))
    End Sub
End Class
