' Implements the main window's menu commands, its load and close handling, and the tree-view
' right-click menus, all working on the shared in-memory settings document xmlSettings. Load reads
' window geometry, fonts, view toggles and the last selected tab from that document, and installs
' a thread mouse hook. The menu handlers flip shared flags such as suppressAlerts,
' showIgnoredItems and toolBarVisible, update their own captions, and sometimes add or remove
' marker elements in the settings. Closing writes the geometry back, can bulk-mark new and changed
' items, calls SaveSettings and removes the mouse hook that Load installed.
Imports System.Xml

Partial Public Class frmMain
    Inherits System.Windows.Forms.Form

    ''' <summary>
    ''' Declared WithEvents so that methods of this class can handle events raised by whatever HTML
    ''' window and document objects get assigned to these fields.
    ''' </summary>
    Private WithEvents objWind As mshtml.HTMLWindow2
    Private WithEvents objDoc As mshtml.HTMLDocument

    ' Declare the variables used by the MDI button handler procedures


    Private Sub ShowSettings()
        ' A new modal settings dialog is created only when there is no form yet or the existing
        ' one has no active control; otherwise the existing form is restored from minimized and
        ' brought to the front.
        If settingsForm Is Nothing OrElse settingsForm.ActiveControl Is Nothing Then
            settingsForm = New frmSettings
            ' ShowDialog blocks until the user closes the dialog, so the Dispose below and the
            ' caller's tree refresh only run afterwards.
            settingsForm.ShowDialog()
            settingsForm.Dispose()
        Else
            If settingsForm.WindowState = FormWindowState.Minimized Then settingsForm.WindowState = FormWindowState.Normal
            settingsForm.Activate()
        End If
    End Sub

    Private Sub mnuTOptions_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles mnuTOptions.Click
        ' Only the channel tab (index 0) and the category tab (index 1) are rebuilt after the
        ' settings dialog closes; other tabs are left as they are.
        ShowSettings()
        ' Re-build the treeview
        If MainTab.SelectedIndex = 0 Then
            RefreshTreeView(TreeView, False)
        ElseIf MainTab.SelectedIndex = 1 Then
            RefreshCatTreeView(CatTreeView, False)
        End If
    End Sub

    Private Sub frmMain_Closing(ByVal sender As Object, ByVal e As System.ComponentModel.CancelEventArgs) Handles Me.Closing
        Dim ChanNode, ItemNode As XmlNode
        Dim xmlSubNode As XmlElement
        Dim answer As DialogResult

        ' Geometry is written into the in-memory settings here, and reaches disk only through
        ' SaveSettings further down.
        xmlSubNode = xmlSettings.DocumentElement

        ' Save form coordinates
        If WindowState = FormWindowState.Maximized Then
            ' When maximized, only the "Max" marker is written, so the height, top and left from
            ' the last normal-state close stay in the settings for later use.
            xmlSubNode.SelectSingleNode("FormWidth").InnerText = "Max"
        Else
            xmlSubNode.SelectSingleNode("FormWidth").InnerText = Format(Width, "#0")
            xmlSubNode.SelectSingleNode("FormHeight").InnerText = Format(Height, "#0")
            xmlSubNode.SelectSingleNode("FormTop").InnerText = Format(Top, "#0")
            xmlSubNode.SelectSingleNode("FormLeft").InnerText = Format(Left, "#0")
        End If
        ' The tab control's width stands for the splitter position and is saved whatever the
        ' window state is.
        xmlSubNode.SelectSingleNode("FormSplitterLeft").InnerText = Format(MainTab.Width, "#0")

        ' See if the auto ignore feature is selected
        Dim ignoreNewAndChanged As Boolean = False

        ' Auto ignore only applies when the AutoIgnore setting is exactly "1", and only to
        ' channels that carry a New child element.
        If xmlSettings.DocumentElement.SelectSingleNode("AutoIgnore").InnerText = "1" Then
            For Each ChanNode In xmlSettings.DocumentElement.SelectSingleNode("Channels").ChildNodes
                If Not ChanNode.SelectSingleNode("New") Is Nothing Then
                    ' The question is asked at most once, on the first flagged channel; after a
                    ' Yes every later flagged channel is processed without asking again.
                    If ignoreNewAndChanged = False Then
                        answer = MessageBox.Show("Do you want to suppress alerts for changes to all items currently marked as NEW" & vbNewLine & "and track changes to all items currently marked as CHG?", "Auto ignore?", MessageBoxButtons.YesNoCancel, MessageBoxIcon.Question)
                        Select Case answer
                            Case DialogResult.No                                ' The user does not want to do this, so ignore
                                ' No leaves the loop, so this channel and every later channel keep
                                ' their New markers and item statuses.
                                Exit For
                            Case DialogResult.Cancel                                ' The user has decided they do not want to close
                                ' Cancel stops the window from closing before SaveSettings and the
                                ' unhook run; the geometry already written above remains only in
                                ' memory.
                                e.Cancel = True                                 ' Cancel the close event
                                Exit Sub
                            Case Else
                                ignoreNewAndChanged = True
                        End Select
                    End If

                    ' Look to see if we have to remove the NEW tag
                    If Not ChanNode.SelectSingleNode("New") Is Nothing Then
                        ' The channel's New marker is removed first, and then each of its items is
                        ' re-marked.
                        ChanNode.RemoveChild(ChanNode.SelectSingleNode("New"))

                        For Each ItemNode In ChanNode.SelectSingleNode("Items").ChildNodes
                            If ItemNode.SelectSingleNode("Status").InnerText = "New" Then
                                ' A new item without an Enclosure child becomes "Ignore" and one
                                ' with an enclosure becomes "Track". For example, a new plain
                                ' article ends as Ignore and a new item with an enclosure ends as
                                ' Track.
                                If ItemNode.SelectSingleNode("Enclosure") Is Nothing Then
                                    ItemNode.SelectSingleNode("Status").InnerText = "Ignore"
                                Else
                                    ItemNode.SelectSingleNode("Status").InnerText = "Track"
                                End If
                            End If
                            ' This check runs separately from the New case, so a changed item is
                            ' moved to "Track" whether or not it has an enclosure.
                            If ItemNode.SelectSingleNode("Status").InnerText = "Change" Then
                                ItemNode.SelectSingleNode("Status").InnerText = "Track"
                            End If
                        Next
                    End If
                End If  ' End If ( NEW != nothing )
            Next

            ' answer keeps its default value (DialogResult.None) when no channel had a New marker,
            ' so this branch also runs when the user never saw a prompt, and the tray icon is
            ' still refreshed.
            If answer <> DialogResult.No Then
                ' The alert dialog is hidden only if items were actually re-marked and an alert is
                ' currently displayed.
                If ignoreNewAndChanged = True AndAlso alertShowing Then     ' Reset the alert queue: all new items will be dealt with together..
                    alertShowing = False
                    _Module.alertDialog.Hide()
                End If
                initForm.SetTrayIcon()
            End If
        End If
        xmlSubNode = Nothing

        ' SaveSettings runs after all edits to xmlSettings made during closing, including the
        ' geometry and any re-marked items.
        SaveSettings()

        ' Tidy up
        Try
            ' Any error from deleting the generated channel detail page in the user directory is
            ' ignored, so a missing or locked file cannot block the close.
            System.IO.File.Delete(System.IO.Path.Combine(userDirectory, "ChannelDetail.html"))
        Catch
        End Try

        ' Releases the mouse hook that frmMain_Load installed, using the handle stored in hHook.
        Call UnhookWindowsHookEx(hHook)
    End Sub

    Private Sub mnuFExit_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles mnuFExit.Click
        ' Exit goes through Shutdown, while Close below only closes this form and runs the Closing
        ' handler.
        Shutdown()
    End Sub

    Private Sub mnuFClose_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles mnuFClose.Click
        Me.Close()
    End Sub

    Private Sub mnuVHideT_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles mnuVHideT.Click
        ' The menu does nothing at all when an external browser is configured, because Load hides
        ' the browser controls in that mode.
        If useExternalBrowser = False Then
            ' Only if we are using the internal browser..
            If toolBarVisible = True Then
                ' The address box is always hidden and shown together with the toolbar, and the
                ' menu caption names the opposite action.
                ToolBar.Visible = False
                txtAddress.Visible = False
                mnuVHideT.Text = "Show browser tool bar"
                toolBarVisible = False
            Else
                ToolBar.Visible = True
                txtAddress.Visible = True
                mnuVHideT.Text = "Hide browser tool bar"
                toolBarVisible = True
            End If
        End If
    End Sub

    Private Sub mnuTUpdateAll_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles mnuTUpdateAll.Click
        ' Checks for a connection before anything else; without one, the user only gets an error
        ' box.
        If OnTheNet() = True Then
            ' A disabled timer is treated as a sign that an update is running. The user can keep
            ' retrying, with DoEvents letting pending messages run before the next check, or give
            ' up with No, which leaves the handler without updating.
            Do While initForm.Timer.Enabled = False
                If MessageBox.Show("The Aggregator is currently updating one or more channels.  Do you want to try your update request again?", "Try again?", MessageBoxButtons.YesNo, MessageBoxIcon.Question) = DialogResult.No Then Exit Sub
                Application.DoEvents()
            Loop
            UpdateAllChannelsNow("", False)
        Else
            MessageBox.Show("You do not currently have an Internet connection.", "No Internet", MessageBoxButtons.OK, MessageBoxIcon.Error)
        End If
    End Sub

    Private Sub MenuTAdd_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles MenuTAdd.Click
        ' The new add-channel form is kept in the shared addChannel field while it runs modally,
        ' and is disposed once it closes.
        addChannel = New frmAddChannel()

        ' Display the add form
        addChannel.ShowDialog()
        addChannel.Dispose()
        ' The tree of the visible tab is rebuilt with True as its second argument, whereas the
        ' settings path above passes False.
        If MainTab.SelectedIndex = 0 Then
            RefreshTreeView(TreeView, True)
        ElseIf MainTab.SelectedIndex = 1 Then
            RefreshCatTreeView(CatTreeView, True)
        End If
    End Sub

    Private Sub mnuVHideI_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles mnuVHideI.Click
        ' The flag and the menu caption are flipped together, so the caption always names the
        ' action the next click will take.
        If showIgnoredItems = True Then
            ' Ignored items are currently displayed: so turn off
            showIgnoredItems = False
            mnuVHideI.Text = "Show ignored items"
        Else
            showIgnoredItems = True
            mnuVHideI.Text = "Hide ignored items"
        End If

        ' Re-build the treeview
        If MainTab.SelectedIndex = 0 Then
            ' The tree has to be rebuilt for the new showIgnoredItems value to show; the weather
            ' tab is not refreshed here.
            RefreshTreeView(TreeView, True)
        ElseIf MainTab.SelectedIndex = 1 Then
            RefreshCatTreeView(CatTreeView, True)
        End If
    End Sub

    Private Sub mnuVStop_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles mnuVStop.Click
        Dim newSettingNode As XmlNode
        Dim xmlSubNode As XmlElement

        ' The suppression state is kept both in the suppressAlerts flag and as the presence of a
        ' DisableAlerts element in the settings, so it is saved when the form closes.
        xmlSubNode = xmlSettings.DocumentElement
        ' Stop all alerts for a while
        If suppressAlerts = True Then
            suppressAlerts = False
            mnuVStop.Text = "Stop alerts for now"

            ' The element is removed only if it exists, so resuming twice does not fail.
            If Not xmlSubNode.SelectSingleNode("DisableAlerts") Is Nothing Then xmlSubNode.RemoveChild(xmlSubNode.SelectSingleNode("DisableAlerts"))

            ' Alerts have been re-started, so any suppression period
            ' which was set should be set to now!
            snoozeUntil = Now()
        Else
            ' Only one DisableAlerts element is ever added, because the code checks that none
            ' exists before creating it.
            suppressAlerts = True
            mnuVStop.Text = "Resume alerts"

            ' If the alert has specifically been suppressed, remember this
            If xmlSubNode.SelectSingleNode("DisableAlerts") Is Nothing Then
                ' Add the setting
                newSettingNode = xmlSettings.CreateElement("DisableAlerts")
                xmlSubNode.AppendChild(newSettingNode)
            End If
        End If
        xmlSubNode = Nothing
    End Sub

    ' MDI button handler procedures
    Private Sub TreeView_MouseDown(ByVal sender As System.Object, ByVal e As System.Windows.Forms.MouseEventArgs) Handles TreeView.MouseDown, CatTreeView.MouseDown
        ' Six slots (0 to 5) are sized to fit the plain-item menu at the end, which fills them
        ' without a ReDim; every other branch resizes the array to its exact length.
        Dim TVMenu(5) As MenuItem
        Dim xmlItem As Xml.XmlNode

        ' The node under the mouse comes from the tree on the visible tab and is kept in the
        ' shared clickedTreeViewNode field, and the shared expandedCollapsed flag is reset to
        ' False on every mouse down.
        If MainTab.SelectedIndex = 0 Then
            clickedTreeViewNode = TreeView.GetNodeAt(e.X, e.Y)
        Else
            clickedTreeViewNode = CatTreeView.GetNodeAt(e.X, e.Y)
        End If
        expandedCollapsed = False       ' By default: want details view

        ' A click on empty space gives only the Add and Help entries.
        If clickedTreeViewNode Is Nothing Then
            ' Set up for a blank space
            ReDim TVMenu(1)
            TVMenu(0) = New MenuItem("Add a channel", AddressOf RightClickAdd)
            TVMenu(1) = New MenuItem("Help", AddressOf RightClickHelp)
        ElseIf MainTab.SelectedIndex = 1 AndAlso _
            InStr(clickedTreeViewNode.FullPath, "\@\") = 0 Then
            ' Set up for a user category node (category tab only)
            ReDim TVMenu(2)
            TVMenu(0) = New MenuItem("Rename", AddressOf RightClickRenameCategory)
            TVMenu(0).DefaultItem = True
            TVMenu(1) = New MenuItem("-")
            TVMenu(2) = New MenuItem("Help", AddressOf RightClickHelp)
        ElseIf MainTab.SelectedIndex = 0 AndAlso InStr(clickedTreeViewNode.FullPath, "\@\") = 0 OrElse _
            MainTab.SelectedIndex = 1 AndAlso InStr(Replace(clickedTreeViewNode.FullPath, "\@\", "", 1, 1), "\@\") = 0 Then
            ' TV Click is in the channel list.  If we are looking at User Category, then we are looking at a
            ' channel list (i.e. not a channel within an category)
            ReDim TVMenu(12)
            TVMenu(0) = New MenuItem("Show channel summary", AddressOf RightClickShow)
            TVMenu(0).DefaultItem = True             ' Bold: default
            TVMenu(1) = New MenuItem("Show all items", AddressOf RightClickShowAll)
            TVMenu(2) = New MenuItem("Track all new and changed items", AddressOf RightClickTrack)
            TVMenu(3) = New MenuItem("Ignore all new and changed items", AddressOf RightClickIgnore)
            TVMenu(4) = New MenuItem("-")
            TVMenu(5) = New MenuItem("Update this channel now", AddressOf RightClickUpdate)
            TVMenu(6) = New MenuItem("Change category", AddressOf RightClickChangeCategory)
            TVMenu(7) = New MenuItem("Reset this channel", AddressOf RightClickReset)
            TVMenu(8) = New MenuItem("Delete this channel", AddressOf RightClickDelete)
            TVMenu(9) = New MenuItem("Add a channel", AddressOf RightClickAdd)
            TVMenu(10) = New MenuItem("Open feed page", AddressOf RightClickViewFeed)
            TVMenu(11) = New MenuItem("-")
            TVMenu(12) = New MenuItem("Help", AddressOf RightClickHelp)
        Else
            ' Get the channel node specified
            ' If the node is a link not in a channel, then just Drop and Open options
            xmlItem = GetNodeFromTreeNode(clickedTreeViewNode)
            If Not xmlItem.SelectSingleNode("Enclosure") Is Nothing Then
                ' It has an enclosure: if it has been downloaded then we don't want it in the same format
                If Not xmlItem.SelectSingleNode("Download") Is Nothing Then
                    ' A Download element with a FullFileName child gives the file menu (open,
                    ' move, copy, drop); a Download element without a file name gives Retry
                    ' instead.
                    If Not xmlItem.SelectSingleNode("Download/FullFileName") Is Nothing Then
                        ReDim TVMenu(8)
                        TVMenu(0) = New MenuItem("Show download item/channel", AddressOf RightClickShow)
                        TVMenu(0).DefaultItem = True             ' Bold: default
                        TVMenu(1) = New MenuItem("Open this download", AddressOf RightClickOpen)
                        TVMenu(2) = New MenuItem("Move this download", AddressOf RightClickMove)
                        TVMenu(3) = New MenuItem("Copy this download", AddressOf RightClickCopy)
                        TVMenu(4) = New MenuItem("Drop this download", AddressOf RightClickDrop)
                        TVMenu(5) = New MenuItem("-")
                        TVMenu(6) = New MenuItem("Open this download from the web site", AddressOf RightClickWebSiteOpen)
                        TVMenu(7) = New MenuItem("-")
                        TVMenu(8) = New MenuItem("Help", AddressOf RightClickHelp)
                    Else
                        ReDim TVMenu(4)
                        TVMenu(0) = New MenuItem("Show download item/channel", AddressOf RightClickShow)
                        TVMenu(0).DefaultItem = True                                             ' Bold: default
                        TVMenu(1) = New MenuItem("Retry this download", AddressOf RightClickRetryOrQueue)
                        TVMenu(2) = New MenuItem("Open this download from the web site", AddressOf RightClickWebSiteOpen)
                        TVMenu(3) = New MenuItem("-")
                        TVMenu(4) = New MenuItem("Help", AddressOf RightClickHelp)
                    End If
                ElseIf Not IsItemQueued(xmlItem) Then
                    ReDim TVMenu(5)
                    TVMenu(0) = New MenuItem("Show download item/channel", AddressOf RightClickShow)
                    TVMenu(0).DefaultItem = True             ' Bold: default
                    TVMenu(1) = New MenuItem("Queue this download", AddressOf RightClickRetryOrQueue)
                    TVMenu(2) = New MenuItem("Drop this download", AddressOf RightClickDrop)
                    TVMenu(3) = New MenuItem("Open this download from the web site", AddressOf RightClickWebSiteOpen)
                    TVMenu(4) = New MenuItem("-")
                    TVMenu(5) = New MenuItem("Help", AddressOf RightClickHelp)
                Else
                    ReDim TVMenu(4)
                    TVMenu(0) = New MenuItem("Show download item/channel", AddressOf RightClickShow)
                    TVMenu(0).DefaultItem = True             ' Bold: default
                    TVMenu(1) = New MenuItem("Drop this download", AddressOf RightClickDrop)
                    TVMenu(2) = New MenuItem("Open this download from the web site", AddressOf RightClickWebSiteOpen)
                    TVMenu(3) = New MenuItem("-")
                    TVMenu(4) = New MenuItem("Help", AddressOf RightClickHelp)
                End If
            Else
                ' A plain item without an enclosure uses the original six-element array, filling
                ' every slot.
                TVMenu(0) = New MenuItem("Open this item", AddressOf RightClickShow)
                TVMenu(0).DefaultItem = True                                             ' Bold: default
                TVMenu(1) = New MenuItem("Track this item", AddressOf RightClickTrack)
                TVMenu(2) = New MenuItem("Ignore this item", AddressOf RightClickIgnore)
                TVMenu(3) = New MenuItem("Add a channel", AddressOf RightClickAdd)
                TVMenu(4) = New MenuItem("-")
                TVMenu(5) = New MenuItem("Help", AddressOf RightClickHelp)
            End If
        End If

        If MainTab.SelectedIndex = 0 Then
            ' Because the menu is rebuilt and attached on every mouse down, the right-click that
            ' follows shows entries that match the node just clicked.
            TreeView.ContextMenu = New System.Windows.Forms.ContextMenu(TVMenu)
        Else
            CatTreeView.ContextMenu = New System.Windows.Forms.ContextMenu(TVMenu)
        End If
    End Sub

    Private Sub frmMain_Load(ByVal sender As Object, ByVal e As System.EventArgs) Handles MyBase.Load
        Dim strFormValue As String

        Dim prefFontFamily As FontFamily
        Dim prefFontStyle As FontStyle
        Dim Err As Exception
        Dim vNewFont As Object

        Dim newSettingNode As XmlNode
        Dim xmlSubNode As XmlElement

        ' The shared mainForm reference is set first, before any of the code below that uses it.
        mainForm = Me
        mainShowing = True      ' Alerts will set flag to False to prevent movement of focus
        ' The help file is expected in the application's startup folder.
        HelpProvider.HelpNamespace = IO.Path.Combine(Application.StartupPath, "RSSAggregator.chm")

        ' Go to the product website if this is the first time in the current session
        If firstShowingOfMain = True Then
            ' The start page is loaded at most once per session, and only when a connection
            ' exists; firstShowingOfMain is cleared even when offline, so later loads never try
            ' again.
            If OnTheNet() = True Then
                txtAddress.Text = "www.feedreader.example/home"
                Browser.Navigate("www.feedreader.example/home")
            End If
            firstShowingOfMain = False
        End If

        xmlSubNode = xmlSettings.DocumentElement

        ' Apply default toolbar settings
        If useExternalBrowser = True Then
            ' We don't want to show the browser tool bar, as we don't have a browser
            ' So reset the screen control to make our window look smart (we hope!)
            Browser.Visible = False
            ' In external-browser mode the browser, toolbar, splitter, View menu and panel are
            ' hidden, a minimum size is set, and the tabs fill the whole window.
            ToolBar.Visible = False
            txtAddress.Visible = False
            Splitter.Visible = False
            mnuView.Visible = False
            Panel.Visible = False
            ' Sets the minimum size through mainForm, which was set to Me above.
            mainForm.MinimumSize = New System.Drawing.Size(180, 525)        ' Force the minimum size of the tree view control..
            MainTab.Dock = DockStyle.Fill
        Else        ' Only do the toolbar if we are using IE
            If toolBarVisible = True Then
                ToolBar.Visible = True
                txtAddress.Visible = True
                mnuVHideT.Text = "Hide browser tool bar"
            Else
                ToolBar.Visible = False
                txtAddress.Visible = False
                mnuVHideT.Text = "Show browser tool bar"
            End If
        End If

        ' Change form size and position
        If xmlSubNode.SelectSingleNode("FormWidth").InnerText.ToUpper = "MAX" Then
            WindowState = FormWindowState.Maximized
        Else
            ' Start of Windows Postioning
            strFormValue = xmlSubNode.SelectSingleNode("FormWidth").InnerText
            ' An empty setting leaves the designer size in place; a non-numeric value would make
            ' CInt throw, and nothing here catches that.
            If strFormValue <> "" Then
                Me.Width = CInt(strFormValue)
            End If

            ' Set Height and controls
            strFormValue = xmlSubNode.SelectSingleNode("FormHeight").InnerText
            If strFormValue <> "" Then
                Me.Height = CInt(strFormValue)
            End If

            ' set Top and Left
            strFormValue = xmlSubNode.SelectSingleNode("FormTop").InnerText
            If strFormValue <> "" Then
                ' Negative saved positions are clamped to 0, so a window closed partly off-screen
                ' to the top or left reopens at that edge.
                If CLng(strFormValue) < 0 Then
                    Me.Top = 0
                Else
                    Me.Top = CInt(strFormValue)
                End If
            End If

            strFormValue = xmlSubNode.SelectSingleNode("FormLeft").InnerText
            If strFormValue <> "" Then
                If CLng(strFormValue) < 0 Then
                    Me.Left = 0
                Else
                    Me.Left = CInt(strFormValue)
                End If
            End If
        End If

        strFormValue = xmlSubNode.SelectSingleNode("FormSplitterLeft").InnerText
        If strFormValue <> "" Then
            ' The saved splitter position is restored as the width of the tab control, matching
            ' how Closing stores it.
            MainTab.Width = CInt(strFormValue)
        End If

        FixFPU()

        ' Set preferred font form and size
        Try
            ' Any failure in this block, such as a missing MainWindow setting or an unknown font
            ' family, is swallowed, and controls not yet set keep their designer font and colour.
            prefFontFamily = New System.Drawing.FontFamily(xmlSubNode.SelectSingleNode("MainWindow/Font").InnerText)

            prefFontStyle = FontStyle.Regular
            If xmlSubNode.SelectSingleNode("MainWindow/FontBold").InnerText = "1" Then
                ' Regular is 0, Bold is 1 and Italic is 2, so adding them acts as a bitwise Or;
                ' with both set, the style is 3, meaning bold italic.
                prefFontStyle += System.Drawing.FontStyle.Bold
            End If
            If xmlSubNode.SelectSingleNode("MainWindow/FontItalic").InnerText = "1" Then
                prefFontStyle += System.Drawing.FontStyle.Italic
            End If

            TreeView.Font = New System.Drawing.Font(prefFontFamily, _
                                    Val(xmlSubNode.SelectSingleNode("MainWindow/FontSize").InnerText), _
                                    prefFontStyle, System.Drawing.GraphicsUnit.Point)
            ' Adding &HFF000000 sets the alpha byte to fully opaque on the stored RGB integer; for
            ' example, a stored 0 becomes &HFF000000, which is opaque black.
            TreeView.ForeColor = Color.FromArgb(CInt(xmlSubNode.SelectSingleNode("MainWindow/TextColour").InnerText) + &HFF000000)

            ' Ensure text is set for all tabs
            CatTreeView.Font = New System.Drawing.Font(prefFontFamily, _
                                    Val(xmlSubNode.SelectSingleNode("MainWindow/FontSize").InnerText), _
                                    prefFontStyle, System.Drawing.GraphicsUnit.Point)
            CatTreeView.ForeColor = Color.FromArgb(CInt(xmlSubNode.SelectSingleNode("MainWindow/TextColour").InnerText) + &HFF000000)
            WeatherTreeView.Font = New System.Drawing.Font(prefFontFamily, _
                                    Val(xmlSubNode.SelectSingleNode("MainWindow/FontSize").InnerText), _
                                    prefFontStyle, System.Drawing.GraphicsUnit.Point)
            WeatherTreeView.ForeColor = Color.FromArgb(CInt(xmlSubNode.SelectSingleNode("MainWindow/TextColour").InnerText) + &HFF000000)
        Catch Err
        End Try

        ' Use Segoe UI font rather than default
        If Environment.OSVersion.Version.Major >= 6 Then
            ' Only runs on an OS whose major version is 6 or higher; if the font cannot be
            ' created, the default fonts stay.
            Try
                vNewFont = New Font("Segoe UI", 9)
                MainTab.Font = vNewFont
                Status.Font = vNewFont
                txtAddress.Font = vNewFont
            Catch Err
            End Try
        End If

        ' Look to see if the window can be minimised or not; depends on whether
        ' the settings were opened from the main form (i.e. it has minimise) or 
        ' from the system tray icon (i.e. no minimise needed)
        If Not xmlSubNode.SelectSingleNode("Minimise") Is Nothing Then
            ' The element only needs to exist: its presence turns the minimize box on, and its
            ' text is never read.
            MinimizeBox = True
        End If

        ' Load the current treeview display status:
        If xmlSubNode.SelectSingleNode("TreeView") Is Nothing Then
            ' Add the setting
            newSettingNode = xmlSettings.CreateElement("TreeView")
            xmlSubNode.AppendChild(newSettingNode)

            ' Set the tab to MAIN
            MainTab.SelectedIndex = 0
            xmlSubNode.SelectSingleNode("TreeView").InnerText = "Main"
            RefreshTreeView(TreeView, False)
        ElseIf xmlSubNode.SelectSingleNode("TreeView").InnerText = "Main" Then
            ' Set the tab to MAIN
            MainTab.SelectedIndex = 0
            RefreshTreeView(TreeView, False)
        ElseIf xmlSubNode.SelectSingleNode("TreeView").InnerText = "Category" Then
            ' Set the tab to CATEGORY
            MainTab.SelectedIndex = 1
            RefreshCatTreeView(CatTreeView, False)
        ElseIf xmlSubNode.SelectSingleNode("TreeView").InnerText = "Weather" Then
            ' On the weather tab, the tree is filled before the tab is selected, whereas the other
            ' tabs are selected first and then filled.
            RefreshWeatherTreeView(WeatherTreeView)
            MainTab.SelectedIndex = 2
        Else
            ' Set the tab to MAIN as default
            MainTab.SelectedIndex = 0
            xmlSubNode.SelectSingleNode("TreeView").InnerText = "Main"
            RefreshTreeView(TreeView, False)
        End If

        xmlSubNode = Nothing

        ' Set the view options
        If showIgnoredItems = True Then
            ' Menu captions are set from the shared flags so that each one names the action the
            ' next click will take.
            mnuVHideI.Text = "Hide ignored items"
        Else
            mnuVHideI.Text = "Show ignored items"
        End If
        If allowAutomaticDownloads = True Then
            mnuTDownloads.Text = "Allow only small &downloads"
        Else
            mnuTDownloads.Text = "Allow all &downloads regardless of size"
        End If
        If suppressAlerts = True Then
            mnuVStop.Text = "Resume alerts"
        Else
            mnuVStop.Text = "Stop alerts for now"
        End If
        ' The presence of a StopNewWindow element decides both the state and the tooltip of
        ' toolbar button 8; with no element, the button is shown unpushed with image 7.
        If xmlSettings.DocumentElement.SelectSingleNode("StopNewWindow") Is Nothing Then
            ToolBar.Buttons(8).ImageIndex = 7
            ToolBar.Buttons(8).Pushed = False
            ToolBar.Buttons.Item(8).ToolTipText = "Disallow new browser windows"
        Else
            ToolBar.Buttons(8).ImageIndex = 8
            ToolBar.Buttons(8).Pushed = True
            ToolBar.Buttons.Item(8).ToolTipText = "Allow new browser windows"
        End If

        ' Trap mouse click events to the app, no matter where they happen
        hookproc = New CallBack(AddressOf MouseHookProc)
        ' Installs a mouse hook for the current thread only; the handle in hHook is released by
        ' UnhookWindowsHookEx when the form closes.
        hHook = SetWindowsHookEx(WH_MOUSE, hookproc, IntPtr.Zero, AppDomain.GetCurrentThreadId())
    End Sub

End Class
