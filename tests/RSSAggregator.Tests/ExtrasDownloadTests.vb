Imports RSSAggregator

<Collection("Aggregator")>
Public Class ExtrasDownloadTests
    Implements IDisposable

    Private ReadOnly server As New ExtrasServer
    Private folder As String

    Public Sub Dispose() Implements IDisposable.Dispose
        Aggregator.Stop()
        server.Dispose()
    End Sub

    ''' <summary>
    ''' A feed whose three enclosures are small (3000 bytes), big (50000) and missing on the server,
    ''' with DownloadControl's immediate limit at 10K; extra goes into DownloadControl.
    ''' </summary>
    Private Sub StartWithPodcast(Optional ByVal extra As String = "")
        server.Pages("small.mp3") = New Byte(2999) {}
        server.Pages("big.mp3") = New Byte(49999) {}
        Dim items As String = ""
        For Each enclosure As String In {"small.mp3|3000", "big.mp3|50000", "gone.mp3|100"}
            Dim parts As String() = enclosure.Split("|"c)
            items &= "<item><title>" & parts(0) & "</title><link>" & server.Root & parts(0) & ".html</link><description>d</description>" & _
                "<enclosure url=""" & server.Root & parts(0) & """ length=""" & parts(1) & """ type=""audio/mpeg""/></item>"
        Next
        server.Add("feed.xml", "<?xml version=""1.0""?><rss version=""2.0""><channel><title>Pod</title><link>" & server.Root & "</link><description>d</description>" & items & "</channel></rss>")
        folder = Aggregator.Start("<DisableDoubleRunningCheck /><AlreadyAskedAboutVista /><DisableAlerts />" & _
            "<DownloadControl><State>Manual</State><ImmediateLimit>10240</ImmediateLimit><Directory>" & Path.GetTempPath() & "</Directory>" & extra & "</DownloadControl>")
        Dim channel As XmlDocumentFragment = xmlSettings.CreateDocumentFragment()
        channel.InnerXml = "<Channel Title=""Pod""><xmlURL>" & server.Root & "feed.xml</xmlURL><Description>d</Description><UpdateFrequency>1</UpdateFrequency><UpdateUnit>Hours</UpdateUnit>" & _
            "<ShowBalloons>1</ShowBalloons><UseProxy>0</UseProxy><Directory>" & folder & "</Directory><Items /><FlashPhrase /></Channel>"
        xmlSettings.DocumentElement.SelectSingleNode("Channels").AppendChild(channel)
    End Sub

    Private Function Item(ByVal title As String) As XmlNode
        Return xmlSettings.DocumentElement.SelectSingleNode("Channels/Channel/Items/Item[Title='" & title & "']")
    End Function

    <Fact>
    Public Sub ThePollQueuesEnclosuresUnderTheLimitAndTheDownloaderFetchesThem()
        StartWithPodcast()

        initForm.Timer.Interval = 100
        Dim ok As Boolean = ExtrasServer.PumpUntil(Function() Item("gone.mp3") IsNot Nothing AndAlso Item("gone.mp3").SelectSingleNode("Download") IsNot Nothing)
        Assert.True(ok, xmlSettings.DocumentElement.OuterXml)

        Assert.Equal("small.mp3", Item("small.mp3").SelectSingleNode("Download/FileName").InnerText)
        Assert.Equal(3000, New FileInfo(Path.Combine(folder, "small.mp3")).Length)
        Assert.Equal(Path.Combine(folder, "small.mp3"), Item("small.mp3").SelectSingleNode("Download/FullFileName").InnerText)
        Assert.Null(Item("big.mp3").SelectSingleNode("Download"))
        Assert.StartsWith("Problem getting the file: ", Item("gone.mp3").SelectSingleNode("Download/Problem").InnerText)
    End Sub
End Class
