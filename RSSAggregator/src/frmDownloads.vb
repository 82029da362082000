' Lists every feed item in the shared xmlSettings document that has an enclosure, with a status
' line worked out from the item's XML, and lets the user queue, drop, reinstate, reload, cancel,
' open, copy or move those downloads. All state lives in xmlSettings: each action edits the item's
' Download, Force and Status children, then ShowDownloads rebuilds the list. GetStatus turns those
' children into status text and button states. FindItem links a list row back to its XML node by
' rebuilding the "Channel / Item" text used as the row label, so that label format must match in
' both places. Window geometry, column widths and the three hide filters are read from xmlSettings
' on load and written back on closing.
Option Strict On
Option Explicit On 

Imports System
Imports System.IO
Imports System.Web
Imports System.Xml
Imports System.Drawing
Imports System.ComponentModel

Public Class frmDownloads
    Inherits System.Windows.Forms.Form

    ''' <summary>
    ''' True until the end of the Load handler. The three filter CheckedChanged handlers test it, so
    ''' setting the checkboxes from saved settings does not rebuild the list before the single
    ''' explicit ShowDownloads call.
    ''' </summary>
    Dim formLoading As Boolean = True

    ''' <summary>
    ''' Marks the window as showing, adjusts fonts, restores geometry and filters, and only then
    ''' builds the list. The checkboxes must be set before ShowDownloads because it reads them.
    ''' </summary>
    Private Sub frmDownloads_Load(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles MyBase.Load

        downloadShowing = True

        'Change fonts if Vista or better
        If System.Environment.OSVersion.Version.Major >= 6 Then
            ' Any failure while creating or assigning the fonts is swallowed, so the form still
            ' opens with its designer fonts.
            Try 'Just in case...
                ' The bold 10-point font goes to the two heading labels. tmpFont is then replaced
                ' by a regular 9-point font that every control below shares.
                Dim tmpFont As New Font("Segoe UI", 10, FontStyle.Bold)
                labCurrentDownload.Font = tmpFont
                labWhatsShowing.Font = tmpFont
                tmpFont = New Font("Segoe UI", 9)
                btnCancel.Font = tmpFont
                btnCopy.Font = tmpFont
                btnDrop.Font = tmpFont
                btnHelp.Font = tmpFont
                btnHide.Font = tmpFont
                btnMove.Font = tmpFont
                btnOpen.Font = tmpFont
                btnQueue.Font = tmpFont
                btnRefresh.Font = tmpFont
                btnReload.Font = tmpFont
                btnResetProblems.Font = tmpFont
                listDLs.Font = tmpFont
                cbHideDownloaded.Font = tmpFont
                cbHideDropped.Font = tmpFont
                cbHideNotAvailable.Font = tmpFont
                capChannel.Font = tmpFont
                capDirectory.Font = tmpFont
                capItem.Font = tmpFont
                capProgress.Font = tmpFont
                capTimeToComplete.Font = tmpFont
            Catch ex As Exception
            End Try
        End If

        Dim rootNode As XmlElement = xmlSettings.DocumentElement
        ' With no saved DownloadsWindow node, the designer size is kept and the window is offset
        ' 10 pixels down and right from the main window when that is showing. The Closing handler
        ' always creates all six children read below, so they are expected to be present and
        ' numeric for CInt.
        If rootNode.SelectSingleNode("DownloadsWindow") Is Nothing Then
            If mainShowing = True Then
                Me.Top = mainForm.Top + 10
                Me.Left = mainForm.Left + 10
            End If
        Else
            Dim branchNode As XmlNode = rootNode.SelectSingleNode("DownloadsWindow")
            Me.Width = CInt(branchNode.SelectSingleNode("FormWidth").InnerText)
            Me.Height = CInt(branchNode.SelectSingleNode("FormHeight").InnerText)
            Me.Top = CInt(branchNode.SelectSingleNode("FormTop").InnerText)
            Me.Left = CInt(branchNode.SelectSingleNode("FormLeft").InnerText)
            Me.listDLs.Columns(0).Width = CInt(branchNode.SelectSingleNode("FormColumn1").InnerText)
            Me.listDLs.Columns(1).Width = CInt(branchNode.SelectSingleNode("FormColumn2").InnerText)
            branchNode = Nothing
        End If

        ' No DownloadControl node means downloads have not been configured, so the progress
        ' captions are reused to tell the user instead of showing progress.
        If rootNode.SelectSingleNode("DownloadControl") Is Nothing Then
            Me.capDirectory.Visible = True
            Me.capDirectory.Text = "The Aggregator is not set up to process downloads"
            Me.capProgress.Visible = True
            Me.capProgress.Text = "Click 'Tools' and 'Options' from the main screen to do that"
        End If

        ' Each hide filter is a presence-only element under the root: if the element exists the
        ' box is checked, and its content is ignored. Setting Checked to True here raises
        ' CheckedChanged, which is why formLoading is still True.
        If rootNode.SelectSingleNode("downloadsHideDownloaded") Is Nothing Then
            cbHideDownloaded.Checked = False
        Else
            cbHideDownloaded.Checked = True
        End If
        If rootNode.SelectSingleNode("downloadsHideNotAvailable") Is Nothing Then
            cbHideNotAvailable.Checked = False
        Else
            cbHideNotAvailable.Checked = True
        End If
        If rootNode.SelectSingleNode("downloadsHideDropped") Is Nothing Then
            cbHideDropped.Checked = False
        Else
            cbHideDropped.Checked = True
        End If

        rootNode = Nothing

        ShowDownloads()

        ' Cleared only after the first build, so from here on each checkbox click rebuilds the
        ' list.
        formLoading = False

    End Sub

    ''' <summary>
    ''' A plain Delete with no modifier keys acts as a click on Drop. It goes through the same
    ''' selection check, prompts and drop/reinstate toggle.
    ''' </summary>
    Private Sub listDLs_KeyDown(ByVal sender As Object, ByVal e As System.Windows.Forms.KeyEventArgs) Handles listDLs.KeyDown
        If e.KeyCode = Keys.Delete And e.Shift = False And e.Alt = False And e.Control = False Then
            btnDrop.PerformClick()
        End If
    End Sub

    ''' <summary>
    ''' downloadShowing is cleared before Close, and the Closing handler clears it again, so the
    ''' flag ends False however the form is closed.
    ''' </summary>
    Private Sub btnHide_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles btnHide.Click
        downloadShowing = False
        Me.Close()
    End Sub

    ''' <summary>
    ''' Rebuilds the list from scratch. Every item with an Enclosure child in every channel gets a
    ''' row labelled "channel title / item title", with both titles trimmed and passed through
    ''' PlainText. Each row gets an icon from its Download children and a status from GetStatus, and
    ''' the three checkboxes filter the rows. Buttons are reset because the old selection is lost;
    ''' the re-selection at the end raises SelectedIndexChanged, which sets them again.
    ''' </summary>
    Public Sub ShowDownloads()

        Me.Cursor = Cursors.WaitCursor

        'Remember selected entry (if there was one) so we can re-select it later
        Dim reselectItem As Integer = -1
        ' SelectedIndices(0) throws when nothing is selected, which leaves -1. The stored value is
        ' a position, not an item, so after a filter change the same index can land on a different
        ' row.
        Try
            reselectItem = listDLs.SelectedIndices(0)
        Catch ex As Exception
            'Whatever (most likely cause is nothing selected in the first place)
        End Try

        'Blank down item details
        listDLs.Items.Clear()
        btnQueue.Enabled = False
        btnDrop.Enabled = False
        btnDrop.Text = "Drop"
        btnReload.Enabled = False
        btnOpen.Enabled = False
        btnCopy.Enabled = False
        btnMove.Enabled = False
        ' Reset Problems stays hidden until the scan below meets an item with a Download/Problem
        ' node.
        btnResetProblems.Visible = False

        'To prevent screen flashing...
        listDLs.BeginUpdate()

        'Go through all feeds
        For Each channelNode As XmlNode In xmlSettings.DocumentElement.SelectSingleNode("Channels").ChildNodes()

            'Go through all items in each feed
            For Each itemNode As XmlNode In channelNode.SelectSingleNode("Items").ChildNodes()

                'Only process items for which there are downloads
                If Not itemNode.SelectSingleNode("Enclosure") Is Nothing Then

                    'Item information
                    Dim lvItem As New _
                        ListViewItem(PlainText(Trim(channelNode.Attributes.GetNamedItem("Title").Value)) & _
                        " / " & PlainText(Trim(itemNode.SelectSingleNode("Title").InnerText)))
                    ' Icon index 2 marks a problem, 1 a dropped download and 0 anything else. A
                    ' problem wins when both Problem and Drop exist. When Hide dropped is checked,
                    ' dropped items are skipped here, before GetStatus is called.
                    If Not itemNode.SelectSingleNode("Download/Problem") Is Nothing Then
                        lvItem.ImageIndex = 2
                        btnResetProblems.Visible = True
                    ElseIf Not itemNode.SelectSingleNode("Download/Drop") Is Nothing Then
                        If cbHideDropped.Checked Then Continue For
                        lvItem.ImageIndex = 1
                    Else
                        lvItem.ImageIndex = 0
                    End If

                    'Only add the item to the list if we're allowed to
                    Dim itemStatus As String = GetStatus(lvItem, False)
                    ' The filters depend on the exact status strings from GetStatus. "Dropped" is
                    ' hidden by Hide dropped, anything starting "Local copy is" is hidden when
                    ' either Hide downloaded or Hide not available is checked, and "Downloaded
                    ' to..." is hidden by Hide downloaded. Example: a downloaded file that was
                    ' later deleted shows "Local copy is not available" and disappears when either
                    ' box is checked. Rewording these strings in GetStatus would change what the
                    ' filters hide.
                    If itemStatus <> "Dropped" OrElse Not cbHideDropped.Checked Then
                        If Not itemStatus.StartsWith("Local copy is") OrElse (Not cbHideDownloaded.Checked AndAlso Not cbHideNotAvailable.Checked) Then
                            If Not itemStatus.StartsWith("Downloaded to") OrElse Not cbHideDownloaded.Checked Then
                                lvItem.SubItems.Add(itemStatus)
                                listDLs.Items.Add(lvItem)
                            End If
                        End If
                    End If

                End If

            Next

        Next

        'Update screen
        listDLs.EndUpdate()

        'Re-set focus on list
        listDLs.Focus()

        'Re-select item
        If reselectItem <> -1 AndAlso reselectItem < listDLs.Items.Count Then
            listDLs.Items(reselectItem).Selected = True
            listDLs.Items(reselectItem).Focused = True
            listDLs.Select()
            listDLs.Items(reselectItem).EnsureVisible()
        ElseIf listDLs.Items.Count > 0 Then
            listDLs.Items(0).Selected = True
            listDLs.Select()
        End If

        Cursor = Cursors.Default

    End Sub

    ''' <summary>
    ''' Works out a status line for the item named by lvItem.Text. When UpdateButtons is True, it
    ''' also enables only the buttons that fit that status. Items with no Download child are sorted
    ''' by whether they will be fetched (Force, automatic downloads, size under ImmediateLimit, time
    ''' window). Items with one are sorted into downloaded, missing file, problem or dropped.
    ''' Returns Nothing when FindItem finds no matching node.
    ''' </summary>
    Public Function GetStatus(ByVal lvItem As ListViewItem, ByVal UpdateButtons As Boolean) As String

        ' Starts from Drop enabled and everything else disabled. The branches below switch on what
        ' applies.
        If UpdateButtons Then
            btnQueue.Enabled = False
            btnDrop.Enabled = True
            btnDrop.Text = "Drop"
            btnReload.Enabled = False
            btnOpen.Enabled = False
            btnCopy.Enabled = False
            btnMove.Enabled = False
        End If

        'Get immediate limit, if there is one
        Dim immediateLimit As Integer = 0
        If Not xmlSettings.DocumentElement.SelectSingleNode("DownloadControl/ImmediateLimit") Is Nothing Then
            immediateLimit = CInt(xmlSettings.DocumentElement.SelectSingleNode("DownloadControl/ImmediateLimit").InnerText)
        End If

        'Get item node
        Dim ourItem As XmlNode = FindItem(lvItem.Text)
        If Not ourItem Is Nothing Then
            Dim ItemNode As XmlNode = ourItem
            With ItemNode

                'Check the enclosure is valid
                If ItemNode.SelectSingleNode("Enclosure").Attributes.GetNamedItem("URL").Value = "" Then
                    Return "Feed is invalid - URL is missing"
                ' No Download child means the item has not been fetched, cancelled or dropped. It
                ' counts as automatic when allowAutomaticDownloads is set or its known Size is
                ' below ImmediateLimit. Example: with a limit of 500000, Size 300000 is automatic,
                ' while Size 800000 becomes a manual download unless forced. An empty Size never
                ' qualifies under the limit.
                ElseIf .SelectSingleNode("Download") Is Nothing Then
                    ' A Force child, added by Queue, Reload or Reset Problems, means queued
                    ' regardless of size or time window.
                    If Not .SelectSingleNode("Force") Is Nothing Then
                        If UpdateButtons Then btnDrop.Enabled = True
                        Return "Queued for downloading"
                    ElseIf allowAutomaticDownloads OrElse _
                        (ItemNode.SelectSingleNode("Enclosure").Attributes.GetNamedItem("Size").InnerText <> "" AndAlso _
                        CLng(ItemNode.SelectSingleNode("Enclosure").Attributes.GetNamedItem("Size").InnerText) < immediateLimit) Then

                        'Item will be automatically downloaded - check if within time limit...
                        If xmlSettings.DocumentElement.SelectSingleNode("DownloadControl/TimeLimitFrom") Is Nothing OrElse WithinTimeLimit() Then
                            'Yes - it'll get downloaded when the system gets round to it
                            If UpdateButtons Then btnDrop.Enabled = True
                            ' With no TimeLimitFrom setting there is no window to wait for.
                            ' Otherwise WithinTimeLimit decides between queued now and due later.
                            Return "Queued for downloading"
                        Else
                            'No - it'll get downloaded after the time limit kicks in
                            If UpdateButtons Then
                                ' Outside the time window, Queue is offered so the user can force
                                ' the download at once.
                                btnQueue.Enabled = True
                                btnDrop.Enabled = True
                            End If
                            If ItemNode.SelectSingleNode("Enclosure").Attributes.GetNamedItem("Size").InnerText <> "" Then
                                ' Size is in bytes and shown in kilobytes: CLng(...)/1024 gives a
                                ' Double, CInt rounds it to an integer and Format adds thousands
                                ' separators. Example: Size 2097152 gives 2048, shown as "2,048K
                                ' due for downloading after " followed by the TimeLimitFrom text
                                ' as stored.
                                Return Format(CInt(CLng(ItemNode.SelectSingleNode("Enclosure").Attributes.GetNamedItem("Size").InnerText) / 1024), "#,##0") & _
                                "K due for downloading after " & xmlSettings.DocumentElement.SelectSingleNode("DownloadControl/TimeLimitFrom").InnerText
                            Else
                                Return "Download of unknown size due after " & xmlSettings.DocumentElement.SelectSingleNode("DownloadControl/TimeLimitFrom").InnerText
                            End If
                        End If

                    Else
                        'Won't get downloaded without a force
                        If UpdateButtons Then
                            ' Queue is the only way to fetch a manual download. The kilobyte
                            ' formatting is the same as above.
                            btnQueue.Enabled = True
                            btnDrop.Enabled = True
                        End If
                        If ItemNode.SelectSingleNode("Enclosure").Attributes.GetNamedItem("Size").InnerText <> "" Then
                            Return "Manual download " & Format(CInt(CLng(ItemNode.SelectSingleNode("Enclosure").Attributes.GetNamedItem("Size").InnerText) / 1024), "#,##0") & "K"
                        Else
                            Return "Manual download (unknown size)"
                        End If
                    End If
                ElseIf UpdateButtons AndAlso Not .SelectSingleNode("Download/Drop") Is Nothing Then
                    ' A Download/Drop child switches the Drop button to reinstate. Execution then
                    ' continues to the checks below, which normally end at "Dropped" because
                    ' dropping removes FullFileName and Problem.
                    btnDrop.Text = "Reins."
                End If

                'Has the download been completed?
                If Not ItemNode.SelectSingleNode("Download/FullFileName") Is Nothing Then
                    If File.Exists(ItemNode.SelectSingleNode("Download/FullFileName").InnerText) Then
                        If UpdateButtons Then
                            btnReload.Enabled = True
                            btnOpen.Enabled = True
                            btnCopy.Enabled = True
                            btnMove.Enabled = True
                        End If
                        Return "Downloaded to " & ItemNode.SelectSingleNode("Download/FullFileName").InnerText
                    Else
                        ' Only Reload is offered for a missing local copy, since Open, Copy and
                        ' Move all need the file.
                        If UpdateButtons Then btnReload.Enabled = True
                        Return "Local copy is not available"
                    End If
                ElseIf Not ItemNode.SelectSingleNode("Download/Problem") Is Nothing Then
                    If UpdateButtons Then btnReload.Enabled = True
                    ' The Problem text itself becomes the status, for example "Download was
                    ' cancelled" from the Cancel button.
                    Return ItemNode.SelectSingleNode("Download/Problem").InnerText
                Else
                    'item has been dropped
                    Return "Dropped"
                End If

            End With

        Else
            'Default - shouldn't get here but just in case...
            Return Nothing
        End If

    End Function

    ''' <summary>
    ''' Recomputes the selected item's status with button updates, so the buttons match the XML at
    ''' selection time. If the result differs from the row's second column, the row is out of date;
    ''' the user is told to refresh rather than the row being updated in place.
    ''' </summary>
    Private Sub listDLs_SelectedIndexChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles listDLs.SelectedIndexChanged

        'Identify which item has been selected
        Dim itemStatus As String

        If listDLs.SelectedIndices.Count = 0 Then
            btnQueue.Enabled = False
            btnDrop.Enabled = False
            btnDrop.Text = "Drop"
            btnReload.Enabled = False
            btnOpen.Enabled = False
            btnCopy.Enabled = False
            btnMove.Enabled = False
        Else
            itemStatus = GetStatus(listDLs.Items(listDLs.SelectedIndices(0)), True)
            If itemStatus <> listDLs.Items(listDLs.SelectedIndices(0)).SubItems(1).Text Then
                MessageBox.Show("The status of this item has changed.  Click 'Refresh' to see an update.", _
                "Status Change", MessageBoxButtons.OK, MessageBoxIcon.Information)
            End If
        End If

    End Sub

    ''' <summary>
    ''' Cancels the download named in the progress captions, not the list selection. The item is
    ''' found from capChannel and capItem joined with " / ", the same key format FindItem builds. An
    ''' empty channel caption means no download is in progress.
    ''' </summary>
    Private Sub btnCancel_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles btnCancel.Click

        Dim NewNode, SubNode As XmlNode

        If capChannel.Text = "" Then
            MessageBox.Show("There is no download in progress.", "Can't cancel", MessageBoxButtons.OK, MessageBoxIcon.Error)
        Else
            Dim ItemNode As XmlNode = FindItem(capChannel.Text & " / " & capItem.Text)
            If ItemNode Is Nothing Then
                MessageBox.Show("Can't find that download.", "Can't cancel", MessageBoxButtons.OK, MessageBoxIcon.Error)
            ElseIf Not ItemNode.SelectSingleNode("Download") Is Nothing Then
                MessageBox.Show("The download has already completed.", "Can't cancel", MessageBoxButtons.OK, MessageBoxIcon.Error)
            Else
                ' Cancelling writes a Download/Problem node rather than deleting anything.
                ' GetStatus then reports "Download was cancelled", ShowDownloads shows the problem
                ' icon, and Reload or Reset Problems can requeue it. Force is removed so the item
                ' is not queued again. The list is not rebuilt here.
                NewNode = xmlSettings.CreateElement("Download")
                SubNode = xmlSettings.CreateElement("Problem")
                SubNode.InnerText = "Download was cancelled"
                NewNode.AppendChild(SubNode)
                ItemNode.AppendChild(NewNode)
                If Not ItemNode.SelectSingleNode("Force") Is Nothing Then ItemNode.RemoveChild(ItemNode.SelectSingleNode("Force"))
            End If

        End If

    End Sub

    Private Sub btnRefresh_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles btnRefresh.Click
        ShowDownloads()
    End Sub

    ''' <summary>
    ''' Scans the same channels and enclosure items as ShowDownloads and rebuilds each label with
    ''' the same trimming and PlainText. The first match in document order is returned, so two items
    ''' with identical channel and item titles resolve to the earlier one.
    ''' </summary>
    Public Function FindItem(ByVal ItemDescription As String) As XmlNode
        'Locates the item  in xmlSettings based on the information
        'in ItemDescription, for example "Channel name / Item name"
        'Returns the item node, or Nothing if nothing found

        For Each channelNode As XmlNode In xmlSettings.DocumentElement.SelectSingleNode("Channels").ChildNodes()
            For Each itemNode As XmlNode In channelNode.SelectSingleNode("Items").ChildNodes()
                If Not itemNode.SelectSingleNode("Enclosure") Is Nothing Then
                    With itemNode
                        If ItemDescription = PlainText( _
                        Trim(channelNode.Attributes.GetNamedItem("Title").Value)) & _
                        " / " & PlainText(Trim(.SelectSingleNode("Title").InnerText)) _
                        Then
                            Return itemNode
                        End If
                    End With
                End If
            Next
        Next
        Return Nothing

    End Function

    ''' <summary>
    ''' Toggles the selected item between dropped and tracked, depending on whether a Download/Drop
    ''' child exists.
    ''' </summary>
    Private Sub btnDrop_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles btnDrop.Click

        Dim NewNode, SubNode As XmlNode

        If listDLs.SelectedIndices.Count = 0 Then
            MessageBox.Show("You have not selected an item to drop/reinstate.", "Can't drop/reinstate", MessageBoxButtons.OK, MessageBoxIcon.Error)
        Else
            Dim ItemNode As XmlNode = FindItem(listDLs.Items(listDLs.SelectedIndices(0)).Text)
            If ItemNode Is Nothing Then
                MessageBox.Show("Can't find that download.", "Can't drop", MessageBoxButtons.OK, MessageBoxIcon.Error)
            Else

                ' Reinstating removes the whole Download node, Drop included. The item returns to
                ' the not-yet-downloaded state that GetStatus sorts by Force, size and time limit,
                ' and its Status goes back to Track.
                If Not ItemNode.SelectSingleNode("Download/Drop") Is Nothing Then

                    'Unmark item as dropped            
                    ItemNode.RemoveChild(ItemNode.SelectSingleNode("Download"))
                    If Not ItemNode.SelectSingleNode("Force") Is Nothing Then ItemNode.RemoveChild(ItemNode.SelectSingleNode("Force"))
                    If ItemNode.SelectSingleNode("Status").InnerText <> "Track" Then ItemNode.SelectSingleNode("Status").InnerText = "Track"
                    ' When the main window is showing, only the tree for its current tab is
                    ' refreshed (tab 0 TreeView, tab 1 CatTreeView) so it reflects the changed
                    ' Status.
                    If mainShowing Then
                        If mainForm.MainTab.SelectedIndex = 0 Then
                            RefreshTreeView(mainForm.TreeView, True)
                        ElseIf mainForm.MainTab.SelectedIndex = 1 Then
                            RefreshCatTreeView(mainForm.CatTreeView, True)
                        End If
                    End If

                Else

                    'Mark item as dropped

                    'Remove any downloaded file, etc...
                    If ItemNode.SelectSingleNode("Download") Is Nothing Then
                        NewNode = xmlSettings.CreateElement("Download")
                        ItemNode.AppendChild(NewNode)
                    Else
                        NewNode = ItemNode.SelectSingleNode("Download")
                        If Not NewNode.SelectSingleNode("FullFileName") Is Nothing Then
                            Dim DownloadedFile As New FileInfo(NewNode.SelectSingleNode("FullFileName").InnerText)
                            If DownloadedFile.Exists Then
                                ' The file is deleted only if the user agrees. If deletion fails,
                                ' the user may still continue with the drop; answering No leaves
                                ' the XML untouched.
                                If MessageBox.Show( _
                                    "Do you want to delete downloaded file:" & vbCrLf & DownloadedFile.FullName & " ?", _
                                    "Delete downloaded file?", MessageBoxButtons.YesNo, _
                                    MessageBoxIcon.Question) = DialogResult.Yes Then
                                    Try
                                        DownloadedFile.Delete()
                                    Catch ex As Exception
                                        If MessageBox.Show( _
                                        "Unable to delete that file." & vbCrLf & "Problem is: " & ex.Message & vbCrLf & vbCrLf & _
                                        "Do you still want to drop this download?", "Can't delete", _
                                        MessageBoxButtons.YesNo, MessageBoxIcon.Question) = _
                                        DialogResult.No Then
                                            Exit Sub
                                        End If
                                    End Try
                                End If
                            End If
                            ' FullFileName is removed whether or not the file was deleted, so a
                            ' kept file is no longer tracked and GetStatus falls through to
                            ' "Dropped".
                            NewNode.RemoveChild(NewNode.SelectSingleNode("FullFileName"))
                            ' FileName and Problem are removed inside Try blocks, so an item
                            ' lacking either still gets dropped.
                            Try
                                NewNode.RemoveChild(NewNode.SelectSingleNode("FileName"))
                            Catch ex As Exception
                            End Try
                        End If
                        Try
                            NewNode.RemoveChild(NewNode.SelectSingleNode("Problem"))
                        Catch ex As Exception
                        End Try
                    End If

                    'Add marker node...
                    SubNode = xmlSettings.CreateElement("Drop")
                    NewNode.AppendChild(SubNode)

                    If Not ItemNode.SelectSingleNode("Force") Is Nothing Then ItemNode.RemoveChild(ItemNode.SelectSingleNode("Force"))
                    ' Force is removed so a dropped item is not fetched, and Status becomes
                    ' Ignore.
                    If ItemNode.SelectSingleNode("Status").InnerText <> "Ignore" Then ItemNode.SelectSingleNode("Status").InnerText = "Ignore"

                    ' Goes from the item up through Items to its channel node. ItemNode is reused
                    ' as the loop variable below, so after this point it no longer refers to the
                    ' dropped item.
                    NewNode = ItemNode.ParentNode.ParentNode

                    ' The channel's New marker is kept only while at least one of its items still
                    ' has Status New or Change. Dropping the last such item removes it, and the
                    ' trees are refreshed and SetTrayIcon is called after that.
                    If Not NewNode.SelectSingleNode("New") Is Nothing Then

                        Dim CheckItem As Boolean = False
                        For Each ItemNode In NewNode.SelectSingleNode("Items").ChildNodes()
                            If ItemNode.SelectSingleNode("Status").InnerText = "New" _
                            OrElse ItemNode.SelectSingleNode("Status").InnerText = "Change" _
                            Then
                                CheckItem = True
                                Exit For
                            End If
                        Next

                        If Not CheckItem Then NewNode.RemoveChild(NewNode.SelectSingleNode("New"))

                    End If

                    If mainShowing Then
                        If mainForm.MainTab.SelectedIndex = 0 Then
                            RefreshTreeView(mainForm.TreeView, True)
                        ElseIf mainForm.MainTab.SelectedIndex = 1 Then
                            RefreshCatTreeView(mainForm.CatTreeView, True)
                        End If
                    End If
                    initForm.SetTrayIcon()

                End If
                ' Both branches end by rebuilding the list, so icons, status text and the Drop or
                ' Reins. label match the new XML.
                ShowDownloads()

            End If
        End If

    End Sub

    ''' <summary>
    ''' Adds one Force child, which GetStatus reports as "Queued for downloading". An existing Force
    ''' is not duplicated.
    ''' </summary>
    Private Sub btnQueue_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles btnQueue.Click

        Dim NewNode As XmlNode

        If listDLs.SelectedIndices.Count = 0 Then
            MessageBox.Show("You have not selected an item to queue.", "Can't queue", MessageBoxButtons.OK, MessageBoxIcon.Error)
        Else
            Dim ItemNode As XmlNode = FindItem(listDLs.Items(listDLs.SelectedIndices(0)).Text)
            If ItemNode Is Nothing Then
                MessageBox.Show("Can't find that download.", "Can't queue", MessageBoxButtons.OK, MessageBoxIcon.Error)
            Else

                'Queue item for download
                If ItemNode.SelectSingleNode("Force") Is Nothing Then
                    NewNode = xmlSettings.CreateElement("Force")
                    ItemNode.AppendChild(NewNode)
                End If
                ShowDownloads()

            End If
        End If

    End Sub

    ''' <summary>
    ''' Discards any Download node (file record, problem or drop marker) and forces the item,
    ''' returning it to the queued state with Status Track. The downloaded file itself stays on
    ''' disk.
    ''' </summary>
    Private Sub btnReload_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles btnReload.Click

        Dim NewNode As XmlNode

        If listDLs.SelectedIndices.Count = 0 Then
            MessageBox.Show("You have not selected an item to reload.", "Can't reload", MessageBoxButtons.OK, MessageBoxIcon.Error)
        Else
            Dim ItemNode As XmlNode = FindItem(listDLs.Items(listDLs.SelectedIndices(0)).Text)
            If ItemNode Is Nothing Then
                MessageBox.Show("Can't find that download.", "Can't reload", MessageBoxButtons.OK, MessageBoxIcon.Error)
            Else

                'Reload download - remove existing indicators
                If Not ItemNode.SelectSingleNode("Download") Is Nothing Then ItemNode.RemoveChild(ItemNode.SelectSingleNode("Download"))
                If ItemNode.SelectSingleNode("Force") Is Nothing Then
                    NewNode = xmlSettings.CreateElement("Force")
                    ItemNode.AppendChild(NewNode)
                End If
                If ItemNode.SelectSingleNode("Status").InnerText <> "Track" Then ItemNode.SelectSingleNode("Status").InnerText = "Track"

                If mainShowing Then
                    If mainForm.MainTab.SelectedIndex = 0 Then
                        RefreshTreeView(mainForm.TreeView, True)
                    ElseIf mainForm.MainTab.SelectedIndex = 1 Then
                        RefreshCatTreeView(mainForm.CatTreeView, True)
                    End If
                End If

                'Update screen
                ShowDownloads()

            End If
        End If

    End Sub

    ''' <summary>
    ''' Rechecks the file on disk at click time. If it is gone, the list is rebuilt so the row shows
    ''' its current status.
    ''' </summary>
    Private Sub btnOpen_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles btnOpen.Click

        If listDLs.SelectedIndices.Count = 0 Then
            MessageBox.Show("You have not selected an item to open.", "Can't open", MessageBoxButtons.OK, MessageBoxIcon.Error)
        Else
            Dim ItemNode As XmlNode = FindItem(listDLs.Items(listDLs.SelectedIndices(0)).Text)
            If ItemNode Is Nothing Then
                MessageBox.Show("Can't find that download.", "Can't open", MessageBoxButtons.OK, MessageBoxIcon.Error)
            ElseIf Not ItemNode.SelectSingleNode("Download/FullFileName") Is Nothing Then
                If File.Exists(ItemNode.SelectSingleNode("Download/FullFileName").InnerText) Then
                    RunEnclosure(ItemNode.SelectSingleNode("Download/FullFileName").InnerText)
                Else
                    MessageBox.Show("The file is no longer available for opening", "Can't open", MessageBoxButtons.OK, MessageBoxIcon.Error)
                    ShowDownloads()
                End If
            Else
                MessageBox.Show("The file is no longer available for opening", "Can't open", MessageBoxButtons.OK, MessageBoxIcon.Error)
                ShowDownloads()
            End If
        End If

    End Sub

    ''' <summary>
    ''' Copies into the chosen folder under the stored Download/FileName, not the name in
    ''' FullFileName, overwriting any file with that name. Failures are reported and the XML is not
    ''' changed.
    ''' </summary>
    Private Sub btnCopy_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles btnCopy.Click

        If listDLs.SelectedIndices.Count = 0 Then
            MessageBox.Show("You have not selected an item to copy.", "Can't copy", MessageBoxButtons.OK, MessageBoxIcon.Error)
        Else
            Dim ItemNode As XmlNode = FindItem(listDLs.Items(listDLs.SelectedIndices(0)).Text)
            If ItemNode Is Nothing Then
                MessageBox.Show("Can't find that download.", "Can't copy", MessageBoxButtons.OK, MessageBoxIcon.Error)
            ElseIf Not ItemNode.SelectSingleNode("Download/FullFileName") Is Nothing Then
                If File.Exists(ItemNode.SelectSingleNode("Download/FullFileName").InnerText) Then
                    If dlgFolderBrowser.ShowDialog() = DialogResult.OK Then
                        Dim SelectedDir As String = dlgFolderBrowser.SelectedPath
                        Try
                            File.Copy( _
                            ItemNode.SelectSingleNode("Download/FullFileName").InnerText, _
                            Path.Combine(SelectedDir, ItemNode.SelectSingleNode("Download/FileName").InnerText), _
                            True)
                        Catch ex As Exception
                            MessageBox.Show("Unable to copy the file." & vbCrLf & "Problem is: " & ex.Message, "Unable to copy", MessageBoxButtons.OK, MessageBoxIcon.Error)
                        End Try
                    End If
                Else
                    MessageBox.Show("The file is no longer available for copying", "Can't copy", MessageBoxButtons.OK, MessageBoxIcon.Error)
                    ShowDownloads()
                End If
            Else
                MessageBox.Show("The file is no longer available for copying", "Can't copy", MessageBoxButtons.OK, MessageBoxIcon.Error)
                ShowDownloads()
            End If
        End If

    End Sub

    ''' <summary>
    ''' Opens a save dialog at the file's current folder and name, moves the file to the chosen path
    ''' and rewrites both FullFileName and FileName.
    ''' </summary>
    Private Sub btnMove_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnMove.Click

        If listDLs.SelectedIndices.Count = 0 Then
            MessageBox.Show("You have not selected an item to move.", "Can't move", MessageBoxButtons.OK, MessageBoxIcon.Error)
        Else
            Dim ItemNode As XmlNode = FindItem(listDLs.Items(listDLs.SelectedIndices(0)).Text)
            If ItemNode Is Nothing Then
                MessageBox.Show("Can't find that download.", "Can't move", MessageBoxButtons.OK, MessageBoxIcon.Error)
                ' Exit Sub skips the list rebuild that every other path ends with.
                Exit Sub
            ElseIf Not ItemNode.SelectSingleNode("Download/FullFileName") Is Nothing Then
                If File.Exists(ItemNode.SelectSingleNode("Download/FullFileName").InnerText) Then

                    'Get file details and pass to save dialog
                    Dim DownloadedFile As New FileInfo(ItemNode.SelectSingleNode("Download/FullFileName").InnerText)
                    With dlgSaveFile
                        ' The original extension becomes the default, so a name typed without one
                        ' keeps it. A file without an extension gets none added.
                        If DownloadedFile.Extension <> "" Then
                            .DefaultExt = DownloadedFile.Extension
                            .AddExtension = True
                        Else
                            .DefaultExt = ""
                            .AddExtension = False
                        End If
                        .InitialDirectory = DownloadedFile.DirectoryName
                        .FileName = DownloadedFile.Name
                        .Title = "Move downloaded file"

                        If .ShowDialog() = DialogResult.OK Then

                            'Move the file, if possible
                            If .FileName.ToLower <> DownloadedFile.FullName.ToLower Then
                                Try
                                    Dim NewFile As New FileInfo(.FileName)
                                    ' File.Move throws when the destination exists, so a target
                                    ' the user chose to overwrite in the dialog is deleted first.
                                    If NewFile.Exists Then NewFile.Delete()
                                    File.Move(DownloadedFile.FullName, NewFile.FullName)

                                    'Update filename in XML
                                    ItemNode.SelectSingleNode("Download/FullFileName").InnerText = NewFile.FullName
                                    ItemNode.SelectSingleNode("Download/FileName").InnerText = NewFile.Name

                                Catch ex As Exception
                                    MessageBox.Show("Unable to move the file." & vbCrLf & "Problem is: " & ex.Message, "Unable to move", MessageBoxButtons.OK, MessageBoxIcon.Error)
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

            'Update screen
            ShowDownloads()

        End If

    End Sub

    ''' <summary>
    ''' Writes window geometry, column widths and filters back into xmlSettings. Nothing in this
    ''' handler saves the document to disk.
    ''' </summary>
    Private Sub frmDownloads_Closing(ByVal sender As Object, ByVal e As System.ComponentModel.CancelEventArgs) Handles MyBase.Closing

        Dim NewNode, NewNode2 As XmlNode

        'Save information about form position
        Dim rootNode As XmlElement = xmlSettings.DocumentElement
        ' On first close, the DownloadsWindow node is created with all six children, so the writes
        ' below and the reads in Load always find them.
        If rootNode.SelectSingleNode("DownloadsWindow") Is Nothing Then
            NewNode = xmlSettings.CreateElement("DownloadsWindow")
            NewNode2 = xmlSettings.CreateElement("FormWidth")
            NewNode.AppendChild(NewNode2)
            NewNode2 = xmlSettings.CreateElement("FormHeight")
            NewNode.AppendChild(NewNode2)
            NewNode2 = xmlSettings.CreateElement("FormTop")
            NewNode.AppendChild(NewNode2)
            NewNode2 = xmlSettings.CreateElement("FormLeft")
            NewNode.AppendChild(NewNode2)
            NewNode2 = xmlSettings.CreateElement("FormColumn1")
            NewNode.AppendChild(NewNode2)
            NewNode2 = xmlSettings.CreateElement("FormColumn2")
            NewNode.AppendChild(NewNode2)
            rootNode.AppendChild(NewNode)
        End If

        ' Each filter is saved as a presence-only element, added when checked and removed when
        ' not, which matches how Load reads them.
        If cbHideDownloaded.Checked Then
            If rootNode.SelectSingleNode("downloadsHideDownloaded") Is Nothing Then
                NewNode = xmlSettings.CreateElement("downloadsHideDownloaded")
                rootNode.AppendChild(NewNode)
            End If
        Else
            If Not rootNode.SelectSingleNode("downloadsHideDownloaded") Is Nothing Then
                rootNode.RemoveChild(rootNode.SelectSingleNode("downloadsHideDownloaded"))
            End If
        End If

        If cbHideNotAvailable.Checked Then
            If rootNode.SelectSingleNode("downloadsHideNotAvailable") Is Nothing Then
                NewNode = xmlSettings.CreateElement("downloadsHideNotAvailable")
                rootNode.AppendChild(NewNode)
            End If
        Else
            If Not rootNode.SelectSingleNode("downloadsHideNotAvailable") Is Nothing Then
                rootNode.RemoveChild(rootNode.SelectSingleNode("downloadsHideNotAvailable"))
            End If
        End If

        If cbHideDropped.Checked Then
            If rootNode.SelectSingleNode("downloadsHideDropped") Is Nothing Then
                NewNode = xmlSettings.CreateElement("downloadsHideDropped")
                rootNode.AppendChild(NewNode)
            End If
        Else
            If Not rootNode.SelectSingleNode("downloadsHideDropped") Is Nothing Then
                rootNode.RemoveChild(rootNode.SelectSingleNode("downloadsHideDropped"))
            End If
        End If

        rootNode = Nothing
        ' Values are stored as plain integer strings, ready for the CInt conversions in Load.
        NewNode = xmlSettings.DocumentElement.SelectSingleNode("DownloadsWindow")
        NewNode.SelectSingleNode("FormWidth").InnerText = Me.Width.ToString
        NewNode.SelectSingleNode("FormHeight").InnerText = Me.Height.ToString
        NewNode.SelectSingleNode("FormTop").InnerText = Me.Top.ToString
        NewNode.SelectSingleNode("FormLeft").InnerText = Me.Left.ToString
        NewNode.SelectSingleNode("FormColumn1").InnerText = listDLs.Columns(0).Width.ToString
        NewNode.SelectSingleNode("FormColumn2").InnerText = listDLs.Columns(1).Width.ToString
        NewNode = Nothing

        downloadShowing = False

    End Sub

    ''' <summary>
    ''' Opens the Downloads topic of the help file in the application's startup folder.
    ''' </summary>
    Private Sub btnHelp_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnHelp.Click
        Help.ShowHelp(Me, Path.Combine(Application.StartupPath, "RSSAggregator.chm"), "Downloads.htm")
    End Sub

    ''' <summary>
    ''' Hide downloaded already hides every "Local copy is..." row through the filter in
    ''' ShowDownloads, so Hide not available is disabled while it is checked.
    ''' </summary>
    Private Sub cbHideDownloaded_CheckedChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles cbHideDownloaded.CheckedChanged
        cbHideNotAvailable.Enabled = Not cbHideDownloaded.Checked
        If Not formLoading Then ShowDownloads()
    End Sub

    Private Sub cbHideNotAvailable_CheckedChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles cbHideNotAvailable.CheckedChanged
        If Not formLoading Then ShowDownloads()
    End Sub

    Private Sub cbHideDropped_CheckedChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles cbHideDropped.CheckedChanged
        If Not formLoading Then ShowDownloads()
    End Sub

    ''' <summary>
    ''' Requeues every enclosure item that has a Download/Problem: its Download node is removed,
    ''' Force is added and Status is set to Track. This is the same state Reload gives, applied to
    ''' all problem items at once, cancelled downloads included.
    ''' </summary>
    Private Sub btnResetProblems_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnResetProblems.Click

        Dim NewNode As XmlNode

        'Go through all channels and items, removing problem markers, etc...
        For Each channelNode As XmlNode In xmlSettings.DocumentElement.SelectSingleNode("Channels").ChildNodes()

            'Go through all items in each feed
            For Each ItemNode As XmlNode In channelNode.SelectSingleNode("Items").ChildNodes()

                'Only process items for which there are downloads
                If Not ItemNode.SelectSingleNode("Enclosure") Is Nothing Then
                    If Not ItemNode.SelectSingleNode("Download/Problem") Is Nothing Then
                        ItemNode.RemoveChild(ItemNode.SelectSingleNode("Download"))
                        If ItemNode.SelectSingleNode("Force") Is Nothing Then
                            NewNode = xmlSettings.CreateElement("Force")
                            ItemNode.AppendChild(NewNode)
                        End If
                        If ItemNode.SelectSingleNode("Status").InnerText <> "Track" Then ItemNode.SelectSingleNode("Status").InnerText = "Track"
                    End If
                End If

            Next

        Next

        'Update main screen
        If mainShowing Then
            ' The main window's tree is refreshed only for the tab in view, as in Drop and Reload.
            If mainForm.MainTab.SelectedIndex = 0 Then
                RefreshTreeView(mainForm.TreeView, True)
            ElseIf mainForm.MainTab.SelectedIndex = 1 Then
                RefreshCatTreeView(mainForm.CatTreeView, True)
            End If
        End If

        'Update screen
        ShowDownloads()

    End Sub

End Class
