' Pages come from a server of the test's own: System.Net.HttpListener on a free port of 127.0.0.1.
Public Class HTTPTests

    Private Shared Function Serve(ByVal answer As Action(Of HttpListenerContext)) As String
        ' Port 0 lets the system pick a free port. The listener is stopped so HttpListener can
        ' take that port.
        Dim free As New Sockets.TcpListener(IPAddress.Loopback, 0)
        free.Start()
        Dim url As String = "http://127.0.0.1:" & CType(free.LocalEndpoint, IPEndPoint).Port & "/"
        free.Stop()
        Dim listener As New HttpListener
        listener.Prefixes.Add(url)
        listener.Start()
        ' The loop accepts requests until the process ends. The thread is a background thread, so
        ' it does not keep the test run alive, and each answer runs on a pool thread so a slow one
        ' does not hold up the next request.
        Dim serving As New Threading.Thread(Sub()
                                                While True
                                                    Dim context As HttpListenerContext = listener.GetContext()
                                                    Threading.ThreadPool.QueueUserWorkItem(Sub() answer(context))
                                                End While
                                            End Sub)
        serving.IsBackground = True
        serving.Start()
        Return url
    End Function

    <Fact>
    Public Sub GetHTTPSite_Readable_AllLinesOrTheError()
        Dim url As String = Serve(Sub(context)
                                      If context.Request.Url.AbsolutePath = "/seite" Then
                                          Dim page() As Byte = Text.Encoding.ASCII.GetBytes("<html>" & vbCrLf & "<body>" & vbCrLf & "</html>")
                                          context.Response.OutputStream.Write(page, 0, page.Length)
                                      Else
                                          ' Every other path gets 404, which GetHTTPSite must
                                          ' raise as an exception.
                                          context.Response.StatusCode = 404
                                      End If
                                      context.Response.Close()
                                  End Sub)
        Dim http As New clsHTTP
        ' The page comes back as its lines without the CRLF breaks.
        Assert.Equal({"<html>", "<body>", "</html>"}, http.GetHTTPSite(url & "seite", Nothing, True).Cast(Of String))
        Assert.ThrowsAny(Of Exception)(Function() http.GetHTTPSite(url & "fehlt", Nothing, True))
    End Sub

    <Fact>
    Public Sub DownloadviaHTTP_MissingFolder_ReleasesTheConnection()
        Dim url As String = Serve(Sub(context)
                                      Try
                                          ' One million zero bytes. Errors are swallowed because
                                          ' the client may drop the connection while the body is
                                          ' still being sent.
                                          context.Response.OutputStream.Write(New Byte(999999) {}, 0, 1000000)
                                          context.Response.Close()
                                      Catch ex As Exception
                                      End Try
                                  End Sub)
        ' With only one connection allowed, the second download below waits for as long as the
        ' failed one holds its response.
        ServicePointManager.FindServicePoint(New Uri(url)).ConnectionLimit = 1
        Dim folder As String = Path.Combine(Path.GetTempPath, Guid.NewGuid.ToString("N"))
        Directory.CreateDirectory(folder)
        Dim http As New clsHTTP
        ' The target folder does not exist, so this download throws.
        Assert.ThrowsAny(Of Exception)(Function() http.DownloadviaHTTP(url & "datei", "datei.zip", Path.Combine(folder, "fehlt")))
        Dim download As Task(Of String) = Task.Run(Function() http.DownloadviaHTTP(url & "datei", "datei.zip", folder))
        Assert.True(download.Wait(20000), "The first response still holds the only connection.")
        ' The second download wrote the whole body to the file.
        Assert.Equal(1000000L, New FileInfo(Path.Combine(folder, "datei.zip")).Length)
    End Sub
End Class
