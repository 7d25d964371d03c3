Imports System.IO
Imports System.Net
Imports System.Net.Sockets

<Assembly: CollectionBehavior(DisableTestParallelization:=True)>

''' <summary>
''' Starts the stand-in blog host on a free loopback port, and prepares the main window for a run
''' against it as a user fills it in.
''' </summary>
Public Class HostFixture
    Implements IDisposable

    Public ReadOnly BaseUrl As String
    Private ReadOnly _listener As HttpListener

    Public Sub New()
        ' htmlcleaner's path is relative to the working directory
        Directory.SetCurrentDirectory(AppDomain.CurrentDomain.BaseDirectory)
        Dim probe As New TcpListener(IPAddress.Loopback, 0)
        probe.Start()
        Dim port As Integer = CType(probe.LocalEndpoint, IPEndPoint).Port
        probe.Stop()
        _listener = BlogHost.Program.Start(Path.Combine(AppDomain.CurrentDomain.BaseDirectory, "sample"), port)
        BaseUrl = BlogHost.Program.BaseUrl(port)
    End Sub

    ''' <summary>The shown main window, set to export the sample account over its two months.</summary>
    Public Function PrepareWindow() As Global.ZenmeRel.ZenmeRel
        Dim form = Global.ZenmeRel.My.MyProject.Forms.ZenmeRel
        form.Show()
        form.txtBaseUrl.Text = BaseUrl
        form.txtBlogAccount.Text = "acct"
        form.dtpFromMonth.Value = New Date(2014, 3, 1)
        form.dtpToMonth.Value = New Date(2014, 4, 1)
        form.txtDownloadDir.Text = Path.Combine(Path.GetTempPath(), Path.GetRandomFileName())
        form.chkTest.Checked = False
        form.txtMessage.Clear()
        Return form
    End Function

    Public Sub Dispose() Implements IDisposable.Dispose
        _listener.Close()
    End Sub
End Class

<CollectionDefinition("blog host")>
Public Class HostCollection
    Implements ICollectionFixture(Of HostFixture)
End Class
