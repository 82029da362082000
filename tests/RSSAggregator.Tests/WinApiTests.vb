''' <summary>
''' The jobs that run through the Windows DLL stand-in (stubs/winapi): the feed address that
''' RSSSubscribe hands over the named pipe, the timer's poll past its idle and desktop checks, the
''' alert window shown through ShowWindow and SetWindowPos, and the main window's mouse hook.
''' Feeds come from a server on 127.0.0.1; pipes live in a temp folder (WINAPI_PIPE_DIR).
''' </summary>
<Collection("Aggregator")>
Public Class WinApiTests
    Implements IDisposable

    ''' <summary>
    ''' feedAddress comes from this server's root, so each test gets its own feed address.
    ''' </summary>
    Private ReadOnly server As New FeedServer
    Private ReadOnly feedAddress As String = server.Root & "feed.xml"

    Public Sub Dispose() Implements IDisposable.Dispose
        Aggregator.Stop()
        server.Dispose()
        ' The pipe folder variable is cleared so that the next test does not find this one's
        ' folder.
        Environment.SetEnvironmentVariable("WINAPI_PIPE_DIR", Nothing)
    End Sub

    ''' <summary>
    ''' Builds an RSS 2.0 body whose item links are the server root plus the title without spaces:
    ''' "First item" links to the Firstitem path, the Id that AddLocalChannel stores as read.
    ''' </summary>
    Private Shared Function Rss(ByVal ParamArray titles() As String) As String
        Return "<?xml version=""1.0""?><rss version=""2.0""><channel><title>Local news</title><link>http://127.0.0.1/</link><description>Local</description>" &
            String.Concat(titles.Select(Function(t) "<item><title>" & t & "</title><link>http://127.0.0.1/" & t.Replace(" ", "") & "</link><description>" & t & "</description></item>")) &
            "</channel></rss>"
    End Function

    ''' <summary>A channel that has read "First item" and is due at once.</summary>
    Private Sub AddLocalChannel()
        ' Replaces all channels with one whose read item has the Id that the feed's "First item"
        ' yields, so other titles are what count as new.
        RSSAggregator.xmlSettings.DocumentElement.SelectSingleNode("Channels").InnerXml = "<Channel Title=""Local news""><xmlURL>" & feedAddress & "</xmlURL><Description>Local</Description><UpdateFrequency>1</UpdateFrequency><UpdateUnit>Hours</UpdateUnit><ShowBalloons>1</ShowBalloons><UseProxy>0</UseProxy>" &
            "<Items><Item Id=""http://127.0.0.1/Firstitem"" IdType=""URL""><Link>http://127.0.0.1/Firstitem</Link><Title>First item</Title><Description>First item</Description><Status>Read</Status></Item></Items><FlashPhrase /></Channel>"
    End Sub

    <Fact>
    Public Sub AddChannelTakesTheAddressRSSSubscribeHandsOverThePipe()
        server.Files("feed.xml") = Rss("First item")
        Dim folder As String = Aggregator.Start()
        ' The pipe folder is the aggregator's own folder, so the subscriber process and the
        ' aggregator meet there.
        Environment.SetEnvironmentVariable("WINAPI_PIPE_DIR", folder)
        ' RSSSubscribe runs under mono with FEED and the address in the feed: scheme; the
        ' aggregator is expected to offer it back with http:.
        Dim subscribe As Process = Process.Start(New ProcessStartInfo("mono", """" & Path.Combine(AppDomain.CurrentDomain.BaseDirectory, "RSSSubscribe.exe") & """ FEED " & feedAddress.Replace("http:", "feed:")) With {.UseShellExecute = False})
        Try
            ' Messages are pumped until the pipe's file appears in the folder, with 10 as the
            ' limit given to PumpUntil.
            Assert.True(Aggregator.PumpUntil(Function() File.Exists(Path.Combine(folder, "CITARSSAggregator")), 10))
            RSSAggregator.initForm.NotifyIcon.ContextMenu.MenuItems(0).PerformClick()
            Dim offered As String = Nothing
            Aggregator.WhileAnswering(Sub(shown)
                                          ' offered is filled once, on the first visible add
                                          ' dialog, from the address the dialog opened with.
                                          If TypeOf shown Is RSSAggregator.frmAddChannel AndAlso shown.Visible AndAlso offered Is Nothing Then
                                              offered = RSSAggregator.addChannel.comboRSSSource.Text
                                              ' Clicked from the dialog's own loop, so the ticker goes on to answer the box.
                                              shown.BeginInvoke(New Action(AddressOf RSSAggregator.addChannel.btnAdd.PerformClick))
                                          ElseIf shown.Text = "Channel added" Then
                                              shown.DialogResult = DialogResult.OK
                                          End If
                                      End Sub,
                                      Sub() RSSAggregator.mainForm.MenuTAdd.PerformClick())

            Assert.Equal(feedAddress, offered)
            Assert.Equal("Local news", RSSAggregator.mainForm.TreeView.Nodes.Cast(Of TreeNode)().Single().Text)
            ' The subscriber exits once its address has been taken; the Finally block kills it if
            ' it is still running.
            Assert.True(subscribe.WaitForExit(10000))
        Finally
            If Not subscribe.HasExited Then subscribe.Kill()
        End Try
    End Sub

    <Fact>
    Public Sub AddChannelOpensEmptyWithNoSubscriberOnThePipe()
        Environment.SetEnvironmentVariable("WINAPI_PIPE_DIR", Aggregator.Start())
        RSSAggregator.useExternalBrowser = True

        Using dialog As New RSSAggregator.frmAddChannel
            ' With nobody on the pipe, the dialog opens with no address.
            Assert.Equal("", dialog.comboRSSSource.Text)
        End Using
    End Sub

    <Fact>
    Public Sub TimerPollsTheNewItemIntoTheSettingsAndItsAlertSlidesIn()
        ' The feed lists the new "Second item" ahead of the one already read.
        server.Files("feed.xml") = Rss("Second item", "First item")
        Dim folder As String = Aggregator.Start()
        AddLocalChannel()
        Dim lefts As New List(Of Integer)

        ' The timer's interval drops to 100 ms so that the poll starts quickly.
        RSSAggregator.initForm.Timer.Interval = 100
        ' Each pump while the alert is visible records its Left, and the wait ends once dspTimer
        ' stops, when the slide has finished.
        Aggregator.PumpUntil(Function()
                                 If RSSAggregator.alertDialog Is Nothing OrElse Not RSSAggregator.alertDialog.Visible Then Return False
                                 lefts.Add(RSSAggregator.alertDialog.Left)
                                 Return Not RSSAggregator.alertDialog.dspTimer.Enabled
                             End Function, 10)

        ' The new item has been written to the settings file on disk.
        Assert.Contains("<Title>Second item</Title>", File.ReadAllText(Path.Combine(folder, RSSAggregator.settingsFileName)))
        With RSSAggregator.alertDialog
            Assert.Equal("Second item", .capItemTitle.Text)
            Assert.True(.TopMost)
            ' The alert ends with its right edge on the working area's right, and a first recorded
            ' Left larger than the last one shows it moved leftwards into place.
            Assert.Equal(Screen.GetWorkingArea(RSSAggregator.alertDialog).Right, .Right)
            Assert.True(lefts.First() > .Left)
        End With
    End Sub

    <Fact>
    Public Sub MainWindowOpensAndClosesThroughItsMouseHook()
        Aggregator.Start()

        RSSAggregator.initForm.NotifyIcon.ContextMenu.MenuItems(0).PerformClick()
        Assert.True(RSSAggregator.mainForm.Visible)
        ' Closing through the File menu clears mainShowing.
        RSSAggregator.mainForm.mnuFClose.PerformClick()

        Assert.False(RSSAggregator.mainShowing)
    End Sub
End Class
