''' <summary>
''' The hand-off to the aggregator: Main's pipe thread serves the feed address on the named pipe,
''' one character a call, and the aggregator reads it through CallNamedPipe as frmAddChannel does.
''' The pipe lives in a temp folder of its own (WINAPI_PIPE_DIR of the stand-in in stubs/winapi), so
''' the test keeps clear of the programs that the window tests start.
''' </summary>
<Collection("RSSSubscribe windows")>
Public Class PipeTests

    Private Const pipeName As String = "\\.\pipe\CITARSSAggregator"

    ''' <summary>Reads n characters as frmAddChannel does: a 0 to start, then a 1 for each next one.</summary>
    Private Function ReadAddress(ByVal n As Integer) As String
        Dim request As Byte = 0, reply As Byte, bytesRead As Integer, address As String = ""
        Do While address.Length < n
            If RSSSubscribe.Main.CallNamedPipe(pipeName, request, 1, reply, 1, bytesRead, 1000) = 0 OrElse bytesRead = 0 Then Exit Do
            address &= Chr(reply)
            request = 1
        Loop
        Return address
    End Function

    <Fact>
    Public Sub MainServesTheFeedAddressOnThePipe()
        Dim folder As String = Path.Combine(Path.GetTempPath(), Path.GetRandomFileName())
        Directory.CreateDirectory(folder)
        Environment.SetEnvironmentVariable("WINAPI_PIPE_DIR", folder)
        Try
            Assert.Equal("", ReadAddress(1))

            RSSSubscribe.Module1.feedURL = "http://127.0.0.1:8123/feed.xml"
            ' The request after the last character ends the program, so the reads stop short of it.
            Dim server As New Threading.Thread(AddressOf New RSSSubscribe.Main().ThreadTask) With {.IsBackground = True}
            server.Start()
            For wait As Integer = 1 To 50
                If File.Exists(Path.Combine(folder, "CITARSSAggregator")) Then Exit For
                Threading.Thread.Sleep(100)
            Next

            Assert.Equal(RSSSubscribe.Module1.feedURL, ReadAddress(RSSSubscribe.Module1.feedURL.Length))
            ' A new reader's 0 starts the address again.
            Assert.Equal("http", ReadAddress(4))
        Finally
            Environment.SetEnvironmentVariable("WINAPI_PIPE_DIR", Nothing)
            Directory.Delete(folder, True)
        End Try
    End Sub

End Class
