Imports System.Net
Imports ICSharpCode.SharpZipLib

''' <summary>
''' Serves feeds, pages and enclosures (as text) from 127.0.0.1 on a free port, off the UI thread, as a site would: each
''' answer carries an ETag and a matching If-None-Match gets 304; paths under gz/ and df/ are sent
''' gzip and deflate encoded; paths under auth/ need the basic credentials user/pw; anything not in
''' Files gets 404; a page that starts with <html is sent as text/html with its charset. Requests
''' records "path If-None-Match" of each request, then a post's body.
''' </summary>
Friend Class FeedServer
    Implements IDisposable

    Private ReadOnly listener As New HttpListener
    Friend ReadOnly Files As New Dictionary(Of String, String)
    Friend ReadOnly Requests As New List(Of String)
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

    Private Sub Answer(ByVal result As IAsyncResult)
        Dim context As HttpListenerContext
        Try
            context = listener.EndGetContext(result)
            listener.BeginGetContext(AddressOf Answer, Nothing)
        Catch
            Exit Sub
        End Try
        Dim name As String = context.Request.Url.AbsolutePath.TrimStart("/"c)
        Dim page As String = Nothing
        SyncLock Files
            Requests.Add(name & " " & context.Request.Headers("If-None-Match") & New StreamReader(context.Request.InputStream).ReadToEnd())
            Files.TryGetValue(name, page)
        End SyncLock
        With context.Response
            If page Is Nothing Then
                .StatusCode = 404
            ElseIf name.StartsWith("auth/") AndAlso context.Request.Headers("Authorization") <> "Basic " & Convert.ToBase64String(Text.Encoding.ASCII.GetBytes("user:pw")) Then
                .StatusCode = 401
                .AddHeader("WWW-Authenticate", "Basic realm=""feeds""")
            Else
                Dim tag As String = """" & page.GetHashCode().ToString("x") & """"
                .AddHeader("ETag", tag)
                If context.Request.Headers("If-None-Match") = tag Then
                    .StatusCode = 304
                Else
                    Dim body As Byte() = Text.Encoding.UTF8.GetBytes(page)
                    If name.StartsWith("gz/") OrElse name.StartsWith("df/") Then
                        Dim packed As New MemoryStream
                        Using pack As Stream = If(name.StartsWith("gz/"), CType(New GZip.GZipOutputStream(packed), Stream), New Zip.Compression.Streams.DeflaterOutputStream(packed))
                            pack.Write(body, 0, body.Length)
                        End Using
                        body = packed.ToArray()
                        .AddHeader("Content-Encoding", If(name.StartsWith("gz/"), "gzip", "deflate"))
                    End If
                    .ContentType = If(page.StartsWith("<html"), "text/html; charset=utf-8", "text/xml")
                    .ContentLength64 = body.Length
                    .OutputStream.Write(body, 0, body.Length)
                End If
            End If
            .Close()
        End With
    End Sub

    Public Sub Dispose() Implements IDisposable.Dispose
        listener.Close()
    End Sub
End Class
