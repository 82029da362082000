' This partial class of the main form checks the channel fields on the first tab and copies them
' into the shared xmlDocument. It also switches the channel and item field sets on and off, loads
' one RSS item into the item tab, and handles the New, Save, Validate and Now commands. Several
' flags are shared: blnLoadingChannelData hides programmatic text changes, and the two
' screen-dirty flags track unsaved edits on the tabs. blnChannelDirty marks the XML as changed.
' ValidateChannel looks up paths under rss/channel, so it needs a document shaped like the
' skeleton that mnuNew_Click loads.
Imports System.Xml
Imports VB = Microsoft.VisualBasic
Imports Microsoft.Win32
Imports System.IO

Partial Public Class Main
    Inherits System.Windows.Forms.Form

#Region " Windows Form Designer generated code "

#End Region

#Region "Local Variables"
#End Region

#Region "Subroutines and Functions"
    ''' <summary>
    ''' Works in two phases. First it runs the checks in a fixed order; the first failure shows a
    ''' message, focuses the field and returns False before any XML is touched. Once every check
    ''' passes, it writes the screen values into xmlDocument and updates the dirty flags. The rules
    ''' depend on the version radio buttons. With rb91 checked, every channel and image field except
    ''' the size fields is required. Otherwise the title or the description is enough, and the image
    ''' fields are all-or-nothing.
    ''' </summary>
    Private Function ValidateChannel() As Boolean
        ' validates channel fields
        ' If InValid, returns false
        If rb91.Checked Then
            ' This is the 0.91 branch. Each required field is checked in turn, so only the first
            ' blank one is reported.
            If txtChTitle.Text.Trim = "" Then
                MessageBox.Show("You must specify a title for the channel.", "Channel error", MessageBoxButtons.OK, MessageBoxIcon.Error)
                ActivateTextBox(txtChTitle)
                Return False
            End If
            If txtChLink.Text.Trim = "" Then
                MessageBox.Show("You must specify a link for the channel.", "Channel error", MessageBoxButtons.OK, MessageBoxIcon.Error)
                ActivateTextBox(txtChLink)
                Return False
            End If
            If txtChDescription.Text.Trim = "" Then
                MessageBox.Show("You must specify a description for the channel.", "Channel error", MessageBoxButtons.OK, MessageBoxIcon.Error)
                ActivateTextBox(txtChDescription)
                Return False
            End If
            ' A negative SelectedIndex means the text was typed rather than picked from the list.
            ' The placeholder entry is rejected in the same way.
            If cbChLanguage.SelectedIndex < 0 OrElse cbChLanguage.Text = "No language selected" Then
                MessageBox.Show("You must select a language for the channel.", "Channel error", MessageBoxButtons.OK, MessageBoxIcon.Error)
                ' The combo box is not a TextBox, so ActivateTextBox cannot be used here; the
                ' first tab is selected and the combo is focused by hand.
                TabControl.SelectedTab = TabControl.TabPages(0)
                cbChLanguage.Focus()
                Return False
            End If
            If txtImgURL.Text.Trim = "" Then
                MessageBox.Show("You must specify a URL for the channel image.", "Channel error", MessageBoxButtons.OK, MessageBoxIcon.Error)
                ActivateTextBox(txtImgURL)
                Return False
            End If
            If txtImgTitle.Text.Trim = "" Then
                MessageBox.Show("You must specify a title for the channel image.", "Channel error", MessageBoxButtons.OK, MessageBoxIcon.Error)
                ActivateTextBox(txtImgTitle)
                Return False
            End If
            If txtImgLink.Text.Trim = "" Then
                MessageBox.Show("You must specify a link for the channel image.", "Channel error", MessageBoxButtons.OK, MessageBoxIcon.Error)
                ActivateTextBox(txtImgLink)
                Return False
            End If
            ' Blank sizes default to 88 by 31. They are written back into the text boxes, so the
            ' numeric checks and the XML below both see these values.
            If txtImgWidth.Text.Trim = "" Then
                txtImgWidth.Text = "88"
            End If
            If txtImgHeight.Text.Trim = "" Then
                txtImgHeight.Text = "31"
            End If
        Else
            ' check at least one of channel title and channel description is specified
            If txtChTitle.Text.Trim = "" AndAlso txtChDescription.Text.Trim = "" Then
                MessageBox.Show("You must specify either a title or a description for the channel.", "Channel error", MessageBoxButtons.OK, MessageBoxIcon.Error)
                ActivateTextBox(txtChTitle)
                Return False
            End If
            ' check all image fields are specified
            If txtImgURL.Text.Trim = "" AndAlso txtImgHeight.Text.Trim = "" AndAlso txtImgWidth.Text.Trim = "" AndAlso txtImgLink.Text.Trim = "" AndAlso txtImgTitle.Text.Trim = "" Then
                ' no image info - no need to take this any further
            Else
                ' This branch is reached when any one image field has text. The URL, title and
                ' link then become required. For example, if only a width of 100 is entered,
                ' validation stops here at the URL.
                If txtImgURL.Text.Trim = "" Then
                    MessageBox.Show("You must specify a URL for the channel image.", "Channel error", MessageBoxButtons.OK, MessageBoxIcon.Error)
                    ActivateTextBox(txtImgURL)
                    Return False
                End If
                If txtImgTitle.Text.Trim = "" Then
                    MessageBox.Show("You must specify a title for the channel image.", "Channel error", MessageBoxButtons.OK, MessageBoxIcon.Error)
                    ActivateTextBox(txtImgTitle)
                    Return False
                End If
                If txtImgLink.Text.Trim = "" Then
                    MessageBox.Show("You must specify a link for the channel image.", "Channel error", MessageBoxButtons.OK, MessageBoxIcon.Error)
                    ActivateTextBox(txtImgLink)
                    Return False
                End If
                ' These are the same 88 by 31 defaults as in the 0.91 branch, for an image that
                ' has been partly filled in.
                If txtImgWidth.Text.Trim = "" Then
                    txtImgWidth.Text = "88"
                End If
                If txtImgHeight.Text.Trim = "" Then
                    txtImgHeight.Text = "31"
                End If
            End If
        End If

        ' check image height
        If txtImgHeight.Text.Trim = "" Then
            ' no height - OK
        Else
            ' IsNumeric screens the text before CDbl converts it. A height above 400 is only a
            ' warning: answering Yes keeps the value. For example, "500" raises the prompt, and
            ' Yes lets validation continue.
            If IsNumeric(txtImgHeight.Text.Trim) = False Then
                MessageBox.Show("The image height is not numeric.", "Channel error", MessageBoxButtons.OK, MessageBoxIcon.Error)
                ActivateTextBox(txtImgHeight)
                Return False
            End If
            If CDbl(txtImgHeight.Text.Trim) > 400 Then
                If MessageBox.Show("The image height should be 400 or less.  Most aggregators will cope with larger images, however." & vbCrLf & "Do you want to continue with the current size?", "Channel error", MessageBoxButtons.YesNo, MessageBoxIcon.Error) = DialogResult.No Then
                    ActivateTextBox(txtImgHeight)
                    Return False
                End If
            End If
        End If

        ' check image width
        If txtImgWidth.Text.Trim = "" Then
            ' no width - OK
        Else
            ' Width follows the same steps as height, but its warning limit is 144.
            If IsNumeric(txtImgWidth.Text.Trim) = False Then
                MessageBox.Show("The image width is not numeric.", "Channel error", MessageBoxButtons.OK, MessageBoxIcon.Error)
                ActivateTextBox(txtImgWidth)
                Return False
            End If
            If CDbl(txtImgWidth.Text.Trim) > 144 Then
                If MessageBox.Show("The image width should be 144 or less.  Most aggregators will cope with larger images, however." & vbCrLf & "Do you want to continue with the current size?", "Channel error", MessageBoxButtons.YesNo, MessageBoxIcon.Error) = DialogResult.No Then
                    ActivateTextBox(txtImgWidth)
                    Return False
                End If
            End If
        End If

        ' check channel last updated date
        If txtChUpdated.Text.Trim = "" Then
            ' no updated date - OK
        Else
            ' The parsed value is discarded, because this only tests that the text can be read as
            ' a date under the current culture. The text itself, as typed, is what later goes into
            ' lastBuildDate.
            Try
                Dim d As Date = DateTime.Parse(txtChUpdated.Text.Trim)
            Catch ex As Exception
                MessageBox.Show("The channel date updated is invalid.", "Channel error", MessageBoxButtons.OK, MessageBoxIcon.Error)
                ActivateTextBox(txtChUpdated)
                Return False
            End Try
        End If

        ' check if this is a 0.91 file not to over-exceed size limitations
        If rb91.Checked Then
            ' check channel title length
            If txtChTitle.Text.Trim.Length > 100 Then
                ' The 0.91 length limits are soft, like the image limits: answering Yes continues.
                ' In the format string, {1:#0} is the trimmed length and {0} is a line break.
                If MessageBox.Show(String.Format("The maximum length for version 0.91 channel titles is 100.  Your title has {1:#0} characters.{0}Most aggregators can cope with longer titles, however.{0}Do you want to continue with the current title?", vbCrLf, txtChTitle.Text.Trim.Length), "Version 0.91 error", MessageBoxButtons.YesNo, MessageBoxIcon.Error) = DialogResult.No Then
                    ActivateTextBox(txtChTitle)
                    Return False
                End If
            End If
            ' check channel link length
            If txtChLink.Text.Trim.Length > 500 Then
                ' The link limit is 500 characters, measured after trimming.
                If MessageBox.Show(String.Format("The maximum length for version 0.91 channel links is 500.  Your link has {1:#0} characters.{0}Most aggregators can cope with longer links, however.{0}Do you want to continue with the current link?", vbCrLf, txtChLink.Text.Trim.Length), "Version 0.91 error", MessageBoxButtons.YesNo, MessageBoxIcon.Error) = DialogResult.No Then
                    ActivateTextBox(txtChLink)
                    Return False
                End If
            End If
            ' check channel description length
            If txtChDescription.Text.Trim.Length > 500 Then
                ' The description limit is also 500 characters.
                If MessageBox.Show(String.Format("The maximum description for version 0.91 channel links is 500.  Your description has {1:#0} characters.{0}Most aggregators can cope with longer descriptions, however.{0}Do you want to continue with the current link?", vbCrLf, txtChDescription.Text.Trim.Length), "Version 0.91 error", MessageBoxButtons.YesNo, MessageBoxIcon.Error) = DialogResult.No Then
                    ActivateTextBox(txtChDescription)
                    Return False
                End If
            End If
        End If

        ' add version to file
        If rb91.Checked Then
            ' This assumes that the root element is rss and that it has a version attribute; the
            ' skeleton in mnuNew_Click has both. When neither 0.91 nor 0.92 is checked, the
            ' version is set to 2.0.
            xmlDocument.SelectSingleNode("rss").Attributes("version").InnerText = "0.91"
        ElseIf rb92.Checked Then
            xmlDocument.SelectSingleNode("rss").Attributes("version").InnerText = "0.92"
        Else
            xmlDocument.SelectSingleNode("rss").Attributes("version").InnerText = "2.0"
        End If
        ' newElem is a scratch variable for each element that has to be created.
        Dim newElem As XmlNode
        ' add <channel> details
        Dim parentNode As XmlNode = xmlDocument.SelectSingleNode("rss/channel")
        ' add <title>
        If xmlDocument.SelectSingleNode("rss/channel/title") Is Nothing Then
            ' Every element follows one pattern: it is created and appended at the end of channel
            ' only when missing, and then set through a fresh lookup. Existing elements therefore
            ' keep their place. Title, link and description are always written, even when they are
            ' blank.
            newElem = xmlDocument.CreateElement("title")
            parentNode.AppendChild(newElem)
        End If
        xmlDocument.SelectSingleNode("rss/channel/title").InnerText = txtChTitle.Text.Trim
        ' add <link>
        If xmlDocument.SelectSingleNode("rss/channel/link") Is Nothing Then
            newElem = xmlDocument.CreateElement("link")
            parentNode.AppendChild(newElem)
        End If
        xmlDocument.SelectSingleNode("rss/channel/link").InnerText = txtChLink.Text.Trim
        ' add <description>
        If xmlDocument.SelectSingleNode("rss/channel/description") Is Nothing Then
            newElem = xmlDocument.CreateElement("description")
            parentNode.AppendChild(newElem)
        End If
        xmlDocument.SelectSingleNode("rss/channel/description").InnerText = txtChDescription.Text.Trim
        ' add <language>
        If xmlDocument.SelectSingleNode("rss/channel/language") Is Nothing Then
            ' Because the language element is created here without a condition, the no-language
            ' branch below always finds it and removes it, and the other branch always finds it
            ' present.
            newElem = xmlDocument.CreateElement("language")
            parentNode.AppendChild(newElem)
        End If
        If cbChLanguage.SelectedIndex < 0 OrElse cbChLanguage.Text = "No language selected" Then
            If xmlDocument.SelectSingleNode("rss/channel/language") Is Nothing Then
            Else
                xmlDocument.SelectSingleNode("rss/channel").RemoveChild(xmlDocument.SelectSingleNode("rss/channel/language"))
            End If
        Else
            If xmlDocument.SelectSingleNode("rss/channel/language") Is Nothing Then
                newElem = xmlDocument.CreateElement("language")
                parentNode.AppendChild(newElem)
            End If
            ' The code keeps the text after the first colon and trims it. For example, "English:
            ' en-us" becomes "en-us". With no colon, IndexOf returns -1, so the start index is 0
            ' and the whole text is kept.
            xmlDocument.SelectSingleNode("rss/channel/language").InnerText = cbChLanguage.Text.Substring(cbChLanguage.Text.IndexOf(":") + 1).Trim
        End If
        ' For optional elements, a blank field removes the element and any text creates or updates
        ' it.
        If txtChCopyright.Text.Trim = "" Then
            If xmlDocument.SelectSingleNode("rss/channel/copyright") Is Nothing Then
            Else
                xmlDocument.SelectSingleNode("rss/channel").RemoveChild(xmlDocument.SelectSingleNode("rss/channel/copyright"))
            End If
        Else
            If xmlDocument.SelectSingleNode("rss/channel/copyright") Is Nothing Then
                newElem = xmlDocument.CreateElement("copyright")
                parentNode.AppendChild(newElem)
            End If
            xmlDocument.SelectSingleNode("rss/channel/copyright").InnerText = txtChCopyright.Text.Trim
        End If
        If txtChUpdated.Text.Trim = "" Then
            If xmlDocument.SelectSingleNode("rss/channel/lastBuildDate") Is Nothing Then
            Else
                xmlDocument.SelectSingleNode("rss/channel").RemoveChild(xmlDocument.SelectSingleNode("rss/channel/lastBuildDate"))
            End If
        Else
            If xmlDocument.SelectSingleNode("rss/channel/lastBuildDate") Is Nothing Then
                newElem = xmlDocument.CreateElement("lastBuildDate")
                parentNode.AppendChild(newElem)
            End If
            ' The date is stored exactly as typed, not reformatted; only its parseability was
            ' checked above.
            xmlDocument.SelectSingleNode("rss/channel/lastBuildDate").InnerText = txtChUpdated.Text.Trim
        End If

        ' parentNode is reused below for the image element.
        parentNode = Nothing
        ' add <image> details
        If txtImgURL.Text.Trim = "" Then
            ' A blank URL drops the whole image element together with its children. In 0.91 mode
            ' the URL is required, so this path can only be taken for 0.92 and 2.0.
            If xmlDocument.SelectSingleNode("rss/channel/image") Is Nothing Then
            Else
                xmlDocument.SelectSingleNode("rss/channel").RemoveChild(xmlDocument.SelectSingleNode("rss/channel/image"))
            End If
        Else
            ' add <image> element
            If xmlDocument.SelectSingleNode("rss/channel/image") Is Nothing Then
                newElem = xmlDocument.CreateElement("image")
                xmlDocument.SelectSingleNode("rss/channel").AppendChild(newElem)
            End If
            ' From here on, parentNode is the image element, so the url, title, link, height and
            ' width children are appended inside it.
            parentNode = xmlDocument.SelectSingleNode("rss/channel/image")
            ' add <url>
            If xmlDocument.SelectSingleNode("rss/channel/image/url") Is Nothing Then
                newElem = xmlDocument.CreateElement("url")
                parentNode.AppendChild(newElem)
            End If
            xmlDocument.SelectSingleNode("rss/channel/image/url").InnerText = txtImgURL.Text.Trim
            ' add <title>
            If xmlDocument.SelectSingleNode("rss/channel/image/title") Is Nothing Then
                newElem = xmlDocument.CreateElement("title")
                parentNode.AppendChild(newElem)
            End If
            xmlDocument.SelectSingleNode("rss/channel/image/title").InnerText = txtImgTitle.Text.Trim
            ' add <link>
            If xmlDocument.SelectSingleNode("rss/channel/image/link") Is Nothing Then
                newElem = xmlDocument.CreateElement("link")
                parentNode.AppendChild(newElem)
            End If
            xmlDocument.SelectSingleNode("rss/channel/image/link").InnerText = txtImgLink.Text.Trim

            ' add <height>
            If txtImgHeight.Text.Trim = "" Then
                If xmlDocument.SelectSingleNode("rss/channel/image/height") Is Nothing Then
                Else
                    xmlDocument.SelectSingleNode("rss/channel/image").RemoveChild(xmlDocument.SelectSingleNode("rss/channel/image/height"))
                End If
            Else
                If xmlDocument.SelectSingleNode("rss/channel/image/height") Is Nothing Then
                    newElem = xmlDocument.CreateElement("height")
                    parentNode.AppendChild(newElem)
                End If
                ' "{0:#0}" writes a whole number, so a height of "31.6" is stored as "32".
                xmlDocument.SelectSingleNode("rss/channel/image/height").InnerText = String.Format("{0:#0}", CDbl(txtImgHeight.Text.Trim))
            End If
            ' add <width>
            If txtImgWidth.Text.Trim = "" Then
                If xmlDocument.SelectSingleNode("rss/channel/image/width") Is Nothing Then
                Else
                    xmlDocument.SelectSingleNode("rss/channel/image").RemoveChild(xmlDocument.SelectSingleNode("rss/channel/image/width"))
                End If
            Else
                If xmlDocument.SelectSingleNode("rss/channel/image/width") Is Nothing Then
                    newElem = xmlDocument.CreateElement("width")
                    parentNode.AppendChild(newElem)
                End If
                ' Width is rounded in the same way as height.
                xmlDocument.SelectSingleNode("rss/channel/image/width").InnerText = String.Format("{0:#0}", CDbl(txtImgWidth.Text.Trim))
            End If
            parentNode = Nothing
        End If
        ' After the write, the screen matches the XML, and the XML itself holds changes that have
        ' not been saved.
        blnChannelScreenDirty = False
        blnChannelDirty = True
        Return True
    End Function

    ''' <summary>
    ''' Always switches to the first tab before focusing, so it is meant for channel fields only.
    ''' Selecting the text means the user can retype the value at once.
    ''' </summary>
    Private Sub ActivateTextBox(ByRef TextBox As TextBox)
        TabControl.SelectedTab = TabControl.TabPages(0)
        TextBox.Focus()
        TextBox.SelectAll()
    End Sub

    ''' <summary>
    ''' Mirrors BlankChannelFields: it re-enables the same text boxes, the combo box and the
    ''' buttons.
    ''' </summary>
    Public Sub EnableChannelFields()
        txtChTitle.Enabled = True
        txtChLink.Enabled = True
        txtChDescription.Enabled = True
        txtChCopyright.Enabled = True
        txtImgURL.Enabled = True
        txtImgWidth.Enabled = True
        txtImgHeight.Enabled = True
        txtImgTitle.Enabled = True
        txtImgLink.Enabled = True
        txtChCopyright.Enabled = True
        txtChUpdated.Enabled = True
        cbChLanguage.Enabled = True
        btnChShowDescription.Enabled = True
        btnTestChLink.Enabled = True
        btnImgURLTest.Enabled = True
        btnImgLinkTest.Enabled = True
        btnChNow.Enabled = True
        btnValidate.Enabled = True
    End Sub

    ''' <summary>
    ''' Clears and disables every channel control, including the test, Now and Validate buttons.
    ''' Clearing the text raises Channel_TextChanged, which sets blnChannelScreenDirty unless
    ''' blnLoadingChannelData is True.
    ''' </summary>
    Public Sub BlankChannelFields()
        txtChTitle.Text = ""
        txtChTitle.Enabled = False
        txtChLink.Text = ""
        txtChLink.Enabled = False
        txtChDescription.Text = ""
        txtChDescription.Enabled = False
        txtChCopyright.Text = ""
        txtChCopyright.Enabled = False
        txtImgURL.Text = ""
        txtImgURL.Enabled = False
        txtImgWidth.Text = ""
        txtImgWidth.Enabled = False
        txtImgHeight.Text = ""
        txtImgHeight.Enabled = False
        txtImgTitle.Text = ""
        txtImgTitle.Enabled = False
        txtImgLink.Text = ""
        txtImgLink.Enabled = False
        txtChCopyright.Text = ""
        txtChCopyright.Enabled = False
        txtChUpdated.Text = ""
        txtChUpdated.Enabled = False
        cbChLanguage.Text = ""
        cbChLanguage.Enabled = False
        btnChShowDescription.Enabled = False
        btnTestChLink.Enabled = False
        btnImgURLTest.Enabled = False
        btnImgLinkTest.Enabled = False
        btnChNow.Enabled = False
        btnValidate.Enabled = False
    End Sub

    ''' <summary>
    ''' The GUID, published-date and Now controls are enabled only when the rb20 button is checked;
    ''' the other item controls are always enabled.
    ''' </summary>
    Public Sub EnableItemFields()
        txtItemLink.Enabled = True
        txtItemTitle.Enabled = True
        txtItemDescription.Enabled = True
        btnItemShowDescription.Enabled = True
        btnItemTest.Enabled = True
        btnUpdate.Enabled = True
        If rb20.Checked Then
            txtItemGUID.Enabled = True
            txtItemUpdated.Enabled = True
            btnItemNow.Enabled = True
        Else
            txtItemGUID.Enabled = False
            txtItemUpdated.Enabled = False
            btnItemNow.Enabled = False
        End If
    End Sub

    ''' <summary>
    ''' Clears and disables every item control. Like the channel version, the cleared text raises
    ''' the item TextChanged handler.
    ''' </summary>
    Public Sub BlankItemFields()
        txtItemLink.Text = ""
        txtItemLink.Enabled = False
        txtItemTitle.Text = ""
        txtItemTitle.Enabled = False
        txtItemDescription.Text = ""
        txtItemDescription.Enabled = False
        btnItemShowDescription.Enabled = False
        btnItemTest.Enabled = False
        btnUpdate.Enabled = False
        txtItemGUID.Text = ""
        txtItemGUID.Enabled = False
        txtItemUpdated.Text = ""
        txtItemUpdated.Enabled = False
        btnItemNow.Enabled = False
    End Sub

    ''' <summary>
    ''' Runs only when ItemSaveOK returns True; otherwise it returns False and leaves the item
    ''' fields as they are. Fields whose child element is missing are shown blank.
    ''' </summary>
    Private Function LoadItemDetail(ByVal rssItem As System.Xml.XmlNode) As Boolean
        If ItemSaveOK() = True Then
            TabControl.SelectedTab = TabControl.TabPages(1)
            ' This flag also silences Item_TextChanged, so filling the fields does not count as a
            ' user edit.
            blnLoadingChannelData = True
            ' set item fields
            If rssItem.SelectSingleNode("title") Is Nothing Then
                txtItemTitle.Text = ""
            Else
                txtItemTitle.Text = rssItem.SelectSingleNode("title").InnerText.Trim
            End If
            If rssItem.SelectSingleNode("link") Is Nothing Then
                txtItemLink.Text = ""
            Else
                txtItemLink.Text = rssItem.SelectSingleNode("link").InnerText.Trim
            End If
            If rssItem.SelectSingleNode("description") Is Nothing Then
                txtItemDescription.Text = ""
            Else
                txtItemDescription.Text = rssItem.SelectSingleNode("description").InnerText.Trim
            End If
            If rssItem.SelectSingleNode("guid") Is Nothing Then
                txtItemGUID.Text = ""
            Else
                txtItemGUID.Text = rssItem.SelectSingleNode("guid").InnerText.Trim
            End If
            If rssItem.SelectSingleNode("pubDate") Is Nothing Then
                txtItemUpdated.Text = ""
            Else
                ' attempt to re-format date
                Dim itemDate As Date
                Try
                    ' The date is parsed and shown in UTC, in the "r" form (for example "Mon, 01
                    ' Jan 2001 12:00:00 GMT"). ToUniversalTime does the conversion, because the
                    ' "r" format only labels the time as GMT. Text that cannot be parsed is shown
                    ' as blank.
                    itemDate = DateTime.Parse(rssItem.SelectSingleNode("pubDate").InnerText)
                    txtItemUpdated.Text = itemDate.ToUniversalTime.ToString("r")
                Catch ex As Exception
                    txtItemUpdated.Text = ""
                End Try
            End If
            ' These flags are reset only after every field is set, so the newly loaded item counts
            ' as unchanged.
            blnLoadingChannelData = False
            blnItemScreenDirty = False
            Return True
        End If

        ' failed to save active item - abort this request
        Return False
    End Function

#End Region

#Region "Form Handlers"
    Private Sub btnValidate_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles btnValidate.Click
        ' Because ValidateChannel also writes into the XML, pressing Validate commits the screen
        ' values and marks the document changed.
        If ValidateChannel() Then
            MessageBox.Show("Channel details validate OK", "No problem", MessageBoxButtons.OK, MessageBoxIcon.Information)
        End If
    End Sub

    Private Sub Channel_TextChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles txtChTitle.TextChanged, txtChLink.TextChanged, txtChDescription.TextChanged, _
cbChLanguage.TextChanged, txtImgURL.TextChanged, txtImgWidth.TextChanged, txtImgHeight.TextChanged, txtChCopyright.TextChanged, _
txtChUpdated.TextChanged, txtImgTitle.TextChanged, txtImgLink.TextChanged, rb92.CheckedChanged, rb91.CheckedChanged, _
rb20.CheckedChanged
        ' One handler covers every channel field and version radio button. It also re-applies the
        ' version rule for the GUID, date and Now item controls from EnableItemFields. With rb20
        ' checked, it enables those three controls on any channel edit.
        If blnLoadingChannelData = False Then
            blnChannelScreenDirty = True
        End If
        If rb20.Checked = False Then
            txtItemGUID.Enabled = False
            txtItemUpdated.Enabled = False
            btnItemNow.Enabled = False
        Else
            txtItemGUID.Enabled = True
            txtItemUpdated.Enabled = True
            btnItemNow.Enabled = True
        End If
    End Sub

    Private Sub Item_TextChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles txtItemLink.TextChanged, txtItemTitle.TextChanged, txtItemDescription.TextChanged, txtItemGUID.TextChanged, txtItemUpdated.TextChanged
        ' Item edits only set the screen-dirty flag; nothing is written to the XML here.
        If blnLoadingChannelData = False Then
            blnItemScreenDirty = True
        End If
    End Sub

    Private Sub mnuNew_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles MnuNew.Click
        ' Goes ahead only when SaveOK returns True. The new skeleton has version 0.91 and empty
        ' title, link and description elements, which gives ValidateChannel the rss root, the
        ' version attribute and the channel element it looks up.
        If SaveOK() Then
            ResetDisplay()
            ' reset XMLDocument
            xmlDocument = New System.Xml.XmlDocument()
            xmlDocument.LoadXml("<?xml version=""1.0"" encoding=""ISO-8859-1"" ?><rss version=""0.91""><channel><title></title><link></link><description></description></channel></rss>")
            EnableChannelFields()
            ' The new document is marked changed, and a blank file name makes a later Save behave
            ' like Save As.
            blnChannelDirty = True
            Me.Text = "RSS Channel Builder - New"
            strCurrentFileName = ""
        End If
    End Sub

    Private Sub mnuSave_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles MnuSave.Click
        ' With no file name yet, Save passes True, just as Save As does.
        If strCurrentFileName = "" Then
            SaveDocument(True)
        Else
            SaveDocument(False)
        End If
    End Sub

    Private Sub mnuSaveAs_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles mnuSaveAs.Click
        SaveDocument(True)
    End Sub

    ' The Now buttons give the date in the form LoadItemDetail shows it
    Private Sub btnChNow_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles btnChNow.Click
        ' ToUniversalTime has to come before ToString("r"), because the "r" format does not
        ' convert the time itself.
        txtChUpdated.Text = Now.ToUniversalTime.ToString("r")
    End Sub

    Private Sub btnItemNow_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles btnItemNow.Click
        ' Fills the item date the same way as the channel Now button.
        txtItemUpdated.Text = Now.ToUniversalTime.ToString("r")
    End Sub

#End Region

End Class
