Imports System.IO
Imports System.Net
Imports System.Text

''' <summary>
''' Base of the blog host converters: lists the entries month by month, reads each one into a
''' ClassMTBlogContent and writes it to the Movable Type import file with its images.
''' </summary>
Public MustInherit Class ClassBlogConverter
    Inherits ClassXMLConverter

    ' URLs of the entries to export, each once
    Protected _entryList As New ArrayList
    ' The entry being read by SetContent
    Protected _content As ClassMTBlogContent
    ' Test run: stop after the first 5 entries
    Protected _isTest As Boolean = False

    Protected MustOverride Sub SetEntryList(ByVal baseUrl As String, ByVal blogAccount As String, ByVal month As Date)
    Protected MustOverride Sub SetContent(ByVal url As String)
    Public MustOverride Function GetDownloadImageUrl(ByVal url As String) As String

    ''' <summary>
    ''' Exports the entries of the months from fromMonth through toMonth into
    ''' &lt;blogAccount&gt;.txt in the download folder, and returns that file's path.
    ''' </summary>
    Public Function Execute(ByVal baseUrl As String, ByVal blogAccount As String, ByVal fromMonth As Date, ByVal toMonth As Date, ByVal isTest As Boolean) As String
        Dim exportFile As String = GetDownloadDir() & blogAccount & ".txt"
        Dim utf8 As New UTF8Encoding(False)
        _isTest = isTest

        Dim month As New Date(fromMonth.Year, fromMonth.Month, 1)
        Do While month <= toMonth
            SetEntryList(baseUrl, blogAccount, month)
            If _isTest And _entryList.Count >= 5 Then
                Exit Do
            End If
            month = month.AddMonths(1)
        Loop

        File.WriteAllText(exportFile, "", utf8)
        For Each url As String In _entryList
            If _parentObject.IsExec = False Then
                Throw New CancelException()
            End If
            ShowTextBoxMessage("   --> Entry. " & url)
            _content = New ClassMTBlogContent
            SetContent(url)
            File.AppendAllText(exportFile, _content.ToMtString(), utf8)

            For Each imageUrl As String In _content.image
                SaveImage(imageUrl)
            Next
            For Each detail As ClassMTBlogImageDetail In _content.imageDetail
                SaveImage(detail.href, True)
            Next
            Application.DoEvents()
        Next
        Return exportFile
    End Function

    ''' <summary>
    ''' Saves one image in the download folder under its own file name. A linked image page is
    ''' first turned into the image's URL. A failure is reported and the run goes on.
    ''' </summary>
    Private Sub SaveImage(ByVal url As String, Optional ByVal isLink As Boolean = False)
        Try
            If isLink Then
                url = GetDownloadImageUrl(url)
                If IsNothing(url) Then
                    ShowTextBoxMessage("       --> No image found on the linked page.")
                    Return
                End If
            End If
            Dim fileName As String = Path.GetFileName(New Uri(url).LocalPath)
            Using wc As New WebClient
                wc.Headers.Add(HttpRequestHeader.Referer, _parentObject.GetBaseUrl())
                wc.DownloadFile(url, GetDownloadDir() & fileName)
            End Using
            ShowTextBoxMessage("       --> Image. " & url)
        Catch ex As CancelException
            Throw
        Catch ex As Exception
            ShowTextBoxMessage("ERROR occurred.:" & ex.Message & " URL:" & url)
        End Try
    End Sub

    ''' <summary>
    ''' Returns the Content-Type that the URL answers with. The referer is the base URL when it is
    ''' empty. A WebException passes to the caller.
    ''' </summary>
    Protected Function GetContentType(ByVal url As String, ByVal referer As String) As String
        Dim req As HttpWebRequest = WebRequest.Create(New Uri(url))
        req.Referer = If(referer = "", _parentObject.GetBaseUrl(), referer)
        Using res As WebResponse = req.GetResponse()
            Return res.ContentType
        End Using
    End Function

End Class
