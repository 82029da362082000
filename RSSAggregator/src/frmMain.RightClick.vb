' Handles the tree view's right-click actions for channels, items and category folders. All
' handlers except Add and Help act on the shared clickedTreeViewNode, which GetNodeFromTreeNode
' maps to its element in the xmlSettings document. Track and Ignore rewrite item Status values,
' then adjust the tree icons from the bottom up: items first, then the channel, then the enclosing
' folder in the category tab. Both finish by refreshing the tray icon through initForm. Reset,
' Delete, Add and the two category actions edit the settings document and then rebuild the tree of
' the selected tab: TreeView for index 0, CatTreeView otherwise.
Option Strict On
Option Explicit On 

Imports System
Imports System.IO
Imports System.Xml
Imports System.Windows.Forms
Imports Microsoft.VisualBasic
Imports mshtml

Partial Public Class frmMain
    Inherits System.Windows.Forms.Form


    ''' <summary>
    ''' Marks a whole channel or a single item as Track, telling the two apart by the element name.
    ''' Anything that is not a Channel is treated as an item element whose parent is Items and whose
    ''' grandparent is the Channel. For a channel, only New and Change items are converted, so items
    ''' already Track or Ignore keep their state. For a single item, the status is overwritten
    ''' whatever it was.
    ''' </summary>
    Private Sub RightClickTrack(ByVal sender As System.Object, ByVal e As System.EventArgs)
        ' Set the selected node or all nodes to Track
        Dim thisNode As XmlNode = GetNodeFromTreeNode(clickedTreeViewNode)
        ' Is it a channel or item
        Dim thisItem As XmlNode
        Dim valueNode As XmlNode
        Dim childNode As TreeNode
        Dim folderNode As TreeNode
        Dim grandParentNode As TreeNode
        Dim next_node As TreeNode

        If thisNode.Name = "Channel" Then
            ' All items need to be set
            For Each thisItem In thisNode.SelectSingleNode("Items").ChildNodes
                ' An item lacking Status gets one created as Track here, so the New/Change test
                ' below leaves it unchanged and never reads Nothing.
                If thisItem.SelectSingleNode("Status") Is Nothing Then
                    ' Shouldn't happen but just in case
                    valueNode = xmlSettings.CreateElement("Status")
                    valueNode.InnerText = "Track"
                    thisItem.AppendChild(valueNode)
                End If
                If thisItem.SelectSingleNode("Status").InnerText = "New" OrElse _
                    thisItem.SelectSingleNode("Status").InnerText = "Change" Then
                    thisItem.SelectSingleNode("Status").InnerText = "Track"
                End If
            Next
            ' Remove the New node
            If thisNode.SelectSingleNode("New") IsNot Nothing Then
                ' Once every item has left New and Change, the channel's New marker is dropped
                ' without any further scan.
                thisNode.RemoveChild(thisNode.SelectSingleNode("New"))
            End If
            ' New icons to Update
            For Each childNode In clickedTreeViewNode.Nodes
                ' Only icons 0 and 2 are the new-content icons switched to 4 here; children
                ' showing 1, as set by Ignore, or any other index keep it.
                If childNode.ImageIndex = 0 Or childNode.ImageIndex = 2 Then
                    childNode.ImageIndex = 4
                    childNode.SelectedImageIndex = 4
                End If
            Next
            ' Set the node to Update
            If clickedTreeViewNode.ImageIndex <> 4 Then
                clickedTreeViewNode.ImageIndex = 4
                clickedTreeViewNode.SelectedImageIndex = 4
            End If
            ' Tab index 1 is the category view, where the channel sits under a folder whose icon
            ' summarises its channels.
            If MainTab.SelectedIndex = 1 Then
                ' In category tab, all folders
                Dim parentNode As TreeNode = clickedTreeViewNode.Parent
                ' The folder icon is recomputed from scratch. It starts at 4; any child at 3 makes
                ' it 3, and a child at 2 makes it 2 only while it is still 4. So 3 outranks 2,
                ' which outranks 4, in any order. Example: children 4, 2, 3 move it 4, then 2,
                ' then 3; children 2, 4 end at 2.
                parentNode.ImageIndex = 4
                For Each folderNode In parentNode.Nodes
                    If folderNode.ImageIndex = 3 Then
                        ' This category has a new category set so don't turn off the new icon flag
                        parentNode.ImageIndex = 3
                    ElseIf folderNode.ImageIndex = 2 AndAlso parentNode.ImageIndex = 4 Then
                        parentNode.ImageIndex = 2
                    End If
                Next
                ' The selected icon is copied afterwards so the folder looks the same when
                ' selected.
                parentNode.SelectedImageIndex = parentNode.ImageIndex
                parentNode = Nothing
            End If
        Else
            ' From here thisNode is reused for the owning Channel, two levels up through Items; an
            ' item reached here is expected to carry a Status element already, as this path does
            ' not create one.
            thisItem = thisNode
            thisNode = thisItem.ParentNode.ParentNode
            If thisItem.SelectSingleNode("Status").InnerText <> "Track" Then
                thisItem.SelectSingleNode("Status").InnerText = "Track"
            End If

            ' Set the node to Update
            If clickedTreeViewNode.ImageIndex <> 4 Then
                clickedTreeViewNode.ImageIndex = 4
                clickedTreeViewNode.SelectedImageIndex = 4
            End If

            ' Change the folder icon if required and new icon is update
            If thisNode.SelectSingleNode("New") IsNot Nothing Then
                ' The New marker is kept while any item in the channel is still New or Change, and
                ' the scan stops at the first such item. Example: statuses Track, Change, New stop
                ' at the second item and keep the marker.
                Dim foundNewStatus As Boolean = False
                For Each thisItem In thisNode.SelectSingleNode("Items").ChildNodes
                    If thisItem.SelectSingleNode("Status").InnerText = "New" OrElse _
                        thisItem.SelectSingleNode("Status").InnerText = "Change" Then
                        foundNewStatus = True
                        Exit For
                    End If
                Next
                If foundNewStatus = False Then
                    ' No very new items to be displayed
                    thisNode.RemoveChild(thisNode.SelectSingleNode("New"))
                    ' Remove the new icon
                    clickedTreeViewNode.Parent.ImageIndex = 4
                    clickedTreeViewNode.Parent.SelectedImageIndex = 4
                    ' In the category tab the channel's parent is a folder, so the same
                    ' 3-over-2-over-4 recomputation runs one level higher, on the grandparent.
                    If MainTab.SelectedIndex = 1 Then
                        ' In category tab, all folders
                        grandParentNode = clickedTreeViewNode.Parent.Parent
                        grandParentNode.ImageIndex = 4
                        For Each next_node In grandParentNode.Nodes
                            If next_node.ImageIndex = 3 Then
                                ' This category has a new category set so don't turn off the new icon flag
                                grandParentNode.ImageIndex = 3
                            ElseIf next_node.ImageIndex = 2 AndAlso grandParentNode.ImageIndex = 4 Then
                                grandParentNode.ImageIndex = 2
                            End If
                        Next
                        grandParentNode.SelectedImageIndex = grandParentNode.ImageIndex
                        grandParentNode = Nothing
                    End If
                End If
            End If
        End If

        ' Refresh the tray icon
        initForm.SetTrayIcon()

    End Sub
    ''' <summary>
    ''' Mirrors RightClickTrack with Ignore as the status and icon 1 in place of 4 for items. In the
    ''' channel path the channel node itself still ends on icon 4, and is left untouched only when
    ''' it already shows 1.
    ''' </summary>
    Private Sub RightClickIgnore(ByVal sender As System.Object, ByVal e As System.EventArgs)
        ' Set the selected node or all nodes to ignore
        Dim thisNode As XmlNode = GetNodeFromTreeNode(clickedTreeViewNode)
        ' Is it a channel or item
        Dim thisItem As XmlNode
        Dim valueNode As XmlNode
        Dim childNode As TreeNode
        Dim folderNode As TreeNode
        Dim grandParentNode As TreeNode
        Dim next_node As TreeNode

        If thisNode.Name = "Channel" Then
            ' All items need to be set
            For Each thisItem In thisNode.SelectSingleNode("Items").ChildNodes
                ' Missing Status elements are created as Ignore, which the following New/Change
                ' test then leaves as is.
                If thisItem.SelectSingleNode("Status") Is Nothing Then
                    ' Shouldn't happen but just in case
                    valueNode = xmlSettings.CreateElement("Status")
                    valueNode.InnerText = "Ignore"
                    thisItem.AppendChild(valueNode)
                End If
                If thisItem.SelectSingleNode("Status").InnerText = "New" OrElse _
                    thisItem.SelectSingleNode("Status").InnerText = "Change" Then
                    thisItem.SelectSingleNode("Status").InnerText = "Ignore"
                End If
            Next
            ' Remove the New node
            If thisNode.SelectSingleNode("New") IsNot Nothing Then
                thisNode.RemoveChild(thisNode.SelectSingleNode("New"))
            End If
            ' New icons to Ignore
            For Each childNode In clickedTreeViewNode.Nodes
                ' Child items showing the new-content icons 0 or 2 switch to the Ignore icon 1.
                If childNode.ImageIndex = 0 Or childNode.ImageIndex = 2 Then
                    childNode.ImageIndex = 1
                    childNode.SelectedImageIndex = 1
                End If
            Next
            ' Set the channel node to Update
            If clickedTreeViewNode.ImageIndex <> 1 Then
                clickedTreeViewNode.ImageIndex = 4
                clickedTreeViewNode.SelectedImageIndex = 4
            End If
            ' Same folder recomputation as in RightClickTrack: a child at 3 beats one at 2, which
            ' beats the starting 4.
            If MainTab.SelectedIndex = 1 Then
                ' In category tab, all folders
                Dim parentNode As TreeNode = clickedTreeViewNode.Parent
                parentNode.ImageIndex = 4
                For Each folderNode In parentNode.Nodes
                    If folderNode.ImageIndex = 3 Then
                        ' This category has a new category set so don't turn off the new icon flag
                        parentNode.ImageIndex = 3
                    ElseIf folderNode.ImageIndex = 2 AndAlso parentNode.ImageIndex = 4 Then
                        parentNode.ImageIndex = 2
                    End If
                Next
                parentNode.SelectedImageIndex = parentNode.ImageIndex
                parentNode = Nothing
            End If
        Else
            thisItem = thisNode
            ' thisNode becomes the Channel that owns this item, through the Items element between
            ' them.
            thisNode = thisItem.ParentNode.ParentNode
            If thisItem.SelectSingleNode("Status").InnerText <> "Ignore" Then
                thisItem.SelectSingleNode("Status").InnerText = "Ignore"
            End If

            ' Set the node to Ignore
            If clickedTreeViewNode.ImageIndex <> 1 Then
                clickedTreeViewNode.ImageIndex = 1
                clickedTreeViewNode.SelectedImageIndex = 1
            End If

            ' Change the folder icon if required and new icon is update
            If thisNode.SelectSingleNode("New") IsNot Nothing Then
                ' Any remaining New or Change item keeps the channel's New marker and its folder
                ' icons as they are.
                Dim foundNewStatus As Boolean = False
                For Each thisItem In thisNode.SelectSingleNode("Items").ChildNodes
                    If thisItem.SelectSingleNode("Status").InnerText = "New" OrElse _
                        thisItem.SelectSingleNode("Status").InnerText = "Change" Then
                        foundNewStatus = True
                        Exit For
                    End If
                Next
                If foundNewStatus = False Then
                    ' No very new items to be displayed
                    thisNode.RemoveChild(thisNode.SelectSingleNode("New"))
                    ' Remove the new icon
                    clickedTreeViewNode.Parent.ImageIndex = 4
                    clickedTreeViewNode.Parent.SelectedImageIndex = 4
                    ' Recomputes the category folder icon one level above the channel, as in the
                    ' channel path.
                    If MainTab.SelectedIndex = 1 Then
                        ' In category tab, all folders
                        grandParentNode = clickedTreeViewNode.Parent.Parent
                        grandParentNode.ImageIndex = 4
                        For Each next_node In grandParentNode.Nodes
                            If next_node.ImageIndex = 3 Then
                                ' This category has a new category set so don't turn off the new icon flag
                                grandParentNode.ImageIndex = 3
                            ElseIf next_node.ImageIndex = 2 AndAlso grandParentNode.ImageIndex = 4 Then
                                grandParentNode.ImageIndex = 2
                            End If
                        Next
                        grandParentNode.SelectedImageIndex = grandParentNode.ImageIndex
                        grandParentNode = Nothing
                    End If
                End If
            End If
        End If

        ' Refresh the tray icon
        initForm.SetTrayIcon()

    End Sub
    ''' <summary>
    ''' Requests an immediate update of the clicked channel by passing its Title attribute to
    ''' UpdateAllChannelsNow; nothing is attempted when OnTheNet reports no connection.
    ''' </summary>
    Private Sub RightClickUpdate(ByVal sender As System.Object, ByVal e As System.EventArgs)
        Dim thisNode As XmlNode = GetNodeFromTreeNode(clickedTreeViewNode)
        If OnTheNet() Then
            ' A disabled initForm.Timer is treated as an update already running. The user may
            ' retry or give up, and each retry calls Application.DoEvents so pending messages are
            ' processed before the timer is checked again.
            While initForm.Timer.Enabled = False
                If MessageBox.Show("The Aggregator is currently updating one or more channels.  " & _
                    "Do you want to try your update request again?", "Try again?", _
                    MessageBoxButtons.YesNo, MessageBoxIcon.Question) = DialogResult.No Then
                    Return
                Else
                    Application.DoEvents()
                End If
            End While
            ' Update now
            UpdateAllChannelsNow(thisNode.Attributes("Title").Value, True)
        Else
            MessageBox.Show("You do not currently have an Internet connection.", "No Internet", _
                MessageBoxButtons.OK, MessageBoxIcon.Error)
        End If
    End Sub
    ''' <summary>
    ''' Wipes a channel's stored history after confirmation. Every child of Items is removed, and
    ''' the optional Alert, New, LastRead, CheckDue, LastModified and ETag elements are dropped,
    ''' leaving the channel's other settings in place. Answering No returns before anything changes.
    ''' </summary>
    Private Sub RightClickReset(ByVal sender As System.Object, ByVal e As System.EventArgs)
        Dim thisNode As XmlNode = GetNodeFromTreeNode(clickedTreeViewNode)
        If MessageBox.Show("This action will replace all the history for channel: " & _
            thisNode.Attributes("Title").Value & "." & vbNewLine & _
            "All change, track and ignore states will be lost.  Are you sure?", _
            "Are you sure?", MessageBoxButtons.YesNo, MessageBoxIcon.Question) _
            = Windows.Forms.DialogResult.No Then Return
        ' Delete the all items
        thisNode.SelectSingleNode("Items").RemoveAll()
        ' Remove all the extra nodes if they exist
        If thisNode.SelectSingleNode("Alert") IsNot Nothing Then
            ' Each element is looked up before removal because passing Nothing to RemoveChild
            ' would throw.
            thisNode.RemoveChild(thisNode.SelectSingleNode("Alert"))
        End If
        If thisNode.SelectSingleNode("New") IsNot Nothing Then
            thisNode.RemoveChild(thisNode.SelectSingleNode("New"))
        End If
        If thisNode.SelectSingleNode("LastRead") IsNot Nothing Then
            thisNode.RemoveChild(thisNode.SelectSingleNode("LastRead"))
        End If
        If thisNode.SelectSingleNode("CheckDue") IsNot Nothing Then
            thisNode.RemoveChild(thisNode.SelectSingleNode("CheckDue"))
        End If
        If thisNode.SelectSingleNode("LastModified") IsNot Nothing Then
            thisNode.RemoveChild(thisNode.SelectSingleNode("LastModified"))
        End If
        If thisNode.SelectSingleNode("ETag") IsNot Nothing Then
            thisNode.RemoveChild(thisNode.SelectSingleNode("ETag"))
        End If
        ' Refresh the treeview
        If MainTab.SelectedIndex = 0 Then
            ' The current tab's tree is rebuilt from the document because the channel's items and
            ' markers have changed.
            RefreshTreeView(TreeView, True)
        Else
            RefreshCatTreeView(CatTreeView, True)
        End If
        ' Refresh the tray icon
        initForm.SetTrayIcon()
    End Sub
    ''' <summary>
    ''' Removes the clicked channel from the Channels element under the document root after a Yes.
    ''' The removal needs thisNode to be a direct child of that Channels element, since RemoveChild
    ''' throws otherwise.
    ''' </summary>
    Private Sub RightClickDelete(ByVal sender As System.Object, ByVal e As System.EventArgs)
        Dim thisNode As XmlNode = GetNodeFromTreeNode(clickedTreeViewNode)
        If MessageBox.Show("This action will delete channel: '" & _
            thisNode.Attributes("Title").Value & "' from the Aggregator including all the history." _
            & vbNewLine & "All information about the channel will be lost.  Are you sure?", _
            "Are you sure?", MessageBoxButtons.YesNo, MessageBoxIcon.Question) _
            = Windows.Forms.DialogResult.No Then Return
        ' Delete the channel - this is a drastic action
        xmlSettings.DocumentElement.SelectSingleNode("Channels").RemoveChild(thisNode)
        ' Refresh the treeview
        If MainTab.SelectedIndex = 0 Then
            RefreshTreeView(TreeView, True)
        Else
            RefreshCatTreeView(CatTreeView, True)
        End If
        ' Refresh the tray icon
        initForm.SetTrayIcon()
    End Sub
    ''' <summary>
    ''' Shows a fresh frmAddChannel modally through the addChannel field and disposes it once
    ''' closed; the current tab's tree is rebuilt whatever the dialog result.
    ''' </summary>
    Private Sub RightClickAdd(ByVal sender As System.Object, ByVal e As System.EventArgs)
        addChannel = New frmAddChannel
        addChannel.ShowDialog()
        addChannel.Dispose()
        If MainTab.SelectedIndex = 0 Then
            RefreshTreeView(TreeView, True)
        Else
            RefreshCatTreeView(CatTreeView, True)
        End If
    End Sub
    Private Sub RightClickViewFeed(ByVal sender As System.Object, ByVal e As System.EventArgs)
        ' Get the xml location of the channel feed and open it in the default browser
        Dim thisNode As XmlNode = GetNodeFromTreeNode(clickedTreeViewNode)
        ' A missing xmlURL element and a target the shell cannot open both land in the Catch and
        ' are shown to the user rather than propagated.
        Try
            Process.Start(thisNode.SelectSingleNode("xmlURL").InnerText)
        Catch ex As Exception
            MessageBox.Show("Problem opening the link provided by the feed supplier." & _
                vbNewLine & _
                "Problem is: " & ex.Message, _
                "Web page problem", MessageBoxButtons.OK, MessageBoxIcon.Error)
        End Try

    End Sub
    ''' <summary>
    ''' Renames a category across all channels. After frmRecategorise closes with OK, the new name
    ''' is read from exchangeCategory and written into each Category element that matches the
    ''' clicked folder's text.
    ''' </summary>
    Private Sub RightClickRenameCategory(ByVal sender As System.Object, ByVal e As System.EventArgs)
        Dim recategoriseForm As Form = New frmRecategorise
        If recategoriseForm.ShowDialog() = DialogResult.OK Then
            ' This skip test is case-sensitive while the match below is not, so a change of case
            ' alone still goes through. Example: folder 'news' renamed to 'News' passes here, and
            ' every Category reading news, NEWS or News becomes 'News'.
            If clickedTreeViewNode.Text <> exchangeCategory Then
                ' Start the rename process
                Dim thisNode As XmlNode
                ' The match ignores case, as the category tree groups names. Channels without a
                ' Category element are not touched.
                For Each thisNode In xmlSettings.DocumentElement.SelectNodes("Channels/Channel/Category")
                    If UCase(thisNode.InnerText) = UCase(clickedTreeViewNode.Text) Then
                        thisNode.InnerText = exchangeCategory
                    End If
                Next
            End If
            ' The tree is rebuilt on OK even when the name was unchanged.
            If MainTab.SelectedIndex = 0 Then
                RefreshTreeView(TreeView, True)
            Else
                RefreshCatTreeView(CatTreeView, True)
            End If
        End If
        ' The dialog is disposed whether or not OK was chosen.
        recategoriseForm.Dispose()
    End Sub
    ''' <summary>
    ''' Moves one channel to the category held in exchangeCategory once the dialog returns OK. If
    ''' the channel has no Category element, one is created at the end of the channel element.
    ''' </summary>
    Private Sub RightClickChangeCategory(ByVal sender As System.Object, ByVal e As System.EventArgs)
        Dim recategoriseForm As Form = New frmRecategorise
        If recategoriseForm.ShowDialog() = DialogResult.OK Then
            ' Start the rename process.  Find the xmlnode
            Dim thisNode As XmlNode = GetNodeFromTreeNode(clickedTreeViewNode)
            Dim valueNode As XmlNode
            If thisNode.SelectSingleNode("Category") Is Nothing Then
                ' Add the category node
                valueNode = xmlSettings.CreateElement("Category")
                valueNode.InnerText = exchangeCategory
                thisNode.AppendChild(valueNode)
            Else
                ' Just change the current item
                thisNode.SelectSingleNode("Category").InnerText = exchangeCategory
            End If
            ' The current tab's tree is rebuilt from the edited document.
            If MainTab.SelectedIndex = 0 Then
                RefreshTreeView(TreeView, True)
            Else
                RefreshCatTreeView(CatTreeView, True)
            End If
        End If
        ' Disposed on every path, including Cancel, since the form was only shown modally.
        recategoriseForm.Dispose()
    End Sub
    ''' <summary>
    ''' Opens the RSSAggregator.chm help file from the application's startup folder at the
    ''' Navigating.htm topic, with this form as the parent window.
    ''' </summary>
    Private Sub RightClickHelp(ByVal sender As System.Object, ByVal e As System.EventArgs)
        Help.ShowHelp(Me, Path.Combine(Application.StartupPath, "RSSAggregator.chm"), _
            "Navigating.htm")
    End Sub

End Class
