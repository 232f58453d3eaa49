' Show a PDF from a stream and from a URL.
Imports System.Net

Public Class StreamTests

    <Fact>
    Public Sub ShowsAStreamAndTurnsItsPages()
        Dim data As New MemoryStream(File.ReadAllBytes(MakePdf(3)))
        ' The stream is handed over away from its start.
        data.Position = 7
        Dim view As pdfview = Host()
        Assert.True(view.OpenPDF(data))
        Assert.True(view.IsStream)
        ' ActivePDF returns the very stream object handed in, not a copy.
        Assert.Same(data, view.ActivePDF)
        Assert.Equal(3, view.Pages)
        Dim first As String = Fingerprint(Picture(view).Image)
        view.Page = 2
        Assert.Equal(2, view.Page)
        Assert.NotEqual(first, Fingerprint(Picture(view).Image))
        ' Turning pages leaves the caller's stream at the position it was given.
        Assert.Equal(7, data.Position)
        view.FirstPage()
        Assert.Equal(first, Fingerprint(Picture(view).Image))
        view.CloseStream()
        ' CloseStream closes the caller's stream, not just the view's hold on it.
        Assert.False(data.CanRead)
        ' Opening at page 2 of a one-page stream fails.
        Assert.False(view.OpenPDF(New MemoryStream(File.ReadAllBytes(MakePdf(1))), 2))
        Close(view)
    End Sub

    <Fact>
    Public Sub ShowsAPdfDownloadedFromAUrl()
        Dim locked As String = MakePdf(3, "secret")
        ' FreePort asks the system for a port by binding to port 0, then releases it so the
        ' listener can take it.
        Dim port As Integer = FreePort()
        Using server As New HttpListener
            server.Prefixes.Add("http://127.0.0.1:" & port & "/")
            server.Start()
            ' The server answers on a background task; GetContext blocks until a request comes,
            ' and once the listener stops it throws, which ends the loop in the Catch.
            Dim serving As Threading.Tasks.Task = Threading.Tasks.Task.Run(
                Sub()
                    Try
                        Do
                            Dim request As HttpListenerContext = server.GetContext()
                            ' Only /locked.pdf is served; every other path gets 404, which the
                            ' failed download below needs.
                            If request.Request.Url.AbsolutePath = "/locked.pdf" Then
                                Dim body As Byte() = File.ReadAllBytes(locked)
                                request.Response.OutputStream.Write(body, 0, body.Length)
                            Else
                                request.Response.StatusCode = 404
                            End If
                            request.Response.Close()
                        Loop
                    Catch ex As Exception
                        ' The listener was stopped.
                    End Try
                End Sub)
            Dim view As pdfview = Host()
            Dim local As String = NewPath("pdf")
            ' The download is saved to local and opened with the user password at page 1.
            Assert.True(view.OpenPDFfromURL("http://127.0.0.1:" & port & "/locked.pdf", local, 1, 0, "secret"))
            Assert.Equal(3, view.Pages)
            Assert.True(File.Exists(local))
            ' A downloaded document is shown from its local file, not as a stream.
            Assert.False(view.IsStream)
            view.NextPage()
            Assert.Equal(2, view.Page)
            ' A 404 response makes the open fail.
            Assert.False(view.OpenPDFfromURL("http://127.0.0.1:" & port & "/missing.pdf", NewPath("pdf")))
            Close(view)
            ' Stopping the listener ends the serving task's loop before the Using disposes it.
            server.Stop()
        End Using
    End Sub

    Private Shared Function FreePort() As Integer
        Dim probe As New Sockets.TcpListener(IPAddress.Loopback, 0)
        probe.Start()
        FreePort = CType(probe.LocalEndpoint, IPEndPoint).Port
        probe.Stop()
    End Function

End Class
