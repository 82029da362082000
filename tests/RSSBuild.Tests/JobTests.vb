''' <summary>One test per job of the RSS Channel Builder window, run through Main's own handlers.</summary>
Public Class JobTests

    Private Const Channel As String = "<title>T</title><link>http://127.0.0.1/</link><description>D</description>"

    <Fact>
    Public Sub NewEmptiesTheScreenAndStartsAChannel()
        Dim f As Main = NewMain()
        ' A file with a language and an item is opened first, so New has a tree node, a title and
        ' a language selection to clear.
        OpenFile(f, RssFile("new.rss", "0.92", Channel & "<language>fr-ca</language><item><title>I</title></item>"))
        f.MnuNew.PerformClick()
        Assert.Equal("RSS Channel Builder - New", f.Text)
        Assert.Equal(0, f.treeView.Nodes.Count)
        Assert.Equal("", f.txtChTitle.Text)
        ' -1 means no entry of the combo box is selected.
        Assert.Equal(-1, f.cbChLanguage.SelectedIndex)
        ' New is expected to leave the channel boxes enabled, ready for a channel to be typed in.
        Assert.True(f.txtChTitle.Enabled)
        Done(f)
    End Sub

    <Fact>
    Public Sub OpenShowsEachVersion()
        Dim f As Main = NewMain()
        ' A 0.91 file with a known language code, an image with a width, and two items, the second
        ' of which has only a description.
        OpenFile(f, RssFile("a.rss", "0.91", Channel & "<language>en-us</language><image><url>http://127.0.0.1/i.gif</url><title>I</title><link>http://127.0.0.1/</link><width>88</width></image><item><title>One</title><link>http://127.0.0.1/1</link></item><item><description>Two</description></item>"))
        Assert.True(f.rb91.Checked)
        ' The combo box is expected to show a known code as name plus code, "No language selected"
        ' when the element is absent, and an unknown code as it stands.
        Assert.Equal("English (United States): en-us", f.cbChLanguage.Text)
        Assert.Equal("88", f.txtImgWidth.Text)
        ' The second item has no title, so the tree is expected to show its description as the
        ' node text.
        Assert.Equal(New String() {"One", "Two"}, f.treeView.Nodes.Cast(Of TreeNode).Select(Function(n) n.Text).ToArray())
        ' The first item's link is on screen, so opening a file is expected to select and show the
        ' first node.
        Assert.Equal("http://127.0.0.1/1", f.txtItemLink.Text)
        ' The same window opens each next file, so every assertion also checks that nothing from
        ' the earlier file is left behind.
        OpenFile(f, RssFile("b.rss", "0.92", Channel & "<copyright>C</copyright>"))
        Assert.True(f.rb92.Checked)
        Assert.Equal("C", f.txtChCopyright.Text)
        Assert.Equal("No language selected", f.cbChLanguage.Text)
        OpenFile(f, RssFile("c.rss", "2.0", Channel & "<language>xx-yy</language><item><title>G</title><guid>g1</guid></item>"))
        Assert.True(f.rb20.Checked)
        Assert.Equal("xx-yy", f.cbChLanguage.Text)
        Assert.Equal("g1", f.txtItemGUID.Text)
        ' The title bar carries the full path of the file opened last.
        Assert.Equal("RSS Channel Builder - " & Path.Combine(Dir, "c.rss"), f.Text)
        Done(f)
    End Sub

    <Fact>
    Public Sub SaveWritesTheScreenInTheChosenVersion()
        Dim f As Main = NewMain()
        ' The first item carries a guid and a pubDate, so saving it as 0.92 shows whether both are
        ' dropped.
        Dim p As String = RssFile("save.rss", "2.0", Channel & "<item><title>A</title><guid>g1</guid><pubDate>Mon, 14 Dec 2026 09:00:00 GMT</pubDate></item><item><title>B</title><guid>g2</guid></item>")
        OpenFile(f, p)
        ' The guid is changed on screen but not stored with Update, so the saved g9 shows that
        ' Save takes in the item screen. SelectSingleNode returns the first item's guid.
        f.txtItemGUID.Text = "g9"
        f.MnuSave.PerformClick()
        Dim x As New XmlDocument()
        x.Load(p)
        Assert.Equal("g9", x.SelectSingleNode("rss/channel/item/guid").InnerText)
        ' Both saves go to the same path, so the second save overwrites the first.
        f.rb92.Checked = True
        f.txtItemTitle.Text = "A2"
        f.MnuSave.PerformClick()
        x.Load(p)
        Assert.Equal("0.92", x.SelectSingleNode("rss/@version").Value)
        Assert.Equal("A2", x.SelectSingleNode("rss/channel/item/title").InnerText)
        ' item[1] is the first item, the one that had a guid and a pubDate in the 2.0 file.
        Assert.Null(x.SelectSingleNode("rss/channel/item[1]/guid"))
        Assert.Null(x.SelectSingleNode("rss/channel/item[1]/pubDate"))
        Done(f)
    End Sub

    <Fact>
    Public Sub ValidateChannelWritesTheChannel()
        Dim f As Main = NewMain()
        ' New clears the window first, so the channel is built only from the boxes filled below.
        f.MnuNew.PerformClick()
        f.rb91.Checked = True
        f.txtChTitle.Text = "T"
        f.txtChLink.Text = "http://127.0.0.1/"
        f.txtChDescription.Text = "D"
        ' Index 1 is expected to be written as "af" (checked below).
        f.cbChLanguage.SelectedIndex = 1
        f.txtImgURL.Text = "http://127.0.0.1/i.gif"
        f.txtImgTitle.Text = "I"
        f.txtImgLink.Text = "http://127.0.0.1/"
        ' "100.0" is expected to be stored as the whole number "100".
        f.txtImgWidth.Text = "100.0"
        ' A height past Integer's range is only too large: the size question is answered No.
        f.txtImgHeight.Text = "3000000000"
        ' ValidateChannel blocks inside a modal box. That box runs its own message loop, so this
        ' timer still ticks every 100 ms, finds the box by its caption and answers No. Without it,
        ' the test would hang.
        Using answer As New System.Windows.Forms.Timer With {.Interval = 100}
            AddHandler answer.Tick, Sub() Application.OpenForms.Cast(Of Form)().Where(Function(box) box.Text = "Channel error").ToList().ForEach(Sub(box) box.DialogResult = DialogResult.No)
            answer.Start()
            Assert.False(CBool(Run(f, "ValidateChannel")))
        End Using
        ' With the height blank, validation is expected to pass and the document is expected to
        ' get a height of 31.
        f.txtImgHeight.Text = ""
        Assert.True(CBool(Run(f, "ValidateChannel")))
        ' Doc reads Main's private xmlDocument, so this checks what ValidateChannel wrote there
        ' without a save to disk.
        Dim x As XmlDocument = Doc(f)
        Assert.Equal("0.91", x.SelectSingleNode("rss/@version").Value)
        Assert.Equal("af", x.SelectSingleNode("rss/channel/language").InnerText)
        Assert.Equal("100", x.SelectSingleNode("rss/channel/image/width").InnerText)
        Assert.Equal("31", x.SelectSingleNode("rss/channel/image/height").InnerText)
        Done(f)
    End Sub

    <Fact>
    Public Sub ItemsAreAddedOpenedAndRemovedInTreeAndFile()
        Dim f As Main = NewMain()
        f.MnuNew.PerformClick()
        ' Adds to an empty tree; Update then stores the title B in both the tree and the document.
        f.MnuAddEnd.PerformClick()
        f.txtItemTitle.Text = "B"
        Assert.True(Update(f))
        ' Add at beginning puts A before B, giving A, B.
        f.MnuAddBeg.PerformClick()
        f.txtItemTitle.Text = "A"
        Assert.True(Update(f))
        ' Context-menu entries as used here are 0 open, 1 add before, 2 add after and 3 remove.
        ' Node indexes count from the top of the tree, so node 1 is B once A comes first.
        RightClick(f, 1, 2)  ' add after B
        f.txtItemTitle.Text = "C"
        Assert.True(Update(f))
        ' The inserted node is never updated. Removing it at index 0 should leave A, B, C.
        RightClick(f, 0, 1)  ' add before A
        RightClick(f, 0, 3)  ' remove it
        ' After the removal, C is back at index 2.
        RightClick(f, 2, 0)  ' open C
        Assert.Equal("C", f.txtItemTitle.Text)
        Dim x As XmlDocument = Doc(f)
        ' The document and the tree must agree in both content and order.
        Assert.Equal(New String() {"A", "B", "C"}, x.SelectNodes("rss/channel/item/title").Cast(Of XmlNode).Select(Function(n) n.InnerText).ToArray())
        Assert.Equal(New String() {"A", "B", "C"}, f.treeView.Nodes.Cast(Of TreeNode).Select(Function(n) n.Text).ToArray())
        Done(f)
    End Sub

    ' Presses the mouse on a tree node and picks an entry of the menu that this builds.
    Private Sub RightClick(ByVal f As Main, ByVal node As Integer, ByVal entry As Integer)
        ' Bounds is in the tree's client coordinates; two pixels in from its corner the press
        ' lands on the node itself.
        Dim b As Drawing.Rectangle = f.treeView.Nodes(node).Bounds
        ' OnMouseDown is protected, so it is reached by reflection with a synthetic right-button
        ' press; the tree's ContextMenu is then read straight away.
        Run(f.treeView, "OnMouseDown", New MouseEventArgs(MouseButtons.Right, 1, b.X + 2, b.Y + 2, 0))
        f.treeView.ContextMenu.MenuItems(entry).PerformClick()
    End Sub

    <Fact>
    Public Sub UpdateStoresTheEditedItem()
        Dim f As Main = NewMain()
        ' A 0.91 item with a title and a link and no description, so the stored description can
        ' only come from the screen.
        OpenFile(f, RssFile("upd.rss", "0.91", Channel & "<item><title>Old</title><link>http://127.0.0.1/o</link></item>"))
        f.txtItemTitle.Text = "New title"
        f.txtItemDescription.Text = "Text"
        ' Update runs Tree2Item on the selected node and then ItemUpdate, as the Update button
        ' does. The renamed node shows that the tree is refreshed too.
        Assert.True(Update(f))
        Assert.Equal("New title", f.treeView.Nodes(0).Text)
        Dim x As XmlDocument = Doc(f)
        Assert.Equal("Text", x.SelectSingleNode("rss/channel/item/description").InnerText)
        Done(f)
    End Sub

    <Fact>
    Public Sub DroppedInternetShortcutFillsTheLink()
        Dim f As Main = NewMain()
        f.MnuNew.PerformClick()
        Dim shortcut As String = Path.Combine(Dir, "site.url")
        ' An Internet shortcut file: an [InternetShortcut] section with a URL= line.
        File.WriteAllText(shortcut, "[InternetShortcut]" & vbCrLf & "URL=http://127.0.0.1/dropped" & vbCrLf)
        Dim data As New DataObject(DataFormats.FileDrop, New String() {shortcut})
        ' OnDragDrop is called directly with a FileDrop of the .url path. The link box is expected
        ' to get the URL inside the file, not the file's path.
        Run(f.txtChLink, "OnDragDrop", New DragEventArgs(data, 0, 0, 0, DragDropEffects.Copy, DragDropEffects.Copy))
        Assert.Equal("http://127.0.0.1/dropped", f.txtChLink.Text)
        Done(f)
    End Sub

    <Fact>
    Public Sub RecentFilesComeFromAndGoBackToTheRegistry()
        Dim a As String = RssFile("r1.rss", "2.0", Channel)
        Dim b As String = RssFile("r2.rss", "2.0", Channel)
        ' The recent-file list is seeded before Main starts, because it is read when Main loads.
        ' The empty third value is expected to hide its menu item.
        Dim k As RegistryKey = Registry.LocalMachine.CreateSubKey("Software\WELTENOR")
        k.SetValue("BuildFile1", a)
        k.SetValue("BuildFile2", b)
        k.SetValue("BuildFile3", "")
        k.Close()
        Dim f As Main = NewMain()
        Assert.Equal(b, f.mnuFile2.Text)
        Assert.False(f.mnuFile3.Visible)
        ' Reopening the second file is expected to move it to the top. On Exit, BuildFile1 and
        ' BuildFile2 are expected to swap.
        f.mnuFile2.PerformClick()
        Assert.Equal("RSS Channel Builder - " & b, f.Text)
        f.MnuExit.PerformClick()
        k = Registry.LocalMachine.OpenSubKey("Software\WELTENOR")
        Assert.Equal(b, k.GetValue("BuildFile1"))
        Assert.Equal(a, k.GetValue("BuildFile2"))
    End Sub

    <Fact>
    Public Sub NowButtonsFillTheUpdatedBoxes()
        Dim f As Main = NewMain()
        OpenFile(f, RssFile("now.rss", "2.0", Channel & "<item><title>I</title></item>"))
        ' Click calls the protected OnClick directly, so no mouse input is needed.
        Click(f.btnChNow)
        Click(f.btnItemNow)
        For Each t As String In New String() {f.txtChUpdated.Text, f.txtItemUpdated.Text}
            Assert.EndsWith("GMT", t)
            ' Date.Parse turns a GMT time into local time, so it is compared with Now within two
            ' minutes either way.
            Assert.InRange(Date.Parse(t), Now.AddMinutes(-2), Now.AddMinutes(2))
        Next
        Done(f)
    End Sub

    <Fact>
    Public Sub ShowButtonsWriteDisplayHtml()
        Dim f As Main = NewMain()
        ' The item description is escaped in the XML, so its InnerText holds markup, which is
        ' expected to reach the page unescaped.
        OpenFile(f, RssFile("show.rss", "2.0", Channel & "<item><title>I</title><description>Item &lt;b&gt;text&lt;/b&gt;</description></item>"))
        f.txtChDescription.Text = "Channel <i>text</i>"
        f.txtImgURL.Text = "http://127.0.0.1/i.gif"
        f.txtImgWidth.Text = "100.0"
        Assert.Contains("Channel <i>text</i>", Shown(f.btnChShowDescription))
        Assert.Contains("Item <b>text</b>", Shown(f.btnItemShowDescription))
        ' A width of "100.0" is expected as Width=100, and the blank height as Height=31, as in
        ' the stored image.
        Assert.Contains("<IMG SRC=""http://127.0.0.1/i.gif"" Height=31 Width=100 ", Shown(f.btnImgURLTest))
        Done(f)
    End Sub

    ' Mono 6.8 cannot hand a document to the desktop (Process.Start throws Win32Exception); the
    ' page is written before that.
    Private Function Shown(ByVal button As Button) As String
        Try
            Click(button)
        Catch ex As ComponentModel.Win32Exception
        End Try
        ' Display.html is read from Dir because Rig points Module1.workFileDirectory there.
        Return File.ReadAllText(Path.Combine(Dir, "Display.html"))
    End Function

    <Fact>
    Public Sub AboutShowsTheVersionAtTheMainWindowsCorner()
        Dim f As Main = NewMain()
        Dim a As New About()
        a.Show()
        Assert.Equal("RSS Channel Builder version 1.3", a.capRSSAVersion.Text)
        ' The About box is expected to line up its right edge with Main's right edge.
        Assert.Equal(f.Left + f.Width, a.Left + a.Width)
        Assert.NotNull(a.picWELTENOR.Image)
        a.Close()
        Done(f)
    End Sub

    <Fact>
    Public Sub ExitSavesTheWindowsPlace()
        Dim f As Main = NewMain()
        f.Width = 700
        f.treeView.Width = 150
        f.MnuExit.PerformClick()
        ' Exit closes and disposes the form, so Done is not called and the registry can be read at
        ' once.
        Assert.True(f.IsDisposed)
        Dim k As RegistryKey = Registry.LocalMachine.OpenSubKey("Software\WELTENOR")
        ' GetValue returns the stored Integer boxed, so it is compared with the plain numbers that
        ' were set above.
        Assert.Equal(700, k.GetValue("BuildFormWidth"))
        Assert.Equal(150, k.GetValue("BuildFormSplitterLeft"))
    End Sub

End Class
