#Region "Imports"

Imports System.Drawing
Imports System.Windows.Forms
Imports System.ComponentModel
Imports System.Xml
Imports System.IO
Imports System.Text
Imports Microsoft.Win32

#End Region

Partial Public Class Main
    Inherits System.Windows.Forms.Form

#Region "Save document"

    'Do the save
    '===========
    Private Sub SaveDocument(ByVal DoSaveAs As Boolean)
        ' An invalid channel stops the save before the dialog, so nothing is written and the file
        ' name is unchanged.
        If blnChannelScreenDirty Then
            If Not ValidateChannel() Then
                'Can't save invalid stuff
                MessageBox.Show("Warning: your data has not been saved.  Correct the invalid channel data and try saving again.", "Not saved", MessageBoxButtons.OK, MessageBoxIcon.Warning)
                Return
            End If
        End If

        If blnItemScreenDirty Then
            ' Pushes the open item's screen fields into the XML first, so edits not yet applied
            ' are part of the saved file. A failed check there stops the whole save.
            If Not ItemUpdate(Tree2Item(treeView.SelectedNode)) Then
                'Can't save invalid stuff
                MessageBox.Show("Warning: your data has not been saved.  Correct the invalid item data and try saving again.", "Not saved", MessageBoxButtons.OK, MessageBoxIcon.Warning)
                Return
            End If
        End If

        If DoSaveAs Then
            'Show the dialog box
            SaveFileDialog.FileName = strCurrentFileName
            ' Cancelling leaves strCurrentFileName and the window title as they were.
            If SaveFileDialog.ShowDialog() <> DialogResult.OK Then Exit Sub

            'Set the global filename to whatever they enter here
            strCurrentFileName = SaveFileDialog.FileName

            'Ensure the title gets updated
            Me.Text = "RSS Channel Builder - " & strCurrentFileName
        End If

        'Save the document
        Try
            ' Creates or overwrites the file. With Encoding.UTF8 the writer emits a UTF-8 byte
            ' order mark.
            Using xmlWriter As New XmlTextWriter(strCurrentFileName, Encoding.UTF8)

                xmlWriter.Formatting = Formatting.Indented
                xmlDocument.Save(xmlWriter)
                xmlWriter.Close()
            End Using

            'Set the flag to show it's been saved
            blnChannelDirty = False
        Catch expError As Exception
            ' blnChannelDirty is cleared only after a successful save, so after this error the
            ' channel still counts as changed.
            MessageBox.Show("Problem saving the channel..." & vbNewLine & expError.Message & "Your data has NOT been saved.", "Save problem", MessageBoxButtons.OK, MessageBoxIcon.Error)
            Exit Sub
        End Try

        'Put it at the top of the recent file list
        AddRecentFile(strCurrentFileName)
    End Sub

#End Region

#Region "Open document"

    'Load a file into the screen
    '===========================
    Private Sub OpenDocument(ByVal FileName As String)
        Dim xmlNewDocument As New XmlDocument
        Dim xmlItem As XmlNode
        Dim strVersion As String
        Dim strLanguage As String
        Dim i As Integer

        Try
            xmlNewDocument.Load(FileName)
        Catch expError As Exception
            MessageBox.Show("Problem opening the file..." & vbNewLine & expError.Message, "Open problem", MessageBoxButtons.OK, MessageBoxIcon.Error)
            Exit Sub
        End Try

        'Only RSS can be edited here (validation rewrites rss/@version)
        If xmlNewDocument.SelectSingleNode("rss/channel") Is Nothing OrElse xmlNewDocument.SelectSingleNode("rss/@version") Is Nothing Then
            MessageBox.Show("The file " & FileName & " is not an RSS file.", "Not RSS", MessageBoxButtons.OK, MessageBoxIcon.Error)
            Exit Sub
        End If

        ResetDisplay()
        xmlDocument = xmlNewDocument
        EnableChannelFields()

        'Fill the channel fields without counting them as edits
        blnLoadingChannelData = True
        strVersion = xmlDocument.SelectSingleNode("rss/@version").Value.Trim
        If strVersion = "0.91" Then
            rb91.Checked = True
        ElseIf strVersion = "0.92" Then
            rb92.Checked = True
        Else
            rb20.Checked = True
        End If
        txtChTitle.Text = ChannelText("title")
        txtChLink.Text = ChannelText("link")
        txtChDescription.Text = ChannelText("description")
        txtChCopyright.Text = ChannelText("copyright")
        txtChUpdated.Text = ChannelText("lastBuildDate")
        txtImgURL.Text = ChannelText("image/url")
        txtImgTitle.Text = ChannelText("image/title")
        txtImgLink.Text = ChannelText("image/link")
        txtImgWidth.Text = ChannelText("image/width")
        txtImgHeight.Text = ChannelText("image/height")

        'Select the language entry whose code (after the colon) matches; an unlisted code is added
        cbChLanguage.SelectedIndex = 0
        strLanguage = ChannelText("language")
        If strLanguage <> "" Then
            For i = 1 To cbChLanguage.Items.Count - 1
                If String.Compare(cbChLanguage.Items(i).ToString.Substring(cbChLanguage.Items(i).ToString.IndexOf(":") + 1).Trim, strLanguage, True) = 0 Then
                    cbChLanguage.SelectedIndex = i
                    Exit For
                End If
            Next
            If cbChLanguage.SelectedIndex = 0 Then cbChLanguage.SelectedIndex = cbChLanguage.Items.Add(strLanguage)
        End If

        'One tree node per item, titled as ItemUpdate titles them
        For Each xmlItem In xmlDocument.SelectNodes("rss/channel/item")
            If xmlItem.SelectSingleNode("title") IsNot Nothing AndAlso xmlItem.SelectSingleNode("title").InnerText.Trim <> "" Then
                treeView.Nodes.Add(xmlItem.SelectSingleNode("title").InnerText.Trim)
            ElseIf xmlItem.SelectSingleNode("description") IsNot Nothing Then
                treeView.Nodes.Add(xmlItem.SelectSingleNode("description").InnerText.Trim)
            Else
                treeView.Nodes.Add("")
            End If
        Next xmlItem
        blnLoadingChannelData = False

        strCurrentFileName = FileName
        Me.Text = "RSS Channel Builder - " & strCurrentFileName
        AddRecentFile(strCurrentFileName)
        blnChannelScreenDirty = False
        blnChannelDirty = False

        'Show the first item
        If treeView.GetNodeCount(False) > 0 Then
            treeView.SelectedNode = treeView.Nodes(0)
            ShowItem(treeView.Nodes(0))
        End If
    End Sub

    'The trimmed text of a channel element, or "" when it is missing
    Private Function ChannelText(ByVal ElementPath As String) As String
        If xmlDocument.SelectSingleNode("rss/channel/" & ElementPath) Is Nothing Then Return ""
        Return xmlDocument.SelectSingleNode("rss/channel/" & ElementPath).InnerText.Trim
    End Function

    'Put a file at the top of the recent file list (mnuFile1..5, kept in the registry on closing)
    Private Sub AddRecentFile(ByVal FileName As String)
        Dim mnuFiles() As MenuItem = {mnuFile1, mnuFile2, mnuFile3, mnuFile4, mnuFile5}
        Dim colFiles As New List(Of String)
        Dim i As Integer

        colFiles.Add(FileName)
        For i = 0 To 4
            If mnuFiles(i).Visible AndAlso String.Compare(mnuFiles(i).Text, FileName, True) <> 0 Then colFiles.Add(mnuFiles(i).Text)
        Next
        For i = 0 To 4
            mnuFiles(i).Visible = i < colFiles.Count
            If mnuFiles(i).Visible Then mnuFiles(i).Text = colFiles(i)
        Next
    End Sub

#End Region

#Region "Check changes in item info"


    'Update the current item
    '=======================
    Private Sub btnUpdate_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnUpdate.Click
        ' ItemUpdate reports its own failures, so only success needs a message here.
        If ItemUpdate(Tree2Item(treeView.SelectedNode)) Then
            MessageBox.Show("Item details validate OK", "No problem", MessageBoxButtons.OK, MessageBoxIcon.Information)
        End If
    End Sub

    'Update the current item
    '=======================
    Private Function ItemUpdate(ByVal rssItem As XmlNode) As Boolean
        Dim xmlNode As XmlNode
        Dim dtTemp As Date
        Dim expError As Exception
        Dim xmlAttribute As Object
        Dim xmlItemNode As XmlNode

        'Validate for version 0.91 compatibility
        'Are these checks necessary?  It might still be possible to create 0.91 code
        'even though there's extra data here.
        If rb91.Checked Then
            ' Version 0.91 checks only title, link and lengths. guid and date are not checked
            ' because they are dropped below for any version but 2.0.
            If txtItemTitle.Text.Trim = "" Then
                MessageBox.Show("Title is mandatory for version 0.91 channels.", "Missing field", MessageBoxButtons.OK, MessageBoxIcon.Error)
                ActivateItemTextBox(Me.txtItemTitle)
                Return (False)
            End If

            If txtItemLink.Text.Trim = "" Then
                MessageBox.Show("Link is mandatory for version 0.91 channels.", "Missing field", MessageBoxButtons.OK, MessageBoxIcon.Error)
                ActivateItemTextBox(Me.txtItemLink)
                Return (False)
            End If

            ' The length limits only warn: Yes keeps the text and No returns to the field. For
            ' example, a 120-character title passes if the user accepts it.
            If txtItemTitle.Text.Trim.Length > 100 Then
                If MessageBox.Show("The maximum length for version 0.91 item titles is 100.  Your title has " & Format(txtItemTitle.Text.Trim.Length, "#0") & " characters." & vbNewLine _
                    & "Most aggregators can cope with longer titles, however." & vbNewLine _
                    & "Do you want to continue with the current title?", _
                    "Version 0.91 error", _
                    MessageBoxButtons.YesNo, _
                    MessageBoxIcon.Error) = DialogResult.No Then
                    ActivateItemTextBox(Me.txtItemTitle)
                    Return (False)
                End If
            End If

            If txtItemLink.Text.Trim.Length > 500 Then
                If MessageBox.Show("The maximum length for version 0.91 item links is 500.  Your link has " & Format(txtItemLink.Text.Trim.Length, "#0") & " characters." & vbNewLine _
                    & "Most aggregators can cope with longer links, however." & vbNewLine _
                    & "Do you want to continue with the current link?", _
                    "Version 0.91 error", _
                    MessageBoxButtons.YesNo, _
                    MessageBoxIcon.Error) = DialogResult.No Then
                    ActivateItemTextBox(Me.txtItemLink)
                    Return (False)
                End If
            End If

            If txtItemDescription.Text.Trim.Length > 500 Then
                If MessageBox.Show("The maximum description for version 0.91 item links is 500.  Your description has " & Format(txtItemDescription.Text.Trim.Length, "#0") & " characters." & vbNewLine _
                    & "Most aggregators can cope with longer descriptions, however." & vbNewLine _
                    & "Do you want to continue with the current link?", _
                    "Version 0.91 error", _
                    MessageBoxButtons.YesNo, _
                    MessageBoxIcon.Error) = DialogResult.No Then
                    ActivateItemTextBox(Me.txtItemDescription)
                    Return (False)
                End If
            End If

        Else
            'Specific checks for other versions - e.g.title and description must not both be empty
            If txtItemTitle.Text.Trim = "" AndAlso txtItemDescription.Text.Trim = "" Then
                MessageBox.Show("One of item title or description must be present.", "Missing field", MessageBoxButtons.OK, MessageBoxIcon.Error)
                ActivateItemTextBox(Me.txtItemTitle)
                Return (False)
            End If

            'Ensure item guid is not blank and is not already present
            If txtItemGUID.Text.Trim <> "" Then
                ' Every guid in the channel is compared with the trimmed text. A match is allowed
                ' only when it is this item's own guid node, compared by reference.
                For Each xmlNode In xmlDocument.SelectNodes("rss/channel/item/guid")
                    If xmlNode.InnerText = txtItemGUID.Text.Trim Then
                        'The key has already been used.  
                        'It may be OK to use it twice if it is the existing item though...
                        If rssItem.SelectSingleNode("guid") Is Nothing OrElse rssItem.SelectSingleNode("guid") IsNot xmlNode Then
                            'If the names don't match, complain
                            MessageBox.Show("The item id you have specified matches the id of another item.", "Duplicate item id", MessageBoxButtons.OK, MessageBoxIcon.Error)
                            ActivateItemTextBox(Me.txtItemGUID)
                            Return (False)
                        End If
                    End If
                Next xmlNode
            End If

            'Check that the item date is valid.
            If txtItemUpdated.Text.Trim <> "" Then
                Try
                    ' The parsed date is only a check and is not kept; pubDate receives the
                    ' trimmed text as typed. Date.Parse follows the current culture.
                    dtTemp = Date.Parse(txtItemUpdated.Text.Trim)
                Catch expError
                    MessageBox.Show("The item date updated is invalid.", "Item error", MessageBoxButtons.OK, MessageBoxIcon.Error)
                    ActivateItemTextBox(Me.txtItemUpdated)
                    Return (False)
                End Try
            End If

        End If

        'Checks have been OK - update the screen data...
        'Change the tree text depending on what is present
        If txtItemTitle.Text.Trim <> "" Then
            ' Callers pass the XML item for treeView.SelectedNode, so this label belongs to the
            ' node that matches rssItem. With no title, the description becomes the label.
            treeView.SelectedNode.Text = txtItemTitle.Text.Trim
        Else
            treeView.SelectedNode.Text = txtItemDescription.Text.Trim
        End If

        ' From here the item element is edited in place. Each empty field removes its element and
        ' each filled one creates or reuses it, so no empty elements are saved. New elements are
        ' appended, so their order follows the order in which fields were first filled.
        xmlItemNode = rssItem

        'Update the tree --> XML record (a lot of work here to ensure no unrequired elements get in there)
        If txtItemTitle.Text.Trim = "" Then
            'Remove any specification in the XML
            If xmlItemNode.SelectSingleNode("title") IsNot Nothing Then
                xmlItemNode.RemoveChild(xmlItemNode.SelectSingleNode("title"))
            End If
        Else
            'Ensure there is data in the XML file
            If xmlItemNode.SelectSingleNode("title") Is Nothing Then
                xmlNode = xmlDocument.CreateElement("title")
                xmlItemNode.AppendChild(xmlNode)
            Else
                xmlNode = xmlItemNode.SelectSingleNode("title")
            End If
            xmlNode.InnerText = txtItemTitle.Text.Trim
        End If

        If txtItemLink.Text.Trim = "" Then
            'Remove any specification in the XML
            If xmlItemNode.SelectSingleNode("link") IsNot Nothing Then
                xmlItemNode.RemoveChild(xmlItemNode.SelectSingleNode("link"))
            End If
        Else
            'Ensure there is data in the XML file
            If xmlItemNode.SelectSingleNode("link") Is Nothing Then
                xmlNode = xmlDocument.CreateElement("link")
                xmlItemNode.AppendChild(xmlNode)
            Else
                xmlNode = xmlItemNode.SelectSingleNode("link")
            End If
            xmlNode.InnerText = txtItemLink.Text.Trim
        End If

        If txtItemDescription.Text.Trim = "" Then
            'Remove any specification in the XML
            If xmlItemNode.SelectSingleNode("description") IsNot Nothing Then
                xmlItemNode.RemoveChild(xmlItemNode.SelectSingleNode("description"))
            End If
        Else
            'Ensure there is data in the XML file
            If xmlItemNode.SelectSingleNode("description") Is Nothing Then
                xmlNode = xmlDocument.CreateElement("description")
                xmlItemNode.AppendChild(xmlNode)
            Else
                xmlNode = xmlItemNode.SelectSingleNode("description")
            End If
            xmlNode.InnerText = txtItemDescription.Text.Trim
        End If

        ' guid and pubDate are written only for version 2.0. With any other version they are
        ' removed, even though the guid and date were checked above.
        If txtItemGUID.Text.Trim = "" Or Not rb20.Checked Then
            'Remove any specification in the XML
            If xmlItemNode.SelectSingleNode("guid") IsNot Nothing Then
                xmlItemNode.RemoveChild(xmlItemNode.SelectSingleNode("guid"))
            End If
        Else
            'Ensure there is data in the XML file
            If xmlItemNode.SelectSingleNode("guid") Is Nothing Then
                xmlNode = xmlDocument.CreateElement("guid")
                xmlItemNode.AppendChild(xmlNode)
            Else
                xmlNode = xmlItemNode.SelectSingleNode("guid")
            End If
            xmlNode.InnerText = txtItemGUID.Text.Trim

            'Set the isPermalink attribute  to false
            If xmlNode.Attributes("isPermaLink") Is Nothing Then
                xmlAttribute = xmlDocument.CreateAttribute("isPermaLink")
                xmlNode.Attributes.Append(xmlAttribute)
            End If
            ' isPermaLink is set to "false" on every update, replacing any value already in the
            ' loaded file.
            xmlNode.Attributes("isPermaLink").Value = "false"
        End If

        If txtItemUpdated.Text.Trim = "" Or Not rb20.Checked Then
            'Remove any specification in the XML
            If xmlItemNode.SelectSingleNode("pubDate") IsNot Nothing Then
                xmlItemNode.RemoveChild(xmlItemNode.SelectSingleNode("pubDate"))
            End If
        Else
            'Ensure there is data in the XML file
            If xmlItemNode.SelectSingleNode("pubDate") Is Nothing Then
                xmlNode = xmlDocument.CreateElement("pubDate")
                xmlItemNode.AppendChild(xmlNode)
            Else
                xmlNode = xmlItemNode.SelectSingleNode("pubDate")
            End If
            xmlNode.InnerText = txtItemUpdated.Text.Trim
        End If

        xmlItemNode = Nothing

        'Set the flags and exit
        blnChannelDirty = True
        ' The item is now in step with the XML; the channel stays marked changed until it is
        ' saved.
        blnItemScreenDirty = False
        Return (True)

    End Function

#End Region

#Region "Setup the data on standard and XML fields for a selected item"

    'Set up to get the data for the currently selected item on the screen and in the xml
    '===================================================================================
    Private Sub ActivateItemTextBox(ByRef TextBox As TextBox)
        ' Selects the second tab page first, because a control on a hidden tab page cannot take
        ' focus.
        TabControl.SelectedTab = TabControl.TabPages(1)
        TextBox.Focus()
        TextBox.SelectAll()
    End Sub

#End Region

#Region "Link tests"

    '#### Button to test the channel link.
    '=======================================
    Private Sub btnTestChLink_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnTestChLink.Click
        'Check there is a link specified
        If txtChLink.Text.Trim = "" Then
            MessageBox.Show("You have not entered a link to test.", "No link specified", MessageBoxButtons.OK, MessageBoxIcon.Error)
            Return
        End If

        ' Process.Start hands the typed text to the shell, which opens a URL in the default
        ' browser. Text the shell cannot open makes it throw.
        Process.Start(txtChLink.Text.Trim)
    End Sub

    '####Button to test the image link.  
    '=================================
    Private Sub btnImgLinkTest_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnImgLinkTest.Click
        'Check there is a link specified
        If txtImgLink.Text.Trim = "" Then
            MessageBox.Show("You have not entered a link to test.", "No link specified", MessageBoxButtons.OK, MessageBoxIcon.Error)
            Return
        End If

        Process.Start(txtImgLink.Text.Trim)
    End Sub

    '### Button to test the image graphic.
    '=====================================
    Private Sub btnImgURLTest_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnImgURLTest.Click
        'Do validation here so there are no nasty errors
        If txtImgURL.Text.Trim = "" Then
            MessageBox.Show("You have not entered a URL to test.", "No URL specified", MessageBoxButtons.OK, MessageBoxIcon.Error)
            Return
        End If

        'These default values are required in the XML but not on the screen
        'This may not the best place to put a default value.
        If txtImgWidth.Text.Trim = "" Then
            ' The defaults are written into the text boxes themselves, so after a preview they
            ' stay on screen as the image size.
            txtImgWidth.Text = "88"
        End If
        If txtImgHeight.Text.Trim = "" Then
            txtImgHeight.Text = "31"
        End If


        ' FileMode.Create truncates Display.html on each preview. The description preview writes
        ' to the same file.
        Dim fsFileStream As New FileStream(Path.Combine(GetWorkFileDirectory(), "Display.html"), FileMode.Create)
        ' Encoding.Unicode writes UTF-16 with a byte order mark.
        Dim sswStreamWriter As New StreamWriter(fsFileStream, System.Text.Encoding.Unicode)

        sswStreamWriter.Write("<HTML>" & vbNewLine)
        sswStreamWriter.Write("<HEAD>" & vbNewLine)
        sswStreamWriter.Write("<TITLE>Channel image</Title>" & vbNewLine)
        sswStreamWriter.Write("<meta http-equiv=""Content-Type"" content=""text/html; charset=iso-8859-1"">" & vbNewLine)
        sswStreamWriter.Write("</HEAD>" & vbNewLine)
        sswStreamWriter.Write("<BODY>" & vbNewLine)
        sswStreamWriter.Write("This is the image you have specified...<BR><BR>")
        'put a link around the image
        If txtImgLink.Text.Trim <> "" Then
            sswStreamWriter.Write("<A HREF=""" + txtImgLink.Text.Trim + """>")
        End If
        sswStreamWriter.Write("<IMG SRC=""" + txtImgURL.Text + """ ")
        If txtImgHeight.Text.Trim <> "" Then
            ' Only values IsNumeric accepts are put in the tag. Other sizes are left out of the
            ' preview without a message.
            If IsNumeric(txtImgHeight.Text.Trim) Then
                sswStreamWriter.Write("Height=" + String.Format("{0:#0}", CDbl(txtImgHeight.Text.Trim)) + " ")
            End If
        End If
        If txtImgWidth.Text.Trim <> "" Then
            If IsNumeric(txtImgWidth.Text.Trim) Then
                sswStreamWriter.Write("Width=" + String.Format("{0:#0}", CDbl(txtImgWidth.Text.Trim)) + " ")
            End If
        End If
        sswStreamWriter.Write("Alt=""" + txtImgTitle.Text.Trim + """ Border=0>")
        'ending /A tag is required if we started it above
        If txtImgLink.Text.Trim <> "" Then
            sswStreamWriter.Write("</A>")
        End If
        sswStreamWriter.Write(vbNewLine)
        sswStreamWriter.Write("</BODY>" & vbNewLine)
        sswStreamWriter.Write("</HTML>" & vbNewLine)
        sswStreamWriter.Close()
        ' Starting an .html file opens it in the program associated with that file type.
        System.Diagnostics.Process.Start(Path.Combine(GetWorkFileDirectory(), "Display.html"))

    End Sub

#End Region

    Private Sub Main_Load(ByVal sender As Object, ByVal e As System.EventArgs) Handles MyBase.Load
        '### Set up the errored handling functions
        AddHandler AppDomain.CurrentDomain.UnhandledException, AddressOf HandleUnhandledException
        AddHandler Application.ThreadException, AddressOf HandleThreadException

        '### Ensure this code can be accessed from anywhere
        MainForm = Me

        '### Get registry values
        Try
            Dim regKey As RegistryKey

            ' OpenSubKey returns Nothing when the key does not exist. The next GetValue then
            ' throws, the empty Catch swallows it, and every remaining setting is skipped,
            ' including the recent-file menu set-up below.
            regKey = Registry.LocalMachine.OpenSubKey("Software\WELTENOR", False)
            'If the width is not present, use the default
            If CType(regKey.GetValue("BuildFormWidth", 0), Integer) <> 0 Then
                ' A value that cannot convert to Integer throws here and, through the same Catch,
                ' skips all the settings after it.
                Me.Width = CType(regKey.GetValue("BuildFormWidth"), Integer)
            End If
            'If the height is not present, use the default
            If CType(regKey.GetValue("BuildFormHeight", 0), Integer) <> 0 Then
                Me.Height = CType(regKey.GetValue("BuildFormHeight"), Integer)
            End If
            'If the position is not present, use the default
            If CType(regKey.GetValue("BuildFormTop", 0), Integer) <> 0 Then
                Me.Top = CType(regKey.GetValue("BuildFormTop"), Integer)
            End If
            'If the position is not present, use the default
            If CType(regKey.GetValue("BuildFormLeft", 0), Integer) <> 0 Then
                Me.Left = CType(regKey.GetValue("BuildFormLeft"), Integer)
            End If
            'If the splitter position is not present, use the default
            If CType(regKey.GetValue("BuildFormSplitterLeft", 0), Integer) <> 0 Then
                ' The saved splitter position is applied as the tree view's width.
                treeView.Width = CType(regKey.GetValue("BuildFormSplitterLeft"), Integer)
            End If

            ' All five recent-file entries are hidden first, so that only slots with a stored name
            ' in BuildFile1 to BuildFile5 are shown.
            mnuFile1.Visible = False
            mnuFile2.Visible = False
            mnuFile3.Visible = False
            mnuFile4.Visible = False
            mnuFile5.Visible = False

            If CType(regKey.GetValue("BuildFile1", ""), String) <> "" Then
                mnuFile1.Text = CType(regKey.GetValue("BuildFile1", ""), String)
                mnuFile1.Visible = True
            End If
            If CType(regKey.GetValue("BuildFile2", ""), String) <> "" Then
                mnuFile2.Text = CType(regKey.GetValue("BuildFile2", ""), String)
                mnuFile2.Visible = True
            End If
            If CType(regKey.GetValue("BuildFile3", ""), String) <> "" Then
                mnuFile3.Text = CType(regKey.GetValue("BuildFile3", ""), String)
                mnuFile3.Visible = True
            End If
            If CType(regKey.GetValue("BuildFile4", ""), String) <> "" Then
                mnuFile4.Text = CType(regKey.GetValue("BuildFile4", ""), String)
                mnuFile4.Visible = True
            End If
            If CType(regKey.GetValue("BuildFile5", ""), String) <> "" Then
                mnuFile5.Text = CType(regKey.GetValue("BuildFile5", ""), String)
                mnuFile5.Visible = True
            End If
        Catch expError As Exception
        End Try

        '### Set the flags
        blnChannelScreenDirty = False
        ' Reset after loading the settings, so that nothing set during start-up counts as an
        ' unsaved edit.
        blnItemScreenDirty = False

        '### Turn on the timer
        Timer.Enabled = True
    End Sub

    Private Sub Main_Closing(ByVal sender As Object, ByVal e As System.ComponentModel.CancelEventArgs) Handles MyBase.Closing
        '### Give the user the chance to keep unsaved work
        If Not SaveOK() Then
            e.Cancel = True
            Exit Sub
        End If

        '### Put the registry values back where Main_Load reads them
        Try
            Dim regKey As RegistryKey
            Dim mnuFiles() As MenuItem = {mnuFile1, mnuFile2, mnuFile3, mnuFile4, mnuFile5}

            regKey = Registry.LocalMachine.CreateSubKey("Software\WELTENOR")
            regKey.SetValue("BuildFormWidth", Me.Width)
            regKey.SetValue("BuildFormHeight", Me.Height)
            regKey.SetValue("BuildFormTop", Me.Top)
            regKey.SetValue("BuildFormLeft", Me.Left)
            regKey.SetValue("BuildFormSplitterLeft", treeView.Width)
            For i As Integer = 0 To 4
                If mnuFiles(i).Visible Then
                    regKey.SetValue("BuildFile" & (i + 1), mnuFiles(i).Text)
                Else
                    regKey.SetValue("BuildFile" & (i + 1), "")
                End If
            Next
            regKey.Close()
        Catch expError As Exception
        End Try
    End Sub

#Region "Item management functions"

    '### Handle a right click
    '##########################
    Private Sub treeView_MouseDown(ByVal sender As System.Object, ByVal e As System.Windows.Forms.MouseEventArgs) Handles treeView.MouseDown
        ' An upper bound of 3 gives four entries, one per menu item below.
        Dim arrMenuItems(3) As MenuItem
        Dim treeMenu As ContextMenu

        '### Get the node details
        ndClickedTreeViewNode = treeView.GetNodeAt(e.X, e.Y)

        '### Make sure we've actually clicked on something
        If ndClickedTreeViewNode Is Nothing Then
            ' Clearing the menu stops the previous node's menu from appearing over empty space.
            treeView.ContextMenu = Nothing

            'Nothing to hide at the moment

            Exit Sub
        End If

        '### Set up a menu 
        arrMenuItems(0) = New MenuItem("Open", AddressOf RightClickOpenItem)
        arrMenuItems(0).DefaultItem = True
        arrMenuItems(1) = New MenuItem("Add a new item before this one", AddressOf RightClickAddBefore)
        arrMenuItems(2) = New MenuItem("Add a new item after this one", AddressOf RightClickAddAfter)
        arrMenuItems(3) = New MenuItem("Remove this item", AddressOf RightClickRemoveItem)

        treeMenu = New ContextMenu(arrMenuItems)

        ' Rebuilt on every mouse button press over a node, so the menu is in place before a right
        ' click shows it. Its actions work on ndClickedTreeViewNode, which can differ from the
        ' selected node.
        treeView.ContextMenu = treeMenu
    End Sub

    '### Handle Right Click menu options
    '####################################

    Private Sub RightClickOpenItem(ByVal sender As Object, ByVal e As EventArgs)
        If Tree2Item(ndClickedTreeViewNode) Is Nothing Then
            MessageBox.Show("Internal error trying to determine an XML node to match the tree item", "Internal error", MessageBoxButtons.OK, MessageBoxIcon.Error)
            Return
        End If

        ' Only the top-level node at the clicked index is selected. Selecting it raises
        ' AfterSelect, which loads the item again.
        If LoadItemDetail(Tree2Item(ndClickedTreeViewNode)) Then treeView.SelectedNode = treeView.Nodes(ndClickedTreeViewNode.Index)
    End Sub

    Private Sub RightClickAddBefore(ByVal sender As Object, ByVal e As EventArgs)
        Dim newItem As XmlNode
        Dim newSubItem As XmlNode
        Dim tnItem As TreeNode

        '### Ensure we have a channel
        If Not ItemCountCheck() Then Return

        '### Ensure the user wants to do this
        If Not ItemSaveOK() Then Return

        '### Add a new item
        newItem = xmlDocument.CreateElement("item")
        ' Tree2Item matches tree nodes to XML items only by position among the rss/channel/item
        ' elements, so every XML insert or removal must be mirrored at the same position in the
        ' tree.
        xmlDocument.SelectSingleNode("rss/channel").InsertBefore(newItem, Tree2Item(ndClickedTreeViewNode))

        '### Add project manadatory settings to new project
        newSubItem = xmlDocument.CreateElement("title")
        newSubItem.InnerText = "New item"
        newItem.AppendChild(newSubItem)

        '### Add a new item into the treeview
        tnItem = New TreeNode("New item")
        ' Inserting at the clicked node's index pushes that node down one place, so its Index is
        ' one higher afterwards and Index - 1 on the next step selects the new node. For example,
        ' clicking the node at 2 puts the new node at 2 and moves the clicked one to 3.
        treeView.Nodes.Insert(ndClickedTreeViewNode.Index, tnItem)

        '### Select the new project
        treeView.SelectedNode = treeView.Nodes(ndClickedTreeViewNode.Index - 1)

        '### Present the new project to the user (and set flags)
        ShowItem(treeView.SelectedNode)
        ' The new item is marked unsaved, so saving the channel first runs ItemUpdate on it and
        ' ItemSaveOK asks before it is abandoned.
        blnItemScreenDirty = True
        blnChannelDirty = True
    End Sub

    Private Sub RightClickAddAfter(ByVal sender As Object, ByVal e As EventArgs)
        Dim newItem As XmlNode
        Dim newSubItem As XmlNode
        Dim tnItem As TreeNode

        '### Ensure we have a channel
        If Not ItemCountCheck() Then Return

        '### Ensure the user wants to do this
        If Not ItemSaveOK() Then Return

        '### Add a new item
        newItem = xmlDocument.CreateElement("item")
        xmlDocument.SelectSingleNode("rss/channel").InsertAfter(newItem, Tree2Item(ndClickedTreeViewNode))

        '### Add project manadatory settings to new project
        newSubItem = xmlDocument.CreateElement("title")
        newSubItem.InnerText = "New item"
        newItem.AppendChild(newSubItem)

        '### Add a new item into the treeview
        tnItem = New TreeNode("New item")
        ' The clicked node keeps its index when the new node goes in after it, so Index + 1 here
        ' and on the next selection both refer to the new node.
        treeView.Nodes.Insert(ndClickedTreeViewNode.Index + 1, tnItem)

        '### Select the new project
        treeView.SelectedNode = treeView.Nodes(ndClickedTreeViewNode.Index + 1)

        '### Present the new project to the user (and set flags)
        ShowItem(treeView.SelectedNode)
        blnItemScreenDirty = True
        blnChannelDirty = True

    End Sub

    Private Sub RightClickRemoveItem(ByVal sender As Object, ByVal e As EventArgs)
        ' The XML item must be removed before the tree node, because Tree2Item finds it from
        ' ndClickedTreeViewNode's position in the tree.
        If Tree2Item(ndClickedTreeViewNode) Is Nothing Then
            MessageBox.Show("Internal error trying to determine an XML node to match the tree item", "Internal error", MessageBoxButtons.OK, MessageBoxIcon.Error)
            Return
        End If

        '  We don't want a "Save items changed" message at this stage...
        blnItemScreenDirty = False

        '### Remove the XML node
        xmlDocument.SelectSingleNode("rss/channel").RemoveChild(Tree2Item(ndClickedTreeViewNode))

        '### Remove the tree node
        ndClickedTreeViewNode.Remove()

        '###select the first one if there is one
        If treeView.GetNodeCount(False) > 0 Then
            ' Selecting node 0 raises AfterSelect, which also calls ShowItem. When the last item
            ' has been removed, no node is selected here.
            treeView.SelectedNode = treeView.Nodes(0)
            ShowItem(treeView.Nodes(0))
        End If

        '### Set flags
        blnChannelDirty = True
    End Sub

#End Region

#Region "Checking on status"

    '### Check the current channel status from the tree node view and show the relevant fields
    '#########################################################################################
    Private Function ShowItem(ByVal treeItem As TreeNode) As Boolean
        '### Ensure we have a channel
        If Tree2Item(treeItem) Is Nothing Then
            ' Tree2Item returns Nothing when the tree has more nodes than the XML has items.
            MessageBox.Show("Internal error trying to determine an XML node to match the tree item", "Internal error", MessageBoxButtons.OK, MessageBoxIcon.Error)
            Return (False)
        End If


        '### Show the correct data
        If Not LoadItemDetail(Tree2Item(treeItem)) Then Return (False)

        '### Show the correct fields
        EnableItemFields()

        '### All's well
        Return (True)
    End Function

    '### Allow some functions to check whether all components are off screen
    '#######################################################################
    Private Function ItemSaveOK() As Boolean
        '### If there are unsaved changes, ask the user if we should save them or not
        If blnItemScreenDirty Then
            ' Yes discards the pending edits by clearing the flag; No makes the caller stop.
            ' Nothing is saved here.
            If MessageBox.Show("Do you want to abandon updates to the previous item?", "Update in progress", MessageBoxButtons.YesNo, MessageBoxIcon.Question) = DialogResult.No Then Return (False)
            blnItemScreenDirty = False
        End If

        '### So far, so good
        Return (True)
    End Function

    '### Check that the current channel can be abandoned (New, Open, Exit)
    '######################################################################
    Private Function SaveOK() As Boolean
        '### If there are unsaved changes, ask the user if we should abandon them or not
        If blnChannelDirty OrElse blnChannelScreenDirty OrElse blnItemScreenDirty Then
            If MessageBox.Show("The current channel has changes that have not been saved." & vbNewLine & "Do you want to abandon them?", "Changes not saved", MessageBoxButtons.YesNo, MessageBoxIcon.Question) = DialogResult.No Then Return (False)
        End If

        Return (True)
    End Function

    '### Empty the tree and the channel and item fields
    '##################################################
    Private Sub ResetDisplay()
        treeView.Nodes.Clear()
        BlankChannelFields()
        ' A drop-down list keeps its selection when its text is blanked
        cbChLanguage.SelectedIndex = -1
        BlankItemFields()
        TabControl.SelectedTab = TabControl.TabPages(0)

        blnChannelScreenDirty = False
        blnItemScreenDirty = False
        blnChannelDirty = False
    End Sub

#End Region

#Region "Functions to help treeview clicks"

    '### This function allows the user to jump to an item
    '-----------------------------------------------------
    Private Function Tree2Item(ByVal ClickedTreeNode As TreeNode) As XmlNode
        '### bounds check
        If ClickedTreeNode.Index + 1 > xmlDocument.SelectNodes("rss/channel/item").Count Then Return Nothing

        '### Find the guid and get the information
        Return xmlDocument.SelectNodes("rss/channel/item").Item(ClickedTreeNode.Index)
    End Function

    Private Sub mnuAddBeg_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles MnuAddBeg.Click
        Dim newItem As XmlNode
        Dim newSubItem As XmlNode
        Dim tnItem As TreeNode

        '### Ensure that a channel is loaded
        If xmlDocument Is Nothing Then
            MessageBox.Show("You must first load or create a channel before adding items to it.", "No current channel", MessageBoxButtons.OK, MessageBoxIcon.Error)
            Exit Sub
        End If

        '### Ensure we have a channel
        If Not ItemCountCheck() Then Exit Sub

        '### Ensure the user wants to do this
        If Not ItemSaveOK() Then Exit Sub

        '### Add a new item
        newItem = xmlDocument.CreateElement("item")
        ' PrependChild makes the item the first child of channel, ahead of the channel's own
        ' elements. Only its place among the item elements matters to Tree2Item, where it is index
        ' 0, matching the tree insert at 0.
        xmlDocument.SelectSingleNode("rss/channel").PrependChild(newItem)

        '### Add project manadatory settings to new project
        newSubItem = xmlDocument.CreateElement("title")
        newSubItem.InnerText = "New item"
        newItem.AppendChild(newSubItem)

        '### Add a new item into the treeview
        tnItem = New TreeNode("New item")
        treeView.Nodes.Insert(0, tnItem)

        '### Select the new project
        treeView.SelectedNode = treeView.Nodes(0)

        '### Present the new project to the user (and set flags)
        ShowItem(treeView.SelectedNode)
        blnItemScreenDirty = True
        blnChannelDirty = True
    End Sub

    Private Sub mnuAddEnd_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles MnuAddEnd.Click
        Dim newItem As XmlNode
        Dim newSubItem As XmlNode
        Dim tnItem As TreeNode

        '### Ensure that a channel is loaded
        If xmlDocument Is Nothing Then
            MessageBox.Show("You must first load or create a channel before adding items to it.", "No current channel", MessageBoxButtons.OK, MessageBoxIcon.Error)
            Exit Sub
        End If

        '### Ensure we have a channel
        If Not ItemCountCheck() Then Return

        '### Ensure the user wants to do this
        If Not ItemSaveOK() Then Return

        ' The following machinery supports editing several items
        '   1,  Get a reference to a new item node.
        '   2.  Append the new node to the xml document.
        '   3.  Get the xml document to create a new element node in its own space.
        '   4.  Place the sub-tree code into the new element node,
        '       either text or more elements.
        '   5.  Append the new node to add the title element under the "item" node
        '   6.  Get a reference to a new projectTreeNode
        '   7.  Insert the new projecttreenode into the treeview display

        '### Add a new item
        newItem = xmlDocument.CreateElement("item")
        ' AppendChild makes this the last item element, matching the tree node inserted at the
        ' end.
        xmlDocument.SelectSingleNode("rss/channel").AppendChild(newItem)

        '### Add project manadatory settings to new project
        newSubItem = xmlDocument.CreateElement("title")
        newSubItem.InnerText = "New item"
        newItem.AppendChild(newSubItem)

        '### Add a new item into the treeview
        tnItem = New TreeNode("New item")
        treeView.Nodes.Insert(treeView.GetNodeCount(False), tnItem)

        '### Select the new project
        treeView.SelectedNode = treeView.Nodes(treeView.GetNodeCount(False) - 1)

        '### Present the new project to the user (and set flags)
        ShowItem(treeView.SelectedNode)
        blnItemScreenDirty = True
        blnChannelDirty = True
    End Sub

    Private Sub treeView_AfterSelect(ByVal sender As System.Object, ByVal e As System.Windows.Forms.TreeViewEventArgs) Handles treeView.AfterSelect
        'Remember the last item shown in case the user causes a new selection which is set back to the previous item again
        If Not blnReselectingAPreviousItem Then
            ndClickedTreeViewNode = treeView.SelectedNode

            ' ShowItem fails when the node has no matching XML item or its details cannot be
            ' loaded. Only a node that loaded becomes the fallback for later rejections.
            If ShowItem(ndClickedTreeViewNode) Then
                ndPreviousClickedTreeViewNode = treeView.SelectedNode
            Else
                blnReselectingAPreviousItem = True
                ' Setting SelectedNode raises AfterSelect again. The flag makes that nested call
                ' skip ShowItem, so the rejected selection is not retried and no second error
                ' appears.
                treeView.SelectedNode = ndPreviousClickedTreeViewNode
            End If
        End If

        ' Cleared on every exit, including the nested call, so the next user selection is handled
        ' normally.
        blnReselectingAPreviousItem = False
    End Sub

#End Region

#Region "Menu functions"

    Private Sub mnuAbout_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles mnuAbout.Click
        Dim fmAbout As New About

        fmAbout.ShowDialog()
        ' A form shown with ShowDialog is hidden, not disposed, when closed, so it is disposed
        ' here.
        fmAbout.Dispose()
    End Sub

    Private Sub mnuOpen_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles mnuOpen.Click
        If Not SaveOK() Then Exit Sub
        OpenFileDialog.FileName = ""
        If OpenFileDialog.ShowDialog() <> DialogResult.OK Then Exit Sub
        OpenDocument(OpenFileDialog.FileName)
    End Sub

    Private Sub mnuFile_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles mnuFile1.Click, mnuFile2.Click, mnuFile3.Click, mnuFile4.Click, mnuFile5.Click
        ' Each recent file item is captioned with its file name
        If SaveOK() Then OpenDocument(CType(sender, MenuItem).Text)
    End Sub

    Private Sub mnuExit_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles MnuExit.Click
        ' Main_Closing asks about unsaved work and saves the window's place
        Me.Close()
    End Sub

#End Region

#Region "Channel - other button clicks event"

    Private Sub btnChShowDescription_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles btnChShowDescription.Click

        '### Ensure there is a channel to work with
        If txtChDescription.Text.Trim = "" Then
            MessageBox.Show("You have not entered a description to show.", "No description specified", MessageBoxButtons.OK, MessageBoxIcon.Error)
            Return
        End If

        '### Display the channel description
        Dim fsFileStream As New FileStream(Path.Combine(GetWorkFileDirectory(), "Display.html"), FileMode.Create)
        Dim sswStreamWriter As New StreamWriter(fsFileStream, System.Text.Encoding.Unicode)

        sswStreamWriter.Write("<HTML>" & vbNewLine)
        sswStreamWriter.Write("<HEAD>" & vbNewLine)
        sswStreamWriter.Write("<TITLE>Channel description</Title>" & vbNewLine)
        sswStreamWriter.Write("<meta http-equiv=""Content-Type"" content=""text/html; charset=iso-8859-1"">" & vbNewLine)
        sswStreamWriter.Write("</HEAD>" & vbNewLine)
        sswStreamWriter.Write("<BODY>" & vbNewLine)
        sswStreamWriter.Write("This is the channel description you have specified...<BR><BR>")
        ' Written without encoding, so any HTML in the description is rendered rather than shown
        ' as text.
        sswStreamWriter.Write(txtChDescription.Text.Trim)
        sswStreamWriter.Write(vbNewLine)
        sswStreamWriter.Write("</BODY>" & vbNewLine)
        sswStreamWriter.Write("</HTML>" & vbNewLine)
        sswStreamWriter.Close()
        System.Diagnostics.Process.Start(Path.Combine(GetWorkFileDirectory(), "Display.html"))

    End Sub

#End Region

End Class
