' Stand-in for the image hosts that the forms download from (www.petit-fichier.fr, img15.hostingpics.net),
' which cannot be reached here. Reached as an HTTP proxy (http_proxy), it answers each
' GET with the bytes of FOLDER/HOST/PATH for the requested URL, and 404 where there is no such file.
' Usage: ImageHost.exe PORT FOLDER
Public Module ImageHost
    Sub Main(ByVal args As String())
        Start(CInt(args(0)), args(1))
        Threading.Thread.Sleep(Threading.Timeout.Infinite)
    End Sub

    ''' <summary>
    ''' Listens on PORT and serves FOLDER on a background thread until the returned listener is stopped.
    ''' </summary>
    Public Function Start(ByVal port As Integer, ByVal folder As String) As HttpListener
        Dim listener As New HttpListener()
        listener.Prefixes.Add("http://+:" & port & "/")
        listener.Start()
        Dim server As New Threading.Thread(Sub() Serve(listener, folder))
        server.IsBackground = True
        server.Start()
        Return listener
    End Function

    Private Sub Serve(ByVal listener As HttpListener, ByVal folder As String)
        While listener.IsListening
            Try
                Dim context As HttpListenerContext = listener.GetContext()
                Dim url As Uri = context.Request.Url
                Dim file As String = Path.Combine(folder, url.Host) & Uri.UnescapeDataString(url.AbsolutePath)
                If IO.File.Exists(file) Then
                    Dim bytes As Byte() = IO.File.ReadAllBytes(file)
                    context.Response.ContentLength64 = bytes.Length
                    context.Response.OutputStream.Write(bytes, 0, bytes.Length)
                Else
                    context.Response.StatusCode = 404
                End If
                context.Response.Close()
            Catch ex As Exception
                ' A stopped listener or a client gone away: the loop ends or waits for the next request.
            End Try
        End While
    End Sub
End Module
