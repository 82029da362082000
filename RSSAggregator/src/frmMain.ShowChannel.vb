Imports System.Xml
Imports System.Text
Imports System.Web

Partial Public Class frmMain
    Inherits System.Windows.Forms.Form

    ''' <summary>
    ''' Writes one XHTML page describing the channel element passed in, then shows it. When ShowAll
    ''' is True, every item goes into the first section and the tracked and ignored lists are
    ''' skipped. When it is False, the first section holds New and Change items plus items whose
    ''' enclosure has no Download record, followed by a tracked list and an ignored list. The
    ''' channel needs a Title attribute and Description and Items children, and each item needs
    ''' Status, Title and Description.
    ''' </summary>
    Public Sub ShowChannel(ByVal xmlNode As XmlNode, ByVal ShowAll As Boolean)
        ' FileMode.Create truncates any existing file, so each call replaces the page from the
        ' previous call instead of adding to it.
        Dim ts As New IO.FileStream(IO.Path.Combine(userDirectory, "ChannelDetail.html"), IO.FileMode.Create)
        ' The writer's UTF-8 encoding agrees with the charset declared in the meta tag below.
        Dim w As New IO.StreamWriter(ts, System.Text.Encoding.UTF8)
        Dim firstSection As Boolean = True
        Dim itemNode As XmlNode
        w.WriteLine("<!DOCTYPE html PUBLIC ""-//W3C//DTD XHTML 1.0 Transitional//EN"" ""http://www.w3.org/TR/xhtml11/DTD/xhtml11.dtd"">")
        w.WriteLine("<html xmlns=""http://www.w3.org/1999/xhtml"" xml:lang=""en"">")
        w.WriteLine("<head>")
        w.WriteLine("<base href=""file:///" & Application.StartupPath.Replace("\", "/").Replace(" ", "%20") & "/"" />")
        w.WriteLine("<title>Channel detail</title>")
        ' A MyStyle.css placed next to the executable replaces the default stylesheet. Both names
        ' are resolved through the base href above.
        If IO.File.Exists(IO.Path.Combine(Application.StartupPath, "MyStyle.css")) Then
            w.WriteLine("<link rel=""stylesheet"" type=""text/css"" href=""MyStyle.css"" />")
        Else
            w.WriteLine("<link rel=""stylesheet"" type=""text/css"" href=""RSSAggregator.css"" />")
        End If
        w.WriteLine("<meta http-equiv=""Content-Type"" content=""text/html; charset=UTF-8"" />")
        w.WriteLine("</head>")
        w.WriteLine("<body>")
        w.WriteLine("  <div class=""bigSpacer"" ><p>&nbsp;</p></div>")
        w.WriteLine("  <div class=""channelHeader"">")
        w.WriteLine("    <div class=""channelTitle"">")
        w.Write("      <h1>")
        ' The image block is written only when Image/URL exists. It then reads Image/Link and
        ' Image/Title without checking them, so those are expected whenever URL is present.
        If Not xmlNode.SelectSingleNode("Image/URL") Is Nothing Then
            w.Write("<a href=""" & HttpUtility.HtmlEncode(xmlNode.SelectSingleNode("Image/Link").InnerText) & """>" & _
                "<img src=""" & HttpUtility.HtmlEncode(xmlNode.SelectSingleNode("Image/URL").InnerText) & """ " & _
                "alt=""" & HttpUtility.HtmlEncode(xmlNode.SelectSingleNode("Image/Title").InnerText) & """")
            ' Height and width pass through Val and the "{0:#0}" format, so only a whole number
            ' reaches the attribute. For example, "120px" gives 120, "12.6" rounds to 13, and text
            ' with no leading digits gives 0.
            If Not xmlNode.SelectSingleNode("Image/Height") Is Nothing AndAlso _
                    xmlNode.SelectSingleNode("Image/Height").InnerText <> "" Then _
                        w.Write(" height=""" & String.Format("{0:#0}", Val(xmlNode.SelectSingleNode("Image/Height").InnerText)) & """")
            If Not xmlNode.SelectSingleNode("Image/Width") Is Nothing AndAlso _
                    xmlNode.SelectSingleNode("Image/Width").InnerText <> "" Then w.Write(" width=""" & String.Format("{0:#0}", Val(xmlNode.SelectSingleNode("Image/Width").InnerText)) & """")
            w.Write(" /></a>")
        End If
        ' The title links to the channel's site only when htmlURL exists and is non-empty. Both
        ' branches close the h1 opened above.
        If xmlNode.SelectSingleNode("htmlURL") Is Nothing OrElse xmlNode.SelectSingleNode("htmlURL").InnerText = "" Then
            w.WriteLine(HttpUtility.HtmlEncode(xmlNode.Attributes("Title").Value) & "</h1>")
        Else
            w.WriteLine("<a href=""" & HttpUtility.HtmlEncode(xmlNode.SelectSingleNode("htmlURL").InnerText) & """>" & HttpUtility.HtmlEncode(xmlNode.Attributes("Title").Value) & "</a></h1>")
        End If
        w.WriteLine("    </div>")
        ' Description is required here and is written without encoding, so any markup it holds is
        ' rendered as markup.
        w.WriteLine("    <p class=""channelDescription"">" & xmlNode.SelectSingleNode("Description").InnerText & "</p>")
        If Not xmlNode.SelectSingleNode("copyright") Is Nothing _
           AndAlso xmlNode.SelectSingleNode("copyright").InnerText <> "" Then w.WriteLine("    <p class=""channelCopyright"">" & HttpUtility.HtmlEncode(xmlNode.SelectSingleNode("copyright").InnerText) & "</p>")
        ' The first dates paragraph appears only if LastRead or CheckDue exists. Each value is
        ' parsed with CDate under the current culture and shown as a 24-hour HH:mm time plus the
        ' named Long Date format.
        If Not xmlNode.SelectSingleNode("LastRead") Is Nothing OrElse _
               Not xmlNode.SelectSingleNode("CheckDue") Is Nothing Then
            w.Write("    <p class=""channelDates"">")
            If Not xmlNode.SelectSingleNode("LastRead") Is Nothing Then
                w.Write("Last read at " & Format(CDate(xmlNode.SelectSingleNode("LastRead").InnerText), "HH:mm") & _
                    " on " & Format(CDate(xmlNode.SelectSingleNode("LastRead").InnerText), "Long Date") & ". ")
            End If
            If Not xmlNode.SelectSingleNode("CheckDue") Is Nothing Then
                w.Write("Next read due at " & Format(CDate(xmlNode.SelectSingleNode("CheckDue").InnerText), "HH:mm") & _
                    " on " & Format(CDate(xmlNode.SelectSingleNode("CheckDue").InnerText), "Long Date") & ".")
            End If
            w.WriteLine("</p>")
        End If
        ' Because of the ElseIf, only one of the provider date and the server date is shown, and
        ' feedUpdatedDate wins when both exist. LastUpdated is shown independently of either.
        If Not xmlNode.SelectSingleNode("feedUpdatedDate") Is Nothing OrElse _
               Not xmlNode.SelectSingleNode("LastModified") Is Nothing OrElse _
               Not xmlNode.SelectSingleNode("LastUpdated") Is Nothing Then
            w.Write("    <p class=""channelDates"">")
            If Not xmlNode.SelectSingleNode("feedUpdatedDate") Is Nothing Then
                w.Write("Last modified by provider at " & Format(CDate(xmlNode.SelectSingleNode("feedUpdatedDate").InnerText), "HH:mm") & _
                        " on " & Format(CDate(xmlNode.SelectSingleNode("feedUpdatedDate").InnerText), "Long Date") & ". ")
            ElseIf Not xmlNode.SelectSingleNode("LastModified") Is Nothing Then
                w.Write("Last modified by server at " & Format(CDate(xmlNode.SelectSingleNode("LastModified").InnerText), "HH:mm") & _
                        " on " & Format(CDate(xmlNode.SelectSingleNode("LastModified").InnerText), "Long Date") & ". ")
            End If
            If Not xmlNode.SelectSingleNode("LastUpdated") Is Nothing Then
                w.Write("Last updated locally at " & Format(CDate(xmlNode.SelectSingleNode("LastUpdated").InnerText), "HH:mm") & _
                    " on " & Format(CDate(xmlNode.SelectSingleNode("LastUpdated").InnerText), "Long Date") & ".")
            End If
            w.WriteLine("</p>")
        End If
        w.WriteLine("  </div>")

        ' write out new and changed items, and enclosures not yet downloaded
        firstSection = True
        ' First section. Items are written in document order.
        For Each itemNode In xmlNode.SelectSingleNode("Items").ChildNodes
            ' AndAlso binds tighter than OrElse, so this reads ShowAll, or New, or Change, or
            ' (Enclosure present and Download absent). For example, a Track item with an enclosure
            ' but no Download still appears here. Status is read only when ShowAll is False.
            If ShowAll = True OrElse itemNode.SelectSingleNode("Status").InnerText = "New" OrElse itemNode.SelectSingleNode("Status").InnerText = "Change" OrElse _
            Not itemNode.SelectSingleNode("Enclosure") Is Nothing AndAlso itemNode.SelectSingleNode("Download") Is Nothing Then
                ' The first item shown is preceded by the big spacer and each later one by the
                ' small spacer.
                If firstSection = True Then
                    w.WriteLine("  <div class=""bigSpacer"" ><p>&nbsp;</p></div>")
                    firstSection = False
                Else
                    w.WriteLine("  <div class=""smallSpacer"" ><p>&nbsp;</p></div>")
                End If
                w.WriteLine("  <div class=""item"" >")
                ' now look to see if there's a link to the item and if there is, whether
                ' we should include the title or not
                If itemNode.SelectSingleNode("Link") Is Nothing OrElse itemNode.SelectSingleNode("Link").InnerText = "" Then
                    ' use just description - avoid duplicating title if it is the same as description
                    If itemNode.SelectSingleNode("Title").InnerText <> itemNode.SelectSingleNode("Description").InnerText Then w.WriteLine("    <h2>" & HttpUtility.HtmlEncode(itemNode.SelectSingleNode("Title").InnerText) & "</h2>")
                    ' Description passes through AddPara, so text that already opens with a
                    ' paragraph tag is not wrapped a second time.
                    w.WriteLine("    " & AddPara(itemNode.SelectSingleNode("Description").InnerText))
                ElseIf itemNode.SelectSingleNode("Title").InnerText = itemNode.SelectSingleNode("Description").InnerText Then
                    ' use just title as link
                    If InStr(itemNode.SelectSingleNode("Title").InnerText, "<") < 1 Then
                        ' InStr returns 0 when "<" is absent, so "< 1" means the title has no tag
                        ' character and can be the encoded link text. Otherwise the link gets
                        ' generic text and the description is printed below it.
                        w.WriteLine("    <h2><a href=""" & HttpUtility.HtmlEncode(itemNode.SelectSingleNode("Link").InnerText) & """>" & HttpUtility.HtmlEncode(itemNode.SelectSingleNode("Title").InnerText) & "</a></h2>")
                    Else
                        ' title is full of HTML tags, trashing the layout
                        w.WriteLine("    <h2><a href=""" & HttpUtility.HtmlEncode(itemNode.SelectSingleNode("Link").InnerText) & """>Link to article</a></h2>")
                        w.WriteLine("    " & AddPara(itemNode.SelectSingleNode("Description").InnerText))
                    End If
                Else
                    ' use both as both are there and neither of them are identical
                    w.WriteLine("    <h2><a href=""" & HttpUtility.HtmlEncode(itemNode.SelectSingleNode("Link").InnerText) & """>" & HttpUtility.HtmlEncode(itemNode.SelectSingleNode("Title").InnerText) & "</a></h2>")
                    ' Title and description differ and a link exists, so the title becomes the
                    ' linked heading and the description follows.
                    w.WriteLine("    " & AddPara(itemNode.SelectSingleNode("Description").InnerText))
                End If
                ' now do any enclosures
                If Not itemNode.SelectSingleNode("Enclosure") Is Nothing Then
                    Dim enclosureNode As XmlNode = itemNode.SelectSingleNode("Enclosure")
                    ' The enclosure box needs a non-empty URL attribute. Type and Size are then
                    ' read without checks, so every Enclosure element is expected to carry all
                    ' three attributes.
                    If enclosureNode.Attributes("URL").InnerText <> "" Then
                        w.WriteLine("    <div class=""enclosure"" >")
                        w.Write("      <p><a href=""" & HttpUtility.HtmlEncode(enclosureNode.Attributes("URL").InnerText) & """")
                        ' The Type value goes both into the anchor's type attribute and into the
                        ' link text, and only when it is non-empty.
                        If enclosureNode.Attributes("Type").InnerText <> "" Then w.Write(" type=""" & HttpUtility.HtmlEncode(enclosureNode.Attributes("Type").InnerText) & """")
                        w.Write("><img src=""Enclosure.gif"" width=""35"" height=""17"" />Accompanying enclosure from server")
                        If enclosureNode.Attributes("Type").InnerText <> "" Then w.Write(" - type is " & HttpUtility.HtmlEncode(enclosureNode.Attributes("Type").InnerText))
                        ' Size is shown only if it is non-empty, numeric and non-zero. AndAlso
                        ' stops before CLng for non-numeric text. For example, 1234567 is shown as
                        ' 1,234,567 bytes under a culture that uses comma grouping.
                        If enclosureNode.Attributes("Size").InnerText <> "" AndAlso _
                            IsNumeric(enclosureNode.Attributes("Size").InnerText) AndAlso _
                            CLng(enclosureNode.Attributes("Size").InnerText) <> 0 Then
                            w.Write(" - size is " & Format(CLng(enclosureNode.Attributes("Size").InnerText), "#,##0") & " bytes")
                        End If
                        w.WriteLine(".</a></p>")

                        ' handle any downloads
                        If Not itemNode.SelectSingleNode("Download") Is Nothing Then
                            ' A Download record is checked in order for Problem, then Drop, then
                            ' FullFileName, so Problem wins when several exist. When none of the
                            ' three exists, no download line is written.
                            Dim downloadNode As XmlNode = itemNode.SelectSingleNode("Download")
                            ' The Problem text is written unencoded, as the message stored in the
                            ' record.
                            If Not downloadNode.SelectSingleNode("Problem") Is Nothing Then
                                ' handle problems
                                w.WriteLine("      <p><img src=Pixel.gif width=""35"" height=""1"" />There was a problem downloading this file: " & downloadNode.SelectSingleNode("Problem").InnerText & "</p>")
                            ElseIf Not downloadNode.SelectSingleNode("Drop") Is Nothing Then
                                ' handle drops
                                w.WriteLine("      <p><img src=Pixel.gif width=""35"" height=""1"" />Downloading of this file was dropped.</p>")
                            Else
                                ' handle downloads
                                If Not downloadNode.SelectSingleNode("FullFileName") Is Nothing Then
                                    If IO.File.Exists(downloadNode.SelectSingleNode("FullFileName").InnerText) Then
                                        w.Write("<p><a href=""file:///" & downloadNode.SelectSingleNode("FullFileName").InnerText.Replace("\", "/") & """")
                                        If itemNode.SelectSingleNode("Enclosure").Attributes("Type").InnerText <> "" Then w.Write(" type=""" & HttpUtility.HtmlEncode(itemNode.SelectSingleNode("Enclosure").Attributes("Type").InnerText) & """")
                                        w.WriteLine("><img src=Enclosure.gif width=""35"" height=""17"" />Accompanying enclosure from local copy.</a></p>")
                                    Else
                                        w.WriteLine("      <p><img src=Pixel.gif width=""35"" height=""1"" />This enclosure was downloaded but is not available.</p>")
                                    End If
                                End If
                            End If
                        ElseIf Not xmlSettings.DocumentElement.SelectSingleNode("DownloadControl") Is Nothing Then
                            ' there were items downloading but this is not one of them
                            If IsItemQueued(itemNode) Then
                                ' Reached only when the item has no Download record and the
                                ' settings root has a DownloadControl element. When that element
                                ' is absent, neither the queued nor the manual message is written.
                                w.Write("      <p><img src=Pixel.gif width=""35"" height=""1"" />This enclosure is queued for downloading.</p>")
                            Else
                                w.Write("      <p><img src=Pixel.gif width=""35"" height=""1"" />This enclosure needs to be downloaded manually.</p>")
                            End If
                        End If


                        ' Closes the enclosure div, which is opened only when the URL is
                        ' non-empty.
                        w.WriteLine("    </div>")
                    End If
                End If
                ' The supplementary line appears when at least one of Author, SourceText or
                ' Comments exists. Each piece ends with non-breaking spaces to keep the parts
                ' apart on one line.
                If Not itemNode.SelectSingleNode("Author") Is Nothing OrElse _
                       Not itemNode.SelectSingleNode("SourceText") Is Nothing OrElse _
                       Not itemNode.SelectSingleNode("Comments") Is Nothing Then
                    w.Write("    <p class=""itemSupplementary"">")
                    If Not itemNode.SelectSingleNode("Author") Is Nothing Then w.Write("Author:&nbsp;" & HttpUtility.HtmlEncode(itemNode.SelectSingleNode("Author").InnerText) & "&nbsp;&nbsp; ")
                    ' SourceAddress is used only as the link for SourceText. An address without
                    ' SourceText shows nothing.
                    If Not itemNode.SelectSingleNode("SourceText") Is Nothing Then
                        If Not itemNode.SelectSingleNode("SourceAddress") Is Nothing Then
                            w.Write("Source:&nbsp;<a href=""" & HttpUtility.HtmlEncode(itemNode.SelectSingleNode("SourceAddress").InnerText) & """>")
                            w.Write(HttpUtility.HtmlEncode(itemNode.SelectSingleNode("SourceText").InnerText) & "</a>")
                        Else
                            w.Write("Source:&nbsp;" & HttpUtility.HtmlEncode(itemNode.SelectSingleNode("SourceText").InnerText))
                        End If
                        w.Write("&nbsp;&nbsp; ")
                    End If
                    ' The Comments text is used as the link target, with fixed link text.
                    If Not itemNode.SelectSingleNode("Comments") Is Nothing Then
                        w.Write("<a href=""" & HttpUtility.HtmlEncode(itemNode.SelectSingleNode("Comments").InnerText) & """>Comments&nbsp;on&nbsp;this&nbsp;item</a>")
                    End If
                    w.WriteLine("</p>")
                End If
                w.WriteLine("  </div>")
            End If
        Next itemNode

        ' The tracked and ignored lists are skipped when ShowAll is True, because the first
        ' section already listed every item.
        If ShowAll = False Then

            ' now add the tracked items
            firstSection = True
            For Each itemNode In xmlNode.SelectSingleNode("Items").ChildNodes
                ' A Track item with an enclosure but no Download record was already shown in the
                ' first section, so it is excluded here and appears only once.
                If itemNode.SelectSingleNode("Status").InnerText = "Track" AndAlso _
                    (itemNode.SelectSingleNode("Enclosure") Is Nothing OrElse Not itemNode.SelectSingleNode("Download") Is Nothing) Then
                    If firstSection = True Then
                        w.WriteLine("  <div class=""bigSpacer"" ><p>&nbsp;</p></div>")
                        w.WriteLine("  <div class=""trackedItems"">")
                        w.WriteLine("    <h2>The Aggregator is tracking the following items for you in case they change:</h2>")
                        firstSection = False
                    End If
                    ' With no link, the encoded title is used, or the raw description when the
                    ' title is empty. This loop expects a Title element to exist.
                    If itemNode.SelectSingleNode("Link") Is Nothing OrElse itemNode.SelectSingleNode("Link").InnerText = "" Then
                        If itemNode.SelectSingleNode("Title").InnerText = "" Then
                            w.WriteLine("    <p>" & itemNode.SelectSingleNode("Description").InnerText & "</p>")
                        Else
                            w.WriteLine("    <p>" & HttpUtility.HtmlEncode(itemNode.SelectSingleNode("Title").InnerText) & "</p>")
                        End If
                    ElseIf itemNode.SelectSingleNode("Title").InnerText = "" Then
                        w.WriteLine("    <p><a href=""" & HttpUtility.HtmlEncode(itemNode.SelectSingleNode("Link").InnerText) & """>" & itemNode.SelectSingleNode("Description").InnerText & "</a></p>")
                    Else
                        w.WriteLine("    <p><a href=""" & HttpUtility.HtmlEncode(itemNode.SelectSingleNode("Link").InnerText) & """>" & HttpUtility.HtmlEncode(itemNode.SelectSingleNode("Title").InnerText) & "</a></p>")
                    End If
                End If
            Next itemNode
            ' The tracked div is opened only with the first matching item, so it is closed only
            ' when at least one item was written.
            If firstSection = False Then w.WriteLine("  </div>")

            ' now add the ignored items
            firstSection = True
            For Each itemNode In xmlNode.SelectSingleNode("Items").ChildNodes
                ' Ignore items are listed whatever their enclosure state. One with an undownloaded
                ' enclosure therefore also appeared in the first section.
                If itemNode.SelectSingleNode("Status").InnerText = "Ignore" Then
                    If firstSection = True Then
                        w.WriteLine("  <div class=""bigSpacer"" ><p>&nbsp;</p></div>")
                        w.WriteLine("  <div class=""ignoredItems"">")
                        w.WriteLine("    <h2>You have asked the Aggregator to ignore changes to the following items:</h2>")
                        firstSection = False
                    End If
                    ' Unlike the tracked loop, this branch also accepts a missing Title element
                    ' and falls back to the description.
                    If itemNode.SelectSingleNode("Link") Is Nothing OrElse itemNode.SelectSingleNode("Link").InnerText = "" Then
                        If itemNode.SelectSingleNode("Title") Is Nothing OrElse itemNode.SelectSingleNode("Title").InnerText = "" Then
                            w.WriteLine("    <p>" & itemNode.SelectSingleNode("Description").InnerText & "</p>")
                        Else
                            w.WriteLine("    <p>" & HttpUtility.HtmlEncode(itemNode.SelectSingleNode("Title").InnerText) & "</p>")
                        End If
                    ElseIf itemNode.SelectSingleNode("Title") Is Nothing OrElse itemNode.SelectSingleNode("Title").InnerText = "" Then
                        w.WriteLine("    <p><a href=""" & HttpUtility.HtmlEncode(itemNode.SelectSingleNode("Link").InnerText) & """>" & itemNode.SelectSingleNode("Description").InnerText & "</a></p>")
                    Else
                        w.WriteLine("    <p><a href=""" & HttpUtility.HtmlEncode(itemNode.SelectSingleNode("Link").InnerText) & """>" & HttpUtility.HtmlEncode(itemNode.SelectSingleNode("Title").InnerText) & "</a></p>")
                    End If
                End If
            Next itemNode
            If firstSection = False Then w.WriteLine("  </div>")

        End If

        ' The closing spacer and tags are always written, even when no section had any items.
        w.WriteLine("  <div class=""finalSpacer"" ><p>&nbsp;</p></div>")
        w.WriteLine("</body>")
        w.WriteLine("</html>")
        ' Closing the writer flushes it and closes the underlying FileStream, so the file is
        ' complete before it is opened below.
        w.Close()

        ' With useExternalBrowser, the saved file goes to the shell's default handler for its
        ' type, and any failure is shown in a message box. Otherwise the embedded Browser loads
        ' the same file and takes focus.
        If useExternalBrowser Then
            ' try to use the external browser
            Try
                Process.Start(IO.Path.Combine(userDirectory, "ChannelDetail.html"))
            Catch e As System.Exception
                MessageBox.Show("Problem opening the channel page." & vbCrLf & "Problem is: " & e.Message, "Web page problem", MessageBoxButtons.OK, MessageBoxIcon.Error)
            End Try
        Else
            Browser.Navigate(IO.Path.Combine(userDirectory, "ChannelDetail.html"))
            Browser.Focus()
        End If

    End Sub

#Region " status bar assignment "

    ''' <summary>
    ''' Copies each status text change from the embedded browser into the form's status bar.
    ''' </summary>
    Private Sub Browser_StatusTextChange(ByVal sender As System.Object, ByVal e As AxSHDocVw.DWebBrowserEvents2_StatusTextChangeEvent) Handles Browser.StatusTextChange
        StatusBar.Text = e.text
    End Sub

#End Region

    ''' <summary>
    ''' Wraps text in a p element unless it already starts with one. The check trims the text and
    ''' ignores case. For example, "  &lt;P&gt;Hi&lt;/P&gt;" is returned unchanged and "Hi" becomes
    ''' "&lt;p&gt;Hi&lt;/p&gt;". Any text starting with "&lt;p", such as "&lt;pre&gt;", is also left
    ''' unwrapped.
    ''' </summary>
    Private Function AddPara(ByVal ParaText As String) As String

        If ParaText.Trim.ToUpper.StartsWith("<P") Then
            AddPara = ParaText
        Else
            AddPara = "<p>" & ParaText & "</p>"
        End If

    End Function

#Region " Handling automatic tracking changes "

    ''' <summary>
    ''' After each completed page load, when AutoTrack is "1" and lastURLRequested is non-empty, any
    ''' item whose Link matches the loaded URL is switched to Track. It then updates the item,
    ''' channel and parent folder icons, the New marker and the tray icon, using the same icon rules
    ''' as the right-click Track action. LookForLinkTags runs after every load either way.
    ''' </summary>
    Private Sub Browser_DocumentComplete(ByVal sender As System.Object, ByVal e As AxSHDocVw.DWebBrowserEvents2_DocumentCompleteEvent) Handles Browser.DocumentComplete
        ' chanNumber and itemNumber are 1-based positions counted in document order. They are
        ' passed to the tree lookup functions to find the matching tree nodes.
        Dim chanNumber, itemNumber As Integer
        Dim channelNode, itemNode, siblingItemNode As XmlNode
        Dim foundNew As Boolean
        Dim parentTreeNode, childTreeNode As TreeNode

        ' The settings root must have an AutoTrack element, because its text is read without a
        ' null check.
        If xmlSettings.DocumentElement.SelectSingleNode("AutoTrack").InnerText = "1" AndAlso _
            lastURLRequested <> "" Then

            ' check for tracking
            chanNumber = 0
            For Each channelNode In xmlSettings.DocumentElement.SelectNodes("Channels/Channel")
                chanNumber = chanNumber + 1
                itemNumber = 0
                ' The Items children are scanned for every channel on every load, so the cost
                ' grows with the total item count.
                For Each itemNode In channelNode.SelectSingleNode("Items").ChildNodes
                    itemNumber = itemNumber + 1
                    ' A link matches either the browser's current LocationURL or lastURLRequested,
                    ' ignoring case. Any status other than Track, including Ignore, is switched.
                    ' Items already Track are skipped, so repeat visits do no icon work.
                    If Not itemNode.SelectSingleNode("Link") Is Nothing AndAlso _
                        (UCase(itemNode.SelectSingleNode("Link").InnerText) = UCase(Browser.LocationURL) Or _
                        UCase(itemNode.SelectSingleNode("Link").InnerText) = UCase(lastURLRequested)) AndAlso _
                        itemNode.SelectSingleNode("Status").InnerText <> "Track" Then
                        itemNode.SelectSingleNode("Status").InnerText = "Track"
                        ' When no tree node is found, only the XML status changes.
                        If Not GetItemTreeNodeFromNode(chanNumber, itemNumber) Is Nothing Then
                            GetItemTreeNodeFromNode(chanNumber, itemNumber).ImageIndex = 4
                            GetItemTreeNodeFromNode(chanNumber, itemNumber).SelectedImageIndex = 4
                        End If
                        ' check if that's all for this channel, and then sort out the colours on the channel node
                        foundNew = False
                        ' This scan has no early exit, but the result matches the right-click
                        ' version: foundNew is True if any sibling is New or Change.
                        For Each siblingItemNode In channelNode.SelectSingleNode("Items").ChildNodes
                            If siblingItemNode.SelectSingleNode("Status").InnerText = "New" OrElse _
                               siblingItemNode.SelectSingleNode("Status").InnerText = "Change" Then
                                foundNew = True
                            End If
                        Next siblingItemNode
                        ' Runs whenever a matched item leaves the channel with no New or Change
                        ' items, even if the New marker was already gone.
                        If foundNew = False Then
                            If Not GetChannelTreeNodeFromNode(chanNumber) Is Nothing Then
                                GetChannelTreeNodeFromNode(chanNumber).ImageIndex = 4
                                GetChannelTreeNodeFromNode(chanNumber).SelectedImageIndex = 4
                                ' now adjust the root channel, if there is one to account for the new image just shown
                                If Not GetChannelTreeNodeFromNode(chanNumber).Parent Is Nothing Then
                                    ' The parent is recomputed with the 3 over 2 over 4 priority.
                                    ' A 3 is kept once seen, and a 2 is taken only while the
                                    ' parent is still 4. Unlike the right-click handlers, this
                                    ' does not depend on which tab is selected.
                                    parentTreeNode = GetChannelTreeNodeFromNode(chanNumber).Parent
                                    parentTreeNode.ImageIndex = 4
                                    For Each childTreeNode In parentTreeNode.Nodes
                                        If childTreeNode.ImageIndex = 3 Then
                                            parentTreeNode.ImageIndex = 3
                                        ElseIf childTreeNode.ImageIndex = 2 AndAlso parentTreeNode.ImageIndex = 4 Then
                                            parentTreeNode.ImageIndex = 2
                                        End If
                                    Next childTreeNode
                                    parentTreeNode.SelectedImageIndex = parentTreeNode.ImageIndex
                                    parentTreeNode = Nothing
                                End If
                            End If
                            ' if no new items are left, then remove that part of the node
                            If Not channelNode.SelectSingleNode("New") Is Nothing Then channelNode.RemoveChild(channelNode.SelectSingleNode("New"))
                            ' The tray icon is refreshed once for each matched item that clears
                            ' the channel's last New or Change item.
                            initForm.SetTrayIcon()
                        End If
                    End If

                Next itemNode
            Next channelNode
        End If
        ' Runs on every completed load, whether or not automatic tracking applied.
        LookForLinkTags()

    End Sub

#End Region


End Class
