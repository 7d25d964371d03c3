' Stand-in for the blog host, which is not reachable here: a small web server on 127.0.0.1 that
' serves the sample blog in the folder sample/ beside it. In .html files, the marker {{BASE}} is
' replaced with this server's own base URL, since the converter follows absolute links, and the page
' is sent in the charset that its <meta charset="..."> names.
' Usage: BlogHost.exe <port> [folder]
Imports System.IO
Imports System.Net
Imports System.Text
Imports System.Text.RegularExpressions
Imports System.Threading

Public Module Program

    Public Const BaseMarker As String = "{{BASE}}"

    Sub Main(args As String())
        Dim port As Integer = If(args.Length > 0, CInt(args(0)), 8080)
        Dim folder As String = If(args.Length > 1, args(1), Path.Combine(AppDomain.CurrentDomain.BaseDirectory, "sample"))
        Start(folder, port)
        Console.WriteLine("Serving " & folder & " at " & BaseUrl(port))
        Thread.Sleep(Timeout.Infinite)
    End Sub

    Public Function BaseUrl(port As Integer) As String
        Return "http://127.0.0.1:" & port & "/"
    End Function

    ''' <summary>Starts serving the folder at the port, on a background thread.</summary>
    Public Function Start(folder As String, port As Integer) As HttpListener
        Dim listener As New HttpListener
        listener.Prefixes.Add(BaseUrl(port))
        listener.Start()
        Dim worker As New Thread(
            Sub()
                Do While listener.IsListening
                    Dim context As HttpListenerContext
                    Try
                        context = listener.GetContext()
                    Catch ex As Exception
                        Exit Do
                    End Try
                    Serve(context, folder, BaseUrl(port))
                Loop
            End Sub)
        worker.IsBackground = True
        worker.Start()
        Return listener
    End Function

    Private Sub Serve(context As HttpListenerContext, folder As String, base As String)
        Dim file As String = Path.Combine(folder, Uri.UnescapeDataString(context.Request.Url.AbsolutePath).TrimStart("/"c))
        Dim response As HttpListenerResponse = context.Response
        Try
            If Not System.IO.File.Exists(file) Then
                response.StatusCode = 404
                Return
            End If
            Dim body As Byte() = System.IO.File.ReadAllBytes(file)
            Select Case Path.GetExtension(file).ToLowerInvariant()
                Case ".html"
                    Dim text As String = Encoding.UTF8.GetString(body).Replace(BaseMarker, base)
                    Dim charset As String = Regex.Match(text, "<meta charset=""([^""]+)""").Groups(1).Value
                    response.ContentType = "text/html; charset=" & charset
                    body = Encoding.GetEncoding(charset).GetBytes(text)
                Case ".gif"
                    response.ContentType = "image/gif"
                Case ".jpg", ".jpeg"
                    response.ContentType = "image/jpeg"
                Case ".png"
                    response.ContentType = "image/png"
                Case Else
                    response.ContentType = "application/octet-stream"
            End Select
            response.ContentLength64 = body.Length
            response.OutputStream.Write(body, 0, body.Length)
        Catch ex As Exception
            response.StatusCode = 500
        Finally
            response.Close()
        End Try
    End Sub

End Module
