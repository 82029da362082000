Imports System.Reflection
Imports RSSAggregator

''' <summary>
''' The feed jobs of RSSAggregator, each from the program's start (Aggregator.Start) on feeds that
''' FeedServer serves: subscribe, poll, read, mark, categories, OPML, alerts, snooze and shutdown.
''' </summary>
<Collection("Aggregator")>
Public Class FeedTests
    Implements IDisposable

    ''' <summary>
    ''' xUnit builds a new instance of this class for each Fact, so each one gets its own FeedServer
    ''' on a fresh port with empty Files and Requests. Dispose closes it.
    ''' </summary>
    Private ReadOnly server As New FeedServer
    ''' <summary>Captions of the message boxes answered, in order.</summary>
    Private ReadOnly boxes As New List(Of String)

    ''' <summary>
    ''' The alert window is put away and alertShowing cleared before Aggregator.Stop. These are
    ''' module fields that outlive the instance, and every class in the "Aggregator" collection
    ''' shares them. The server is closed last, after the program has stopped.
    ''' </summary>
    Public Sub Dispose() Implements IDisposable.Dispose
        If alertDialog IsNot Nothing Then alertDialog.Hide()
        alertShowing = False
        Aggregator.Stop()
        server.Dispose()
    End Sub

    ''' <summary>Starts the program as a new process would find it: no alert window yet, not snoozing.</summary>
    Private Sub Start(Optional ByVal extraSettings As String = "")
        ' Module fields keep their values from the previous Fact in the same process, so they are
        ' reset before the program starts. Setting snoozeUntil to Now means any snooze is already
        ' over. AlreadyAskedAboutVista keeps away the start-up question that ExtrasVistaTests
        ' answers. extraSettings is appended as raw XML, for example
        ' "<TreeView>Category</TreeView>".
        alertDialog = Nothing
        alertShowing = False
        suppressAlerts = False
        showIgnoredItems = False
        toolBarVisible = True
        snoozeUntil = Now
        Aggregator.Start("<DisableDoubleRunningCheck /><AlreadyAskedAboutVista />" & extraSettings)
    End Sub

    ''' <summary>An RSS 2.0 feed; each item is "title|link|description", its title also its guid.</summary>
    Private Shared Function Rss(ByVal title As String, ByVal ParamArray items() As String) As String
        Dim text As String = "<rss version='2.0'><channel><title>" & title & "</title><link>http://127.0.0.1/</link><description>RSS two</description>"
        For Each item As String In items
            Dim part() As String = item.Split("|"c)
            text &= "<item><title>" & part(0) & "</title><link>" & part(1) & "</link><description>" & part(2) & "</description><guid>" & part(0) & "</guid></item>"
        Next
        Return text & "</channel></rss>"
    End Function

    ''' <summary>Adds a channel with the defaults frmAddChannel gives, plus more elements.</summary>
    Private Function Channel(ByVal feed As String, Optional ByVal more As String = "", Optional ByVal title As String = "New channel") As XmlNode
        Dim channels As XmlNode = xmlSettings.DocumentElement.SelectSingleNode("Channels")
        Dim added As XmlDocumentFragment = xmlSettings.CreateDocumentFragment()
        added.InnerXml = "<Channel Title='" & title & "'><xmlURL>" & server.Root & feed & "</xmlURL><Description>New</Description><UpdateFrequency>1</UpdateFrequency>" & _
            "<UpdateUnit>Hours</UpdateUnit><ShowBalloons>1</ShowBalloons><UseProxy>0</UseProxy><Items /><FlashPhrase />" & more & "</Channel>"
        channels.AppendChild(added)
        ' Appending a fragment moves its one Channel element into Channels, so LastChild is the
        ' element just added.
        Return channels.LastChild
    End Function

    ''' <summary>Each item of the channel as "Title=Status".</summary>
    Private Shared Function Items(ByVal channel As XmlNode) As String
        Return String.Join(",", channel.SelectNodes("Items/Item").Cast(Of XmlNode)().Select(Function(i) i.SelectSingleNode("Title").InnerText & "=" & i.SelectSingleNode("Status").InnerText))
    End Function

    Private Shared Sub OpenMain()
        ' The first entry of the tray icon's menu opens the main window. Later steps use mainForm
        ' on the assumption that this has happened.
        initForm.NotifyIcon.ContextMenu.MenuItems(0).PerformClick()
    End Sub

    ''' <summary>Calls a form's own event handler, as the event would.</summary>
    Private Shared Sub Raise(ByVal form As Object, ByVal handler As String, ByVal sender As Object, ByVal e As EventArgs)
        ' The handlers are private instance methods, so reflection is needed to call them. A wrong
        ' handler name makes GetMethod return Nothing, and Invoke then throws.
        form.GetType().GetMethod(handler, BindingFlags.NonPublic Or BindingFlags.Instance).Invoke(form, {sender, e})
    End Sub

    ''' <summary>A mouse click on the node of the main window's tree in view.</summary>
    Private Shared Sub Click(ByVal node As TreeNode, Optional ByVal button As MouseButtons = MouseButtons.Left)
        ' The point lies 2 pixels inside the node's left edge, at its vertical middle. Integer
        ' division is used, so a node with Bounds.Y 40 and Height 16 is hit at y 48. Both
        ' MouseDown and MouseUp are raised, so whichever one the form acts on sees the click.
        Dim e As New MouseEventArgs(button, 1, node.Bounds.X + 2, node.Bounds.Y + node.Bounds.Height \ 2, 0)
        Raise(mainForm, "TreeView_MouseDown", node.TreeView, e)
        Raise(mainForm, "TreeView_MouseUp", node.TreeView, e)
    End Sub

    ''' <summary>Right-clicks the node and picks the entry of its context menu.</summary>
    Private Shared Sub Pick(ByVal node As TreeNode, ByVal entry As String)
        ' The right-click goes through the form's own mouse handlers first, so the node is the one
        ' the menu acts on. Single throws if no entry, or more than one, has that text.
        Click(node, MouseButtons.Right)
        node.TreeView.ContextMenu.MenuItems.Cast(Of MenuItem)().Single(Function(m) m.Text = entry).PerformClick()
    End Sub

    ''' <summary>
    ''' Runs action, answering each message box it opens from answers by caption (OK where none is
    ''' given) and handing any other dialog to dialog once.
    ''' </summary>
    Private Sub Answering(ByVal action As Action, ByVal answers As Dictionary(Of String, DialogResult), Optional ByVal dialog As Action(Of Form) = Nothing)
        ' WhileAnswering hands every shown form to this lambda over and over. The set makes sure
        ' dialog runs only once per form. Forms that are hidden or not modal, such as the main
        ' window and the alert, are passed over.
        Dim handed As New HashSet(Of Form)
        Aggregator.WhileAnswering(Sub(shown)
                                      If Not shown.Visible OrElse Not shown.Modal Then Exit Sub
                                      If shown.GetType().Name = "MessageBoxForm" Then
                                          boxes.Add(shown.Text)
                                          ' Setting DialogResult on a modal form closes it with
                                          ' that result. The caption is recorded first, so boxes
                                          ' keeps the order in which the boxes appeared.
                                          shown.DialogResult = If(answers IsNot Nothing AndAlso answers.ContainsKey(shown.Text), answers(shown.Text), DialogResult.OK)
                                      ElseIf dialog IsNot Nothing AndAlso handed.Add(shown) Then
                                          ' Posted, so a box the dialog opens is answered by the next tick.
                                          shown.BeginInvoke(Sub() dialog(shown))
                                      End If
                                  End Sub, action)
    End Sub

    ''' <summary>
    ''' ToDictionary throws if the same caption is given twice.
    ''' </summary>
    Private Shared Function Yes(ByVal ParamArray captions() As String) As Dictionary(Of String, DialogResult)
        Return captions.ToDictionary(Function(c) c, Function(c) DialogResult.Yes)
    End Function

    ''' <summary>Types the file's name into the file dialog, opened in its folder, and presses Save or Open.</summary>
    Private Shared Sub ChooseFile(ByVal shown As Form, ByVal file As String)
        ' The lambda calls itself through its own variable, which already holds it by the time
        ' collect(shown) runs. The result is every control in the dialog, in depth-first order.
        Dim all As New List(Of Control)
        Dim collect As Action(Of Control) = Sub(c)
                                                all.Add(c)
                                                For Each child As Control In c.Controls
                                                    collect(child)
                                                Next
                                            End Sub
        collect(shown)
        all.OfType(Of ComboBox)().First(Function(c) c.DropDownStyle = ComboBoxStyle.DropDown).Text = Path.GetFileName(file)
        all.OfType(Of Button)().First(Function(b) b.Text = "Save" OrElse b.Text = "Open").PerformClick()
    End Sub

    <Fact>
    Public Sub AddChannelProbesTheAddressAndAddsAChannelWithTheDefaults()
        Start()
        server.Files("feed.xml") = Rss("Two", "Alpha|http://127.0.0.1/a|Alpha text")
        server.Files("books.xml") = "<catalog><book>x</book></catalog>"
        OpenMain()
        Dim typed As New Queue(Of String)({"", server.Root & "books.xml", server.Root.Substring(7) & "feed.xml"})

        ' The dialog is handed over only once, so all three attempts run in one loop inside it.
        ' Answering No to "Invalid RSS source" keeps the dialog open for the next address.
        Answering(Sub() mainForm.MenuTAdd.PerformClick(), New Dictionary(Of String, DialogResult) From {{"Invalid RSS source", DialogResult.No}},
                  Sub(shown)
                      With CType(shown, frmAddChannel)
                          Do While typed.Count > 0
                              .comboRSSSource.Text = typed.Dequeue()
                              .comboCategory.Text = "Local"
                              .btnAdd.PerformClick()
                          Loop
                      End With
                  End Sub)

        ' One box for each typed address, in the order they were typed. The third address is
        ' accepted even without its scheme.
        Assert.Equal({"Missing address", "Invalid RSS source", "Channel added"}, boxes)
        Dim added As XmlNode = xmlSettings.SelectSingleNode("//Channel")
        Assert.Equal("Two", added.Attributes("Title").Value)
        ' The stored xmlURL has the scheme put back. The other values are the defaults Channel
        ' also writes, and Category is what was typed into the dialog.
        Assert.Equal({server.Root & "feed.xml", "1", "Hours", "1", "0", "Local"},
                     {"xmlURL", "UpdateFrequency", "UpdateUnit", "ShowBalloons", "UseProxy", "Category"}.Select(Function(n) added.SelectSingleNode(n).InnerText))
        ' The new address is found in the settings file on disk, so adding a channel saves the
        ' settings.
        Assert.Contains(server.Root & "feed.xml", File.ReadAllText(settingsFileName))
        ' The tree shows the title the feed gives ("Two"), not a default.
        Assert.Equal("Two", mainForm.TreeView.Nodes(0).Text)
    End Sub

    <Fact>
    Public Sub UpdateReadsEachFeedFormatAndRecordsAProblemForAFeedThatFails()
        Start()
        Dim two As String = Rss("Two", "Alpha|http://127.0.0.1/a|Alpha text")
        ' One feed is served four ways: plain, gzip, deflate and behind basic auth. All four
        ' should read the same.
        For Each name As String In {"rss2.xml", "gz/rss2.xml", "df/rss2.xml", "auth/rss2.xml"}
            server.Files(name) = two
        Next
        ' RSS 1.0, asking to be read 8760 times a year: once an hour.
        server.Files("rss1.xml") = "<rdf:RDF xmlns:rdf='http://www.w3.org/1999/02/22-rdf-syntax-ns#' xmlns='http://purl.org/rss/1.0/' xmlns:sy='http://purl.org/rss/1.0/modules/syndication/'>" & _
            "<channel rdf:about='http://127.0.0.1/'><title>One</title><link>http://127.0.0.1/</link><description>RSS one</description><sy:updatePeriod>yearly</sy:updatePeriod><sy:updateFrequency>8760</sy:updateFrequency></channel>" & _
            "<item rdf:about='http://127.0.0.1/r'><title>Rdf</title><link>http://127.0.0.1/r</link></item></rdf:RDF>"
        server.Files("atom03.xml") = "<feed version='0.3' xmlns='http://purl.org/atom/ns#'><title>Atom 0.3</title><link rel='alternate' href='http://127.0.0.1/'/>" & _
            "<entry><title>Old</title><link rel='alternate' href='http://127.0.0.1/o'/><id>o</id></entry></feed>"
        server.Files("atom10.xml") = "<feed xmlns='http://www.w3.org/2005/Atom'><title>Atom 1.0</title><link rel='alternate' href='http://127.0.0.1/'/>" & _
            "<entry><title>New</title><link rel='alternate' href='http://127.0.0.1/n'/><id>n</id><summary>Atom text</summary></entry></feed>"
        For Each name As String In {"rss2.xml", "rss1.xml", "atom03.xml", "atom10.xml", "gz/rss2.xml", "df/rss2.xml", "auth/rss2.xml", "missing.xml"}
            ' Only the channel on auth/ gets the user/pw credentials that FeedServer checks.
            Channel(name, If(name.StartsWith("auth/"), "<UserId>user</UserId><Password>pw</Password>", ""))
        Next
        ' The same auth/ feed again, this time with no credentials, so it should get a 401.
        Channel("auth/rss2.xml")
        ' Two login pages: one posts back to an address relative to the feed's, the other to a
        ' server that is not there.
        Dim login As String = "<UserId>me&amp;you</UserId><Password>p+w=1</Password><PasswordPageTitle>Sign in</PasswordPageTitle><UIDFieldName>uid</UIDFieldName><PwdFieldName>pwd</PwdFieldName>"
        ' The page's title matches PasswordPageTitle, and its form posts to the relative "check",
        ' which resolves to login/check. The hidden field t must be posted along with the user id
        ' and password.
        server.Files("login/rss2.xml") = "<html><head><title>Sign in</title></head><body><form method=""post"" action=""check""><input name=""uid"" value="""">" & _
            "<input type=""hidden"" name=""t"" value=""a b""></form></body></html>"
        server.Files("login/check") = two
        ' Port 1 on the loopback address refuses the connection, so the post of the credentials
        ' fails.
        server.Files("login/dead.xml") = "<html><head><title>Sign in</title></head><body><form action=""http://127.0.0.1:1/check""></form></body></html>"
        Channel("login/rss2.xml", login)
        Channel("login/dead.xml", login)

        ' The assertions that follow read results straight away, which shows the call returns only
        ' after every channel has been polled.
        UpdateAllChannelsNow("", False)

        ' Each channel becomes "Title:items" plus " problem" when it has a Problem node, in
        ' document order.
        Dim read As IEnumerable(Of String) = xmlSettings.SelectNodes("//Channel").Cast(Of XmlNode)().Select(Function(c) c.Attributes("Title").Value & ":" & Items(c) & _
            If(c.SelectSingleNode("Problem") Is Nothing, "", " " & c.SelectSingleNode("Problem").InnerText))
        ' The channels that failed keep the default title "New channel" and have no items. The 404
        ' is missing.xml, the 401 is the auth/ copy with no credentials, and the refused
        ' connection is login/dead.xml.
        Assert.Equal({"Two:Alpha=New", "One:Rdf=New", "Atom 0.3:Old=New", "Atom 1.0:New=New", "Two:Alpha=New", "Two:Alpha=New", "Two:Alpha=New",
                      "New channel: Problem getting XML document: The remote server returned an error: (404) Not Found.",
                      "New channel: Problem getting XML document: The remote server returned an error: (401) Unauthorized.", "Two:Alpha=New",
                      "New channel: Problem sending user id and password: Error: ConnectFailure (Connection refused)"}, read)
        ' Requests holds "path If-None-Match body". The values are form-encoded: & becomes %26, +
        ' becomes %2b, = becomes %3d and the hidden "a b" becomes a+b. The fields go in the order
        ' uid, pwd, t.
        Assert.Contains("login/check uid=me%26you&pwd=p%2bw%3d1&t=a+b", server.Requests)
        ' Channel[2] is the RSS 1.0 feed. 8760 reads a year is 8760 / (365 × 24) = 1 an hour,
        ' which is stored as 60 minutes.
        Assert.Equal("60", xmlSettings.SelectSingleNode("//Channel[2]/RequestedPollingInterval").InnerText)
        Dim saved As New XmlDocument
        saved.Load(settingsFileName)
        ' Eight channels succeed: rss2, rss1, atom03, atom10, gz, df, auth with credentials and
        ' login/rss2, one item each. The saved file holds all of them, and a .bak copy sits beside
        ' it.
        Assert.Equal(8, saved.SelectNodes("//Item").Count)
        Assert.True(File.Exists(settingsFileName & ".bak"))
    End Sub

    <Fact>
    Public Sub AnotherUpdateAsksOnlyForChangesAndMarksNewAndChangedItems()
        Start()
        server.Files("feed.xml") = Rss("Two", "Alpha|http://127.0.0.1/a|Alpha text", "Beta|http://127.0.0.1/b|Beta text")
        Dim watched As XmlNode = Channel("feed.xml", "<FlashPhrase>urgent</FlashPhrase>")
        UpdateAllChannelsNow("", False)
        ' The ETag that FeedServer sent is kept on the channel.
        Dim tag As String = watched.SelectSingleNode("ETag").InnerText
        ' A poll in the background stops at a reply while an alert shows, so the alert is put away.
        alertDialog.btnNotNow.PerformClick()

        UpdateAllChannelsNow("", False)
        ' The first poll sent no If-None-Match. The second sent the stored tag, got 304, and so
        ' left the items untouched.
        Assert.Equal({"feed.xml ", "feed.xml " & tag}, server.Requests)
        Assert.Equal("Alpha=New,Beta=New", Items(watched))

        For Each item As XmlNode In watched.SelectNodes("Items/Item")
            ' Marking every item Track lets the next poll show which items it changes.
            item.SelectSingleNode("Status").InnerText = "Track"
        Next
        ' Gamma is new, Alpha's description is revised and Beta is unchanged.
        server.Files("feed.xml") = Rss("Two", "Gamma|http://127.0.0.1/g|Urgent text", "Alpha|http://127.0.0.1/a|Alpha text, revised", "Beta|http://127.0.0.1/b|Beta text")
        UpdateAllChannelsNow("", False)

        ' New, Change and unchanged Track items can all be told apart here, and the new item stays
        ' at the front.
        Assert.Equal("Gamma=New,Alpha=Change,Beta=Track", Items(watched))
        ' The flash phrase puts the new item up on its own.
        Assert.Equal("Gamma", alertDialog.capItemTitle.Text)
        Assert.NotNull(watched.SelectSingleNode("New"))
    End Sub

    <Fact>
    Public Sub ClickingAChannelWritesChannelDetailInTheUserFolderAndTheViewMenuChangesTheTree()
        Start()
        ' In the feed's XML the &amp;, &lt; and &gt; are escapes, while the double quotes stand
        ' literally in the link text.
        server.Files("feed.xml") = Rss("Two", "Alpha|http://127.0.0.1/a?q=""x""&amp;r=&lt;1&gt;|Alpha text", "Beta|http://127.0.0.1/b|Beta text")
        Channel("feed.xml")
        UpdateAllChannelsNow("", False)
        ' Beta is ignored, so it is hidden from the tree until ignored items are shown.
        xmlSettings.SelectSingleNode("//Item[Title='Beta']/Status").InnerText = "Ignore"
        OpenMain()
        Dim node As TreeNode = mainForm.TreeView.Nodes(0)

        Click(node)
        Dim detail As String = Path.Combine(userDirectory, "ChannelDetail.html")
        Assert.Contains("Alpha text", File.ReadAllText(detail))
        ' The link's quotes and brackets are written as text of the attribute, not as markup.
        Assert.Contains("<a href=""http://127.0.0.1/a?q=&quot;x&quot;&amp;r=&lt;1&gt;"">Alpha</a>", File.ReadAllText(detail))
        Assert.Equal(New Uri(detail).AbsoluteUri, mainForm.Browser.LocationURL)

        mainForm.mnuVExpand.PerformClick()
        Assert.True(node.IsExpanded)
        Raise(mainForm, "TreeView_MouseMove", mainForm.TreeView, New MouseEventArgs(MouseButtons.None, 0, node.Nodes(0).Bounds.X + 2, node.Nodes(0).Bounds.Y + 2, 0))
        ' The tooltip shows the item's title and its description on two lines.
        Assert.Equal("Alpha" & vbCrLf & "Alpha text", mainForm.ToolTip.GetToolTip(mainForm.TreeView))
        mainForm.mnuVCollapse.PerformClick()
        Assert.False(node.IsExpanded)
        ' Only Alpha shows; the ignored Beta is hidden. Once mnuVHideI is clicked, both show.
        Assert.Equal(1, mainForm.TreeView.Nodes(0).Nodes.Count)
        mainForm.mnuVHideI.PerformClick()
        Assert.Equal(2, mainForm.TreeView.Nodes(0).Nodes.Count)
        mainForm.mnuVHideT.PerformClick()
        Assert.False(mainForm.ToolBar.Visible)

        mainForm.Close()
        ' Closing the main window deletes the detail file.
        Assert.False(File.Exists(detail))
    End Sub

    <Fact>
    Public Sub TrackIgnoreResetAndDeleteChangeTheChannelAndItsItems()
        Start()
        server.Files("feed.xml") = Rss("Two", "Alpha|http://127.0.0.1/a|A", "Beta|http://127.0.0.1/b|B", "Gamma|http://127.0.0.1/g|G")
        Dim watched As XmlNode = Channel("feed.xml")
        UpdateAllChannelsNow("", False)
        OpenMain()
        Dim node As TreeNode = mainForm.TreeView.Nodes(0)
        node.Expand()

        ' Track comes from the item's context menu. The Delete key on the selected Beta marks Beta
        ' Ignore.
        Pick(node.Nodes(0), "Track this item")
        mainForm.TreeView.SelectedNode = node.Nodes(1)
        Raise(mainForm, "TreeView_KeyDown", mainForm.TreeView, New KeyEventArgs(Keys.Delete))
        Assert.Equal("Alpha=Track,Beta=Ignore,Gamma=New", Items(watched))
        ' At channel level, New and Change items become Ignore, Alpha keeps Track, and the
        ' channel's New marker is removed.
        Pick(node, "Ignore all new and changed items")
        Assert.Equal("Alpha=Track,Beta=Ignore,Gamma=Ignore", Items(watched))
        Assert.Null(watched.SelectSingleNode("New"))

        ' The channel node is fetched again from the tree, not taken from node. Reset and Delete
        ' both act only after "Are you sure?" is answered Yes.
        Answering(Sub() Pick(mainForm.TreeView.Nodes(0), "Reset this channel"), Yes("Are you sure?"))
        Assert.Equal("", Items(watched))
        Answering(Sub() Pick(mainForm.TreeView.Nodes(0), "Delete this channel"), Yes("Are you sure?"))
        Assert.Equal(0, xmlSettings.SelectNodes("//Channel").Count)
        Assert.Equal(0, mainForm.TreeView.Nodes.Count)
    End Sub

    <Fact>
    Public Sub ClosingTheMainWindowWithAutoIgnoreIgnoresNewItemsAndTracksChangedOnes()
        Start()
        server.Files("feed.xml") = Rss("Two", "Alpha|http://127.0.0.1/a|A", "Beta|http://127.0.0.1/b|B")
        Dim watched As XmlNode = Channel("feed.xml")
        UpdateAllChannelsNow("", False)
        ' Item[2] is Beta, marked as changed so the close can be seen treating it differently from
        ' a new item.
        watched.SelectSingleNode("Items/Item[2]/Status").InnerText = "Change"
        xmlSettings.DocumentElement.SelectSingleNode("AutoIgnore").InnerText = "1"
        OpenMain()

        ' With AutoIgnore set, closing the main window asks "Auto ignore?". Yes turns New items
        ' into Ignore and Change items into Track.
        Answering(Sub() mainForm.Close(), Yes("Auto ignore?"))

        Assert.Equal({"Auto ignore?"}, boxes)
        Assert.Equal("Alpha=Ignore,Beta=Track", Items(watched))
        Assert.Null(watched.SelectSingleNode("New"))
    End Sub

    <Fact>
    Public Sub WithAutoTrackAPageOpenedFromTheTreeTracksItsItemAndAChangedItemKeepsTheChannelNew()
        Start()
        server.Files("a.html") = "<html><head><title>A</title></head><body>Page A</body></html>"
        server.Files("feed.xml") = Rss("Two", "Alpha|" & server.Root & "a.html|A", "Beta|http://127.0.0.1/b|B")
        Dim watched As XmlNode = Channel("feed.xml")
        UpdateAllChannelsNow("", False)
        watched.SelectSingleNode("Items/Item[2]/Status").InnerText = "Change"
        xmlSettings.DocumentElement.SelectSingleNode("AutoTrack").InnerText = "1"
        OpenMain()
        mainForm.TreeView.Nodes(0).Expand()

        ' Clicking Alpha opens its link, a page on the FeedServer. The page loads without
        ' blocking, so PumpUntil keeps the program running until the item status changes.
        Click(mainForm.TreeView.Nodes(0).Nodes(0))

        Assert.True(Aggregator.PumpUntil(Function() Items(watched) <> "Alpha=New,Beta=Change"))
        Assert.Equal(server.Root & "a.html", mainForm.Browser.LocationURL)
        ' Only the clicked item is tracked. Beta stays Change, so the channel keeps its New
        ' marker.
        Assert.Equal("Alpha=Track,Beta=Change", Items(watched))
        Assert.NotNull(watched.SelectSingleNode("New"))
    End Sub

    <Fact>
    Public Sub CategoriesGroupNamesOfAnyCaseAndRecategoriseRenamesAndMoves()
        Start("<TreeView>Category</TreeView>")
        ' "News" and "news" fall into one category shown as "News". A channel with no Category is
        ' listed under "Uncategorised".
        Channel("a.xml", "<Category>News</Category>", "A")
        Channel("b.xml", "<Category>news</Category>", "B")
        Channel("c.xml", "", "C")
        OpenMain()
        Dim tree As TreeView = mainForm.CatTreeView
        Dim shown As Func(Of String) = Function() String.Join(" ", tree.Nodes.Cast(Of TreeNode)().Select(Function(c) c.Text & ":" & String.Join(",", c.Nodes.Cast(Of TreeNode)().Select(Function(n) n.Text))))
        Assert.Equal("News:A,B Uncategorised:C", shown())

        ' The same answer is used twice: once for renaming the category and once for moving a
        ' channel, both through frmRecategorise.
        Dim answer As Action(Of Form) = Sub(f)
                                            CType(f, frmRecategorise).comboCategory.Text = "World"
                                            CType(f, frmRecategorise).btnUse.PerformClick()
                                        End Sub
        Answering(Sub() Pick(tree.Nodes(0), "Rename"), Nothing, answer)
        Assert.Equal("World:A,B Uncategorised:C", shown())
        tree.Nodes(1).Expand()
        ' tree.Nodes(1) is Uncategorised. Moving its only channel C to World leaves it empty, so
        ' it is no longer shown.
        Answering(Sub() Pick(tree.Nodes(1).Nodes(0), "Change category"), Nothing, answer)
        Assert.Equal("World:A,B,C", shown())
        ' The rename wrote World into the Category of A and B, and the move wrote it into C, which
        ' had no Category before.
        Assert.Equal({"World", "World", "World"}, xmlSettings.SelectNodes("//Channel/Category").Cast(Of XmlNode)().Select(Function(c) c.InnerText))
    End Sub

    <Fact>
    Public Sub ExportWritesEveryChannelUnderItsCategoryAndImportIntoAnEmptySetupGivesThemBack()
        Start()
        ' The category is written with spaces around it, and the exported OPML shows it as "Tech".
        Channel("a.xml", "<Category> Tech </Category><htmlURL>http://127.0.0.1/a</htmlURL>", "A")
        Channel("b.xml", "", "B")
        OpenMain()
        ' ChooseFile types only a file name, so the dialog must open in userDirectory.
        mainForm.SaveFileDialog.InitialDirectory = userDirectory
        Dim opml As String = Path.Combine(userDirectory, "channels.opml")
        ' The dialog titled "Save channels in OPML format" gets the file. Any other dialog is
        ' closed with its OK button.
        Answering(Sub() mainForm.mnuFExport.PerformClick(), Yes("Include categories?", "Export all?"),
                  Sub(f) If f.Text = "Save channels in OPML format" Then ChooseFile(f, opml) Else f.Controls.OfType(Of Button)().First(Function(b) b.Text = "OK").PerformClick())
        Dim written As New XmlDocument
        written.Load(opml)
        Assert.Equal({"Tech:A", "Uncategorised:B"}, written.SelectNodes("/opml/body/outline").Cast(Of XmlNode)().Select(Function(c) c.Attributes("text").Value & ":" & _
            String.Join(",", c.SelectNodes("outline").Cast(Of XmlNode)().Select(Function(o) o.Attributes("text").Value))))
        Dim exported As String = File.ReadAllText(opml)
        ' The program is stopped and started again, so the import runs on a setup with no
        ' channels. The path is then built again from userDirectory.
        Aggregator.Stop()

        Start()
        OpenMain()
        mainForm.OpenFileDialog.InitialDirectory = userDirectory
        opml = Path.Combine(userDirectory, "channels.opml")
        File.WriteAllText(opml, exported)
        Dim books As String = Path.Combine(userDirectory, "books.xml")
        File.WriteAllText(books, "<catalog />")
        Dim bare As String = Path.Combine(userDirectory, "bare.opml")
        ' This outline has only an xmlurl attribute, in lower case. The test expects it to be
        ' added as "New channel", with no category and no htmlURL.
        File.WriteAllText(bare, "<opml><body><outline xmlurl='http://127.0.0.1/bare.xml' /></body></opml>")
        For Each chosen As String In {opml, books, bare}
            ' The three files are imported in turn: the exported OPML, a non-OPML XML file and the
            ' bare OPML.
            Answering(Sub() mainForm.mnuFImport.PerformClick(), Yes("OK to proceed?", "Confirm channel"), Sub(f) ChooseFile(f, chosen))
        Next

        ' The first three boxes come from the export. The next five come from importing the
        ' exported file, "Invalid file" comes from books.xml, and the last three come from
        ' bare.opml.
        Assert.Equal({"Include categories?", "Export all?", "OPML file created", "OK to proceed?", "Confirm channel", "Confirm channel", "Channel added", "OPML file processed", "Invalid file",
                      "Confirm channel", "Channel added", "OPML file processed"}, boxes)
        ' B comes back with an explicit Uncategorised category.
        Assert.Equal({"A " & server.Root & "a.xml Tech http://127.0.0.1/a", "B " & server.Root & "b.xml Uncategorised ", "New channel http://127.0.0.1/bare.xml  "},
                     xmlSettings.SelectNodes("//Channel").Cast(Of XmlNode)().Select(Function(c) c.Attributes("Title").Value & " " & c.SelectSingleNode("xmlURL").InnerText & " " & _
                        If(c.SelectSingleNode("Category") Is Nothing, "", c.SelectSingleNode("Category").InnerText) & " " & If(c.SelectSingleNode("htmlURL") Is Nothing, "", c.SelectSingleNode("htmlURL").InnerText)))
    End Sub
    <Fact>
    Public Sub TheAlertWindowShowsFlashesBeforeSummariesAndItsButtonsActOnTheItems()
        Start()
        server.Files("page.html") = "<html><body>Gamma page</body></html>"
        server.Files("flash.xml") = Rss("Flash", "Storm|http://127.0.0.1/s|Urgent storm warning")
        server.Files("news.xml") = Rss("News", "Alpha|http://127.0.0.1/a|A", "Beta|http://127.0.0.1/b|B")
        server.Files("other.xml") = Rss("Other", "Gamma|" & server.Root & "page.html|G")
        ' The flash phrase "urgent" matches "Urgent storm warning", so the match ignores case.
        Dim flash As XmlNode = Channel("flash.xml", "<FlashPhrase>urgent</FlashPhrase>")
        Dim news As XmlNode = Channel("news.xml")
        Dim other As XmlNode = Channel("other.xml")
        Dim seen As New List(Of String)
        Dim press As Action(Of Button) = Sub(b)
                                             ' A title shown over several lines, with CRLF between
                                             ' item titles, is recorded with "+" between them.
                                             seen.Add(alertDialog.capItemTitle.Text.Replace(vbCrLf, "+") & ">" & b.Text)
                                             b.PerformClick()
                                         End Sub

        UpdateAllChannelsNow("", False)
        Assert.True(alertDialog.Visible)
        ' The alert for a flash item is pure red; only the low 24 bits are compared, so alpha
        ' plays no part.
        Assert.Equal(&HFF0000, alertDialog.BackColor.ToArgb() And &HFFFFFF)
        press(alertDialog.btnTrack)
        press(alertDialog.btnIgnore)
        press(alertDialog.btnNotNow)

        ' The flash item comes first, alone. News's two items follow together, then Other.
        Assert.Equal({"Storm>Track", "Alpha+Beta>Ignore", "Gamma>Not now"}, seen)
        Assert.False(alertShowing)
        ' Track and Ignore act on every item the alert showed. Not now leaves Gamma New.
        Assert.Equal("Storm=Track|Alpha=Ignore,Beta=Ignore|Gamma=New", Items(flash) & "|" & Items(news) & "|" & Items(other))

        ' An Alert element on the channel is enough for ShowAlert to put that channel's item up
        ' again.
        other.AppendChild(xmlSettings.CreateElement("Alert"))
        alertDialog.ShowAlert()
        press(alertDialog.btnShow)
        Assert.True(mainShowing)
        ' Show opens the main window and loads the item's page; PumpUntil waits for the page to
        ' load.
        Assert.True(Aggregator.PumpUntil(Function() mainForm.Browser.LocationURL = server.Root & "page.html"))
        Assert.False(alertDialog.Visible)
    End Sub

    <Fact>
    Public Sub StopAlertsKeepsTheAlertWindowAwayUntilResumed()
        Start()
        server.Files("feed.xml") = Rss("Two", "Alpha|http://127.0.0.1/a|A")
        Channel("feed.xml")
        OpenMain()

        ' mnuVStop switches alerts off and on, recording the off state as a DisableAlerts element
        ' in the settings.
        mainForm.mnuVStop.PerformClick()
        UpdateAllChannelsNow("", False)
        Assert.False(alertDialog.Visible)
        Assert.NotNull(xmlSettings.DocumentElement.SelectSingleNode("DisableAlerts"))
        mainForm.mnuVStop.PerformClick()
        UpdateAllChannelsNow("", False)
        Assert.True(alertDialog.Visible)
        Assert.Null(xmlSettings.DocumentElement.SelectSingleNode("DisableAlerts"))
    End Sub

    <Fact>
    Public Sub SnoozeHoldsPollingAndAlertsUntilTheChosenTime()
        Start()
        server.Files("feed.xml") = Rss("Two", "Alpha|http://127.0.0.1/a|A")
        Dim watched As XmlNode = Channel("feed.xml")
        Dim snooze As Action(Of Form) = Sub(f)
                                            CType(f, frmSnoozeUntil).rb30Minutes.Checked = True
                                            CType(f, frmSnoozeUntil).btnSnooze.PerformClick()
                                        End Sub

        ' MenuItems(4) of the tray menu is the snooze entry.
        Answering(Sub() initForm.NotifyIcon.ContextMenu.MenuItems(4).PerformClick(), Nothing, snooze)
        Assert.InRange(snoozeUntil, Now.AddMinutes(29), Now.AddMinutes(30))
        Assert.Equal("RSS Aggregator is snoozing", initForm.NotifyIcon.Text)
        ' The timer's handler is called directly, so no real wait is needed. While snoozing it
        ' makes no request.
        Raise(initForm, "Timer_Tick", initForm.Timer, EventArgs.Empty)
        Assert.Empty(server.Requests)

        OpenMain()
        ' After Cancel in the main window's snooze dialog, the next tick polls the feed and puts
        ' up the alert.
        Answering(Sub() mainForm.mnuVSnooze.PerformClick(), Nothing, Sub(f) CType(f, frmSnoozeUntil).btnCancel.PerformClick())
        mainForm.Close()
        Raise(initForm, "Timer_Tick", initForm.Timer, EventArgs.Empty)
        Assert.Equal({"feed.xml "}, server.Requests)
        Assert.True(alertDialog.Visible)

        ' Snooze on the alert puts the alert back for when the snooze ends.
        Answering(Sub() alertDialog.btnSnooze.PerformClick(), Nothing, snooze)
        Assert.False(alertShowing)
        ' Snoozing from the alert hides it and leaves an Alert element on the channel, so it can
        ' be shown again later.
        Assert.NotNull(watched.SelectSingleNode("Alert"))
        Assert.True(snoozeUntil > Now.AddMinutes(29))
    End Sub

    <Fact>
    Public Sub ShutdownFromTheMainWindowAsksAndAnsweringNoKeepsPolling()
        Start()
        OpenMain()
        Dim no As New Dictionary(Of String, DialogResult) From {{"Download in progress", DialogResult.No}, {"Are you sure?", DialogResult.No}}

        ' While a download is in progress, Exit first asks "Download in progress". Answering No
        ' stops the shutdown before "Are you sure?" is asked.
        downloadInProgress = True
        Answering(Sub() mainForm.mnuFExit.PerformClick(), no)
        downloadInProgress = False
        Assert.True(initForm.Timer.Enabled)
        Answering(Sub() mainForm.mnuFExit.PerformClick(), no)
        Assert.True(initForm.Timer.Enabled)
        Assert.True(initForm.NotifyIcon.Visible)
        ' Only Yes to "Are you sure?" shuts down: the tray icon goes away and the settings are
        ' saved, with a .bak copy beside them.
        Answering(Sub() mainForm.mnuFExit.PerformClick(), Yes("Are you sure?"))

        Assert.Equal({"Download in progress", "Are you sure?", "Are you sure?"}, boxes)
        Assert.False(initForm.NotifyIcon.Visible)
        Assert.True(File.Exists(settingsFileName & ".bak"))
    End Sub
End Class
