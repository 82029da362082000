' Exports the channels stored under the Channels element of xmlSettings to an OPML file, and
' imports OPML outlines back into that element as new channels with default settings. It also
' handles the embedded browser's toolbar and text-size menu. Export and import both read and
' change the shared xmlSettings document in place, and import then rebuilds whichever tree view is
' showing. The export can group channels by category using a sorted list of distinct names, where
' the placeholder ZZZZZZZZZZ stands for channels with no category. The toolbar handler picks its
' action from each button's ImageIndex, and the zoom entries mark the current text size by
' checking one of tbSize0 to tbSize4.
Option Strict Off
Option Explicit On

Imports System.IO
Imports System.Xml

Partial Public Class frmMain
    Inherits System.Windows.Forms.Form

    ''' <summary>
    ''' Builds a new OPML document with head/title and body, fills body, and saves it to the chosen
    ''' path. The body holds either one outline per category with that category's channel outlines
    ''' nested inside, or a flat list of channel outlines. Cancelling the save dialog, or leaving
    ''' the title blank, ends the method before anything is built.
    ''' </summary>
    Private Sub mnuFExport_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles mnuFExport.Click

        ' Set only when some channel has a non-blank Category and the user answers Yes; it selects
        ' the grouped export branch further down.
        Dim blnIncludeCategories As Boolean = False
        Dim blnExportAll As Boolean = False

        ' Count of distinct category names collected so far; strCat grows by one slot per new
        ' name, so after the scan its length equals iCatCount.
        Dim iCatCount As Integer
        Dim iThisCat As Integer
        Dim sThisCat As String
        ' Starts with one slot, which the first collected name fills at index 0.
        Dim strCat(0) As String
        Dim itmList As XmlNode
        Dim atrChild As XmlAttribute
        Dim nodRoot As XmlNode
        Dim xmlDest As XmlDocument
        Dim strTitle As String
        Dim nodOPMLTitle As XmlNode

        Dim iCat As Integer

        Dim blnCategoryOutlineAdded As Boolean

        Dim nodCat As XmlNode

        iCatCount = 0

        With SaveFileDialog
            'Get the target file
            .Title = "Save channels in OPML format"
            .Filter = "OPML files|*.opml|XML files|*.xml|All files|*.*"
            .FilterIndex = 1
            ' Added when the user types a file name without an extension.
            .DefaultExt = "opml"
        End With

        If SaveFileDialog.ShowDialog <> DialogResult.OK Then
            'No file -> cancel
            Exit Sub
        End If

        strTitle = ""
        ' InputBox returns an empty string both when the box is cleared and when Cancel is
        ' pressed, so either ends the export below. The suggested title appends today's date as
        ' day, full month name and year.
        strTitle = InputBox("Please provide a title for your output file.  Leave blank to cancel your request.", "Create OPML file", "RSS Aggregator Channels " & Format(Now(), "d MMMM yyyy"))

        If strTitle = "" Then
            Exit Sub
        End If

        'First find out if the user wants to include categories
        For Each itmList In xmlSettings.DocumentElement.SelectSingleNode("Channels").ChildNodes
            ' The category question is asked at most once, at the first channel whose Category is
            ' non-blank. The Exit For below ends the scan whatever the answer, and if no channel
            ' has a category the export is flat with no question asked.
            If Not itmList.SelectSingleNode("Category") Is Nothing Then
                If Trim(itmList.SelectSingleNode("Category").InnerText) <> "" Then
                    'There is an entry here.  Ask whether the user wants to include them
                    If MessageBox.Show("Do you want to include categories in your export file?", "Include categories?", MessageBoxButtons.YesNo, MessageBoxIcon.Question) = DialogResult.Yes Then
                        blnIncludeCategories = True
                        ' A second pass over every channel collects the distinct category names.
                        ' Blank or missing categories map to ZZZZZZZZZZ, so all uncategorised
                        ' channels share one group.
                        For Each nodRoot In xmlSettings.DocumentElement.SelectSingleNode("Channels").ChildNodes
                            If Not nodRoot.SelectSingleNode("Category") Is Nothing Then
                                sThisCat = Trim(nodRoot.SelectSingleNode("Category").InnerText)
                                If sThisCat = "" Then
                                    sThisCat = "ZZZZZZZZZZ"
                                End If
                            Else
                                sThisCat = "ZZZZZZZZZZ"
                            End If
                            'Check to see if it is in the array already.  If not, add it.
                            For iThisCat = 0 To iCatCount - 1
                                ' Matching ignores case, so 'News' and 'news' become one entry
                                ' that keeps the spelling seen first; the GoTo skips the append
                                ' when the name is already present.
                                If UCase(strCat(iThisCat)) = UCase(sThisCat) Then GoTo CategoryCheckedOK
                            Next
                            ReDim Preserve strCat(iCatCount)
                            strCat(iCatCount) = sThisCat
                            iCatCount = iCatCount + 1
CategoryCheckedOK:
                        Next
                        'All categories obtained now sort them
                        Array.Sort(strCat)
                    End If
                    Exit For
                End If
            End If
        Next

        'Create the destination xml object
        xmlDest = New XmlDocument
        'Process the file
        itmList = xmlDest.CreateElement("opml")
        ' The opml element becomes the document root, and head and body are then appended under it
        ' in that order.
        xmlDest.AppendChild(itmList)

        itmList = xmlDest.CreateElement("head")
        xmlDest.DocumentElement.AppendChild(itmList)
        nodOPMLTitle = xmlDest.CreateElement("title")
        nodOPMLTitle.InnerText = strTitle
        xmlDest.DocumentElement.SelectSingleNode("head").AppendChild(nodOPMLTitle)

        itmList = xmlDest.CreateElement("body")
        xmlDest.DocumentElement.AppendChild(itmList)

        ' Yes sets blnExportAll, which means every channel is exported with no per-channel question.
        If MessageBox.Show("Do you want to export all channels without any further prompting?" & vbCrLf & _
           "If not, you will be asked whether you want to export each channel individually.", _
           "Export all?", MessageBoxButtons.YesNo, MessageBoxIcon.Question) = DialogResult.Yes Then
            blnExportAll = True
        Else
            blnExportAll = False
        End If
        ' nodRoot is reused for each channel outline in both branches, which is why body is looked
        ' up again wherever an outline is appended to it.
        nodRoot = xmlDest.DocumentElement.SelectSingleNode("body")

        If blnIncludeCategories Then
            ' The outer loop walks the sorted names and the inner loop scans every channel for
            ' each name. Channels therefore come out grouped in sorted category order, and within
            ' a group in their stored order. Each channel matches exactly one name, so it is
            ' offered once.
            For iCat = 0 To iCatCount - 1
                ' Reset for each category so that the group outline is created only when its first
                ' channel is exported; a category whose channels are all declined writes no
                ' outline.
                blnCategoryOutlineAdded = False
                For Each itmList In xmlSettings.DocumentElement.SelectSingleNode("Channels").ChildNodes
                    ' Applies the same placeholder mapping used when strCat was built, so blank
                    ' and missing categories both match the ZZZZZZZZZZ entry.
                    sThisCat = "ZZZZZZZZZZ"
                    If Not itmList.SelectSingleNode("Category") Is Nothing Then
                        If Trim(itmList.SelectSingleNode("Category").InnerText) <> "" Then
                            sThisCat = Trim(itmList.SelectSingleNode("Category").InnerText)
                        End If
                    End If
                    If UCase(sThisCat) = UCase(strCat(iCat)) Then
                        ' OrElse skips the question when exporting all. Any answer other than No
                        ' counts as consent.
                        If blnExportAll OrElse MessageBox.Show("Do you want to export channel " & itmList.Attributes("Title").Value & "?", "Export this channel?", MessageBoxButtons.YesNo, MessageBoxIcon.Question) <> DialogResult.No Then

                            'We want to record this channel
                            If sThisCat = "ZZZZZZZZZZ" Then
                                ' Only the written label changes; the comparison above has already
                                ' been made with the placeholder.
                                sThisCat = "Uncategorised"
                            End If
                            If blnCategoryOutlineAdded = False Then
                                nodCat = xmlDest.CreateElement("outline")
                                atrChild = xmlDest.CreateAttribute("text")
                                ' The group label comes from the first exported channel in the
                                ' category. With channels filed under 'news' and then 'News', the
                                ' outline text is 'news' if that channel is exported, otherwise
                                ' 'News'.
                                atrChild.Value = sThisCat
                                nodCat.Attributes.Append(atrChild)

                                atrChild = xmlDest.CreateAttribute("title")
                                atrChild.Value = sThisCat
                                nodCat.Attributes.Append(atrChild)
                                atrChild = xmlDest.CreateAttribute("description")
                                atrChild.Value = ""
                                nodCat.Attributes.Append(atrChild)
                                atrChild = xmlDest.CreateAttribute("htmlUrl")
                                atrChild.Value = ""
                                nodCat.Attributes.Append(atrChild)
                                ' nodCat keeps pointing at this group outline for the rest of the
                                ' channels in the same category.
                                xmlDest.DocumentElement.SelectSingleNode("body").AppendChild(nodCat)

                                blnCategoryOutlineAdded = True
                            End If

                            ' Channel outline: text comes from the Title attribute, description
                            ' and xmlUrl from the channel's child elements, and url is written
                            ' only when an htmlURL element exists.
                            nodRoot = xmlDest.CreateElement("outline")
                            'add the always-needed type parameter
                            atrChild = xmlDest.CreateAttribute("type")
                            atrChild.Value = "rss"
                            nodRoot.Attributes.Append(atrChild)

                            atrChild = xmlDest.CreateAttribute("text")
                            atrChild.Value = itmList.Attributes("Title").Value
                            nodRoot.Attributes.Append(atrChild)
                            atrChild = xmlDest.CreateAttribute("description")
                            atrChild.Value = itmList.SelectSingleNode("Description").InnerText
                            nodRoot.Attributes.Append(atrChild)
                            atrChild = xmlDest.CreateAttribute("xmlUrl")
                            atrChild.Value = itmList.SelectSingleNode("xmlURL").InnerText
                            nodRoot.Attributes.Append(atrChild)
                            If Not itmList.SelectSingleNode("htmlURL") Is Nothing Then
                                atrChild = xmlDest.CreateAttribute("url")
                                atrChild.Value = itmList.SelectSingleNode("htmlURL").InnerText
                                nodRoot.Attributes.Append(atrChild)
                            End If
                            ' Nesting the channel under its group outline, instead of under body,
                            ' is what the import reads back as the channel's Category.
                            nodCat.AppendChild(nodRoot)

                        End If
                    End If
                Next
            Next

        Else
            'Process the channels
            For Each itmList In xmlSettings.DocumentElement.SelectSingleNode("Channels").ChildNodes
                ' Flat branch. It uses the same per-channel prompt and attributes, but each
                ' outline goes straight into body, so no category information is written.
                If blnExportAll OrElse MessageBox.Show("Do you want to export channel " & itmList.Attributes("Title").Value & "?", "Export this channel?", MessageBoxButtons.YesNo, MessageBoxIcon.Question) <> DialogResult.No Then

                    nodRoot = xmlDest.CreateElement("outline")
                    'add the always-needed type parameter
                    atrChild = xmlDest.CreateAttribute("type")
                    atrChild.Value = "rss"
                    nodRoot.Attributes.Append(atrChild)

                    atrChild = xmlDest.CreateAttribute("text")
                    atrChild.Value = itmList.Attributes("Title").Value
                    nodRoot.Attributes.Append(atrChild)

                    atrChild = xmlDest.CreateAttribute("description")
                    atrChild.Value = itmList.SelectSingleNode("Description").InnerText
                    nodRoot.Attributes.Append(atrChild)
                    atrChild = xmlDest.CreateAttribute("xmlUrl")
                    atrChild.Value = itmList.SelectSingleNode("xmlURL").InnerText
                    nodRoot.Attributes.Append(atrChild)
                    If Not itmList.SelectSingleNode("htmlURL") Is Nothing Then
                        atrChild = xmlDest.CreateAttribute("url")
                        atrChild.Value = itmList.SelectSingleNode("htmlURL").InnerText
                        nodRoot.Attributes.Append(atrChild)
                    End If

                    xmlDest.DocumentElement.SelectSingleNode("body").AppendChild(nodRoot)
                End If
            Next
        End If
        nodRoot = Nothing

        'Save the output file
        xmlDest.Save(SaveFileDialog.FileName)
        MessageBox.Show("Your channels have been saved in OPML format to file " & SaveFileDialog.FileName, "OPML file created", MessageBoxButtons.OK, MessageBoxIcon.Information)

    End Sub

    ''' <summary>
    ''' Reads an OPML file and validates it. It then walks every outline element in document order
    ''' and appends a Channel element to xmlSettings for each new feed URL the user accepts, before
    ''' refreshing the visible tree. A file that fails any check ends the method before xmlSettings
    ''' is changed.
    ''' </summary>
    Private Sub mnuFImport_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles mnuFImport.Click

        Dim itmList As XmlNode
        Dim itmNode As XmlNode
        Dim atrChild As XmlAttribute
        Dim nodRoot As XmlNode
        Dim xmlSource As XmlDocument
        ' Used twice: first to record that at least one outline carries a feed URL, then reset to
        ' record whether any channel was actually added.
        Dim blnChannelsFound As Boolean
        Dim blnAlreadySubscribed As Boolean
        Dim strXMLName As String
        Dim strTitle As String
        Dim ioStream As Stream
        Dim srdInput As StreamReader

        'Make sure the file is there and of the right format
        If OpenFileDialog.ShowDialog <> DialogResult.OK Then
            'No file -> cancel
            Exit Sub
        End If

        'Try to open the file
        ioStream = OpenFileDialog.OpenFile
        srdInput = New StreamReader(ioStream)

        'Load the file into a xml object
        xmlSource = New XmlDocument
        ' With no resolver, DTDs and external references named in the file are not fetched while
        ' it loads.
        xmlSource.XmlResolver = Nothing
        Try
            ' The file is read as text in one go, so the reader and stream are closed on both the
            ' failure path here and the success path below.
            xmlSource.LoadXml(srdInput.ReadToEnd)
        Catch ex As Exception
            'Not a valid xml file.  Stop here
            MessageBox.Show("The file you selected is not a valid xml file.  Cannot proceed." & vbCrLf & "Problem is: " & ex.Message, "Invalid file", MessageBoxButtons.OK, MessageBoxIcon.Error)
            srdInput.Close()
            ioStream.Close()
            Exit Sub
        End Try

        'Close the file
        srdInput.Close()
        ioStream.Close()

        'Make sure that this is an OPML file - look for the <opml> tag
        If xmlSource.SelectSingleNode("opml") Is Nothing Then
            'It is not
            MessageBox.Show("File is not in OPML format.  'opml' tag is missing.", "Invalid file", MessageBoxButtons.OK, MessageBoxIcon.Error)
            Exit Sub
        End If

        'Get the file title, if any
        If Not xmlSource.DocumentElement.SelectSingleNode("head") Is Nothing Then
            ' The InnerText of head joins the text of all its children, so a head holding only
            ' empty elements counts as having no title and no question is asked.
            If xmlSource.DocumentElement.SelectSingleNode("head").InnerText <> "" Then
                'If we have a title, provide it in a messagebox to the user.
                'Ask the user whether to proceed
                If Not xmlSource.DocumentElement.SelectSingleNode("head/title") Is Nothing AndAlso xmlSource.DocumentElement.SelectSingleNode("head/title").InnerText <> "" Then
                    ' Prefers head/title. When that is missing or empty but other head content has
                    ' text, the combined head text is shown instead.
                    If MessageBox.Show("File contains title: " & xmlSource.DocumentElement.SelectSingleNode("head/title").InnerText & ".  Do you want to proceed?", "OK to proceed?", MessageBoxButtons.YesNo, MessageBoxIcon.Question) = DialogResult.No Then
                        Exit Sub
                    End If
                ElseIf MessageBox.Show("File contains title: " & xmlSource.DocumentElement.SelectSingleNode("head").InnerText & ".  Do you want to proceed?", "OK to proceed?", MessageBoxButtons.YesNo, MessageBoxIcon.Question) = DialogResult.No Then
                    Exit Sub
                End If
            End If
        End If

        'Find out if we have a body tag.  No tag means malformed XML.
        If xmlSource.DocumentElement.SelectSingleNode("body") Is Nothing Then
            'Invalid file - no body tag
            MessageBox.Show("File is not in OPML format.  'body' tag is missing.", "Invalid file", MessageBoxButtons.OK, MessageBoxIcon.Error)
            Exit Sub
        End If

        blnChannelsFound = False
        ' Validation pass. XML attribute names are case-sensitive, hence the separate xmlurl and
        ' xmlUrl checks. An outline with neither is allowed only if it has outline children, as a
        ' category group does; a leaf outline without a feed URL rejects the whole file.
        For Each itmList In xmlSource.GetElementsByTagName("outline")
            'Check for the feed link
            If Not itmList.Attributes("xmlurl") Is Nothing AndAlso itmList.Attributes("xmlurl").Value <> "" Then
                blnChannelsFound = True
            ElseIf Not itmList.Attributes("xmlUrl") Is Nothing AndAlso itmList.Attributes("xmlUrl").Value <> "" Then
                'He...wrong case for attribute label...
                blnChannelsFound = True
            ElseIf itmList.SelectSingleNode("outline") Is Nothing Then
                'No source file.  Not much point us continuing then...
                'Invalid file - outline type must be rss, containing an xmlurl attribute
                MessageBox.Show("File is not in OPML RSS Feed format.  'outline' tag does not have an xmlurl or xmlUrl attribute.", "Invalid file", MessageBoxButtons.OK, MessageBoxIcon.Error)
                Exit Sub
            End If
        Next

        ' Reached when the file has no outline elements at all, or only group outlines with
        ' nothing beneath them.
        If Not blnChannelsFound Then
            'No channels.  Nothing to do
            MessageBox.Show("No channel descriptions found.  There is nothing to do.", "Nothing to do", MessageBoxButtons.OK, MessageBoxIcon.Error)
            Exit Sub
        End If

        'Start processing.
        blnChannelsFound = False
        ' GetElementsByTagName returns outline elements at every depth in document order, so group
        ' outlines are visited too and are passed over by the empty strXMLName test.
        For Each itmList In xmlSource.GetElementsByTagName("outline")
            'Got the main file title.  Now find the feed URL.
            'If we havent got it, we reject that item.
            blnAlreadySubscribed = False
            strXMLName = ""
            'Caseless compare doesnt exist for attribute values...
            If Not itmList.Attributes("xmlurl") Is Nothing AndAlso itmList.Attributes("xmlurl").Value <> "" Then
                ' The lower-case attribute wins when both spellings are present and non-empty.
                strXMLName = itmList.Attributes("xmlurl").Value
            ElseIf Not itmList.Attributes("xmlUrl") Is Nothing AndAlso itmList.Attributes("xmlUrl").Value <> "" Then
                strXMLName = itmList.Attributes("xmlUrl").Value
            End If
            If strXMLName <> "" Then
                'We have a source file, now get a title.
                'There is no tooltip here for this one...
                'Caseless compare doesnt exist for attribute values...
                If Not itmList.Attributes("text") Is Nothing AndAlso itmList.Attributes("text").Value <> "" Then
                    ' The title shown in the prompts is taken from text, then from title, and
                    ' otherwise the feed URL itself.
                    strTitle = itmList.Attributes("text").Value
                ElseIf Not itmList.Attributes("title") Is Nothing AndAlso itmList.Attributes("title").Value <> "" Then
                    strTitle = itmList.Attributes("title").Value
                ElseIf Not itmList.Attributes("title") Is Nothing AndAlso itmList.Attributes("title").Value <> "" Then
                    strTitle = itmList.Attributes("title").Value
                Else
                    strTitle = strXMLName
                End If

                'Ok, we have it.  Does it exist in our list?
                For Each nodRoot In xmlSettings.DocumentElement.SelectSingleNode("Channels").ChildNodes
                    ' Compares feed URLs ignoring case. Channels added earlier in this same loop
                    ' are already under Channels, so a URL repeated within the file is reported as
                    ' already subscribed the second time.
                    If UCase(nodRoot.SelectSingleNode("xmlURL").InnerText) = UCase(strXMLName) Then
                        MessageBox.Show("You already have channel: " & strTitle & ".  This channel dropped from the input file.", "Channel skipped", MessageBoxButtons.OK, MessageBoxIcon.Warning)
                        blnAlreadySubscribed = True
                        Exit For
                    End If
                Next

                If Not blnAlreadySubscribed Then
                    'OK so we have got the xml, the title and it is not in the list.
                    'Ask the user if he/she wants this one
                    If MessageBox.Show("Do you want to add channel: " & strTitle & "?", "Confirm channel", MessageBoxButtons.YesNo, MessageBoxIcon.Question) = DialogResult.Yes Then
                        'We want it
                        itmNode = xmlSettings.CreateElement("Channel")
                        ' The stored Title checks title before text, the reverse of the display
                        ' order above, and falls back to 'New channel' rather than the URL.
                        atrChild = xmlSettings.CreateAttribute("Title")
                        'Caseless compare doesnt exist for attribute values...
                        If Not itmList.Attributes("title") Is Nothing AndAlso itmList.Attributes("title").Value <> "" Then
                            atrChild.Value = itmList.Attributes("title").Value
                        ElseIf Not itmList.Attributes("text") Is Nothing AndAlso itmList.Attributes("text").Value <> "" Then
                            atrChild.Value = itmList.Attributes("text").Value
                        Else
                            atrChild.Value = "New channel"
                        End If
                        itmNode.Attributes.Append(atrChild)
                        'Add it to XmlSettings
                        xmlSettings.DocumentElement.SelectSingleNode("Channels").AppendChild(itmNode)
                        'Add in the subnodes
                        With itmNode
                            ' These element names (xmlURL, Description, htmlURL, Category) are the
                            ' ones the export reads, so an exported file can be imported back.
                            nodRoot = xmlSettings.CreateElement("xmlURL")
                            'Caseless compare doesnt exist for attribute values...
                            If Not itmList.Attributes("xmlurl") Is Nothing AndAlso itmList.Attributes("xmlurl").Value <> "" Then
                                nodRoot.InnerText = itmList.Attributes("xmlurl").Value
                            Else
                                ' strXMLName is non-empty at this point, so when xmlurl is missing
                                ' or empty, xmlUrl holds the URL.
                                nodRoot.InnerText = itmList.Attributes("xmlUrl").Value
                            End If
                            .AppendChild(nodRoot)
                            nodRoot = xmlSettings.CreateElement("Description")
                            'If the description is not available, create a default
                            If itmList.Attributes("description") Is Nothing Then
                                nodRoot.InnerText = "New channel.  This description will be replaced when the channel is updated."
                            ElseIf itmList.Attributes("description").Value = "" Then
                                nodRoot.InnerText = "New channel.  This description will be replaced when the channel is updated."
                            Else
                                nodRoot.InnerText = itmList.Attributes("description").Value
                            End If
                            .AppendChild(nodRoot)
                            ' Either htmlurl or url fills htmlURL, so the url attribute written by
                            ' the export is read back; with neither attribute no htmlURL element
                            ' is added.
                            If Not itmList.Attributes("htmlurl") Is Nothing AndAlso itmList.Attributes("htmlurl").Value <> "" Then
                                nodRoot = xmlSettings.CreateElement("htmlURL")
                                nodRoot.InnerText = itmList.Attributes("htmlurl").Value
                                .AppendChild(nodRoot)
                            ElseIf Not itmList.Attributes("url") Is Nothing AndAlso itmList.Attributes("url").Value <> "" Then
                                nodRoot = xmlSettings.CreateElement("htmlURL")
                                nodRoot.InnerText = itmList.Attributes("url").Value
                                .AppendChild(nodRoot)
                            End If
                            'Other items - provide a default
                            nodRoot = xmlSettings.CreateElement("UpdateFrequency")
                            ' Defaults: updates every 1 Hours, balloons on, no proxy, an empty
                            ' Items list and an empty FlashPhrase. The closing message tells the
                            ' user these can be changed under Options.
                            nodRoot.InnerText = "1"
                            .AppendChild(nodRoot)
                            nodRoot = xmlSettings.CreateElement("UpdateUnit")
                            nodRoot.InnerText = "Hours"
                            .AppendChild(nodRoot)
                            .AppendChild(nodRoot)
                            nodRoot = xmlSettings.CreateElement("ShowBalloons")
                            nodRoot.InnerText = "1"
                            .AppendChild(nodRoot)
                            nodRoot = xmlSettings.CreateElement("UseProxy")
                            nodRoot.InnerText = "0"
                            .AppendChild(nodRoot)
                            'No items yet
                            nodRoot = xmlSettings.CreateElement("Items")
                            .AppendChild(nodRoot)
                            'Default is no flash phrase
                            nodRoot = xmlSettings.CreateElement("FlashPhrase")
                            nodRoot.InnerText = ""
                            .AppendChild(nodRoot)
                            'Is the parent node a Reuters-type category?  If so,
                            'Make it the category.  If not, do not specify a category.
                            If itmList.ParentNode.Name = "outline" Then
                                If Not itmList.ParentNode.Attributes("text") Is Nothing Then
                                    'It has a category name - add it to the output
                                    nodRoot = xmlSettings.CreateElement("Category")
                                    nodRoot.InnerText = itmList.ParentNode.Attributes("text").Value
                                    .AppendChild(nodRoot)
                                End If
                            End If
                            'Indicate that something is to change
                            blnChannelsFound = True
                        End With
                    End If
                End If
            End If
        Next

        If blnChannelsFound Then
            'We have imported something...
            MessageBox.Show("The channels you requested have been added.  They have been created with default settings." & vbCrLf & "You can change those settings by going to the 'Options' screen." & vbCrLf & "The channels currently have no items.  They will be updated from the RSS source shortly.", "Channel added", MessageBoxButtons.OK, MessageBoxIcon.Information)

        End If

        'And update the menus
        If MainTab.SelectedIndex = 0 Then
            Call RefreshTreeView(TreeView, True)
        ElseIf MainTab.SelectedIndex = 1 Then
            'We have a cat menu
            Call RefreshCatTreeView(CatTreeView, True)
        End If

        ' Lets pending window messages run so the refreshed tree can repaint before the closing
        ' message box appears.
        Application.DoEvents()

        ' Shown after every import that passed validation, including one where every channel was
        ' skipped or declined.
        MessageBox.Show("OPML file processed successfully.", "OPML file processed", MessageBoxButtons.OK, MessageBoxIcon.Information)

    End Sub

    ''' <summary>
    ''' Chooses the action by the clicked button's ImageIndex, not its position, so changing a
    ''' button's image changes which case it runs. The outer Try swallows any exception from these
    ''' calls and shows no message.
    ''' </summary>
    Private Sub ToolBar_ButtonClick(ByVal sender As System.Object, ByVal e As System.Windows.Forms.ToolBarButtonClickEventArgs) Handles ToolBar.ButtonClick

        Try
            Dim objInst As System.Xml.XmlNode

            Select Case e.Button.ImageIndex
                Case 0 'Back
                    Browser.GoBack()
                Case 1 'Forward
                    Browser.GoForward()
                Case 3 'Stop
                    Browser.Stop()
                Case 2 'Reload
                    Browser.Refresh2(3)
                Case 6 'Open in Browser
                    ' Process.Start hands the current page address to the system's default
                    ' handler; unlike other failures here, an error is reported to the user.
                    If Browser.LocationURL <> "" Then
                        Try
                            Process.Start(Browser.LocationURL)
                        Catch ex As Exception
                            MessageBox.Show("Problem opening the link provided by the feed supplier." & vbCrLf & "Problem is: " & ex.Message, "Web page problem", MessageBoxButtons.OK, MessageBoxIcon.Error)
                        End Try
                    End If
                Case 5 'Go
                    If txtAddress.Text <> "" Then
                        Browser.Navigate(txtAddress.Text)
                    End If
                ' Cases 7 and 8 each set Buttons(8) to the image of the other case, so when that
                ' button is the one clicked, each click runs the opposite case next time. A
                ' StopNewWindow element under the settings root serves as the stored flag.
                Case 7
                    'Dont allow new windows to open
                    FlashWindowTimer.Enabled = False
                    ToolBar.Buttons(8).ImageIndex = 8
                    ToolBar.Buttons(8).Pushed = True
                    ToolBar.Buttons(8).ToolTipText = "Allow new browser windows"
                    objInst = xmlSettings.CreateElement("StopNewWindow")
                    xmlSettings.DocumentElement.AppendChild(objInst)
                Case 8
                    'Allow new windows to open
                    FlashWindowTimer.Enabled = False
                    ToolBar.Buttons(8).ImageIndex = 7
                    ToolBar.Buttons(8).Pushed = False
                    ToolBar.Buttons(8).ToolTipText = "Disallow new browser windows"
                    With xmlSettings.DocumentElement
                        ' Removes the first StopNewWindow element found directly under the
                        ' settings root.
                        .RemoveChild(.SelectSingleNode("StopNewWindow"))
                    End With
                Case 9
                    'Create a shortcut on the desktop
                    CreateWebLink()
                ' Cycles the browser text size through five levels. The first ExecWB call passes
                ' DBNull as input and reads the current level back through zoomLevel.
                Case 4
                    Try
                        Dim zoomLevel As Integer
                        zoomLevel = 0
                        ' Reads the current zoom level (0 to 4) into zoomLevel, then sets the next
                        ' one: 0 to 1, 1 to 2, 2 to 3, 3 to 4, and 4 wraps to 0.
                        Browser.ExecWB(SHDocVw.OLECMDID.OLECMDID_ZOOM, SHDocVw.OLECMDEXECOPT.OLECMDEXECOPT_DONTPROMPTUSER, System.DBNull.Value, zoomLevel)
                        'Having retrieved the size, we need to check the appropriate menu
                        tbSize0.Checked = False
                        tbSize1.Checked = False
                        tbSize2.Checked = False
                        tbSize3.Checked = False
                        tbSize4.Checked = False
                        ' Example: a current level of 2 runs Case 2, which sets level 3 and checks
                        ' tbSize3. All five checks are cleared before this, so a failing set call
                        ' leaves none checked, while a failing read leaves them as they were.
                        Select Case zoomLevel
                            Case 0
                                Browser.ExecWB(SHDocVw.OLECMDID.OLECMDID_ZOOM, SHDocVw.OLECMDEXECOPT.OLECMDEXECOPT_DONTPROMPTUSER, 1, System.DBNull.Value)
                                tbSize1.Checked = True
                            Case 1
                                Browser.ExecWB(SHDocVw.OLECMDID.OLECMDID_ZOOM, SHDocVw.OLECMDEXECOPT.OLECMDEXECOPT_DONTPROMPTUSER, 2, System.DBNull.Value)
                                tbSize2.Checked = True
                            Case 2
                                Browser.ExecWB(SHDocVw.OLECMDID.OLECMDID_ZOOM, SHDocVw.OLECMDEXECOPT.OLECMDEXECOPT_DONTPROMPTUSER, 3, System.DBNull.Value)
                                tbSize3.Checked = True
                            Case 3
                                Browser.ExecWB(SHDocVw.OLECMDID.OLECMDID_ZOOM, SHDocVw.OLECMDEXECOPT.OLECMDEXECOPT_DONTPROMPTUSER, 4, System.DBNull.Value)
                                tbSize4.Checked = True
                            Case 4
                                Browser.ExecWB(SHDocVw.OLECMDID.OLECMDID_ZOOM, SHDocVw.OLECMDEXECOPT.OLECMDEXECOPT_DONTPROMPTUSER, 0, System.DBNull.Value)
                                tbSize0.Checked = True
                        End Select
                    Catch
                    End Try

            End Select

        Catch
        End Try

    End Sub

    ''' <summary>
    ''' Sets level 0 directly and checks only tbSize0; if ExecWB fails, the Catch skips the check
    ''' updates and they stay as they were.
    ''' </summary>
    Private Sub tbSize0_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles tbSize0.Click
        Try
            Browser.ExecWB(SHDocVw.OLECMDID.OLECMDID_ZOOM, SHDocVw.OLECMDEXECOPT.OLECMDEXECOPT_DONTPROMPTUSER, 0, System.DBNull.Value)
            tbSize0.Checked = True
            tbSize1.Checked = False
            tbSize2.Checked = False
            tbSize3.Checked = False
            tbSize4.Checked = False
        Catch
        End Try
    End Sub

    ''' <summary>
    ''' Same pattern for level 1: set the zoom first, then check only tbSize1.
    ''' </summary>
    Private Sub tbSize1_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles tbSize1.Click
        Try
            Browser.ExecWB(SHDocVw.OLECMDID.OLECMDID_ZOOM, SHDocVw.OLECMDEXECOPT.OLECMDEXECOPT_DONTPROMPTUSER, 1, System.DBNull.Value)
            tbSize0.Checked = False
            tbSize1.Checked = True
            tbSize2.Checked = False
            tbSize3.Checked = False
            tbSize4.Checked = False
        Catch
        End Try
    End Sub

    ''' <summary>
    ''' Same pattern for level 2: set the zoom first, then check only tbSize2.
    ''' </summary>
    Private Sub tbSize2_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles tbSize2.Click
        Try
            Browser.ExecWB(SHDocVw.OLECMDID.OLECMDID_ZOOM, SHDocVw.OLECMDEXECOPT.OLECMDEXECOPT_DONTPROMPTUSER, 2, System.DBNull.Value)
            tbSize0.Checked = False
            tbSize1.Checked = False
            tbSize2.Checked = True
            tbSize3.Checked = False
            tbSize4.Checked = False
        Catch
        End Try
    End Sub

End Class
