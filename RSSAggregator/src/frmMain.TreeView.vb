Option Strict On
Imports System.IO
Imports System.Xml

Partial Public Class frmMain
        Inherits System.Windows.Forms.Form
#Region " Windows Form Designer generated code "

#End Region

#Region " TreeView actions "

    Private Sub TreeView_MouseMove(ByVal sender As Object, ByVal e As System.Windows.Forms.MouseEventArgs) Handles TreeView.MouseMove, CatTreeView.MouseMove 'show description as a tooltip

        Dim tvNode As TreeNode
        Dim tv As TreeView
        ' Both trees share this handler, so the tree is chosen by the selected tab, not by sender.
        ' Tab 0 is the channel tree and any other tab is the category tree.
        If MainTab.SelectedIndex = 0 Then
            tvNode = TreeView.GetNodeAt(e.X, e.Y)
            tv = TreeView
        Else
            tvNode = CatTreeView.GetNodeAt(e.X, e.Y)
            tv = CatTreeView
        End If
        If Not (tvNode Is Nothing) Then
            ' pathOfCurrentNode holds the FullPath the tooltip was last built for. Resetting it to
            ' "" forces a rebuild the next time the mouse lands on any node.
            If pathOfCurrentNode <> tvNode.FullPath Then ' only create a new tooltip if the mouse has moved onto a different node 
                pathOfCurrentNode = tvNode.FullPath
                ' The tooltip is switched off before its text changes and switched back on at the
                ' end of the build.
                If Not (ToolTip Is Nothing) And ToolTip.Active Then ' second check is to prevent a flicker when mouse moves from one treeview to the other
                    ToolTip.Active = False
                End If
                'check set to "Categories" and node is a category and not an item
                If (MainTab.SelectedIndex = 1) AndAlso (InStr(tvNode.FullPath, "\@\") = 0) Then
                    ToolTip.SetToolTip(tv, "")
                    pathOfCurrentNode = ""
                Else
                    'check is to ensure a channel and not an item
                    Dim description As String
                    Dim NodeXML As XmlNode = _Module.GetNodeFromTreeNode(tvNode)
                    If NodeXML.Name = "Channel" Then 'this is a channel node
                        ' Channel and item nodes must have a Description child. Otherwise
                        ' SelectSingleNode returns Nothing and InnerText throws.
                        description = NodeXML.SelectSingleNode("Description").InnerText
                        description = _Module.PlainText(description)
                        description = _Module.WrapText(description, 80, 5)
                        If Not NodeXML.SelectSingleNode("Problem") Is Nothing Then
                            'add in any error text behind the description
                            If Not description = "" Then
                                ' The Problem text follows the description on a new line, or
                                ' stands alone when there is no description.
                                description += ControlChars.CrLf & "Problem: " & NodeXML.SelectSingleNode("Problem").InnerText
                            Else
                                description += "Problem: " & NodeXML.SelectSingleNode("Problem").InnerText
                            End If
                        End If
                        If Not description = "" Then
                            ' Every "&" in the title and description is replaced the same way on
                            ' all branches, so the text shows alike whichever branch builds it.
                            ToolTip.SetToolTip(tv, tvNode.Text.Replace("&", "&&&") & ControlChars.CrLf & description.Replace("&", "&&&"))
                        Else
                            ToolTip.SetToolTip(tv, tvNode.Text.Replace("&", "&&&"))
                        End If
                    Else
                        description = NodeXML.SelectSingleNode("Description").InnerText
                        description = _Module.PlainText(Trim(description))
                        Dim title As String = ""
                        ' The title is added only when it differs from the description. A
                        ' description equal to the title is shown once.
                        If description <> tvNode.Text Then
                            'title may not be fully shown in the node because of lack of space so if not present in 
                            'description add it in
                            title = tvNode.Text
                        End If
                        description = _Module.WrapText(description, 80, 5)
                        ' For items the problem text sits under Download, where a failed enclosure
                        ' download records it.
                        If Not NodeXML.SelectSingleNode("Download/Problem") Is Nothing Then
                            'add in any error text behind the description
                            If Not description = "" Then
                                description += ControlChars.CrLf & "Problem: " & NodeXML.SelectSingleNode("Download/Problem").InnerText
                            Else
                                description += "Problem: " & NodeXML.SelectSingleNode("Download/Problem").InnerText
                            End If
                        End If
                        If Not description = "" Then
                            If title = "" Then
                                ToolTip.SetToolTip(tv, description.Replace("&", "&&&"))
                            Else
                                ToolTip.SetToolTip(tv, tvNode.Text.Replace("&", "&&&") & ControlChars.CrLf & description.Replace("&", "&&&"))
                            End If
                        Else
                            ToolTip.SetToolTip(tv, tvNode.Text.Replace("&", "&&&"))
                        End If
                    End If
                    ToolTip.Active = True
                End If
            End If
        Else
            ToolTip.SetToolTip(tv, "")
            pathOfCurrentNode = ""
        End If
    End Sub

    Private Sub TreeView_AfterExpand(ByVal sender As Object, ByVal e As System.Windows.Forms.TreeViewEventArgs) Handles TreeView.AfterExpand, CatTreeView.AfterExpand
        ' MouseUp won't open anything while this flag is True, so a click on the expand box
        ' doesn't also open the node.
        expandedCollapsed = True
    End Sub

    Private Sub TreeView_AfterCollapse(ByVal sender As Object, ByVal e As System.Windows.Forms.TreeViewEventArgs) Handles TreeView.AfterCollapse, CatTreeView.AfterCollapse
        expandedCollapsed = True
    End Sub

    Private Sub TreeView_MouseUp(ByVal sender As Object, ByVal e As System.Windows.Forms.MouseEventArgs) Handles TreeView.MouseUp, CatTreeView.MouseUp
        If Not clickedTreeViewNode Is Nothing Then
            ' Right clicks are left to the context menu.
            If (expandedCollapsed = False) AndAlso (e.Button <> MouseButtons.Right) Then
                ' Category nodes on tab 1 are never opened.
                If (MainTab.SelectedIndex <> 1) OrElse (InStr(clickedTreeViewNode.FullPath, "\@\") <> 0) Then
                    Dim currentXmlNode As Xml.XmlNode = _Module.GetNodeFromTreeNode(clickedTreeViewNode)
                    If currentXmlNode.Name = "Channel" Then
                        ShowChannel(currentXmlNode, False)
                    Else
                        ' Items live under Channel/Items, so the channel is two levels up.
                        Dim channelXmlNode As Xml.XmlNode = currentXmlNode.ParentNode.ParentNode
                        ' A missing or blank Link falls back to showing the channel.
                        If currentXmlNode.SelectSingleNode("Link") Is Nothing Then
                            ShowChannel(channelXmlNode, False)
                        ElseIf Trim(currentXmlNode.SelectSingleNode("Link").InnerText) = "" Then
                            ShowChannel(channelXmlNode, False)
                        Else
                            If _Module.useExternalBrowser Then
                                'just open the link in the users usual browser
                                'Put in a try in case the link is duff
                                Try
                                    ' If OpenWebLink throws, the tracking below is skipped and
                                    ' only the message is shown.
                                    OpenWebLink(Trim(currentXmlNode.SelectSingleNode("Link").InnerText))
                                    'check if auto track is set, and if so mark it as being tracked and, if appropriate 
                                    'remove the New marker and set tray status
                                    If _Module.xmlSettings.DocumentElement.SelectSingleNode("AutoTrack").InnerText = "1" Then
                                        If currentXmlNode.SelectSingleNode("Status").InnerText <> "Track" Then
                                            currentXmlNode.SelectSingleNode("Status").InnerText = "Track"
                                            clickedTreeViewNode.ImageIndex = 4
                                            clickedTreeViewNode.SelectedImageIndex = 4
                                            Dim found As Boolean = False
                                            Dim testNode As Xml.XmlNode
                                            ' Every item must have a Status child, or this loop
                                            ' throws.
                                            For Each testNode In channelXmlNode.SelectSingleNode("Items").ChildNodes
                                                If (testNode.SelectSingleNode("Status").InnerText = "New") OrElse testNode.SelectSingleNode("Status").InnerText = "Change" Then
                                                    found = True
                                                End If
                                            Next
                                            If Not found Then
                                                'no items are marked as new so change the image status accordingly
                                                'tell parent that it is not changed
                                                Dim parentNode As System.Windows.Forms.TreeNode = clickedTreeViewNode.Parent
                                                If Not parentNode Is Nothing Then
                                                    parentNode.ImageIndex = 4
                                                    parentNode.SelectedImageIndex = 4
                                                    If Not parentNode.Parent Is Nothing Then 'ensure the channel above is how it should be
                                                        With parentNode.Parent
                                                            .ImageIndex = 4
                                                            Dim theseNodes As TreeNodeCollection = .Nodes
                                                            For Each thisNode As System.Windows.Forms.TreeNode In theseNodes
                                                                ' The parent's image is worked out from its
                                                                ' children. Any child with 3 makes it 3. Otherwise
                                                                ' any child with 2 turns 4 into 2. Otherwise it
                                                                ' stays 4. For example, children 4,2,4 give 2, and
                                                                ' children 2,3 give 3.
                                                                If thisNode.ImageIndex = 3 Then
                                                                    .ImageIndex = 3
                                                                ElseIf (thisNode.ImageIndex = 2) AndAlso (.ImageIndex = 4) Then
                                                                    .ImageIndex = 2
                                                                End If
                                                            Next
                                                            .SelectedImageIndex = .ImageIndex
                                                        End With
                                                    End If
                                                End If
                                                'delete the store for the new marker
                                                If Not channelXmlNode.SelectSingleNode("New") Is Nothing Then
                                                    channelXmlNode.RemoveChild(channelXmlNode.SelectSingleNode("New"))
                                                End If
                                                ' The tray icon is refreshed after the status
                                                ' change.
                                                _Module.initForm.SetTrayIcon()
                                            End If
                                        End If
                                    End If
                                Catch exp As Exception
                                    MessageBox.Show("Problem opening the link provided by the feed supplier." & ControlChars.CrLf & "Problem is: " & exp.Message, "Web page problem", MessageBoxButtons.OK, MessageBoxIcon.Error)
                                End Try
                            Else
                                'go via built in browser
                                Browser.Navigate(Trim(currentXmlNode.SelectSingleNode("Link").InnerText))
                                Browser.Focus()
                            End If
                        End If
                    End If
                End If
            End If
            ' The clicked node is selected in the tree on the current tab whether or not anything
            ' was opened.
            If MainTab.SelectedIndex = 0 Then
                TreeView.SelectedNode = clickedTreeViewNode
            Else
                CatTreeView.SelectedNode = clickedTreeViewNode
            End If
        Else
            TreeView.ContextMenu = Nothing
        End If
    End Sub

    Private Sub TreeView_KeyDown(ByVal sender As Object, ByVal e As System.Windows.Forms.KeyEventArgs) Handles TreeView.KeyDown, CatTreeView.KeyDown
        ' Only a bare Delete acts. Delete with Shift, Alt or Control is ignored.
        If (e.KeyCode = Keys.Delete) AndAlso Not e.Shift AndAlso Not e.Alt AndAlso Not e.Control Then 'ignore that item
            If MainTab.SelectedIndex = 0 Then
                ' Nothing is selected, so there is nothing to ignore.
                If TreeView.SelectedNode Is Nothing Then Exit Sub
                clickedTreeViewNode = TreeView.SelectedNode
            Else
                If CatTreeView.SelectedNode Is Nothing Then Exit Sub
                clickedTreeViewNode = CatTreeView.SelectedNode
            End If
            ' Category nodes on tab 1 can't be ignored.
            If (MainTab.SelectedIndex = 1) AndAlso (InStr(clickedTreeViewNode.FullPath, "\@\") = 0) Then Exit Sub 'its a category so cant ignore it
            ' The number of "\@\" markers in FullPath gives the node kind. On tab 0 a channel path
            ' has none and an item path has one. On tab 1 a category has none, a channel has one
            ' and an item has two, so one marker is stripped before testing again. For example,
            ' "A\@\B" is a channel and "A\@\B\@\C" is an item.
            If ((MainTab.SelectedIndex = 0) AndAlso (InStr(clickedTreeViewNode.FullPath, "\@\") = 0)) OrElse ((MainTab.SelectedIndex = 1) AndAlso (InStr(Replace(clickedTreeViewNode.FullPath, "\@\", "", 1, 1), "\@\") = 0)) Then
                'channel
                RightClickIgnore(New Object, New System.EventArgs)
                Exit Sub
            End If
            Dim currentXmlNode As XmlNode = _Module.GetNodeFromTreeNode(clickedTreeViewNode)
            ' Items already ignored are left alone. Items with an enclosure are dropped, which may
            ' offer to delete the downloaded file; other items are only ignored.
            If currentXmlNode.SelectSingleNode("Status").InnerText <> "Ignore" Then
                If Not currentXmlNode.SelectSingleNode("Enclosure") Is Nothing Then
                    ' RightClickDrop doesn't read its arguments, so placeholders are passed.
                    RightClickDrop(New Object, New System.EventArgs)
                Else
                    RightClickIgnore(New Object, New System.EventArgs)
                End If
            End If
        End If
    End Sub
#End Region

#Region " Right click items "
    Private Shared Sub OpenWebLink(ByVal link As String)
        'only web addresses are handed to the shell
        Dim target As Uri = Nothing
        ' Only absolute http or https addresses pass. File paths, relative links and other schemes
        ' throw ArgumentException, which every caller catches and reports. The shell gets the
        ' parsed AbsoluteUri, not the raw feed text.
        If Not Uri.TryCreate(link, UriKind.Absolute, target) OrElse _
            (target.Scheme <> Uri.UriSchemeHttp AndAlso target.Scheme <> Uri.UriSchemeHttps) Then
            Throw New ArgumentException("The link is not a web address: " & link)
        End If
        System.Diagnostics.Process.Start(target.AbsoluteUri)
    End Sub

    Private Sub RightClickShow(ByVal sender As Object, ByVal e As System.EventArgs)
        HandleRightClickShow(False)
    End Sub

    Private Sub RightClickShowAll(ByVal sender As Object, ByVal e As System.EventArgs)
        HandleRightClickShow(True)
    End Sub

    ''' <summary>
    ''' clickedTreeViewNode must be set before this runs. Both the context menu and the Return key
    ''' depend on that.
    ''' </summary>
    Public Sub HandleRightClickShow(ByVal ShowAll As Boolean)
        'this is a right click or the Return key being pressed - so do the show processing
        If (((MainTab.SelectedIndex = 0) AndAlso (InStr(clickedTreeViewNode.FullPath, "\@\") = 0)) OrElse _
            ((MainTab.SelectedIndex = 1) AndAlso (InStr(Replace(clickedTreeViewNode.FullPath, "\@\", "", 1, 1), "\@\") = 0))) Then
            'channel
            ShowChannel(_Module.GetNodeFromTreeNode(clickedTreeViewNode), ShowAll)
        Else
            Dim currentXmlNode As XmlNode = _Module.GetNodeFromTreeNode(clickedTreeViewNode)
            If currentXmlNode.SelectSingleNode("Link") Is Nothing Then
                ' With no usable link, the parent tree node's channel is shown instead.
                ShowChannel(_Module.GetNodeFromTreeNode(clickedTreeViewNode.Parent), ShowAll) 'open channel instead
            ElseIf Trim(currentXmlNode.SelectSingleNode("Link").InnerText) = "" Then
                ShowChannel(_Module.GetNodeFromTreeNode(clickedTreeViewNode.Parent), ShowAll) 'open channel instead
            ElseIf _Module.useExternalBrowser Then
                'just open the link in the users usual browser
                'Put in a try in case the link is duff
                Try
                    ' The link is read again from the item; it matches currentXmlNode.
                    OpenWebLink(Trim(_Module.GetNodeFromTreeNode(clickedTreeViewNode).SelectSingleNode("Link").InnerText))
                    'check if auto track is set, and if so mark it as being tracked and, if appropriate 
                    'remove the New marker and set tray status
                    If _Module.xmlSettings.DocumentElement.SelectSingleNode("AutoTrack").InnerText = "1" Then
                        Dim tmpItem As XmlNode = _Module.GetNodeFromTreeNode(clickedTreeViewNode)
                        Dim tmpChannel As XmlNode = tmpItem.ParentNode.ParentNode
                        If tmpItem.SelectSingleNode("Status").InnerText <> "Track" Then
                            tmpItem.SelectSingleNode("Status").InnerText = "Track"
                            clickedTreeViewNode.ImageIndex = 4
                            clickedTreeViewNode.SelectedImageIndex = 4
                            Dim found As Boolean = False
                            Dim testNode As Xml.XmlNode
                            For Each testNode In tmpChannel.SelectSingleNode("Items").ChildNodes
                                If (testNode.SelectSingleNode("Status").InnerText = "New") OrElse testNode.SelectSingleNode("Status").InnerText = "Change" Then
                                    found = True
                                End If
                            Next
                            If Not found Then
                                'no items are marked as new so change the image status accordingly
                                'tell parent that it is not changed
                                Dim parentNode As System.Windows.Forms.TreeNode = clickedTreeViewNode.Parent
                                If Not parentNode Is Nothing Then
                                    parentNode.ImageIndex = 4
                                    parentNode.SelectedImageIndex = 4
                                    'make sure the channel name node has the right up/down image
                                    If Not parentNode.Parent Is Nothing Then 'ensure the channel above is how it should be
                                        With parentNode.Parent
                                            .ImageIndex = 4
                                            Dim theseNodes As TreeNodeCollection = .Nodes
                                            For Each thisNode As System.Windows.Forms.TreeNode In theseNodes
                                                ' The same rule as the channel tree: 3 beats 2, and
                                                ' 2 only replaces 4. For example, children 2,4 give
                                                ' 2.
                                                If thisNode.ImageIndex = 3 Then
                                                    .ImageIndex = 3
                                                ElseIf (thisNode.ImageIndex = 2) AndAlso (.ImageIndex = 4) Then
                                                    .ImageIndex = 2
                                                End If
                                            Next
                                            .SelectedImageIndex = .ImageIndex
                                        End With
                                    End If
                                End If
                                'delete the store for the new marker
                                If Not tmpChannel.SelectSingleNode("New") Is Nothing Then
                                    tmpChannel.RemoveChild(tmpChannel.SelectSingleNode("New"))
                                End If
                                _Module.initForm.SetTrayIcon()
                            End If
                        End If
                    End If
                Catch exp As Exception
                    MessageBox.Show("Problem opening the link provided by the feed supplier." & ControlChars.CrLf & "Problem is: " & exp.Message, "Web page problem", MessageBoxButtons.OK, MessageBoxIcon.Error)
                End Try
            Else
                'go via built in browser
                Browser.Navigate(Trim(currentXmlNode.SelectSingleNode("Link").InnerText))
            End If
        End If
    End Sub

    Private Sub RightClickWebSiteOpen(ByVal sender As Object, ByVal e As System.EventArgs)
        Dim enclosureUrl As String = ""
        ' Any failure here, such as no Enclosure or no "URL" attribute (XML names are
        ' case-sensitive), leaves enclosureUrl empty. That empty value is reported as a missing
        ' enclosure.
        Try : enclosureUrl = _Module.GetNodeFromTreeNode(clickedTreeViewNode).SelectSingleNode("Enclosure").Attributes.ItemOf("URL").InnerText
        Catch exp As Exception
        End Try
        If enclosureUrl.Trim = "" Then
            MessageBox.Show("There is no enclosure associated with the item you selected.  There appears to be a problem with the feed.", "Missing enclosure", MessageBoxButtons.OK, MessageBoxIcon.Error)
        Else
            Try
                'Use default way of opening
                OpenWebLink(enclosureUrl.Trim)
            Catch exp As Exception
                MessageBox.Show("Problem opening the enclosure provided by the feed supplier." & ControlChars.CrLf & "Problem is: " & exp.Message, "Web page problem", MessageBoxButtons.OK, MessageBoxIcon.Error)
            End Try
        End If
    End Sub

    Private Sub RightClickOpen(ByVal sender As Object, ByVal e As System.EventArgs) 'open the file using the associated program
        Dim currentXmlNode As XmlNode = _Module.GetNodeFromTreeNode(clickedTreeViewNode)
        ' The file must be both recorded and present on disk. Both failures give the same message.
        If Not currentXmlNode.SelectSingleNode("Download/FullFileName") Is Nothing Then
            'check the file can be seen
            If File.Exists(currentXmlNode.SelectSingleNode("Download/FullFileName").InnerText) Then
                Call _Module.RunEnclosure(currentXmlNode.SelectSingleNode("Download/FullFileName").InnerText)
            Else
                MessageBox.Show("The file is no longer available for opening", "Can't open", MessageBoxButtons.OK, MessageBoxIcon.Error)
            End If
        Else
            MessageBox.Show("The file is no longer available for opening", "Can't open", MessageBoxButtons.OK, MessageBoxIcon.Error)
        End If
    End Sub

    Private Sub RightClickCopy(ByVal sender As Object, ByVal e As System.EventArgs) 'copy the file to a new location
        Dim currentXmlNode As XmlNode = _Module.GetNodeFromTreeNode(clickedTreeViewNode)
        If Not currentXmlNode.SelectSingleNode("Download/FullFileName") Is Nothing Then
            'check the file can be seen
            If File.Exists(currentXmlNode.SelectSingleNode("Download/FullFileName").InnerText) Then
                'this uses a folder selection dialog as the need is to specify just the directory
                Dim result As DialogResult = dlgFolderBrowser.ShowDialog()
                If result = DialogResult.OK Then 'get the target directory to copy to
                    Dim newDir As String = dlgFolderBrowser.SelectedPath
                    ' The copy keeps the recorded FileName and overwrites any file of that name in
                    ' the chosen folder. A missing FileName node throws here and is reported as a
                    ' copy failure.
                    Try : System.IO.File.Copy(currentXmlNode.SelectSingleNode("Download/FullFileName").InnerText, Path.Combine(newDir, currentXmlNode.SelectSingleNode("Download/FileName").InnerText), True)
                    Catch exp As Exception
                        MessageBox.Show("Unable to copy the file." & ControlChars.CrLf & "Problem is: " & exp.Message, "Unable to copy", MessageBoxButtons.OK, MessageBoxIcon.Error)
                    End Try
                End If
            Else
                MessageBox.Show("The file is no longer available for copying", "Can't copy", MessageBoxButtons.OK, MessageBoxIcon.Error)
            End If
        Else
            MessageBox.Show("The file is no longer available for copying", "Can't copy", MessageBoxButtons.OK, MessageBoxIcon.Error)
        End If
    End Sub

    Private Sub RightClickMove(ByVal sender As Object, ByVal e As System.EventArgs) 'move the file to a different location
        Dim currentXmlNode As XmlNode = _Module.GetNodeFromTreeNode(clickedTreeViewNode)
        If Not currentXmlNode.SelectSingleNode("Download/FullFileName") Is Nothing Then
            'check the file can be seen
            If File.Exists(currentXmlNode.SelectSingleNode("Download/FullFileName").InnerText) Then
                'use a save dialog to pick the new name and location
                Dim DownloadFile As New System.IO.FileInfo(currentXmlNode.SelectSingleNode("Download/FullFileName").InnerText)
                'sets up the standard save dialog
                With SaveFileDialog
                    ' The extension is forced onto the new name only when the file already has
                    ' one.
                    If DownloadFile.Extension <> "" Then
                        .DefaultExt = DownloadFile.Extension
                        .AddExtension = True
                    End If
                    .InitialDirectory = DownloadFile.DirectoryName
                    .FileName = DownloadFile.Name
                    .Title = "Move downloaded file"
                    .Filter = "All files|*.*"
                    .FilterIndex = 1
                    'now show it
                    If .ShowDialog() = DialogResult.OK Then
                        ' Windows paths ignore case, so choosing the same file in a different case
                        ' does nothing.
                        If .FileName.ToLower <> DownloadFile.FullName.ToLower Then
                            Dim MoveFile As FileInfo
                            Try
                                MoveFile = New System.IO.FileInfo(.FileName)
                                ' File.Move won't overwrite, so an existing target is removed
                                ' first. The XML paths below are changed only after the move
                                ' succeeds, so a failure leaves the record pointing at the
                                ' original file.
                                If MoveFile.Exists Then MoveFile.Delete()
                                System.IO.File.Move(DownloadFile.FullName, MoveFile.FullName)
                                ' Both FullFileName and FileName are updated, because Copy builds
                                ' its target name from FileName.
                                currentXmlNode.SelectSingleNode("Download/FullFileName").InnerText = MoveFile.FullName
                                currentXmlNode.SelectSingleNode("Download/FileName").InnerText = MoveFile.Name
                            Catch exp As Exception
                                MessageBox.Show("Unable to move the file." & ControlChars.CrLf & "Problem is: " & exp.Message, "Unable to move", MessageBoxButtons.OK, MessageBoxIcon.Error)
                            End Try
                        End If
                    End If
                End With
            Else
                MessageBox.Show("The file is no longer available for moving", "Can't move", MessageBoxButtons.OK, MessageBoxIcon.Error)
            End If
        Else
            MessageBox.Show("The file is no longer available for moving", "Can't move", MessageBoxButtons.OK, MessageBoxIcon.Error)
        End If
    End Sub

    Private Sub RightClickRetryOrQueue(ByVal sender As Object, ByVal e As System.EventArgs) 'queue for download or delete the drop record and queue for download
        Dim currentXmlNode As XmlNode = _Module.GetNodeFromTreeNode(clickedTreeViewNode)
        'remove the drop record if it is present 
        If Not currentXmlNode.SelectSingleNode("Download") Is Nothing Then
            ' Dropping the whole Download section clears the Drop marker, the file record and any
            ' Problem text. The file itself stays on disk.
            currentXmlNode.RemoveChild(currentXmlNode.SelectSingleNode("Download"))
        End If
        If currentXmlNode.SelectSingleNode("Force") Is Nothing Then 'mark it to be forced if already downloaded
            ' The element is created by xmlSettings, so the item must belong to that same
            ' document, or AppendChild throws. Force is added only once, so repeated retries never
            ' stack duplicates.
            Dim newNode As XmlNode = _Module.xmlSettings.CreateElement("Force")
            currentXmlNode.AppendChild(newNode)
        End If
        ' A Track status is what queues the item for download.
        If currentXmlNode.SelectSingleNode("Status").InnerText <> "Track" Then 'queue for download 
            currentXmlNode.SelectSingleNode("Status").InnerText = "Track"
        End If
        If clickedTreeViewNode.ImageIndex <> 6 Then
            ' Image 6 marks the node as queued whatever its state before.
            clickedTreeViewNode.ImageIndex = 6 'set image to queued for download
            clickedTreeViewNode.SelectedImageIndex = 6
        End If
        _Module.initForm.SetTrayIcon()
    End Sub

    Private Sub RightClickDrop(ByVal sender As Object, ByVal e As System.EventArgs) 'delete the enclosure and prevent retrying at the same time
        Dim currentXmlNode As XmlNode = _Module.GetNodeFromTreeNode(clickedTreeViewNode)
        Dim SubNode As XmlNode
        ' An item with no Download section still needs one to hold the Drop marker.
        If currentXmlNode.SelectSingleNode("Download") Is Nothing Then 'try to create the download section
            SubNode = _Module.xmlSettings.CreateElement("Download")
            currentXmlNode.AppendChild(SubNode)
        Else
            SubNode = currentXmlNode.SelectSingleNode("Download")
            'now see if the file is present and if so get rid of it
            If Not SubNode.SelectSingleNode("FullFileName") Is Nothing Then
                Dim downloadedFile As System.IO.FileInfo = New System.IO.FileInfo(SubNode.SelectSingleNode("FullFileName").InnerText)
                If downloadedFile.Exists Then
                    'check and, if OK, delete the file
                    If MessageBox.Show("Do you want to delete downloaded file:" & ControlChars.CrLf & downloadedFile.FullName & " ?", "Delete downloaded file?", MessageBoxButtons.YesNo, MessageBoxIcon.Question) = Windows.Forms.DialogResult.Yes Then
                        Try : downloadedFile.Delete()
                        Catch exp As Exception
                            ' Answering No leaves the XML untouched. Answering Yes carries on and
                            ' removes the record even though the file is still there.
                            If MessageBox.Show("Unable to delete that file." & ControlChars.CrLf & "Problem is: " & exp.Message & ControlChars.CrLf & ControlChars.CrLf & "Do you still want to drop this download?", "Can't delete", MessageBoxButtons.YesNo, MessageBoxIcon.Question) = Windows.Forms.DialogResult.No Then Exit Sub
                        End Try
                    End If
                End If
                ' The record goes whether or not the file existed or the user agreed to delete it.
                SubNode.RemoveChild(SubNode.SelectSingleNode("FullFileName"))
                ' FileName may be absent. RemoveChild(Nothing) then throws, and the empty Catch
                ' swallows it.
                Try : SubNode.RemoveChild(SubNode.SelectSingleNode("FileName"))
                Catch exp As Exception
                End Try
            End If
            ' The same applies to Problem, which is only present after a failed download.
            Try : SubNode.RemoveChild(SubNode.SelectSingleNode("Problem"))
            Catch exp As Exception
            End Try
        End If

        'create node first so that if there is a failure the Drop section won't be present
        Dim DropNode As XmlNode = _Module.xmlSettings.CreateElement("Drop")
        SubNode.AppendChild(DropNode)
        ' Without Force, an already dropped download isn't retried.
        If Not currentXmlNode.SelectSingleNode("Force") Is Nothing Then 'remove the force node to prevent unneeded retries
            currentXmlNode.RemoveChild(currentXmlNode.SelectSingleNode("Force"))
        End If
        ' Ignore keeps the item out of further downloads and out of the New count below.
        If currentXmlNode.SelectSingleNode("Status").InnerText <> "Ignore" Then 'mark as drop
            currentXmlNode.SelectSingleNode("Status").InnerText = "Ignore"
        End If
        Dim MyChannelNode As XmlNode = currentXmlNode.ParentNode.ParentNode
        'check to see if another item is marked as new, if not set channel as unchanged
        If Not MyChannelNode.SelectSingleNode("New") Is Nothing Then 'check for a new item
            Dim found As Boolean = False
            For Each testNode As XmlNode In MyChannelNode.SelectSingleNode("Items").ChildNodes
                If (testNode.SelectSingleNode("Status").InnerText = "New") OrElse (testNode.SelectSingleNode("Status").InnerText = "Change") Then 'there is still one
                    found = True
                    Exit For
                End If
            Next
            If Not found Then 'reset new tag
                MyChannelNode.RemoveChild(MyChannelNode.SelectSingleNode("New"))
            End If
        End If
        If clickedTreeViewNode.ImageIndex <> 1 Then
            ' Image 1 marks the node as dropped.
            clickedTreeViewNode.ImageIndex = 1 'set image to dropped
            clickedTreeViewNode.SelectedImageIndex = 1
        End If
        ' Unlike the other handlers shown, a drop writes the settings out straight away.
        _Module.SaveSettings()
        _Module.initForm.SetTrayIcon()
    End Sub
#End Region

#Region " Enum missed out from .Net libraries "
#End Region

End Class
