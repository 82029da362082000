Option Explicit On 

Imports System.IO
Imports System.Xml
Imports System.Text
Imports System.Security.Permissions


Partial Public Class frmMain
    Inherits System.Windows.Forms.Form


    ''' <summary>
    ''' Returns the trimmed text of xmlChild, an XPath relative to xmlLocation. A missing node,
    ''' blank text or "N/A" in any case all give "".
    ''' </summary>
    Public Function GetWeatherNode(ByVal xmlLocation As XmlNode, ByVal xmlChild As String) As String

        If xmlLocation.SelectSingleNode(xmlChild) Is Nothing Then Return ""
        If xmlLocation.SelectSingleNode(xmlChild).InnerText.Trim = "" Then Return ""
        If xmlLocation.SelectSingleNode(xmlChild).InnerText.Trim.ToUpper = "N/A" Then Return ""
        Return xmlLocation.SelectSingleNode(xmlChild).InnerText.Trim

    End Function

    ''' <summary>
    ''' Returns the icon file name without its extension, or "NA". A "t" child whose text is exactly
    ''' "N/A" (case-sensitive, untrimmed) forces "NA", whatever xmlChild holds.
    ''' </summary>
    Public Function GetWeatherIcon(ByVal xmlLocation As XmlNode, ByVal xmlChild As String) As String
        Dim file As String
        Dim iconLocation As XmlNode

        iconLocation = xmlLocation.SelectSingleNode("t")
        If Not iconLocation Is Nothing Then
            If iconLocation.InnerText = "N/A" Then Return "NA"
        End If
        file = GetWeatherNode(xmlLocation, xmlChild)
        If file = "" Then Return "NA"
        ' The icon must exist as a PNG in the startup folder. For example, a value of "28" needs
        ' "<StartupPath>\28.png", otherwise "NA" is returned.
        If Not IO.File.Exists(IO.Path.Combine(Application.StartupPath, file + ".png")) Then Return ("NA")
        Return (file)

    End Function
    Private Sub mnuVDownloads_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles mnuVDownloads.Click
        ' Show the download status form.

        If Not downloadShowing Then
            downloadsForm = New frmDownloads
            downloadsForm.Show()
        End If
        ' When the flag is set, downloadsForm is used as it stands. So downloadShowing must only
        ' be True while downloadsForm holds an open form.
        If downloadsForm.WindowState = FormWindowState.Minimized Then
            downloadsForm.WindowState = FormWindowState.Normal
        End If
        downloadsForm.Activate()

    End Sub
    Private Sub mnuTDownloads_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles mnuTDownloads.Click
        ' If only downloading enclosures below a given size but the setting is still on, then turn it off.  That
        ' way you can initiate downloads for all enclosures regardless of size.
        ' If only downloading enclosures below a given size is off, then turn that on.
        Dim xmlElements As XmlElement, xmlSetting As XmlNode

        xmlElements = xmlSettings.DocumentElement
        ' The menu text always names the action the next click will take.
        If allowAutomaticDownloads Then
            allowAutomaticDownloads = False
            mnuTDownloads.Text = "Allow all &downloads regardless of size"
            If suppressAlerts Then  ' reinstate any outstanding alerts
                If MessageBox.Show("The Aggregator will now download just enclosures smaller that the size you" & _
                                   " specified on the options screen." & vbCrLf & _
                                   "You might now want to reinstate alerts from the Aggregator." & vbCrLf & _
                                   "Do you want to do that now?", "Reinstate Alerts?", MessageBoxButtons.YesNo, _
                                   MessageBoxIcon.Question) = Windows.Forms.DialogResult.Yes Then
                    suppressAlerts = False
                    mnuVStop.Text = "Stop alerts for now"
                    ' Keeps the saved settings in step with suppressAlerts.
                    If Not xmlElements.SelectSingleNode("DisableAlerts") Is Nothing Then
                        xmlElements.RemoveChild(xmlElements.SelectSingleNode("DisableAlerts"))
                    End If
                End If
            End If
        Else    ' allow all enclosures to be downloaded.
            ' first check that we have somewhere to download to.
            If xmlSettings.DocumentElement.SelectSingleNode("DownloadControl") Is Nothing Then
                MessageBox.Show("The Aggregator is not set up to support downloads.  Click 'Tools' and 'Options' to do that.", _
                                "Can't enable downloads", MessageBoxButtons.OK, MessageBoxIcon.Information)
                Exit Sub
            End If
            allowAutomaticDownloads = True
            mnuTDownloads.Text = "Allow only small &downloads"
            If Not suppressAlerts Then  ' Should we stop alerts?
                If MessageBox.Show("The Aggregator will now download all outstanding enclosures.  If you" & vbCrLf & _
                                   "intend to leave your PC unattended while this happens you might" & vbCrLf & _
                                   "want to suppress alerts to ensure any new enclosures are picked up." & vbCrLf & _
                                   "Do you want to do that now?", "Suppress Alerts?", MessageBoxButtons.YesNo, _
                                   MessageBoxIcon.Question) = Windows.Forms.DialogResult.Yes Then
                    suppressAlerts = True
                    mnuVStop.Text = "Resume alerts"
                    If xmlElements.SelectSingleNode("DisableAlerts") Is Nothing Then
                        xmlSetting = xmlSettings.CreateElement("DisableAlerts")
                        xmlElements.AppendChild(xmlSetting)
                    End If
                End If
            End If
            ' Should we stop automatic checking for feed updates?  They could take a long time to complete otherwise.
            If Not xmlElements.SelectSingleNode("InactivityInterval") Is Nothing Then
                ' "0" means inactivity monitoring is off. The setting is only changed when its
                ' node already exists.
                If xmlElements.SelectSingleNode("InactivityInterval").InnerText <> "0" Then
                    If MessageBox.Show("You should disable inactivity monitoring if you intend to leave your PC unattended" & vbCrLf & _
                                       "because the Aggregator won't look for feed updates otherwise." & vbCrLf & _
                                       "Do you want to do that now?", "Disable inactivity monitoring?", MessageBoxButtons.YesNo, MessageBoxIcon.Question) = _
                                           Windows.Forms.DialogResult.Yes Then
                        xmlElements.SelectSingleNode("InactivityInterval").InnerText = "0"
                    End If
                End If
            End If
        End If
        xmlElements = Nothing
    End Sub
    Private Sub Status_DoubleClick(ByVal sender As Object, ByVal e As System.EventArgs) Handles Status.DoubleClick
        ' Show the download status form.

        If Not downloadShowing Then
            downloadsForm = New frmDownloads
            downloadsForm.Show()
        End If
        If downloadsForm.WindowState = FormWindowState.Minimized Then
            downloadsForm.WindowState = FormWindowState.Normal
        End If
        downloadsForm.Activate()
    End Sub

    Private Sub pnlRSSAlert_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles pnlRSSAlert.Click, picFeedIcon.Click, capAddFeed.Click
        ' Let the user add a new feed, then refresh the treeview on display.
        Dim savTreeView As TreeView

        addChannel = New frmAddChannel
        addChannel.ShowDialog()
        addChannel.Dispose()
        ' Index 0 is the main tree and 1 the category tree. The weather tab is not refreshed after
        ' adding a feed.
        If MainTab.SelectedIndex = 0 Then
            ' The local copy is written back, so any tree view the refresh returns through the
            ' argument replaces the field.
            savTreeView = TreeView
            RefreshTreeView(savTreeView, True)
            TreeView = savTreeView
        ElseIf MainTab.SelectedIndex = 1 Then
            savTreeView = CatTreeView
            RefreshCatTreeView(savTreeView, True)
            CatTreeView = savTreeView
        End If
        LookForLinkTags()
    End Sub


    Private Sub frmMain_Move(ByVal sender As Object, ByVal e As System.EventArgs) Handles MyBase.Move
        ' Set the tray icon to show whether the window is minimised or not.
        ' Exception: if you have cancelled polling of feeds, then keep that disabled icon
        If Me.WindowState = FormWindowState.Minimized Then
            ' Move also fires on minimise. The icon is only swapped when it is not already the off
            ' icon.
            If Not (initForm.NotifyIcon.Icon Is initForm.RSSOffIcon) Then
                initForm.NotifyIcon.Icon = initForm.RSSOffIcon
                initForm.NotifyIcon.Text = "RSS Aggregator: inactive while main window is minimised"
            End If
        ElseIf (initForm.NotifyIcon.Icon Is initForm.RSSOffIcon) AndAlso (Not pollingSuspended) Then
            initForm.SetTrayIcon()
        End If


    End Sub

    Private Sub CreateWebLink()
        ' Create a link on the desktop pointing to the current web page.

        Dim fs As FileStream
        Dim sw As StreamWriter
        Dim desktop As Object
        Dim newLinkTitle, linkTitle As String
        Dim i, t As Integer
        Dim ex, ex1, ex2, ex3 As Exception

        If Browser.Document Is Nothing Then
            MessageBox.Show("There is no current web page.  No web link created.", "No web page", MessageBoxButtons.OK, _
                            MessageBoxIcon.Information)
            Exit Sub
        End If
        Try
            ' The title is read late-bound from the document, and any failure is treated as no
            ' title.
            linkTitle = CType(Browser.Document.title, String)
        Catch ex
            linkTitle = ""
        End Try
        newLinkTitle = ""
        ' Strips characters that cannot go in a file name, so the title can be used as the
        ' shortcut's name.
        For i = 0 To linkTitle.Length - 1
            If linkTitle.Substring(i, 1) <> ":" AndAlso linkTitle.Substring(i, 1) <> "\" AndAlso linkTitle.Substring(i, 1) <> "?" _
                                                    AndAlso linkTitle.Substring(i, 1) <> "/" Then
                For t = 0 To IO.Path.InvalidPathChars.GetUpperBound(0)  ' Make sure that no invalid character goes in the file name.
                    If IO.Path.InvalidPathChars(t) = linkTitle.Substring(i, 1) Then GoTo nxt
                Next
                newLinkTitle = newLinkTitle & linkTitle.Substring(i, 1)
            End If
nxt:
        Next
        ' A title that is empty or made only of stripped characters still needs a usable name.
        If newLinkTitle = "" Then newLinkTitle = "WebLink"
        desktop = Environment.GetFolderPath(Environment.SpecialFolder.DesktopDirectory)
        If desktop = "" Then
            MessageBox.Show("No desktop available.  Sorry", "No desktop", MessageBoxButtons.OK, MessageBoxIcon.Error)
            Exit Sub
        End If
        ' If "News.url" and "News 1.url" exist, the link becomes "News 2.url". If all 2000
        ' numbered names are taken, the name stays as it is.
        If File.Exists(IO.Path.Combine(CType(desktop, String), newLinkTitle + ".url")) Then  ' don't overwrite an existing link - try to make it unique
            For i = 1 To 2000
                If Not File.Exists(IO.Path.Combine(CType(desktop, String), newLinkTitle + " " + i.ToString + ".url")) Then
                    newLinkTitle = newLinkTitle + " " + i.ToString
                    Exit For
                End If
            Next
        End If
        Try
            fs = New FileStream(IO.Path.Combine(CType(desktop, String), newLinkTitle + ".url"), FileMode.Create)
            ' ASCII encoding turns any non-ASCII character in the URL into "?".
            sw = New StreamWriter(fs, System.Text.Encoding.ASCII)
            ' Writes the INI-style layout that Windows reads as an internet shortcut.
            sw.WriteLine("[Default]")
            sw.WriteLine("BASEURL=" + Browser.LocationURL)
            sw.WriteLine("[InternetShortcut]")
            sw.WriteLine("URL=" + Browser.LocationURL)
            sw.Close()
            fs.Close()
        Catch ex1
            MessageBox.Show("Unable to create the web link." + vbCrLf + "Problem is: " + ex1.Message, "Web link problem", _
                            MessageBoxButtons.OK, MessageBoxIcon.Error)
        Finally
            ' These run again after the closes above. The catches also absorb the error when a
            ' constructor failed and sw or fs is still Nothing.
            Try
                sw.Close()
            Catch ex2
            End Try
            Try
                fs.Close()
            Catch ex3
            End Try
        End Try
    End Sub

    Private Sub MainTab_SelectedIndexChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles MainTab.SelectedIndexChanged
        Dim savTreeView As TreeView

        ' Tabs are matched by name, not index, so reordering tabs does not break this.
        If MainTab.SelectedTab.Name = "tabRSS" Then
            savTreeView = TreeView
            RefreshTreeView(savTreeView, False)
            TreeView = savTreeView
            ' Throws if the settings have no TreeView node.
            xmlSettings.DocumentElement.SelectSingleNode("TreeView").InnerText = "Main"
            lastTreeViewUsed = 0    ' main treeview
        ElseIf MainTab.SelectedTab.Name = "tabCat" Then
            savTreeView = CatTreeView
            RefreshCatTreeView(savTreeView, False)
            CatTreeView = savTreeView
            xmlSettings.DocumentElement.SelectSingleNode("TreeView").InnerText = "Category"
            lastTreeViewUsed = 1    ' category treeview
        ElseIf MainTab.SelectedTab.Name = "tabWeather" Then
            savTreeView = WeatherTreeView
            RefreshWeatherTreeView(savTreeView)
            WeatherTreeView = savTreeView
            xmlSettings.DocumentElement.SelectSingleNode("TreeView").InnerText = "Weather"
            ' we will let it crash if we don't have a settings file
        Else    ' should not happen
            ' This branch refreshes the main tree but records nothing in the settings.
            savTreeView = TreeView
            RefreshTreeView(savTreeView, False)
            TreeView = savTreeView
        End If
    End Sub


    Private Sub mnuVSnooze_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles mnuVSnooze.Click
        ' An open alert dialog handles snoozing itself, so no second snooze form appears.
        If alertShowing Then
            alertDialog.ShowSnooze()
        Else
            Dim snoozeForm As frmSnoozeUntil

            snoozeForm = New frmSnoozeUntil
            snoozeForm.ShowDialog()
            ' A form shown with ShowDialog is not disposed when it closes, so it is released here.
            snoozeForm.Dispose()
        End If

    End Sub


    Private Sub mnuVExpand_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles mnuVExpand.Click
        ' Expand all the nodes on display in the current treeview.  Treeviews are virtual and the nodes displayed 
        ' are child nodes overlaying parent categories in the master treeview.
        ' There are two treeviews.  The main one lists the channels grouped by parent categories.  The second
        ' one lists the categories themselves regardless of parent categorisation.
        Dim Node, subNode, childNode As TreeNode

        If MainTab.SelectedIndex = 0 Then  ' main treeview
            ' Returns without doing anything while the tree is being rebuilt or another expand or
            ' collapse is running.
            If treeViewBeingUpdated Then Exit Sub
            treeViewBeingUpdated = True
            ' Only top-level nodes are expanded in the main tree.
            For Each Node In TreeView.Nodes
                If Not Node.IsExpanded Then Node.Expand()
            Next
            treeViewBeingUpdated = False
        ElseIf MainTab.SelectedIndex = 1 Then ' catagory treeview
            If catTreeViewBeingUpdated Then Exit Sub
            catTreeViewBeingUpdated = True
            For Each subNode In CatTreeView.Nodes
                ' Second-level nodes are expanded only under top-level nodes that were collapsed.
                ' Children of an already expanded node are left as they are.
                If Not subNode.IsExpanded Then
                    subNode.Expand()
                    For Each childNode In subNode.Nodes
                        If Not childNode.IsExpanded Then childNode.Expand()
                    Next
                End If
            Next
            catTreeViewBeingUpdated = False
        End If
    End Sub

    Private Sub mnuVCollapse_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles mnuVCollapse.Click
        ' Collapse all the nodes on display in the current treeview.  Treeviews are virtual and the nodes displayed 
        ' are child nodes overlaying parent categories in the master treeview.
        ' There are two treeviews.  The main one lists the channels grouped by parent categories.  The second
        ' one lists the categories themselves regardless of parent categorisation.

        Dim Node, subNode, childNode As TreeNode

        If MainTab.SelectedIndex = 0 Then  ' main treeview
            If treeViewBeingUpdated Then Exit Sub
            treeViewBeingUpdated = True
            For Each Node In TreeView.Nodes
                If Node.IsExpanded Then Node.Collapse()
            Next
            treeViewBeingUpdated = False
        ElseIf MainTab.SelectedIndex = 1 Then ' catagory treeview
            If catTreeViewBeingUpdated Then Exit Sub
            catTreeViewBeingUpdated = True
            For Each subNode In CatTreeView.Nodes
                ' Second-level nodes are collapsed only under top-level nodes that were expanded,
                ' so they are found collapsed when next shown.
                If subNode.IsExpanded Then
                    subNode.Collapse()
                    For Each childNode In subNode.Nodes
                        If childNode.IsExpanded Then childNode.Collapse()
                    Next
                End If
            Next
            catTreeViewBeingUpdated = False
        End If

    End Sub

    ''' <summary>
    ''' Masks the invalid-operation floating-point exception through msvcrt's _controlfp. Only the
    ''' bit selected by the mask, _EM_INVALID, changes, and every other control-word bit is kept.
    ''' </summary>
    Private Sub FixFPU()
        _controlfp(_MCW_EW, _EM_INVALID)
    End Sub

End Class
