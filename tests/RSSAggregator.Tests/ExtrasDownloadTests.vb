Imports RSSAggregator

<Collection("Aggregator")>
Public Class ExtrasDownloadTests
    Implements IDisposable

    ''' <summary>
    ''' Files assigned to the server are requested below as server.Root plus their key.
    ''' </summary>
    Private ReadOnly server As New FeedServer
    Private folder As String

    ''' <summary>
    ''' Stops the program before the server, so no poll or download is still running when the server
    ''' goes away.
    ''' </summary>
    Public Sub Dispose() Implements IDisposable.Dispose
        Aggregator.Stop()
        server.Dispose()
    End Sub

    ''' <summary>
    ''' A feed whose four enclosures are small (3000 bytes), big (50000), missing on the server and
    ''' huge (3 GB, not served), with DownloadControl's immediate limit at 10K; extra goes into
    ''' DownloadControl.
    ''' </summary>
    Private Sub StartWithPodcast(Optional ByVal extra As String = "")
        ' The immediate limit is 10240 bytes, so small (3000) and gone (100) fall under it, while
        ' big (50000) and huge (3000000000) are over it. The gone and huge files are never given
        ' to the server.
        server.Files("small.mp3") = New String("x"c, 3000)
        server.Files("big.mp3") = New String("x"c, 50000)
        Dim items As String = ""
        For Each enclosure As String In {"small.mp3|3000", "big.mp3|50000", "gone.mp3|100", "huge.mp3|3000000000"}
            Dim parts As String() = enclosure.Split("|"c)
            items &= "<item><title>" & parts(0) & "</title><link>" & server.Root & parts(0) & ".html</link><description>d</description>" & _
                "<enclosure url=""" & server.Root & parts(0) & """ length=""" & parts(1) & """ type=""audio/mpeg""/></item>"
        Next
        server.Files("feed.xml") = "<?xml version=""1.0""?><rss version=""2.0""><channel><title>Pod</title><link>" & server.Root & "</link><description>d</description>" & items & "</channel></rss>"
        ' DownloadControl names the temp root as its directory, but the asserts expect files in
        ' the channel's own Directory.
        folder = Aggregator.Start("<DisableDoubleRunningCheck /><AlreadyAskedAboutVista /><DisableAlerts />" & _
            "<DownloadControl><State>Manual</State><ImmediateLimit>10240</ImmediateLimit><Directory>" & Path.GetTempPath() & "</Directory>" & extra & "</DownloadControl>")
        Dim channel As XmlDocumentFragment = xmlSettings.CreateDocumentFragment()
        channel.InnerXml = "<Channel Title=""Pod""><xmlURL>" & server.Root & "feed.xml</xmlURL><Description>d</Description><UpdateFrequency>1</UpdateFrequency><UpdateUnit>Hours</UpdateUnit>" & _
            "<ShowBalloons>1</ShowBalloons><UseProxy>0</UseProxy><Directory>" & folder & "</Directory><Items /><FlashPhrase /></Channel>"
        ' The channel is added straight to the live settings after start, so the first poll picks
        ' it up.
        xmlSettings.DocumentElement.SelectSingleNode("Channels").AppendChild(channel)
    End Sub

    Private Function Item(ByVal title As String) As XmlNode
        ' Returns Nothing until a poll has written the item for that title. Callers check it for
        ' Nothing before reading child nodes.
        Return xmlSettings.DocumentElement.SelectSingleNode("Channels/Channel/Items/Item[Title='" & title & "']")
    End Function

    ''' <summary>The timer polls and then the downloader runs until the missing enclosure has failed.</summary>
    Private Sub PollAndDownload()
        ' A 100 ms interval makes the next poll come almost at once. The poll timer is switched
        ' off afterwards, so no later poll changes the items being asserted.
        initForm.Timer.Interval = 100
        Assert.True(Aggregator.PumpUntil(Function() Item("gone.mp3") IsNot Nothing AndAlso Item("gone.mp3").SelectSingleNode("Download") IsNot Nothing))
        initForm.Timer.Enabled = False
    End Sub

    <Fact>
    Public Sub ThePollQueuesEnclosuresUnderTheLimitAndTheDownloaderFetchesThem()
        StartWithPodcast()

        PollAndDownload()

        Assert.Equal("small.mp3", Item("small.mp3").SelectSingleNode("Download/FileName").InnerText)
        ' The file lands in the channel's folder, and its full name is recorded in the item's
        ' Download node.
        Assert.Equal(3000, New FileInfo(Path.Combine(folder, "small.mp3")).Length)
        Assert.Equal(Path.Combine(folder, "small.mp3"), Item("small.mp3").SelectSingleNode("Download/FullFileName").InnerText)
        ' Over-limit enclosures are left without a Download node in Manual state.
        Assert.Null(Item("big.mp3").SelectSingleNode("Download"))
        Assert.Null(Item("huge.mp3").SelectSingleNode("Download"))
        Assert.StartsWith("Problem getting the file: ", Item("gone.mp3").SelectSingleNode("Download/Problem").InnerText)
    End Sub

    <Fact>
    Public Sub AnEnclosureBehindALoginPageComesFromTheLoginPostAndAFailedPostIsRecorded()
        StartWithPodcast()
        Dim channel As XmlNode = xmlSettings.DocumentElement.SelectSingleNode("Channels/Channel")
        ' The channel's id, password, login page title and field names are what the downloader
        ' needs to recognise the login page and post the form.
        For Each setting As String() In {({"UserId", "me"}), ({"Password", "pw"}), ({"PasswordPageTitle", "Sign in"}), ({"UIDFieldName", "uid"}), ({"PwdFieldName", "pwd"})}
            channel.AppendChild(xmlSettings.CreateElement(setting(0))).InnerText = setting(1)
        Next
        ' Login pages sent as text/html with a charset: one posts to an address relative to the
        ' enclosure's, the other to a server that is not there.
        server.Files("small.mp3") = "<html><head><title>Sign in</title></head><body><form action=""in/check""></form></body></html>"
        server.Files("in/check") = New String("y"c, 3000)
        ' Nothing listens on port 1, so this post fails and its failure is expected in the item's
        ' Problem node.
        server.Files("gone.mp3") = "<html><head><title>Sign in</title></head><body><form action=""http://127.0.0.1:1/check""></form></body></html>"

        ' Any "Unexpected Problem" box shown during the poll or download is closed with OK so the
        ' modal loop ends.
        Aggregator.WhileAnswering(Sub(shown) If shown.Text = "Unexpected Problem" Then shown.DialogResult = DialogResult.OK, AddressOf PollAndDownload)

        ' The expected request carries the channel's UserId and Password in the form fields named
        ' uid and pwd.
        Assert.Contains("in/check uid=me&pwd=pw", server.Requests)
        Assert.Equal(New String("y"c, 3000), File.ReadAllText(Item("small.mp3").SelectSingleNode("Download/FullFileName").InnerText))
        Assert.StartsWith("Problem sending user id and password: ", Item("gone.mp3").SelectSingleNode("Download/Problem").InnerText)
    End Sub

    <Fact>
    Public Sub NothingIsFetchedOutsideTheTimeWindowAndAllowAllDownloadsTakesTheBigOneToo()
        ' The allowed window runs from two to three hours from now, so the current time lies
        ' outside it.
        StartWithPodcast("<TimeLimitFrom>" & Now.AddHours(2).ToString("HH:mm") & "</TimeLimitFrom><TimeLimitTo>" & Now.AddHours(3).ToString("HH:mm") & "</TimeLimitTo>")
        initForm.Timer.Interval = 100
        ' The downloader timer is expected to be set to 60000 ms; the test waits for that before
        ' asserting that nothing was fetched.
        Assert.True(Aggregator.PumpUntil(Function() Item("gone.mp3") IsNot Nothing AndAlso initForm.DownloaderTimer.Interval = 60000))
        initForm.Timer.Enabled = False
        Assert.Null(xmlSettings.DocumentElement.SelectSingleNode("Channels/Channel/Items/Item/Download"))

        initForm.NotifyIcon.ContextMenu.MenuItems(0).PerformClick()
        ' The menu item's new text shows that all downloads are now allowed. The inactivity
        ' question that may appear is answered No.
        Aggregator.WhileAnswering(Sub(shown) If shown.Text = "Disable inactivity monitoring?" Then shown.DialogResult = DialogResult.No,
                                  Sub() mainForm.mnuTDownloads.PerformClick())
        Assert.Equal("Allow only small &downloads", mainForm.mnuTDownloads.Text)
        ' Emptying the Size attribute makes this row expected to read "Download of unknown size",
        ' due at the window's start.
        Item("gone.mp3").SelectSingleNode("Enclosure").Attributes("Size").Value = ""
        Aggregator.WhileAnswering(Sub(shown) If shown.Text = "Unexpected Problem" Then shown.DialogResult = DialogResult.OK,
                                  Sub() initForm.NotifyIcon.ContextMenu.MenuItems(1).PerformClick())
        Assert.Equal("Pod / gone.mp3 | Download of unknown size due after " & Now.AddHours(2).ToString("HH:mm"), Rows()(2))
        ' The window now starts an hour ago and still ends three hours ahead, so the current time
        ' falls inside it and big.mp3 can be fetched.
        xmlSettings.DocumentElement.SelectSingleNode("DownloadControl/TimeLimitFrom").InnerText = Now.AddHours(-1).ToString("HH:mm")
        initForm.DownloaderTimer.Interval = 100
        Assert.True(Aggregator.PumpUntil(Function() Item("big.mp3").SelectSingleNode("Download") IsNot Nothing))
        Assert.Equal(50000, New FileInfo(Path.Combine(folder, "big.mp3")).Length)
    End Sub

    <Fact>
    Public Sub DownloadsTurnedOffAndOnAgainInTheOptionsStartAgain()
        StartWithPodcast()
        PollAndDownload()
        ' The DownloadControl node is kept so it can be put back. The downloader timer is then
        ' expected to switch itself off once it finds the node gone.
        Dim control As XmlNode = xmlSettings.DocumentElement.RemoveChild(xmlSettings.DocumentElement.SelectSingleNode("DownloadControl"))
        initForm.DownloaderTimer.Interval = 100
        Assert.True(Aggregator.PumpUntil(Function() Not initForm.DownloaderTimer.Enabled))

        xmlSettings.DocumentElement.AppendChild(control)
        ' Force on the over-limit item, together with the restarted poll timer, is expected to
        ' start the downloader again and fetch big.mp3.
        Item("big.mp3").AppendChild(xmlSettings.CreateElement("Force"))
        initForm.Timer.Interval = 100
        initForm.Timer.Enabled = True
        Assert.True(Aggregator.PumpUntil(Function() Item("big.mp3").SelectSingleNode("Download") IsNot Nothing))
    End Sub

    Private Function Rows() As String()
        ' Each row is given as its text and first sub-item joined by " | ", as the expected rows
        ' below are written.
        Return downloadsForm.listDLs.Items.Cast(Of ListViewItem)().Select(Function(row) row.Text & " | " & row.SubItems(1).Text).ToArray()
    End Function

    Private Sub Choose(ByVal title As String)
        ' First throws if no row has that title.
        downloadsForm.listDLs.Items.Cast(Of ListViewItem)().First(Function(row) row.Text = "Pod / " & title).Selected = True
    End Sub

    <Fact>
    Public Sub TheDownloadsWindowQueuesDropsReinstatesAndRequeuesAndKeepsItsHideOptions()
        StartWithPodcast()
        PollAndDownload()
        initForm.NotifyIcon.ContextMenu.MenuItems(1).PerformClick()

        ' Sizes are shown in units of 1024 bytes, rounded: 50000/1024 = 48.8 gives 49K, and
        ' 3000000000/1024 = 2929687.5 gives 2,929,688K.
        Assert.Equal({"Pod / small.mp3 | Downloaded to " & Path.Combine(folder, "small.mp3"), "Pod / big.mp3 | Manual download 49K",
                      "Pod / gone.mp3 | " & Item("gone.mp3").SelectSingleNode("Download/Problem").InnerText, "Pod / huge.mp3 | Manual download 2,929,688K"}, Rows())
        Choose("big.mp3")
        downloadsForm.btnQueue.PerformClick()
        Assert.Equal("Pod / big.mp3 | Queued for downloading", Rows()(1))
        Choose("small.mp3")
        Aggregator.WhileAnswering(Sub(shown) If shown.Text = "Delete downloaded file?" Then shown.DialogResult = DialogResult.Yes,
                                  Sub() downloadsForm.btnDrop.PerformClick())
        Assert.Equal("Pod / small.mp3 | Dropped", Rows()(0))
        Assert.False(File.Exists(Path.Combine(folder, "small.mp3")))
        ' Once the selected row is dropped, the same button reinstates it, which puts the row back
        ' in the queue.
        Assert.Equal("Reins.", downloadsForm.btnDrop.Text)
        downloadsForm.btnDrop.PerformClick()
        Assert.Equal("Pod / small.mp3 | Queued for downloading", Rows()(0))
        ' Resetting problems puts the failed gone.mp3 back in the queue.
        downloadsForm.btnResetProblems.PerformClick()
        Assert.Equal("Pod / gone.mp3 | Queued for downloading", Rows()(2))
        downloadsForm.cbHideDropped.Checked = True
        ' Hiding the window is expected to save the hide-dropped choice and a column width into
        ' the settings.
        downloadsForm.btnHide.PerformClick()
        Assert.False(downloadShowing)
        Assert.NotNull(xmlSettings.DocumentElement.SelectSingleNode("downloadsHideDropped"))
        Assert.NotEqual("", xmlSettings.DocumentElement.SelectSingleNode("DownloadsWindow/FormColumn2").InnerText)

        initForm.DownloaderTimer.Interval = 100
        ' The queued big.mp3 is fetched despite being over the limit.
        Assert.True(Aggregator.PumpUntil(Function() Item("big.mp3").SelectSingleNode("Download/FullFileName") IsNot Nothing))
        Assert.Equal(50000, New FileInfo(Path.Combine(folder, "big.mp3")).Length)
        initForm.NotifyIcon.ContextMenu.MenuItems(1).PerformClick()
        ' The hide-dropped choice is read back from the settings when the window reopens.
        Assert.True(downloadsForm.cbHideDropped.Checked)
        ' The requeued gone.mp3 must fail again before it can be dropped, and the list is
        ' refreshed to show that.
        Assert.True(Aggregator.PumpUntil(Function() Item("gone.mp3").SelectSingleNode("Download/Problem") IsNot Nothing))
        downloadsForm.btnRefresh.PerformClick()
        Choose("gone.mp3")
        downloadsForm.btnDrop.PerformClick()
        ' With hide-dropped on, the dropped row must vanish from the list.
        Assert.DoesNotContain(Rows(), Function(row) row.StartsWith("Pod / gone.mp3"))
    End Sub

    <Fact>
    Public Sub TheTreesRightClickQueuesAndDropsADownload()
        StartWithPodcast()
        PollAndDownload()
        initForm.NotifyIcon.ContextMenu.MenuItems(0).PerformClick()
        mainForm.TreeView.ExpandAll()
        Dim node As TreeNode = mainForm.TreeView.Nodes(0).Nodes.Cast(Of TreeNode)().First(Function(n) n.Text.Contains("big.mp3"))
        Dim rightClick As Func(Of String, MenuItem) = Function(text)
                                                          ' Pressing the right button two pixels inside the
                                                          ' node's bounds is expected to target that node and
                                                          ' fill the tree's context menu, which is then
                                                          ' searched by item text.
                                                          GetType(Control).GetMethod("OnMouseDown", Reflection.BindingFlags.NonPublic Or Reflection.BindingFlags.Instance).Invoke(mainForm.TreeView, {New MouseEventArgs(MouseButtons.Right, 1, node.Bounds.X + 2, node.Bounds.Y + 2, 0)})
                                                          Return mainForm.TreeView.ContextMenu.MenuItems.Cast(Of MenuItem)().First(Function(m) m.Text = text)
                                                      End Function

        rightClick("Queue this download").PerformClick()
        Assert.NotNull(Item("big.mp3").SelectSingleNode("Force"))
        ' After queueing, the item must carry Force and its tree node must show image 6.
        Assert.Equal(6, node.ImageIndex)
        rightClick("Drop this download").PerformClick()
        Assert.Null(Item("big.mp3").SelectSingleNode("Force"))
        Assert.NotNull(Item("big.mp3").SelectSingleNode("Download/Drop"))
        ' Dropping removes Force, marks the download as dropped and sets the item's Status to
        ' Ignore.
        Assert.Equal("Ignore", Item("big.mp3").SelectSingleNode("Status").InnerText)
        mainForm.TreeView.SelectedNode = mainForm.TreeView.Nodes(0).Nodes.Cast(Of TreeNode)().First(Function(n) n.Text.Contains("gone.mp3"))
        ' The Delete key on the selected failed item drops it and clears its recorded problem.
        GetType(Control).GetMethod("OnKeyDown", Reflection.BindingFlags.NonPublic Or Reflection.BindingFlags.Instance).Invoke(mainForm.TreeView, {New KeyEventArgs(Keys.Delete)})
        Assert.NotNull(Item("gone.mp3").SelectSingleNode("Download/Drop"))
        Assert.Null(Item("gone.mp3").SelectSingleNode("Download/Problem"))
    End Sub
End Class
