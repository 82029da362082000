Imports System.Net

''' <summary>
''' Serves the given pages from 127.0.0.1 on a free port, off the UI thread (the aggregator waits
''' for its answers on the UI thread). A path that is not given gets 404.
''' </summary>
Friend Class ExtrasServer
    Implements IDisposable

    Private ReadOnly listener As New HttpListener
    Friend ReadOnly Pages As New Dictionary(Of String, Byte())
    Friend ReadOnly Root As String

    Friend Sub New()
        Dim probe As New Sockets.TcpListener(IPAddress.Loopback, 0)
        probe.Start()
        Root = "http://127.0.0.1:" & CType(probe.LocalEndpoint, IPEndPoint).Port & "/"
        probe.Stop()
        listener.Prefixes.Add(Root)
        listener.Start()
        listener.BeginGetContext(AddressOf Answer, Nothing)
    End Sub

    Friend Sub Add(ByVal path As String, ByVal content As String)
        Pages(path) = System.Text.Encoding.UTF8.GetBytes(content)
    End Sub

    Private Sub Answer(ByVal result As IAsyncResult)
        Dim context As HttpListenerContext
        Try
            context = listener.EndGetContext(result)
            listener.BeginGetContext(AddressOf Answer, Nothing)
        Catch
            Exit Sub
        End Try
        Dim body As Byte() = Nothing
        With context.Response
            If Pages.TryGetValue(context.Request.Url.AbsolutePath.TrimStart("/"c), body) Then
                .ContentType = If(context.Request.Url.AbsolutePath.EndsWith(".html"), "text/html", If(context.Request.Url.AbsolutePath.EndsWith(".xml"), "text/xml", "audio/mpeg"))
                .ContentLength64 = body.Length
                .OutputStream.Write(body, 0, body.Length)
            Else
                .StatusCode = 404
            End If
            .Close()
        End With
    End Sub

    ''' <summary>Lets the program's timers and windows run until done() or the seconds pass.</summary>
    Friend Shared Function PumpUntil(ByVal done As Func(Of Boolean), Optional ByVal seconds As Integer = 20) As Boolean
        Dim limit As Date = Now.AddSeconds(seconds)
        Do Until done()
            If Now > limit Then Return False
            Application.DoEvents()
            Threading.Thread.Sleep(20)
        Loop
        Return True
    End Function

    Public Sub Dispose() Implements IDisposable.Dispose
        listener.Close()
    End Sub
End Class

Friend Module ExtrasRestart
    ''' <summary>
    ''' Ends this start as Aggregator.Stop does, but keeps its settings folder, and starts the
    ''' program again on that folder's settings while answer handles the open forms.
    ''' </summary>
    Friend Sub Restart(ByVal answer As Action(Of Form))
        If RSSAggregator.mainShowing Then RSSAggregator.mainForm.Close()
        RSSAggregator.initForm.Timer.Enabled = False
        RSSAggregator.initForm.DownloaderTimer.Enabled = False
        RSSAggregator.initForm.NotifyIcon.Visible = False
        Aggregator.WhileAnswering(answer, Sub() RSSAggregator.initForm = New RSSAggregator.frmNotify())
    End Sub
End Module
