Imports System.IO

<Collection("blog host")>
Public Class ImageUrlTests
    Private ReadOnly _host As HostFixture

    Public Sub New(host As HostFixture)
        _host = host
    End Sub

    <Theory>
    <InlineData("acct/img/photo1.gif", "{0}acct/img/photo1.gif")>
    <InlineData("ameblo.jp/acct/image-viewer.html", "http://stat.ameba.jp/user_images/20140305/photo.jpg")>
    <InlineData("acct/image-1.html", "{0}acct/img/photo2.gif")>
    <InlineData("acct/image-sjis.html", "{0}acct/img/写真.gif")>
    <InlineData("acct/image-link.html", "{0}acct/img/link.gif")>
    <InlineData("acct/image-div.html", "{0}acct/img/div.gif")>
    <InlineData("acct/image-center.html", "{0}acct/img/center.gif")>
    Public Sub GetDownloadImageUrl_FindsTheImageOfAPage(page As String, expected As String)
        Dim form = _host.PrepareWindow()
        ' Like btnExecute_Click, the test creates the temporary folder and sets IsExec before it
        ' uses a converter.
        Directory.CreateDirectory(form.GetDownloadDir() & ClassXMLConverter.downloadTempPrefix)
        form.IsExec = True
        Dim converter As New ClassAmebaBlogConverter
        converter.SetForm(form)
        Try
            ' {0} in the expected value becomes the server's base URL. Each sample page places its
            ' image in a different way, including a Shift_JIS page with a non-ASCII file name.
            Assert.Equal(String.Format(expected, _host.BaseUrl), converter.GetDownloadImageUrl(_host.BaseUrl & page))
        Finally
            ' IsExec is reset so the next test starts with the shared window idle.
            form.IsExec = False
        End Try
    End Sub
End Class
