' Holds the aggregator's shared state and does its feed, weather and enclosure work on one
' in-memory settings document, xmlSettings, which routines edit in place and SaveSettings writes
' to disk. UpdateChannels fetches each due feed through GetResponseAsynchronously and
' GetWebPageAsString. It then picks Process20Channel, Process10Channel or ProcessAtomChannel by
' root element to fill the private channelItems buffer, and must call ProcessRSSItems straight
' after so that same buffer is merged into the channel's Items. RefreshTreeView and
' RefreshCatTreeView rebuild the two tree views and record cross-reference arrays. The lookup
' functions use those arrays to turn tree positions into one-based XPath positions, which stay
' valid only until channel or item order changes.
Imports System.IO
Imports System.Text.RegularExpressions
Imports System.Xml
Imports System.Web
Imports System.Net
Imports System.Threading
Imports System.Security.Cryptography

Public Module _Module

    ''' <summary>
    ''' Single store for channels, items, weather locations and options. The tree cross-reference
    ''' arrays index its Channels children by position, and UpdateChannels, ProcessRSSItems and
    ''' UpdateWeather edit it in place before SaveSettings writes it out.
    ''' </summary>
    Public xmlSettings As New XmlDocument
    ''' <summary>
    ''' Scratch document that each GetWeatherXML call reloads. UpdateWeather copies the nodes it
    ''' needs into xmlSettings with ImportNode, so nothing in the settings refers into this document
    ''' after an update.
    ''' </summary>
    Public xmlWeather As New XmlDocument

    ''' <summary>
    ''' Appended to the User-Agent header that SetHeaderTags sends with each feed request.
    ''' </summary>
    Public versionNumber As String = "2.7"

    ' Test form settings
    Public testFont As String
    Public testFontSize As Single
    Public testFontBold As Boolean
    Public testFontItalic As Boolean
    Public testTextColour As String
    Public testWindowColour As String
    Public testVista3DDisabled As Boolean
    Public testAlertMargin As Integer
    Public testText As String
    Public testAlertPosition As Integer

    ' Set up in linkbehavior of RSS alerts
    Public useExternalBrowser As Boolean
    ''' <summary>
    ''' When True, UpdateAllChannelsNow does not open the alert dialog, and ProcessRSSItems does not
    ''' add an Alert to new enclosure items.
    ''' </summary>
    Public suppressAlerts As Boolean = False
    ''' <summary>
    ''' When True, UpdateChannels does not add a channel-level Alert element after changes.
    ''' Item-level alerts from flash phrases are not governed by this flag.
    ''' </summary>
    Public suppressNormalAlerts As Boolean = False
    Public disableVista3D As Boolean = False
    Public alertMargin As Integer = 0

    ' Alerting variables
    Private channelItems(0) As ChannelItem
    ''' <summary>
    ''' Count of entries filled in channelItems by the last channel parser. The array is ReDim'ed to
    ''' one element before parsing, so with zero items it still has a leftover slot, and every loop
    ''' over the buffer must use this count rather than the array bounds.
    ''' </summary>
    Private noOfItems As Integer
    ''' <summary>
    ''' Used by UpdateChannels to jitter CheckDue when Randomise is 1 and the interval exceeds 30
    ''' minutes. This declaration leaves it Nothing, so it has to be assigned before such a poll.
    ''' </summary>
    Public randomNumber As System.Random

    ' Settings XML File names
    Public settingsFileName As String
    ''' <summary>
    ''' Folder from which Shutdown deletes ChannelDetail.html after saving.
    ''' </summary>
    Public userDirectory As String

    ' Forms
    Public settingsForm As frmSettings
    Public alertDialog As frmNewsFlash
    Public testForm As frmTestForm
    Public mainForm As frmMain
    Public initForm As frmNotify
    Public addChannel As frmAddChannel
    Public addWeatherForm As frmAddWeather
    Public weatherOptionsForm As frmWeatherOptions
    Public weatherOptionsLocationNumber As Integer
    Public downloadsForm As frmDownloads

    ' Work fields
    Public treeNodeXRefs() As TreeNodeXRef
    ''' <summary>
    ''' Number of used entries in treeNodeXRefs. RefreshTreeView ReDims the array to one element
    ''' before filling it, so this count, not the array length, says how many cross-references are
    ''' real.
    ''' </summary>
    Public numberOfTreeNodeXrefs As Integer = 0
    ''' <summary>
    ''' Same kind of cross-reference as treeNodeXRefs, but for the category tree. Here CategoryNo
    ''' holds the root node index and TreeChannelNo the channel's index within its category.
    ''' </summary>
    Public catTreeNodeXRefs() As TreeNodeXRef
    Public numberOfCatTreeNodeXrefs As Integer = 0
    Public feedsInPage() As FeedInPage
    Public numberOfFeedsInPage As Integer = 0
    Public firstShowingOfMain As Boolean = True
    ''' <summary>
    ''' Re-entrancy lock for SaveSettings: a second call while a save is running returns without
    ''' writing.
    ''' </summary>
    Public saveSettingsActive As Boolean = False
    ''' <summary>
    ''' Set while RefreshTreeView rebuilds the flat tree, so a nested call, for example from events
    ''' raised by Clear or Add, returns immediately.
    ''' </summary>
    Public treeViewBeingUpdated As Boolean = False
    Public catTreeViewBeingUpdated As Boolean = False
    Public weatherTreeViewBeingUpdated As Boolean = False
    ''' <summary>
    ''' When True, both tree refreshes also list items whose Status is Ignore. The XML item counters
    ''' still advance for hidden items, so positions stay correct either way.
    ''' </summary>
    Public showIgnoredItems As Boolean = False
    Public toolBarVisible As Boolean = True
    ''' <summary>
    ''' Text of the last weather failure. It is cleared after a successful fetch, or when
    ''' UpdateWeather finds nothing due.
    ''' </summary>
    Public weatherXMLProblem As String = ""
    Public downloadProcessIsRunning As Boolean = False
    Public downloadInProgress As Boolean = False
    ''' <summary>
    ''' Lets IsItemQueued queue any new enclosure regardless of size, subject to the download time
    ''' window.
    ''' </summary>
    Public allowAutomaticDownloads As Boolean = False
    ''' <summary>
    ''' When True, Descript returns its input unchanged, so script, embed and object elements reach
    ''' the stored items.
    ''' </summary>
    Public disableScriptCheck As Boolean = False
    Public exchangeCategory As String
    ''' <summary>
    ''' Checked by UpdateAllChannelsNow before opening the alert dialog. A background UpdateChannels
    ''' run also checks it and jumps to its finishing steps as soon as an alert is on screen.
    ''' </summary>
    Public alertShowing As Boolean = False
    ''' <summary>
    ''' Gates all tree-view work: the refresh and lookup routines return early or return Nothing
    ''' when it is False. A background channel update stops its loop once it turns True.
    ''' </summary>
    Public mainShowing As Boolean = False
    Public downloadShowing As Boolean = False
    Public pollingSuspended As Boolean = False
    Public lastTreeViewUsed As Integer = 0
    ''' <summary>
    ''' Holds "Channel: " plus the feed address while that channel is being fetched, and is emptied
    ''' after each channel, so it names a feed only while that feed is in progress.
    ''' </summary>
    Public additionalErrorInformation As String = ""
    Public snoozeUntil As DateTime = Now()
    ''' <summary>
    ''' Shared by Encrypt and Decrypt. Each creates its own transform from the key and IV it
    ''' derives, so the provider's own key state is not used.
    ''' </summary>
    Public tdesProvider As New TripleDESCryptoServiceProvider

    ''' <summary>
    ''' Path to one expanded node in the category tree: Level1 is the category index and level2 the
    ''' channel index, with -1 meaning the category node itself.
    ''' </summary>
    Structure ExpandedCategoryNode
        Dim Level1 As Integer
        Dim level2 As Integer
    End Structure

    ''' <summary>
    ''' Links a tree position to an XML position. Tree fields are zero-based TreeNode indexes; xml
    ''' fields are one-based because they go straight into XPath predicates like Channel[n].
    ''' TreeItemNo and xmlItemNo are -1 for a channel row, and CategoryNo is only filled for the
    ''' category tree.
    ''' </summary>
    Structure TreeNodeXRef
        Dim CategoryNo As Integer
        Dim TreeChannelNo As Integer
        Dim TreeItemNo As Integer
        Dim xmlChannelNo As Integer
        Dim xmlItemNo As Integer
    End Structure

    Structure FeedInPage
        Dim Title As String
        Dim Href As String
    End Structure

    ' Accepts only certificates without problems
    Public Class RSSACertificatePolicy
        Implements System.Net.ICertificatePolicy
        ''' <summary>
        ''' Returns True only when the reported problem code is zero, so any certificate error makes
        ''' the connection fail under this policy.
        ''' </summary>
        Public Function CheckValidationResult(ByVal srvPoint As System.Net.ServicePoint, ByVal cert As System.Security.Cryptography.X509Certificates.X509Certificate, ByVal request As System.Net.WebRequest, ByVal problem As Integer) As Boolean Implements System.Net.ICertificatePolicy.CheckValidationResult
            Return problem = 0
        End Function
    End Class

    ' State object for request
    Public Class RequestState
        ''' <summary>
        ''' Carries one request through BeginGetResponse. RespCallback fills response, webex or ex
        ''' and sets result to "OK", "Web exception" or "Exception", then signals allDone so
        ''' GetResponseAsynchronously can read these fields.
        ''' </summary>
        Public request As Net.HttpWebRequest
        Public response As Net.HttpWebResponse
        Public result As String = ""
        Public ex As Exception = Nothing
        Public webex As Net.WebException = Nothing
        ''' <summary>
        ''' Created unsignalled by GetResponseAsynchronously rather than by the constructor, and set
        ''' by RespCallback.
        ''' </summary>
        Public allDone As ManualResetEvent
        Public Sub New()
            request = Nothing
            response = Nothing
            ex = Nothing
            webex = Nothing
        End Sub
    End Class

    ''' <summary>
    ''' Rebuilds the category tree in two passes. The first pass collects distinct category names
    ''' case-insensitively and sorts them; the second adds each channel, with its items, under its
    ''' category and records catTreeNodeXRefs. Expansion and selection are saved beforehand as index
    ''' paths and reapplied afterwards, so if channels change category the same indexes can point at
    ''' different nodes. Icons come from the Problem and New elements and from each item's Status.
    ''' </summary>
    Public Sub RefreshCatTreeView(ByRef TreeView As TreeView, ByVal rememberPosition As Boolean)
        ' Returns at once while a rebuild is already running, since clearing and adding nodes can
        ' raise events that call back here. It also returns when the main form is not shown.
        If catTreeViewBeingUpdated = True Or mainShowing = False Then Exit Sub

        catTreeViewBeingUpdated = True

        Dim i As Integer
        ' -1 in these three means nothing is selected at that level. The restore step uses the
        ' deepest level that is set.
        Dim treeSelected As Integer = -1
        Dim treeCatSelected As Integer = -1
        Dim treeChSelected As Integer = -1
        Dim expandedNodeCount As Integer = 0
        Dim ExpandedNodes() As ExpandedCategoryNode

        ' Only indexes are recorded, because Clear below discards the nodes themselves.
        If rememberPosition = True Then
            For Each parentX As TreeNode In TreeView.Nodes
                If parentX.IsExpanded Then
                    ReDim Preserve ExpandedNodes(expandedNodeCount)
                    ExpandedNodes(expandedNodeCount).Level1 = parentX.Index
                    ExpandedNodes(expandedNodeCount).level2 = -1
                    expandedNodeCount += 1
                End If
                If parentX.IsSelected Then
                    treeCatSelected = parentX.Index
                End If
                For Each parentX2 As TreeNode In parentX.Nodes
                    If parentX2.IsExpanded Then
                        ReDim Preserve ExpandedNodes(expandedNodeCount)
                        ExpandedNodes(expandedNodeCount).Level1 = parentX.Index
                        ExpandedNodes(expandedNodeCount).level2 = parentX2.Index
                        expandedNodeCount += 1
                    End If
                    ' A selected channel node stops the scan of its items, so the deepest
                    ' selection recorded is the channel itself.
                    If parentX2.IsSelected Then
                        treeCatSelected = parentX.Index
                        treeChSelected = parentX2.Index
                    Else
                        For Each childX As TreeNode In parentX2.Nodes
                            If childX.IsSelected Then
                                treeCatSelected = parentX.Index
                                treeChSelected = parentX2.Index
                                treeSelected = childX.Index
                            End If
                        Next
                    End If
                Next
            Next
        End If

        ' Read and process the .xml file.
        Dim Categories(0) As String
        Dim X As Integer = 0
        Dim xmlItem, xmlChannel, xmlAttr As XmlNode
        Dim categoryName As String
        ' First pass: gather distinct categories. A channel without a Category element gets an
        ' empty one appended here, which lets the second pass read Category.InnerText on every
        ' channel without a null check.
        For Each xmlChannel In xmlSettings.DocumentElement.SelectSingleNode("Channels").ChildNodes
            Dim category As String
            If xmlChannel.SelectSingleNode("Category") IsNot Nothing Then
                category = xmlChannel.SelectSingleNode("Category").InnerText
                ' Empty text and "Uncategorised" (any case) both become the sentinel, so they form
                ' one group that sorts after ordinary names.
                If category = "" OrElse UCase(category) = "UNCATEGORISED" Then category = "ZZZZZZZZZZ"
            Else
                category = "ZZZZZZZZZZ"
                xmlAttr = xmlSettings.CreateElement("Category")
                xmlChannel.AppendChild(xmlAttr)
            End If
            ' Linear duplicate check, case-insensitive: "News" and "NEWS" give one category,
            ' spelled as first met.
            For i = 0 To X - 1
                If UCase(Categories(i)) = UCase(category) Then
                    GoTo AddedAlready
                End If
            Next i
            ' Not added so add it
            ReDim Preserve Categories(X)
            Categories(X) = category
            X += 1
AddedAlready:
        Next

        ' The sentinel of ten capital Z's sorts after ordinary word-like category names, which is
        ' how the uncategorised group ends up at the bottom.
        Array.Sort(Categories)

        ' Turns the sentinel back into display text. It occurs at most once, so the loop stops at
        ' the first hit, and the second pass matches channels against this display text.
        For i = 0 To X - 1
            If Categories(i) = "ZZZZZZZZZZ" Then
                Categories(i) = "Uncategorised"
                Exit For
            End If
        Next i

        ' Now we have a sorted list of categories - run through the XML file and get them all attached to the treeview
        ReDim catTreeNodeXRefs(0)
        ' Reset before rebuilding; the previous cross-references lose their meaning once Clear
        ' empties the tree.
        numberOfCatTreeNodeXrefs = 0

        With TreeView
            .Nodes.Clear()

            Dim categoryCounter, xmlChannelCounter, treeChannelCounter As Long
            Dim xmlItemCounter, treeItemCounter As Long
            ' Get each category in turn from the string
            categoryCounter = -1
            ' Second pass: every channel is scanned again for each category, so the work grows
            ' with categories times channels.
            For Each categoryName In Categories
                ' and add one for each category to the top level of the treeview
                .Nodes.Add(categoryName)
                categoryCounter += 1

                ' Get the channels for that category
                treeChannelCounter = -1
                xmlChannelCounter = 0
                For Each xmlChannel In xmlSettings.DocumentElement.SelectSingleNode("Channels").ChildNodes
                    ' Counted for every channel, matching or not, and before the test, so the
                    ' value is the channel's one-based position under Channels, ready for
                    ' Channel[n].
                    xmlChannelCounter = xmlChannelCounter + 1
                    ' Uncategorised channels match in two ways: text "uncategorised" in any case
                    ' equals the display name under UCase, and empty text is caught by the second
                    ' clause.
                    If UCase(xmlChannel.SelectSingleNode("Category").InnerText) = UCase(categoryName) _
                    OrElse (categoryName = "Uncategorised" _
                    AndAlso xmlChannel.SelectSingleNode("Category").InnerText = "") Then
                        ' Now add a channel from the xmlfile
                        .Nodes(CInt(categoryCounter)).Nodes.Add(PlainText(Trim$(xmlChannel.Attributes("Title").Value)))
                        ' Position of the new channel node within its category, used for both the
                        ' icon and the cross-reference.
                        treeChannelCounter = treeChannelCounter + 1

                        ' Set up cross reference list of tree nodes in catTreeNodeXrefs array
                        ReDim Preserve catTreeNodeXRefs(numberOfCatTreeNodeXrefs)
                        catTreeNodeXRefs(numberOfCatTreeNodeXrefs).CategoryNo = CInt(categoryCounter)
                        catTreeNodeXRefs(numberOfCatTreeNodeXrefs).TreeChannelNo = CInt(treeChannelCounter)
                        catTreeNodeXRefs(numberOfCatTreeNodeXrefs).xmlChannelNo = CInt(xmlChannelCounter)
                        ' -1 in both item fields marks this entry as a channel row; the lookup
                        ' functions rely on that to tell channel rows from item rows.
                        catTreeNodeXRefs(numberOfCatTreeNodeXrefs).TreeItemNo = -1
                        catTreeNodeXRefs(numberOfCatTreeNodeXrefs).xmlItemNo = -1
                        numberOfCatTreeNodeXrefs += 1

                        ' Problem outranks New, which outranks the plain channel icon: 3, then 2,
                        ' then 4.
                        If Not xmlChannel.SelectSingleNode("Problem") Is Nothing Then
                            .Nodes(CInt(categoryCounter)).Nodes(CInt(treeChannelCounter)).ImageIndex = 3
                        ElseIf Not xmlChannel.SelectSingleNode("New") Is Nothing Then
                            .Nodes(CInt(categoryCounter)).Nodes(CInt(treeChannelCounter)).ImageIndex = 2
                        Else
                            .Nodes(CInt(categoryCounter)).Nodes(CInt(treeChannelCounter)).ImageIndex = 4
                        End If
                        .Nodes(CInt(categoryCounter)).Nodes(CInt(treeChannelCounter)).SelectedImageIndex = .Nodes(CInt(categoryCounter)).Nodes(CInt(treeChannelCounter)).ImageIndex
                        ' ************************************************
                        treeItemCounter = -1
                        xmlItemCounter = 0
                        ' xmlItemCounter counts every item, treeItemCounter only shown ones. With
                        ' showIgnoredItems False and items Ignore then New, the first visible node
                        ' is tree item 0 but maps to Item[2].
                        For Each xmlItem In xmlChannel.SelectSingleNode("Items").ChildNodes() ' Get all the items within
                            xmlItemCounter = xmlItemCounter + 1
                            ' Status is read without a null check, so every stored item is
                            ' expected to carry one; ProcessRSSItems always adds Status to the
                            ' items it creates.
                            If xmlItem.SelectSingleNode("Status").InnerText <> "Ignore" _
                            OrElse showIgnoredItems Then    ' Filter out ignored items unless wanted
                                ' An item whose title is blank after PlainText is shown by its
                                ' description instead.
                                If PlainText(Trim$(xmlItem.SelectSingleNode("Title").InnerText)) = "" Then
                                    .Nodes(CInt(categoryCounter)).Nodes(CInt(treeChannelCounter)).Nodes.Add(PlainText(Trim$(xmlItem.SelectSingleNode("Description").InnerText)))
                                Else
                                    .Nodes(CInt(categoryCounter)).Nodes(CInt(treeChannelCounter)).Nodes.Add(PlainText(Trim$(xmlItem.SelectSingleNode("Title").InnerText)))
                                End If
                                treeItemCounter = treeItemCounter + 1
                                ' Enclosure items use their own icons: ignored 1, a recorded
                                ' download problem 3, otherwise 6. Other items take their icon
                                ' from Status: Change 0, Ignore 1, Track 4, anything else (New
                                ' included) 2.
                                If Not xmlItem.SelectSingleNode("Enclosure") Is Nothing Then
                                    If Not xmlItem.SelectSingleNode("Status") Is Nothing _
                                    AndAlso xmlItem.SelectSingleNode("Status").InnerText = "Ignore" Then
                                        .Nodes(CInt(categoryCounter)).Nodes(CInt(treeChannelCounter)).Nodes(CInt(treeItemCounter)).ImageIndex = 1
                                    ElseIf Not xmlItem.SelectSingleNode("Download/Problem") Is Nothing Then
                                        .Nodes(CInt(categoryCounter)).Nodes(CInt(treeChannelCounter)).Nodes(CInt(treeItemCounter)).ImageIndex = 3
                                    Else
                                        .Nodes(CInt(categoryCounter)).Nodes(CInt(treeChannelCounter)).Nodes(CInt(treeItemCounter)).ImageIndex = 6
                                    End If
                                ElseIf xmlItem.SelectSingleNode("Status") Is Nothing Then
                                    .Nodes(CInt(categoryCounter)).Nodes(CInt(treeChannelCounter)).Nodes(CInt(treeItemCounter)).ImageIndex = 2
                                Else
                                    Select Case xmlItem.SelectSingleNode("Status").InnerText
                                        Case "Change"
                                            .Nodes(CInt(categoryCounter)).Nodes(CInt(treeChannelCounter)).Nodes(CInt(treeItemCounter)).ImageIndex = 0
                                        Case "Ignore"
                                            .Nodes(CInt(categoryCounter)).Nodes(CInt(treeChannelCounter)).Nodes(CInt(treeItemCounter)).ImageIndex = 1
                                        Case "Track"
                                            .Nodes(CInt(categoryCounter)).Nodes(CInt(treeChannelCounter)).Nodes(CInt(treeItemCounter)).ImageIndex = 4
                                        Case Else
                                            .Nodes(CInt(categoryCounter)).Nodes(CInt(treeChannelCounter)).Nodes(CInt(treeItemCounter)).ImageIndex = 2
                                    End Select
                                End If

                                ' Copying the icon into SelectedImageIndex stops it switching to
                                ' the list's default image when the node is selected.
                                .Nodes(CInt(categoryCounter)).Nodes(CInt(treeChannelCounter)).Nodes(CInt(treeItemCounter)).SelectedImageIndex = .Nodes(CInt(categoryCounter)).Nodes(CInt(treeChannelCounter)).Nodes(CInt(treeItemCounter)).ImageIndex

                                ' Now add a cross-reference to the item in the xml channel and the tree node level
                                ReDim Preserve catTreeNodeXRefs(numberOfCatTreeNodeXrefs)
                                ' An item cross-reference carries all five coordinates: category,
                                ' channel within the category, visible item index, and the
                                ' one-based XML channel and item positions.
                                catTreeNodeXRefs(numberOfCatTreeNodeXrefs).CategoryNo = CInt(categoryCounter)
                                catTreeNodeXRefs(numberOfCatTreeNodeXrefs).TreeChannelNo = CInt(treeChannelCounter)
                                catTreeNodeXRefs(numberOfCatTreeNodeXrefs).TreeItemNo = CInt(treeItemCounter)
                                catTreeNodeXRefs(numberOfCatTreeNodeXrefs).xmlChannelNo = CInt(xmlChannelCounter)
                                catTreeNodeXRefs(numberOfCatTreeNodeXrefs).xmlItemNo = CInt(xmlItemCounter)
                                numberOfCatTreeNodeXrefs += 1
                            End If
                        Next
                        ' Finished adding the items 
                        ' ************************************************
                    End If
                Next

                ' Fix the channel category icon in case it changed
                .Nodes(CInt(categoryCounter)).ImageIndex = 4
                ' If there are any problems with any of the channels, change the category icon to Problem as well.
                For Each channelTreeNode As TreeNode In .Nodes(CInt(categoryCounter)).Nodes
                    ' The category icon sums up its channels: any problem channel forces 3, and a
                    ' new channel lifts 4 to 2 but never overrides a 3 already set.
                    If channelTreeNode.ImageIndex = 3 Then
                        .Nodes(CInt(categoryCounter)).ImageIndex = 3
                    ElseIf channelTreeNode.ImageIndex = 2 _
                    AndAlso .Nodes(CInt(categoryCounter)).ImageIndex = 4 Then
                        .Nodes(CInt(categoryCounter)).ImageIndex = 2
                    End If
                Next
                .Nodes(CInt(categoryCounter)).SelectedImageIndex = .Nodes(CInt(categoryCounter)).ImageIndex
            Next
        End With

        ' Saved state is reapplied by index. Each step is wrapped because the rebuilt tree may
        ' have fewer categories or channels than before.
        If rememberPosition Then
            For i = 0 To expandedNodeCount - 1
                Try
                    If ExpandedNodes(i).level2 = -1 Then
                        TreeView.Nodes(ExpandedNodes(i).Level1).Expand()
                    Else
                        TreeView.Nodes(ExpandedNodes(i).Level1).Nodes(ExpandedNodes(i).level2).Expand()
                    End If
                Catch ex As Exception
                    ' Don't worry if it fails - it may no longer be there
                End Try
            Next

            ' The deepest saved level is restored: the category alone, a channel, or an item.
            If treeCatSelected <> -1 Then
                If treeChSelected = -1 Then
                    Try
                        TreeView.SelectedNode = TreeView.Nodes(treeCatSelected)
                    Catch ex As Exception
                        ' Don't worry if it fails - it may no longer be there
                    End Try
                ElseIf treeSelected = -1 Then
                    Try
                        TreeView.SelectedNode = TreeView.Nodes(treeCatSelected).Nodes(treeChSelected)
                    Catch ex As Exception
                        ' Don't worry if it fails - it may no longer be there
                    End Try
                Else
                    Try
                        TreeView.SelectedNode = TreeView.Nodes(treeCatSelected).Nodes(treeChSelected).Nodes(treeSelected)
                    Catch ex As Exception
                        ' Don't worry if it fails - it may no longer be there
                    End Try
                End If
            End If
        End If

        catTreeViewBeingUpdated = False
    End Sub
    ''' <summary>
    ''' Rebuilds the flat tree with one root per channel, in document order, and that channel's
    ''' items beneath it, recording treeNodeXRefs. Because every channel gets a root node, root
    ''' index i always corresponds to Channel[i + 1]. Root expansion and the selected channel or
    ''' item are saved by index and restored afterwards.
    ''' </summary>
    Public Sub RefreshTreeView(ByRef TreeView As TreeView, ByVal RememberPosition As Boolean)
        ' Same re-entry and visibility guard as the category refresh.
        If treeViewBeingUpdated = True Or mainShowing = False Then Exit Sub

        treeViewBeingUpdated = True

        ' Fill the main tree with channels (root nodes) and items (child nodes)
        Dim i As Integer
        Dim treeSelected As Integer = -1
        Dim treeChSelected As Integer = -1
        Dim expandedNodeCount As Integer = 0
        Dim ExpandedNodes() As Integer

        ' Only root expansion is remembered, since item nodes have no children to expand.
        If RememberPosition = True Then
            For Each parentX As TreeNode In TreeView.Nodes
                If parentX.IsExpanded Then
                    ReDim Preserve ExpandedNodes(expandedNodeCount)
                    ExpandedNodes(expandedNodeCount) = parentX.Index
                    expandedNodeCount += 1
                End If
                If parentX.IsSelected Then
                    treeSelected = parentX.Index
                Else
                    For Each childX As TreeNode In parentX.Nodes
                        If childX.IsSelected Then
                            treeSelected = parentX.Index
                            treeChSelected = childX.Index
                        End If
                    Next
                End If
            Next
        End If

        ' blank out the treenodexrefs array again
        ReDim treeNodeXRefs(0)
        numberOfTreeNodeXrefs = 0

        With TreeView
            .Nodes.Clear()  ' Start with a blank treeview

            Dim xmlItem, xmlChannel As XmlNode
            Dim treeChannelCounter As Integer
            Dim treeItemCounter, xmlItemCounter As Integer
            treeChannelCounter = -1 ' Counter local to the function for tree items

            ' Run through the channels in the XML file
            For Each xmlChannel In xmlSettings.DocumentElement.SelectSingleNode("Channels").ChildNodes
                ' The channel's Title attribute is shown as trimmed plain text; every channel must
                ' carry that attribute.
                .Nodes.Add(PlainText(Trim$(xmlChannel.Attributes("Title").Value))) ' Add a node for it to the TreeView
                treeChannelCounter = treeChannelCounter + 1
                ' Set up cross reference list of tree nodes in newsNodeXRefs array
                ReDim Preserve treeNodeXRefs(numberOfTreeNodeXrefs)
                treeNodeXRefs(numberOfTreeNodeXrefs).TreeChannelNo = treeChannelCounter
                ' Direct offset from tree index to one-based XPath position: root 0 is Channel[1].
                treeNodeXRefs(numberOfTreeNodeXrefs).xmlChannelNo = treeChannelCounter + 1
                treeNodeXRefs(numberOfTreeNodeXrefs).TreeItemNo = -1
                treeNodeXRefs(numberOfTreeNodeXrefs).xmlItemNo = -1
                numberOfTreeNodeXrefs += 1

                If Not xmlChannel.SelectSingleNode("Problem") Is Nothing Then
                    .Nodes(treeChannelCounter).ImageIndex = 3
                ElseIf Not xmlChannel.SelectSingleNode("New") Is Nothing Then
                    .Nodes(treeChannelCounter).ImageIndex = 2
                Else
                    .Nodes(treeChannelCounter).ImageIndex = 4
                End If
                .Nodes(treeChannelCounter).SelectedImageIndex = .Nodes(treeChannelCounter).ImageIndex

                ' ************************************************
                treeItemCounter = -1  ' Restart the item counter ready for the items
                xmlItemCounter = 0

                ' Run through all the items for the channel in the XML file
                For Each xmlItem In xmlChannel.SelectSingleNode("Items").ChildNodes
                    ' Incremented before the Ignore filter, so xmlItemNo stays the item's true
                    ' one-based position even when ignored items are hidden.
                    xmlItemCounter = xmlItemCounter + 1
                    If xmlItem.SelectSingleNode("Status").InnerText <> "Ignore" OrElse showIgnoredItems Then    ' Filter out ignored items unless wanted
                        If PlainText(Trim$(xmlItem.SelectSingleNode("Title").InnerText)) = "" Then
                            .Nodes(treeChannelCounter).Nodes.Add(PlainText(Trim$(xmlItem.SelectSingleNode("Description").InnerText)))
                        Else
                            .Nodes(treeChannelCounter).Nodes.Add(PlainText(Trim$(xmlItem.SelectSingleNode("Title").InnerText)))
                        End If
                        treeItemCounter = treeItemCounter + 1

                        If Not xmlItem.SelectSingleNode("Enclosure") Is Nothing Then
                            If Not xmlItem.SelectSingleNode("Status") Is Nothing _
                            AndAlso xmlItem.SelectSingleNode("Status").InnerText = "Ignore" Then
                                .Nodes(treeChannelCounter).Nodes(treeItemCounter).ImageIndex = 1
                            ElseIf Not xmlItem.SelectSingleNode("Download/Problem") Is Nothing Then
                                .Nodes(treeChannelCounter).Nodes(treeItemCounter).ImageIndex = 3
                            Else
                                .Nodes(treeChannelCounter).Nodes(treeItemCounter).ImageIndex = 6
                            End If
                        ElseIf xmlItem.SelectSingleNode("Status") Is Nothing Then
                            .Nodes(treeChannelCounter).Nodes(treeItemCounter).ImageIndex = 2
                        Else
                            Select Case xmlItem.SelectSingleNode("Status").InnerText
                                Case "Change"
                                    .Nodes(treeChannelCounter).Nodes(treeItemCounter).ImageIndex = 0
                                Case "Ignore"
                                    .Nodes(treeChannelCounter).Nodes(treeItemCounter).ImageIndex = 1
                                Case "Track"
                                    .Nodes(treeChannelCounter).Nodes(treeItemCounter).ImageIndex = 4
                                Case Else
                                    .Nodes(treeChannelCounter).Nodes(treeItemCounter).ImageIndex = 2
                            End Select
                        End If
                        .Nodes(treeChannelCounter).Nodes(treeItemCounter).SelectedImageIndex = .Nodes(treeChannelCounter).Nodes(treeItemCounter).ImageIndex

                        ' Now add a cross-reference to the item in the xml channel and the tree node level
                        ReDim Preserve treeNodeXRefs(numberOfTreeNodeXrefs)
                        ' Item rows reuse the same channel offset and add the visible and XML item
                        ' positions.
                        treeNodeXRefs(numberOfTreeNodeXrefs).TreeChannelNo = treeChannelCounter
                        treeNodeXRefs(numberOfTreeNodeXrefs).xmlChannelNo = treeChannelCounter + 1
                        treeNodeXRefs(numberOfTreeNodeXrefs).TreeItemNo = treeItemCounter
                        treeNodeXRefs(numberOfTreeNodeXrefs).xmlItemNo = xmlItemCounter
                        numberOfTreeNodeXrefs += 1
                    End If
                Next
                ' Finished adding the items 
                ' *************************************************
            Next
        End With

        ' Restore the original selected position (if that is required) - use try/catch to ignore errors
        If RememberPosition = True Then
            ' Restore is best-effort: indexes that no longer exist throw and are skipped.
            For i = 0 To expandedNodeCount - 1
                Try
                    TreeView.Nodes(ExpandedNodes(i)).Expand()
                Catch ex As Exception
                End Try
            Next
            ' Selection is restored only at the level that was saved: a channel, or an item under
            ' it.
            If treeSelected <> -1 Then
                If treeChSelected = -1 Then
                    Try
                        TreeView.SelectedNode = TreeView.Nodes(treeSelected)
                    Catch ex As Exception
                    End Try
                Else
                    Try
                        TreeView.SelectedNode = TreeView.Nodes(treeSelected).Nodes(treeChSelected)
                    Catch ex As Exception
                    End Try
                End If
            End If
        End If

        treeViewBeingUpdated = False
    End Sub
    ''' <summary>
    ''' Lists one node per Weather child, labelled by its loc/dnam text, so each node's index equals
    ''' the child's zero-based position.
    ''' </summary>
    Public Sub RefreshWeatherTreeView(ByRef TreeView As TreeView)
        ' The Weather element is created before the guard below, so it exists even while the main
        ' form is hidden, and XPath such as Weather/Location always has a parent to search.
        If xmlSettings.DocumentElement.SelectSingleNode("Weather") Is Nothing Then
            Dim xmlNode As XmlNode = xmlSettings.CreateElement("Weather")
            xmlSettings.DocumentElement.AppendChild(xmlNode)
        End If

        If weatherTreeViewBeingUpdated = True Or mainShowing = False Then Exit Sub

        weatherTreeViewBeingUpdated = True

        Dim xmlNode2 As XmlNode
        With TreeView
            .Nodes.Clear()
            For Each xmlNode2 In xmlSettings.DocumentElement.SelectSingleNode("Weather").ChildNodes
                ' Each child is expected to have loc/dnam; UpdateWeather imports loc from the
                ' weather reply.
                .Nodes.Add(xmlNode2.SelectSingleNode("loc/dnam").InnerText)
            Next
        End With

        weatherTreeViewBeingUpdated = False
    End Sub
    ''' <summary>
    ''' Maps a tree node back to its settings element through the cross-reference arrays, choosing
    ''' the flat or category array by the active tab. Depth is judged by counting "\@\" in FullPath,
    ''' which marks levels when the tree's PathSeparator is that string. Returns Nothing when no
    ''' cross-reference matches.
    ''' </summary>
    Public Function GetNodeFromTreeNode(ByVal treeNode As TreeNode) As XmlNode
        Dim forthXref As TreeNodeXRef
        Dim thirdXref As TreeNodeXRef
        Dim secondXref As TreeNodeXRef
        Dim firstXref As TreeNodeXRef

        ' Tab 0 is the flat tree; any other tab uses the category arrays.
        If mainForm.MainTab.SelectedIndex = 0 Then
            ' Channel selected
            If InStr(treeNode.FullPath, "\@\") = 0 Then
                For Each firstXref In treeNodeXRefs
                    If firstXref.TreeChannelNo = treeNode.Index Then
                        ' Format with "#0" gives a plain integer, e.g. Channels/Channel[3].
                        Return xmlSettings.DocumentElement.SelectSingleNode("Channels/Channel[" & Format(firstXref.xmlChannelNo, "#0") & "]")
                    End If
                Next
            Else
                ' An item is selected so work out the item number
                For Each secondXref In treeNodeXRefs
                    ' An item matches on both its parent's index and its own index; channel rows
                    ' never match because their TreeItemNo is -1.
                    If secondXref.TreeChannelNo = treeNode.Parent.Index Then
                        If secondXref.TreeItemNo = treeNode.Index Then
                            ' The stored positions build an XPath such as
                            ' Channels/Channel[2]/Items/Item[5].
                            Return xmlSettings.DocumentElement.SelectSingleNode("Channels/Channel[" & Format(secondXref.xmlChannelNo, "#0") & "]/Items/Item[" & Format(secondXref.xmlItemNo, "#0") & "]")
                        End If
                    End If
                Next
            End If
        Else
            '' Category tab is active
            '' root node is category
            '' first level is channel
            '' second level is item
            If InStr(Replace(treeNode.FullPath, "\@\", "", 1, 1), "\@\") = 0 Then
                For Each thirdXref In catTreeNodeXRefs
                    If thirdXref.CategoryNo = treeNode.Parent.Index Then
                        If thirdXref.TreeChannelNo = treeNode.Index Then
                            Return xmlSettings.DocumentElement.SelectSingleNode("Channels/Channel[" & Format(thirdXref.xmlChannelNo, "#0") & "]")
                        End If
                    End If
                Next
            Else
                ' An item is selected so work out the item number
                For Each forthXref In catTreeNodeXRefs
                    ' Item level: the grandparent is the category and the parent the channel.
                    If forthXref.CategoryNo = treeNode.Parent.Parent.Index Then
                        If forthXref.TreeChannelNo = treeNode.Parent.Index Then
                            If forthXref.TreeItemNo = treeNode.Index Then
                                Return xmlSettings.DocumentElement.SelectSingleNode("Channels/Channel[" & Format(forthXref.xmlChannelNo, "#0") & "]/Items/Item[" & Format(forthXref.xmlItemNo, "#0") & "]")
                            End If
                        End If
                    End If
                Next
            End If
        End If
    End Function

    ''' <summary>
    ''' Returns the channel node shown for a one-based channel position. The first matching
    ''' cross-reference is always the channel row, because each channel's entry is added before
    ''' those of its items. Returns Nothing when the main form is hidden, the active tab is neither
    ''' tree, or nothing matches.
    ''' </summary>
    Public Function GetChannelTreeNodeFromNode(ByVal xmlChannelNo As Integer) As TreeNode
        ' Cross reference a given channel in xml with a matching node in the tree
        ' Returns empty treenode if not found
        If mainShowing = True Then
            ' Tab 0 is the flat tree and tab 1 the category tree; other tabs have no channel
            ' nodes.
            If mainForm.MainTab.SelectedIndex = 0 Then
                For Each xrefX As TreeNodeXRef In treeNodeXRefs
                    If xrefX.xmlChannelNo = xmlChannelNo Then
                        Return mainForm.TreeView.Nodes(xrefX.TreeChannelNo)
                    End If
                Next
                Return Nothing
            ElseIf mainForm.MainTab.SelectedIndex = 1 Then
                For Each xrefX As TreeNodeXRef In catTreeNodeXRefs
                    If xrefX.xmlChannelNo = xmlChannelNo Then
                        Return mainForm.CatTreeView.Nodes(xrefX.CategoryNo).Nodes(xrefX.TreeChannelNo)
                    End If
                Next
                Return Nothing
            Else
                Return Nothing
            End If
        Else
            Return Nothing
        End If
    End Function

    ''' <summary>
    ''' Finds the item node for a channel and item position pair. Channel rows carry xmlItemNo -1
    ''' and so never match a real item number, and hidden ignored items have no cross-reference, so
    ''' they give Nothing.
    ''' </summary>
    Public Function GetItemTreeNodeFromNode(ByVal xmlChannelNo As Integer, ByVal xmlItemNo As Integer) As TreeNode
        ' cross reference a given channel/item in xml with a matching item node in the tree
        ' Returns empty treenode if not found

        If mainShowing = True Then
            If mainForm.MainTab.SelectedIndex = 0 Then
                For Each xrefX As TreeNodeXRef In treeNodeXRefs
                    If xrefX.xmlChannelNo = xmlChannelNo Then
                        If xrefX.xmlItemNo = xmlItemNo Then
                            Return mainForm.TreeView.Nodes(xrefX.TreeChannelNo).Nodes(xrefX.TreeItemNo)
                        End If
                    End If
                Next
                Return Nothing
            ElseIf mainForm.MainTab.SelectedIndex = 1 Then
                For Each xrefX As TreeNodeXRef In catTreeNodeXRefs
                    If xrefX.xmlChannelNo = xmlChannelNo Then
                        If xrefX.xmlItemNo = xmlItemNo Then
                            Return mainForm.CatTreeView.Nodes(xrefX.CategoryNo).Nodes(xrefX.TreeChannelNo).Nodes(xrefX.TreeItemNo)
                        End If
                    End If
                Next
                Return Nothing
            Else
                Return Nothing
            End If
        Else
            Return Nothing
        End If
    End Function
    ''' <summary>
    ''' Applies the Proxy settings to one request, and also to GlobalProxySelection.Select, which
    ''' affects later requests that set no proxy of their own. Use code 1 takes the system default
    ''' proxy with default credentials, 2 goes direct, and 3 builds a proxy from Address and Port.
    ''' Any other code leaves the request's proxy unchanged. Returns an empty string on success, or
    ''' a message that callers pass to RecordProblem or weatherXMLProblem.
    ''' </summary>
    Public Function SetProxy(ByRef myWebRequest As Net.HttpWebRequest, ByVal ProxyNeeded As Boolean) As String
        Try
            ' Set the proxy settings
            Dim proxy As Net.WebProxy
            Dim xmlProxy As XmlNode = xmlSettings.DocumentElement.SelectSingleNode("Proxy")
            If ProxyNeeded Then
                Select Case xmlProxy.SelectSingleNode("Use").InnerText
                    Case "1"
                        ' Default proxy with the logged-on user's credentials, set both globally
                        ' and on this request.
                        Net.GlobalProxySelection.Select = Net.WebProxy.GetDefaultProxy
                        Net.GlobalProxySelection.Select.Credentials = System.Net.CredentialCache.DefaultCredentials
                        myWebRequest.Proxy = Net.WebProxy.GetDefaultProxy
                        myWebRequest.Proxy.Credentials = System.Net.CredentialCache.DefaultCredentials
                    Case "2"
                        System.Net.GlobalProxySelection.Select = System.Net.GlobalProxySelection.GetEmptyWebProxy
                        myWebRequest.Proxy = System.Net.GlobalProxySelection.GetEmptyWebProxy
                    Case "3"
                        ' Address and Port are joined with a colon and parsed as a Uri; a value
                        ' that does not parse throws and ends in the catch below.
                        Dim proxyUri As New Uri(xmlProxy.SelectSingleNode("Address").InnerText & ":" & xmlProxy.SelectSingleNode("Port").InnerText)
                        proxy = New Net.WebProxy(proxyUri)
                        proxy.BypassProxyOnLocal = (xmlProxy.SelectSingleNode("ByPassLocal").InnerText = "1")
                        Dim ProxyAuthentication As String = xmlProxy.SelectSingleNode("ProxyAuthentication").InnerText
                        ' ProxyAuthentication 1 means none, 2 the logged-on user's default
                        ' credentials, and 3 the stored ProxyId and ProxyPassword.
                        If ProxyAuthentication <> "1" Then  '  If we aren't using no authentication
                            If ProxyAuthentication = "2" Then   ' if default credentials needed
                                proxy.Credentials = System.Net.CredentialCache.DefaultCredentials
                            ElseIf ProxyAuthentication = "3" Then   ' if specified credentials needed
                                proxy.Credentials = New System.Net.NetworkCredential(xmlProxy.SelectSingleNode("ProxyId").InnerText, xmlProxy.SelectSingleNode("ProxyPassword").InnerText)
                            End If
                        End If
                        ' The built proxy also becomes the global default.
                        System.Net.GlobalProxySelection.Select = proxy
                        myWebRequest.Proxy = proxy
                End Select
            Else
                ' When the caller says no proxy is needed, the request goes direct regardless of
                ' the global setting.
                myWebRequest.Proxy = System.Net.GlobalProxySelection.GetEmptyWebProxy
            End If
            xmlProxy = Nothing
        Catch ex As Exception
            Return "Problem using proxy settings: " & ex.Message
        End Try
        Return ""
    End Function

    Public Function RemoveAChannel(ByVal ColourString As String) As String
        ' If a colour string has more than six characters return only the last six
        ' This handles the problem of people upgrading with channel colour settings if incorrectly 
        ' entered 8-character values.
        If Len(ColourString) > 6 Then
            ' "FF00FF00" becomes "00FF00"; strings of six or fewer characters, the empty string
            ' included, pass through unchanged.
            Return Right(ColourString, 6)
        Else
            Return ColourString
        End If
    End Function

    ''' <summary>
    ''' Works in three stages. A character scan drops everything between &lt; and &gt;, turning CR,
    ''' LF, &lt;br&gt;, &lt;li&gt;, &lt;/ol&gt; and &lt;/ul&gt; into spaces or bullets. A fixed list
    ''' of named entities is then decoded, followed by hex and decimal character references. Because
    ''' tags are stripped first, an escaped tag such as &amp;lt;b&amp;gt; survives as the literal
    ''' text &lt;b&gt;.
    ''' </summary>
    Public Function PlainText(ByVal x As String) As String
        ' This function removes HTML tags from RSS descriptions, translates
        ' non-ASCII characters and for text to make it readable for Japanese
        ' where the descriptions are encoded in Japanese hex

        Dim semicolonPosition As Integer   ' used in removing strange characters
        Dim inTag As Boolean = False
        Dim xLength As Integer
        Dim strPlainText As String = ""
        Dim thisTag As String
        Dim thisChar As String

        ' If there is no string there are no tags to remove
        If x <> "" Then

            ' First of all, note that the RSS text is in HTML markup. This gets translated
            ' into plain text by removing tags (<.....>)
            ' If required, other formats are <! and <? for comments and XML control elements respectively

            ' Loop through the string one character at a time and pick up all text outside the tags.
            thisTag = ""
            ' An unclosed < swallows the rest of the string, since inTag stays True to the end.
            For xLength = 1 To Len(x)
                thisChar = Mid$(x, xLength, 1)
                ' Spot the carriage returns and line feeds and ignore them
                If thisChar = vbCr Then
                    ' Line breaks inside a tag are dropped; outside one they become spaces that
                    ' the double-space pass later collapses.
                    If inTag = False Then
                        strPlainText = strPlainText & " "
                    End If
                ElseIf thisChar = vbLf Then
                    If inTag = False Then
                        strPlainText = strPlainText & " "
                    End If
                ElseIf thisChar = "<" Then
                    ' Start of a tag
                    inTag = True
                ElseIf thisChar = ">" Then
                    ' end of a tag
                    If thisTag.ToLower.StartsWith("br") Then
                        strPlainText += " "
                    ElseIf thisTag.StartsWith("li") Then
                        strPlainText += " • "
                    ElseIf thisTag.StartsWith("/ol") Then
                        strPlainText += " "
                    ElseIf thisTag.StartsWith("/ul") Then
                        strPlainText += " "
                    End If
                    thisTag = ""
                    ' Flag that we have got out of a tag
                    inTag = False
                Else
                    If inTag Then
                        ' Picking up a tag so add to the tag as we go - in lower case for easy identification of known tags
                        thisTag += Mid$(x, xLength, 1).ToLower
                    Else
                        ' Not in a tag so add the character as we go
                        strPlainText = strPlainText & Mid$(x, xLength, 1)
                    End If
                End If
            Next

            ' the description should now be free of tags

            ' Replace all double spaces with single spaces
            While InStr(strPlainText, "  ") <> 0
                ' Repeated until no double space remains, so four spaces shrink to one over two
                ' passes.
                strPlainText = Replace(strPlainText, "  ", " ")
            End While
        End If

        ' Translate the HTML equivalents of unrecognised non-UTF characters
        strPlainText = Regex.Replace(strPlainText, "&quot;", Chr(34), RegexOptions.IgnoreCase)
        strPlainText = Regex.Replace(strPlainText, "&nbsp;", " ", RegexOptions.IgnoreCase)
        strPlainText = Regex.Replace(strPlainText, "&reg;", "®", RegexOptions.IgnoreCase)
        strPlainText = Regex.Replace(strPlainText, "&ldquo;", Chr(34), RegexOptions.IgnoreCase)
        strPlainText = Regex.Replace(strPlainText, "&rdquo;", Chr(34), RegexOptions.IgnoreCase)
        ' &amp; is decoded after &quot;, &nbsp;, &reg; and the double-quote forms but before the
        ' rest. So "&amp;quot;" ends as "&quot;", while "&amp;lt;" goes on to become "<".
        strPlainText = Regex.Replace(strPlainText, "&amp;", "&", RegexOptions.IgnoreCase)
        strPlainText = Regex.Replace(strPlainText, "&lt;", "<", RegexOptions.IgnoreCase)
        strPlainText = Regex.Replace(strPlainText, "&gt;", ">", RegexOptions.IgnoreCase)
        strPlainText = Regex.Replace(strPlainText, "&apos;", "'", RegexOptions.IgnoreCase)
        strPlainText = Regex.Replace(strPlainText, "&lsquo;", "'", RegexOptions.IgnoreCase)
        strPlainText = Regex.Replace(strPlainText, "&rsquo;", "'", RegexOptions.IgnoreCase)
        strPlainText = Regex.Replace(strPlainText, "&pound;", "£", RegexOptions.IgnoreCase)
        strPlainText = Regex.Replace(strPlainText, "&euro;", "€", RegexOptions.IgnoreCase)
        strPlainText = Regex.Replace(strPlainText, "&hellip;", "...", RegexOptions.IgnoreCase)
        strPlainText = Regex.Replace(strPlainText, "&bull;", "•", RegexOptions.IgnoreCase)
        strPlainText = Regex.Replace(strPlainText, "&ndash;", "–", RegexOptions.IgnoreCase)
        strPlainText = Regex.Replace(strPlainText, "&mdash;", "—", RegexOptions.IgnoreCase)
        strPlainText = Regex.Replace(strPlainText, "&copy;", "©", RegexOptions.IgnoreCase)
        strPlainText = Regex.Replace(strPlainText, "&trade;", "™", RegexOptions.IgnoreCase)
        ' et alia

        strPlainText = "@" & strPlainText & "@"
        ' d is the 1-based position of the reference being decoded. The @ added on each side is
        ' stripped again at EntitiesDone, which takes Mid from 2 with a length two short.
        Dim d As Integer

        ' Now translate any "&#xabc;" entities i.e. using (invalid) hex values
        While InStr(strPlainText, "&#x") <> 0
            ' Hex entities are handled first because "&#x" also matches the decimal search below,
            ' where "x41" would fail to convert. For "&#x41;" semicolonPosition is 6 counted from
            ' the ampersand, so the 2 digits after "&#x" are read and the text resumes after the
            ' semicolon. A failed conversion jumps straight to EntitiesDone. That entity and every
            ' later one, decimal ones included, are then left as they are.
            d = InStr(strPlainText, "&#x")
            If InStr(Mid$(strPlainText, d), ";") = 0 Then
                GoTo EntitiesDone          ' We have run off the string
            End If
            semicolonPosition = InStr(Mid$(strPlainText, d), ";")
            Try
                strPlainText = Left(strPlainText, d - 1) & _
                ChrW(Integer.Parse(Mid$(strPlainText, d + 3, semicolonPosition - 4), System.Globalization.NumberStyles.HexNumber)) & _
                Mid$(strPlainText, d + semicolonPosition)
            Catch st As Exception
                GoTo EntitiesDone                      ' on error, leave the string alone
            End Try
        End While

        ' translate any numeric entities into characters
        While InStr(strPlainText, "&#") <> 0
            ' For "&#65;" semicolonPosition is 5, so 5 - 3 = 2 digits are read. A failure here
            ' stops only this loop.
            d = InStr(strPlainText, "&#")
            If InStr(Mid$(strPlainText, d), ";") = 0 Then
                Exit While          ' We have run off the string
            End If
            semicolonPosition = InStr(Mid$(strPlainText, d), ";")
            Try
                strPlainText = Left(strPlainText, d - 1) & _
                ChrW(Mid$(strPlainText, d + 2, semicolonPosition - 3)) & _
                Mid$(strPlainText, d + semicolonPosition)
            Catch st As Exception
                Exit While                             ' on error, leave the string alone
            End Try
        End While

EntitiesDone:
        ' Chop off the start and end characters added earlier
        strPlainText = Mid$(strPlainText, 2, Len(strPlainText) - 2).Trim
        Return strPlainText
    End Function

    ''' <summary>
    ''' Breaks before the last space that lies within Size2Wrap characters, unless the rest fits. If
    ''' the first space is already beyond that, the line breaks there, and a stretch with no space at
    ''' all is kept whole. With Size2Wrap 10, "the quick brown fox" gives "the quick" and "brown
    ''' fox". MaxLines 0 means no limit; otherwise output ends after MaxLines lines and "..." is
    ''' appended.
    ''' </summary>
    Public Function WrapText(ByVal x As String, ByVal Size2Wrap As Integer, ByVal MaxLines As Integer) As String
        ' Wraps text with carriage return/line feeds - limiting the number of lines if required.
        Dim textLength As Integer
        Dim NextSpacePosition As Integer
        Dim numberOfLines As Integer = 0
        Dim WrappedText As String = ""

        ' Get the length of the text
        While x <> ""
            ' -1 means no usable space has been found yet in the remaining text.
            NextSpacePosition = -1
            For textLength = 1 To Len(x)
                If Mid$(x, textLength, 1) = " " Then
                    ' A space past the limit ends the search. It becomes the break only when no
                    ' earlier space was found, which is how a long first word still gets a line of
                    ' its own.
                    If textLength > Size2Wrap Then
                        If NextSpacePosition <> -1 Then
                            Exit For
                        Else
                            NextSpacePosition = textLength
                            Exit For
                        End If
                    Else
                        NextSpacePosition = textLength
                    End If
                End If
            Next
            ' After the For loop textLength is Len(x) + 1, so with no space, or when the rest fits,
            ' the Left below takes the whole remaining text.
            If NextSpacePosition = -1 OrElse Len(x) <= Size2Wrap Then NextSpacePosition = textLength
            ' Lines are joined with CR LF; the first line gets no leading break.
            If WrappedText <> "" Then
                WrappedText += vbCrLf
            End If
            WrappedText += Left$(x, NextSpacePosition - 1)
            ' Mid from the space onward keeps the space, and Trim drops it along with any run of
            ' extra spaces.
            x = Trim$(Mid$(x, NextSpacePosition))
            numberOfLines += 1
            If MaxLines <> 0 Then
                ' The limit is checked before the loop tests for remaining text, so "..." is
                ' appended even when the text ends exactly on the last allowed line: "ab" with
                ' MaxLines 1 gives "ab...".
                If numberOfLines > MaxLines - 1 Then
                    Return WrappedText & "..."
                End If
            End If
        End While
        Return WrappedText
    End Function

    ''' <summary>
    ''' Builds a display title from an item, using its description when the title is blank. Every
    ''' branch returns PlainText output with &amp; doubled, since Windows Forms labels and menus
    ''' treat a single &amp; as a mnemonic marker.
    ''' </summary>
    Public Function GetTitle(ByVal xmlAlertItem As XmlNode)
        Dim itemTitle As String = ""
        If Not xmlAlertItem.SelectSingleNode("Title") Is Nothing Then
            itemTitle = xmlAlertItem.SelectSingleNode("Title").InnerText
        End If
        Dim itemDescription As String = ""
        If Not xmlAlertItem.SelectSingleNode("Description") Is Nothing Then
            itemDescription = xmlAlertItem.SelectSingleNode("Description").InnerText
        End If

        ' Trim is used only in the test: a title of spaces falls back to the description, but a
        ' real title keeps its spaces for PlainText.
        If Trim(itemTitle) = "" Then
            itemTitle = itemDescription
        End If

        ' get the first 100 characters of the title in plain text - chopping back a bit if required to avoid chopping a word off!
        If itemTitle = itemDescription Then
            If PlainText(itemTitle).Length < 100 Then
                ' Under 100 characters the whole text is returned.
                Return Replace$(PlainText(itemTitle), "&", "&&")
            Else
                ' The search for a space starts at index 98, so at least 98 characters survive. A
                ' 150-character text whose first such space is at 103 returns 103 characters plus
                ' "...". With no space from there on, the whole text is returned.
                Dim w As Integer = PlainText(itemTitle).IndexOf(" ", 98)
                If w < 0 Then
                    Return Replace$(PlainText(itemTitle), "&", "&&")
                Else
                    Return Replace$(PlainText(itemTitle).Substring(0, w) & "...", "&", "&&")
                End If
            End If
        Else
            Return Replace$(PlainText(itemTitle), "&", "&&")
        End If
    End Function
    ''' <summary>
    ''' Ends the application after confirmation. When a download is running it only brings up the
    ''' downloads window and keeps going. On the shutdown path it stores the main window's geometry,
    ''' saves settings, deletes the detail page file and hides the tray icon before
    ''' Application.Exit.
    ''' </summary>
    Public Sub Shutdown()
        ' Check whether there is a download in progress and deal with them
        initForm.Timer.Enabled = False
        ' The polling timer is off while either question is open, so no poll starts during the
        ' dialog. Not shutting down, after either question, turns it back on.
        If downloadInProgress Then
            If MessageBox.Show("There is a download in progress are you sure you want to cancel it?." & vbCrLf & _
             "If so, click 'Yes' to display the download summary and the cancellation button." & vbCrLf & _
             "Otherwise, click 'No' and try shutting down later on.", "Download in progress", MessageBoxButtons.YesNo, MessageBoxIcon.Question) = DialogResult.Yes Then
                ' An open downloads window is reused; otherwise one is created.
                If Not downloadShowing Then
                    downloadsForm = New frmDownloads
                    downloadsForm.Show()
                End If
                ' A minimized downloads window is restored before it is activated.
                If downloadsForm.WindowState = FormWindowState.Minimized Then
                    downloadsForm.WindowState = FormWindowState.Normal
                End If
                downloadsForm.Activate()
            End If
            ' Whatever the answer, the timer resumes and the program keeps running.
            initForm.Timer.Enabled = True

        Else
            If MessageBox.Show("Are you sure you want to shut down the Aggregator?" & vbCrLf & _
            "If you shut it down it will stop looking for new items for you." & vbCrLf & _
            "To keep the Aggregator running, reply 'No' and close the Aggregator window instead.", "Are you sure?", MessageBoxButtons.YesNo, MessageBoxIcon.Question) = DialogResult.No Then
                initForm.Timer.Enabled = True
                Exit Sub
            End If

            ' Save the mainForm window size to the .xml file if it's ready to be saved
            If mainShowing Then
                With xmlSettings.DocumentElement
                    ' A maximized window stores only "Max" in FormWidth, leaving the last normal
                    ' height and position in place.
                    If mainForm.WindowState = FormWindowState.Maximized Then
                        .SelectSingleNode("FormWidth").InnerText = "Max"
                    Else
                        ' Width, height and position are stored as whole numbers.
                        .SelectSingleNode("FormWidth").InnerText = Format$(mainForm.Width, "#0")
                        .SelectSingleNode("FormHeight").InnerText = Format$(mainForm.Height, "#0")
                        .SelectSingleNode("FormTop").InnerText = Format$(mainForm.Top, "#0")
                        .SelectSingleNode("FormLeft").InnerText = Format$(mainForm.Left, "#0")
                    End If
                    ' The tab control's width is saved as the splitter position.
                    .SelectSingleNode("FormSplitterLeft").InnerText = Format$(mainForm.MainTab.Width, "#0")
                End With
            End If

            ' Save the settings - has to be before deleting ChannelDetails otherwise they are recreated
            SaveSettings()

            Try
                ' A missing or locked file is ignored.
                File.Delete(IO.Path.Combine(userDirectory, "ChannelDetail.html"))
            Catch
            End Try
            ' Get rid of the icon in the system tray and close up
            initForm.NotifyIcon.Visible = False
            Application.Exit()
        End If
    End Sub
    ''' <summary>
    ''' Writes xmlSettings to settingsFileName after moving the previous file to .bak. With
    ''' EncryptionOption 1 the document is written as it stands. Otherwise a copy is written with
    ''' EncryptionPassword, Proxy/ProxyPassword and each channel's Password removed, while the
    ''' in-memory document keeps them. A failed rename or save only shows a message; if the save
    ''' fails after a successful rename, the previous contents remain in the .bak file.
    ''' </summary>
    Public Sub SaveSettings()
        ' Check not already trying to do it
        If saveSettingsActive = True Then Exit Sub

        saveSettingsActive = True   ' set the locked flag - the unlocked flag at the end of the sub

        ' The .xml file is loaded into memory as xmlSettings in its current form so there is no
        ' need to move from the controls back into the xmlSettings - they are kept up to date.
        If xmlSettings.DocumentElement.SelectSingleNode("EncryptionOption").InnerText = "1" Then
            Try
                ' A missing backup, or one that cannot be deleted, is not reported here; the
                ' rename below reports its own problems.
                Kill(settingsFileName & ".bak")
            Catch
            End Try
            Try
                ' The current file becomes the backup. If this fails, for example because another
                ' running copy holds the file, the user is told and the save is still attempted.
                Rename(settingsFileName, settingsFileName & ".bak")
            Catch ex As Exception
                MessageBox.Show("The Aggregator has been unable to save your settings to file: " & _
                settingsFileName & "." & vbCrLf & "Problem is: " & ex.Message & vbCrLf & _
                "The most likely cause is that you have two copies of the Aggregator running at the same time." & vbCrLf & _
                "See www.QuadeVik.example/RSSA/RSSAFeed15.shtml for a possible cause and correction for this issue." & vbCrLf & _
                "The Aggregator will try to continue when you click 'OK'.", "Can't save", MessageBoxButtons.OK)
            End Try
            Try
                xmlSettings.Save(settingsFileName)
            Catch ex As Exception
                MessageBox.Show("The Aggregator has been unable to save your settings to file: " & _
                settingsFileName & "." & vbCrLf & "Problem is: " & ex.Message & vbCrLf & _
                "The most likely cause is that you have two copies of the Aggregator running at the same time." & vbCrLf & _
                "See www.QuadeVik.example/RSSA/RSSAFeed15.shtml for a possible cause and correction for this issue." & vbCrLf & _
                "The Aggregator will try to continue when you click 'OK'.", "Can't save", MessageBoxButtons.OK)
            End Try
        Else
            Dim xmlAttr As XmlNode
            ' XmlDocument.Clone copies the whole tree, so removing entries from x leaves
            ' xmlSettings untouched.
            Dim x As XmlDocument = xmlSettings.Clone()
            With x.DocumentElement
                If .SelectSingleNode("EncryptionPassword") IsNot Nothing Then
                    .RemoveChild(.SelectSingleNode("EncryptionPassword"))
                End If
                If .SelectSingleNode("Proxy").SelectSingleNode("ProxyPassword") IsNot Nothing Then
                    .SelectSingleNode("Proxy").RemoveChild(.SelectSingleNode("Proxy").SelectSingleNode("ProxyPassword"))
                End If

                ' Each channel's stored password is dropped from the copy only.
                For Each xmlAttr In .SelectSingleNode("Channels").ChildNodes
                    If xmlAttr.SelectSingleNode("Password") IsNot Nothing Then
                        xmlAttr.RemoveChild(xmlAttr.SelectSingleNode("Password"))
                    End If
                Next
            End With
            Try
                Kill(settingsFileName & ".bak")
            Catch
            End Try
            Try
                Rename(settingsFileName, settingsFileName & ".bak")
            Catch ex As Exception
                MessageBox.Show("The Aggregator has been unable to save your settings to file: " & _
                settingsFileName & "." & vbCrLf & "Problem is: " & ex.Message & vbCrLf & _
                "The most likely cause is that you have two copies of the Aggregator running at the same time." & vbCrLf & _
                "See www.QuadeVik.example/RSSA/RSSAFeed15.shtml for a possible cause and correction for this issue." & vbCrLf & _
                "The Aggregator will try to continue when you click 'OK'.", "Can't save", MessageBoxButtons.OK)
            End Try
            Try
                x.Save(settingsFileName)
            Catch ex As Exception
                MessageBox.Show("The Aggregator has been unable to save your settings to file: " & _
                settingsFileName & "." & vbCrLf & "Problem is: " & ex.Message & vbCrLf & _
                "The most likely cause is that you have two copies of the Aggregator running at the same time." & vbCrLf & _
                "See www.QuadeVik.example/RSSA/RSSAFeed15.shtml for a possible cause and correction for this issue." & vbCrLf & _
                "The Aggregator will try to continue when you click 'OK'.", "Can't save", MessageBoxButtons.OK)
            End Try
        End If
        ' Released on every path, since each file step catches its own errors.
        saveSettingsActive = False

        ' Now flagged as unlocked
    End Sub
    ''' <summary>
    ''' Forces channels to be read now by deleting CheckDue, either for every channel (empty title)
    ''' or only for the one whose Title attribute equals ChannelTitle. It then runs UpdateChannels,
    ''' disabling and afterwards refreshing the trees when the main form is showing, and finally
    ''' offers the alert dialog.
    ''' </summary>
    Public Sub UpdateAllChannelsNow(ByVal ChannelTitle As String, ByVal OverrideEtag As Boolean)
        ' Now, just delete the CheckDue values so they all have to be reloaded - for eligible channels
        Dim xmlChannel As XmlNode
        For Each xmlChannel In xmlSettings.DocumentElement.SelectSingleNode("Channels").ChildNodes
            ' Compared exactly, case included, with the Title attribute.
            If ChannelTitle = "" _
            OrElse ChannelTitle = xmlChannel.Attributes("Title").Value Then
                If xmlChannel.SelectSingleNode("CheckDue") IsNot Nothing Then
                    xmlChannel.RemoveChild(xmlChannel.SelectSingleNode("CheckDue"))
                End If
            End If
        Next

        ' Now trigger an update channel process or a retrieve channel process
        If Not mainShowing Then
            UpdateChannels(False, ChannelTitle, OverrideEtag)
        Else
            ' Trees are disabled during the fetch because UpdateChannels reorders items, and its
            ' DoEvents calls would otherwise let the user click nodes whose cross-references are
            ' out of date.
            mainForm.TreeView.Enabled = False
            mainForm.CatTreeView.Enabled = False
            Cursor.Current = Cursors.WaitCursor

            UpdateChannels(True, ChannelTitle, OverrideEtag)

            ' Checked again because DoEvents inside UpdateChannels lets the main form close during
            ' the fetch.
            If mainShowing = True Then
                mainForm.TreeView.Enabled = True
                mainForm.CatTreeView.Enabled = True
                If mainForm.MainTab.SelectedIndex = 0 Then
                    ' Only the view on the active tab is rebuilt.
                    RefreshTreeView(mainForm.TreeView, True)
                ElseIf mainForm.MainTab.SelectedIndex = 1 Then
                    RefreshCatTreeView(mainForm.CatTreeView, True)
                End If
                Cursor.Current = Cursors.Default
            End If
        End If

        ' Handle displaying an alert if there are any there
        If Not alertShowing Then
            If Not (xmlSettings.DocumentElement.SelectNodes("Channels/Channel/Alert") Is Nothing _
            AndAlso xmlSettings.DocumentElement.SelectNodes("Channels/Channel/Items/Item/Alert") Is Nothing) Then
                If Not suppressAlerts Then
                    ' The alert form is created on first use and reused afterwards; an
                    ' ObjectDisposedException from a closed form is ignored.
                    If alertDialog Is Nothing Then
                        alertDialog = New frmNewsFlash
                    End If
                    Try
                        alertDialog.ShowAlert()
                    Catch ex As ObjectDisposedException
                    End Try
                End If
            End If

        End If
    End Sub

    ''' <summary>
    ''' Polls channels and merges their items. A due or named channel gets a fresh HTTP/1.0 request
    ''' with proxy, credentials and conditional headers, a wait of up to 60 seconds, and an optional
    ''' form login. Its XML is then parsed, ETag, LastModified and LastUpdated are recorded, a
    ''' parser is picked by root element, and ProcessRSSItems merges the result. Failures record a
    ''' Problem and jump to GoToNextChannel, skipping the rescheduling at NotModified, so a failed
    ''' channel keeps its CheckDue. Settings are saved once at the end if any channel completed or
    ''' was unchanged.
    ''' </summary>
    Public Sub UpdateChannels(ByVal MainVisible As Boolean, ByVal ChannelTitle As String, ByVal OverrideEtag As Boolean)
        Dim itemConnection As HttpWebRequest
        Dim itemRes As HttpWebResponse
        Dim headerETag As String
        Dim headerLastModified As String
        Dim LastModified As DateTime
        Dim updated As Boolean = False

        ' Process each channel in turn and put the items in the array channelItems 
        ' at the same time.
        For Each xmlChannel As XmlNode In xmlSettings.DocumentElement.SelectSingleNode("Channels").ChildNodes

            ' AndAlso binds tighter than OrElse. With no title, a channel is due when it has no
            ' CheckDue or its stored sortable timestamp, converted to a date, is not later than
            ' now. With a title, only the channel of that name is read, whatever its CheckDue.
            If ChannelTitle = "" AndAlso (xmlChannel.SelectSingleNode("CheckDue") Is Nothing _
            OrElse xmlChannel.SelectSingleNode("CheckDue").InnerText <= Now()) _
            OrElse ChannelTitle <> "" AndAlso xmlChannel.Attributes("Title").Value = ChannelTitle Then
                If OnTheNet() Then
                    If MainVisible Then
                        mainForm.StatusBar.Text = "Retrieving data for channel: " & xmlChannel.Attributes("Title").Value
                    End If
                    additionalErrorInformation = "Channel: " & xmlChannel.SelectSingleNode("xmlURL").InnerText
                    Try
                        itemConnection = HttpWebRequest.Create(xmlChannel.SelectSingleNode("xmlURL").InnerText)
                    Catch ex As Exception
                        ' itemRes is still Nothing here; RecordProblem closes it inside a Try, so
                        ' a Nothing response is tolerated.
                        RecordProblem(itemRes, xmlChannel, "Problem creating page request: " & ex.Message)
                        GoTo GoToNextChannel
                    End Try
                    ' Each request uses HTTP/1.0 on a connection that is closed afterwards rather
                    ' than reused.
                    itemConnection.KeepAlive = False
                    itemConnection.ProtocolVersion = HttpVersion.Version10
                    ' The argument is inverted: a channel with UseProxy 1 calls SetProxy with
                    ' ProxyNeeded False and so connects directly.
                    Dim problem As String = SetProxy(itemConnection, Not xmlChannel.SelectSingleNode("UseProxy").InnerText = "1")
                    If problem <> "" Then
                        RecordProblem(itemRes, xmlChannel, problem)
                        GoTo GoToNextChannel
                    End If

                    ' Get the authentication object
                    If Not xmlChannel.SelectSingleNode("UserId") Is Nothing Then
                        If xmlChannel.SelectSingleNode("UserId").InnerText <> "" Then
                            If xmlChannel.SelectSingleNode("PasswordPageTitle") Is Nothing _
                            OrElse xmlChannel.SelectSingleNode("PasswordPageTitle").InnerText = "" Then
                                itemConnection.Credentials = New NetworkCredential(xmlChannel.SelectSingleNode("UserId").InnerText, xmlChannel.SelectSingleNode("Password").InnerText)
                            End If
                        End If
                    End If

                    ' Now retrieve the Web page from the internet in XML format.
                    ' Wrapped in a test to check for web exception in case the page hasn't changed
                    ' since the last time it was read.
                    SetHeaderTags(itemConnection, xmlChannel, OverrideEtag)
                    Try
                        ' Blocks until a response, an error or the 60-second abort.
                        itemRes = GetResponseAsynchronously(itemConnection)
                    Catch wex As WebException
                        ' A 304 answer to the conditional headers arrives as a WebException whose
                        ' message contains Not Modified. If the recorded Problem is a connection
                        ' or fetch failure, ChannelUpdateFinished clears it before rescheduling.
                        ' Any other Problem, such as a parse error, is kept, and only the
                        ' rescheduling at NotModified runs.
                        If wex.Message.ToUpper.IndexOf("NOT MODIFIED") >= 0 Then
                            If Not xmlChannel.SelectSingleNode("Problem") Is Nothing Then
                                If xmlChannel.SelectSingleNode("Problem").InnerText = "No connection to the internet." _
                                OrElse xmlChannel.SelectSingleNode("Problem").InnerText.StartsWith("Problem getting XML document: ") Then
                                    GoTo ChannelUpdateFinished
                                End If
                            End If
                            GoTo NotModified
                        Else
                            RecordProblem(itemRes, xmlChannel, "Problem getting XML document: " & wex.Message)
                            GoTo GoToNextChannel
                        End If
                    Catch ex As Exception
                        RecordProblem(itemRes, xmlChannel, "Problem getting XML document: " & ex.Message)
                        GoTo GoToNextChannel
                    End Try

                    ' OK, we've got the page - if the password page title is specified, check to make sure that
                    ' we haven't just got the log in page - if so submit it
                    Dim pageAsString As String
                    ' Login handling runs only when a PasswordPageTitle is configured.
                    If Not xmlChannel.SelectSingleNode("PasswordPageTitle") Is Nothing _
                    AndAlso xmlChannel.SelectSingleNode("PasswordPageTitle").InnerText <> "" Then
                        ' A password page title has been specified, check for it and try to login if present
                        Try
                            ' The body is read once here; when no login page is detected, this
                            ' same text is parsed as the feed below.
                            pageAsString = GetWebPageAsString(itemRes)
                        Catch ex As Exception
                            RecordProblem(itemRes, xmlChannel, "Problem getting text of potential login page: " & ex.Message)
                            GoTo GoToNextChannel
                        End Try
                        Dim pageTitle As String = GetWebPageTitle(pageAsString)
                        ' A title containing the configured text, case-sensitively, marks the
                        ' response as the login page rather than the feed.
                        If pageTitle <> "" AndAlso pageTitle.IndexOf(xmlChannel.SelectSingleNode("PasswordPageTitle").InnerText) >= 0 _
                        Then
                            ' It looks as if it is a password page
                            ' Create a set of login items for the UserId and Password
                            Dim dataString As String = ""
                            ' The form body starts with the user id and password fields, values
                            ' URL-encoded. Every other <input> with both NAME= and VALUE= is then
                            ' added, so hidden fields such as tokens are posted back. With fields
                            ' user and pass and a hidden token the body looks like
                            ' user=a&pass=b&token=123.
                            dataString += xmlChannel.SelectSingleNode("UIDFieldName").InnerText & "=" & HttpUtility.UrlEncode(xmlChannel.SelectSingleNode("UserId").InnerText)
                            dataString += "&" & xmlChannel.SelectSingleNode("PwdFieldName").InnerText & "=" & HttpUtility.UrlEncode(xmlChannel.SelectSingleNode("Password").InnerText)
                            ' Matches each whole <input ...> tag, ignoring case.
                            Dim inputElementRegex As New Regex("<input[^>]*>", RegexOptions.IgnoreCase)
                            Dim inputElementmatch As Match
                            inputElementmatch = inputElementRegex.Match(pageAsString)
                            While inputElementmatch.Success
                                Dim inputElement As String
                                inputElement = pageAsString.Substring(inputElementmatch.Groups(0).Index, inputElementmatch.Groups(0).Length)
                                If UCase(inputElement).IndexOf("NAME=") >= 0 _
                                AndAlso UCase(inputElement).IndexOf("VALUE=") >= 0 Then
                                    ' The id and password fields are skipped here so they are not
                                    ' posted twice.
                                    If ExtractValue(inputElement, "Name") <> xmlChannel.SelectSingleNode("UIDFieldName").InnerText _
                                    AndAlso ExtractValue(inputElement, "Name") <> xmlChannel.SelectSingleNode("PwdFieldName").InnerText Then
                                        dataString += "&" & ExtractValue(inputElement, "NAME") & "=" _
                                        & HttpUtility.UrlEncode(ExtractValue(inputElement, "VALUE"))
                                    End If
                                End If
                                inputElementmatch = inputElementmatch.NextMatch
                            End While

                            ' The URL from the login page needs to be here.
                            Dim newHttpWebRequestAddress As String
                            ' The post target is the first ACTION attribute on the page, read
                            ' against the feed's address as a browser reads it.
                            newHttpWebRequestAddress = ExtractValue(pageAsString, "ACTION")
                            Try
                                ' The ACTION value is resolved against the feed address, so
                                ' login.php on a feed at /a/feed.xml posts to /a/login.php on the
                                ' same host.
                                newHttpWebRequestAddress = New Uri(itemConnection.Address, newHttpWebRequestAddress).AbsoluteUri
                                itemConnection = HttpWebRequest.Create(newHttpWebRequestAddress)
                            Catch ex As Exception
                                RecordProblem(itemRes, xmlChannel, "Problem creating login response: " & ex.Message)
                                GoTo GoToNextChannel
                            End Try
                            itemConnection.KeepAlive = False
                            itemConnection.ProtocolVersion = HttpVersion.Version10
                            ' The post request gets the same proxy and conditional headers as the
                            ' first request.
                            problem = SetProxy(itemConnection, Not xmlChannel.SelectSingleNode("UseProxy").InnerText = "1")
                            If problem <> "" Then
                                RecordProblem(itemRes, xmlChannel, problem)
                                GoTo GoToNextChannel
                            End If
                            SetHeaderTags(itemConnection, xmlChannel, OverrideEtag)
                            itemConnection.ContentType = "application/x-www-form-urlencoded"
                            ' ASCII encoding gives one byte per character, so the string length
                            ' equals the number of bytes written below.
                            itemConnection.ContentLength = dataString.Length
                            itemConnection.Method = "POST"
                            itemConnection.AllowAutoRedirect = True
                            ' A fresh cookie container lets cookies set by the login response be
                            ' sent on the requests that follow its redirects.
                            itemConnection.CookieContainer = New System.Net.CookieContainer

                            ' Send the request
                            Dim TargetStream As IO.Stream
                            Try
                                TargetStream = itemConnection.GetRequestStream()
                                Dim data() As Byte
                                data = System.Text.Encoding.ASCII.GetBytes(dataString)
                                TargetStream.Write(data, 0, data.Length)
                                TargetStream.Close()
                            Catch ex As Exception
                                RecordProblem(itemRes, xmlChannel, "Problem sending user id and password: " & ex.Message)
                                GoTo GoToNextChannel
                            End Try

                            ' The first response is closed only after the form has been sent; the
                            ' variable is then reused for the post's response.
                            itemRes.Close()

                            ' Wrapped in a test to check for web exception in case the page hasn't changed
                            ' since the last time it was read.
                            Try
                                itemRes = GetResponseAsynchronously(itemConnection)
                            Catch WEx As WebException
                                ' A 304 to the post also goes to NotModified, without the Problem
                                ' check made for the first request.
                                If WEx.Message.ToUpper.IndexOf("NOT MODIFIED") >= 0 Then
                                    GoTo NotModified
                                Else
                                    RecordProblem(itemRes, xmlChannel, "Problem getting XML document: " & WEx.Message)
                                    GoTo GoToNextChannel
                                End If
                            Catch ex As Exception
                                RecordProblem(itemRes, xmlChannel, "Problem sending user id and password: " & ex.Message)
                                GoTo GoToNextChannel
                            End Try

                            ' Get the XML response that hopefully includes the payload this time!
                            Try
                                pageAsString = GetWebPageAsString(itemRes)
                            Catch ex As Exception
                                RecordProblem(itemRes, xmlChannel, "Problem getting text of the XML page after login: " & ex.Message)
                                GoTo GoToNextChannel
                            End Try

                            ' Check to see if a password page is coming back again
                            ' Set up the title string
                            pageTitle = GetWebPageTitle(pageAsString)
                            ' Getting the login page again after posting means the credentials
                            ' were refused.
                            If pageTitle <> "" AndAlso pageTitle.IndexOf(xmlChannel.SelectSingleNode("PasswordPageTitle").InnerText) >= 0 Then
                                ' It did - both times - so give up
                                RecordProblem(itemRes, xmlChannel, "User id and password appear to be incorrect")
                                GoTo GoToNextChannel
                            End If

                        End If
                    Else
                        ' No password feature of public way of accessing XML page - get the XML document from the site
                        Try
                            pageAsString = GetWebPageAsString(itemRes)
                        Catch ex As Exception
                            RecordProblem(itemRes, xmlChannel, "Problem getting text of the XML page: " & ex.Message)
                            GoTo GoToNextChannel
                        End Try
                    End If

                    ' Store a copy of the XmlDocument
                    Dim Document As New XmlDataDocument()
                    Try
                        ' No resolver, so DTDs and external entities referenced by the feed are
                        ' not fetched while loading.
                        Document.XmlResolver = Nothing
                        Document.PreserveWhitespace = False
                        Document.LoadXml(pageAsString)
                    Catch ex As Exception

                        RecordProblem(itemRes, xmlChannel, "Problem interpreting XML document: " & ex.Message)
                        GoTo GoToNextChannel
                    End Try
                    Dim xmlAttr As XmlNode

                    ' ETag
                    headerETag = itemRes.Headers.Get("ETag")
                    ' The stored ETag mirrors the latest response. It is removed when the server
                    ' sent none, so SetHeaderTags stops sending If-None-Match.
                    If headerETag = "" Then
                        If Not xmlChannel.SelectSingleNode("ETag") Is Nothing Then
                            xmlChannel.RemoveChild(xmlChannel.SelectSingleNode("ETag"))
                        End If
                    Else
                        If xmlChannel.SelectSingleNode("ETag") Is Nothing Then
                            xmlAttr = xmlSettings.CreateElement("ETag")
                            xmlChannel.AppendChild(xmlAttr)
                        End If
                        ' The header value is stored as received, quotes included, and sent back
                        ' unchanged.
                        xmlChannel.SelectSingleNode("ETag").InnerText = headerETag
                    End If

                    ' Last modified
                    headerLastModified = ""
                    ' Stored in sortable "s" form, which SetHeaderTags parses back into
                    ' If-Modified-Since. A failure leaves the text empty and removes the element.
                    Try
                        LastModified = itemRes.LastModified
                        headerLastModified = LastModified.ToString("s")
                    Catch
                    End Try
                    If headerLastModified = "" Then
                        If Not xmlChannel.SelectSingleNode("LastModified") Is Nothing Then
                            xmlChannel.RemoveChild(xmlChannel.SelectSingleNode("LastModified"))
                        End If
                    Else
                        If xmlChannel.SelectSingleNode("LastModified") Is Nothing Then
                            xmlAttr = xmlSettings.CreateElement("LastModified")
                            xmlChannel.AppendChild(xmlAttr)
                        End If
                        xmlChannel.SelectSingleNode("LastModified").InnerText = headerLastModified
                    End If

                    ' Last updated
                    If xmlChannel.SelectSingleNode("LastUpdated") Is Nothing Then
                        xmlAttr = xmlSettings.CreateElement("LastUpdated")
                        xmlChannel.AppendChild(xmlAttr)
                    End If
                    xmlChannel.SelectSingleNode("LastUpdated").InnerText = Now().ToString("s")
                    ' The response is closed once its body and headers have been read.
                    itemRes.Close()

                    ' Keeps the window responsive during long polls. A background run (MainVisible
                    ' False) stops the loop once the main form has appeared, and jumps to the
                    ' finish when an alert is showing; the same test runs again after every
                    ' channel at GoToNextChannel.
                    Application.DoEvents()
                    If MainVisible = False Then
                        If mainShowing Then Exit For
                        If alertShowing Then GoTo GoToFinishUp
                    End If

                    ' find out whether it is RSS .9x (0.91, 0.92 or 2.0) or RSS 1.0 or other format (Atom)
                    ' If it is 1.0 put it through a separate process to put the period and items in
                    ' the same format as RSS .9x
                    Dim rssNode As XmlNode = Document.SelectSingleNode("rss")
                    ' Detection order: an rss root means RSS 0.9x/2.0; otherwise
                    ' rdf:RDF/rss:channel in the RSS 1.0 namespace; otherwise an atom:feed root in
                    ' the Atom 0.3 namespace, then in the 2005 Atom namespace. Anything else is
                    ' recorded as invalid.
                    If Not rssNode Is Nothing Then
                        ' Found an rss node at the top - check there is a channel node and then it must be .9x or 2.0
                        If Document.SelectSingleNode("rss/channel") Is Nothing Then
                            RecordProblem(itemRes, xmlChannel, "Invalid RSS .9x or 2.0 format document.")
                            GoTo GoToNextChannel
                        End If
                        ' Each parser fills channelItems; a False return records the format as
                        ' invalid and skips merging.
                        If Not Process20Channel(xmlChannel, Document, Document.SelectSingleNode("rss/channel")) Then
                            RecordProblem(itemRes, xmlChannel, "Invalid RSS .9x or 2.0 format document.")
                            GoTo GoToNextChannel
                        End If
                    Else
                        ' No rss node at the top - look for the standard RSS 1.0 declarations
                        Dim nsmgr10 As New XmlNamespaceManager(Document.NameTable)
                        nsmgr10.AddNamespace("rss", "http://purl.org/rss/1.0/")
                        nsmgr10.AddNamespace("rdf", "http://www.w3.org/1999/02/22-rdf-syntax-ns#")
                        If Document.SelectSingleNode("rdf:RDF/rss:channel", nsmgr10) Is Nothing Then
                            ' Not RSS 1.0 - look for other "RSS" formats - the most popular of which is Atom

                            ' Check for first version of Atom (0.3 - http://purl.org/atom/ns#)
                            Dim nsmgratom1 As New XmlNamespaceManager(Document.NameTable)
                            nsmgratom1.AddNamespace("atom", "http://purl.org/atom/ns#")
                            If Document.SelectSingleNode("atom:feed", nsmgratom1) Is Nothing Then
                                ' Not Atom 0.3 - check for more recent version
                                ' Check for the IETF version of Atom (http://www.w3.org/2005/Atom)
                                Dim nsmgratom2 As New XmlNamespaceManager(Document.NameTable)
                                nsmgratom2.AddNamespace("atom", "http://www.w3.org/2005/Atom")
                                If Document.SelectSingleNode("atom:feed", nsmgratom2) Is Nothing Then
                                    ' if it's got here it can't be any kind of usable RSS/Atom file
                                    RecordProblem(itemRes, xmlChannel, "Invalid RSS/Atom format document.")
                                    GoTo GoToNextChannel
                                Else
                                    ' It's the IETF at namespace
                                    If Not ProcessAtomChannel(xmlChannel, Document.SelectSingleNode("atom:feed", nsmgratom2), Document, nsmgratom2) Then
                                        RecordProblem(itemRes, xmlChannel, "Invalid Atom format document.")
                                        GoTo GoToNextChannel
                                    End If
                                End If
                            Else
                                ' It's the old atom ns
                                If Not ProcessAtomChannel(xmlChannel, Document.SelectSingleNode("atom:feed", nsmgratom1), Document, nsmgratom1) Then
                                    RecordProblem(itemRes, xmlChannel, "Invalid Atom format document.")
                                    GoTo GoToNextChannel
                                End If
                            End If
                        Else
                            ' It's RSS 1.0
                            If Not Process10Channel(xmlChannel, Document.SelectSingleNode("rdf:RDF/rss:channel", nsmgr10), Document) Then
                                RecordProblem(itemRes, xmlChannel, "Invalid RSS 1.0 format document.")
                                GoTo GoToNextChannel
                            End If
                        End If
                    End If

                    ' Update the items to show current items as a channel
                    Dim changesMade As Boolean = ProcessRSSItems(xmlChannel.SelectSingleNode("Items"), xmlChannel)

                    ' If there are any changes then post a flash
                    ' - only if required - i.e. new contents to flash and the options set
                    If changesMade Then
                        ' A channel Alert is added only once, and only when normal alerts are on,
                        ' the channel shows balloons and it is not marked NewsflashOnly.
                        If Not suppressNormalAlerts _
                        AndAlso xmlChannel.SelectSingleNode("ShowBalloons").InnerText = "1" _
                        AndAlso xmlChannel.SelectSingleNode("NewsflashOnly") Is Nothing _
                        AndAlso xmlChannel.SelectSingleNode("Alert") Is Nothing Then
                            ' Add the alert node
                            xmlAttr = xmlSettings.CreateElement("Alert")
                            xmlChannel.AppendChild(xmlAttr)
                        End If
                    End If

                    ' Update the channel's status to reflect the changes to the items
                    Dim xmlItem As XmlNode
                    ' Any New or Change item sets the channel's New flag and jumps past its
                    ' removal below.
                    For Each xmlItem In xmlChannel.SelectNodes("Items/Item/Status")
                        If xmlItem.InnerText = "New" Or xmlItem.InnerText = "Change" Then
                            If xmlChannel.SelectSingleNode("New") Is Nothing Then
                                xmlAttr = xmlSettings.CreateElement("New")
                                xmlChannel.AppendChild(xmlAttr)
                            End If
                            GoTo ChannelUpdateFinished
                        End If
                    Next
                    ' No new or changed items, remove new node if it's set
                    If Not xmlChannel.SelectSingleNode("New") Is Nothing Then
                        ' No New or Change items remain, so the channel loses its New flag and its
                        ' tree icon returns to normal.
                        xmlChannel.RemoveChild(xmlChannel.SelectSingleNode("New"))
                    End If
ChannelUpdateFinished:
                    ' Reached after a completed update, or after a 304 whose earlier Problem was a
                    ' connection or fetch failure.
                    If Not xmlChannel.SelectSingleNode("Problem") Is Nothing Then
                        xmlChannel.RemoveChild(xmlChannel.SelectSingleNode("Problem"))
                    End If
NotModified:
                    ' Get the number of minutes after which the channel will need to be read again.
                    Dim pollingInterval As Integer = xmlChannel.SelectSingleNode("UpdateFrequency").InnerText
                    ' Units other than Minutes, Weeks and Days, such as Hours, count as 60
                    ' minutes: frequency 2 in Hours gives 120 minutes, and 1 in Days gives 1440.
                    Dim updateUnit As String = xmlChannel.SelectSingleNode("UpdateUnit").InnerText
                    Dim pollingMinutes As Long
                    If updateUnit = "Minutes" Then
                        pollingMinutes = 1
                    ElseIf updateUnit = "Weeks" Then
                        pollingMinutes = 7 * 24 * 60
                    ElseIf updateUnit = "Days" Then
                        pollingMinutes = 1 * 24 * 60
                    Else
                        pollingMinutes = 1 * 60
                    End If
                    ' Multiplied by UpdateFrequency: 3 Days give 4320 minutes.
                    pollingMinutes = pollingMinutes * pollingInterval

                    ' If required set the polling interval to the requested interval if longer than the normal polling interval
                    If xmlChannel.SelectSingleNode("RequestedPollingInterval") IsNot Nothing _
                    AndAlso CType(xmlChannel.SelectSingleNode("RequestedPollingInterval").InnerText, Long) > pollingMinutes Then
                        ' A longer requested interval replaces the channel's own setting in the
                        ' stored document, not just for this run. A ttl of 180 against 120 sets
                        ' UpdateFrequency to 180 and UpdateUnit to Minutes.
                        xmlChannel.SelectSingleNode("UpdateFrequency").InnerText = xmlChannel.SelectSingleNode("RequestedPollingInterval").InnerText
                        xmlChannel.SelectSingleNode("UpdateUnit").InnerText = "Minutes"
                        ' pollingMinutes is taken from the same text, so the next CheckDue already
                        ' uses the requested interval.
                        pollingMinutes = xmlChannel.SelectSingleNode("RequestedPollingInterval").InnerText
                    End If

                    ' Randomly modify the delay by up to 10 minutes if required and the delay is more than 30  minutes
                    Dim modifier As Integer
                    If xmlSettings.DocumentElement.SelectSingleNode("Randomise").InnerText = "1" _
                    AndAlso pollingMinutes > 30 Then
                        ' Random.Next excludes its upper bound, so the jitter is -10 to 9 minutes;
                        ' a 120-minute interval gives a CheckDue 110 to 129 minutes from now.
                        modifier = randomNumber.Next(-10, 10)
                    Else
                        modifier = 0
                    End If
                    If xmlChannel.SelectSingleNode("CheckDue") Is Nothing Then
                        xmlAttr = xmlSettings.CreateElement("CheckDue")
                        ' CheckDue is stored in sortable "s" form, which the due test at the top
                        ' of the loop compares with Now.
                        xmlAttr.InnerText = DateAdd(DateInterval.Minute, modifier + pollingMinutes, Now).ToString("s")
                        xmlChannel.AppendChild(xmlAttr)
                    Else
                        xmlChannel.SelectSingleNode("CheckDue").InnerText = DateAdd(DateInterval.Minute, modifier + pollingMinutes, Now).ToString("s")
                    End If

                    If xmlChannel.SelectSingleNode("LastRead") Is Nothing Then
                        xmlAttr = xmlSettings.CreateElement("LastRead")
                        xmlAttr.InnerText = Now.ToString("s")
                        xmlChannel.AppendChild(xmlAttr)
                    Else
                        ' LastRead records the time of the last check, including checks answered
                        ' with 304.
                        xmlChannel.SelectSingleNode("LastRead").InnerText = Now().ToString("s")
                    End If

                    updated = True
                Else
                    ' Without connectivity the Problem is recorded and the channel is not
                    ' rescheduled, so it is tried again on the next call.
                    RecordProblem(itemRes, xmlChannel, "No connection to the internet.")
                End If
            End If
GoToNextChannel:
            additionalErrorInformation = ""
            If MainVisible = False Then
                ' Same early exit as after the fetch, applied after every channel, failed ones
                ' included.
                If mainShowing Then Exit For
                If alertShowing Then GoTo GoToFinishUp
            End If
            Application.DoEvents()
        Next

GoToFinishUp:

        ' Saved once for the whole run, and only if at least one channel reached the rescheduling
        ' step; the tray icon routine on initForm runs after the save.
        If updated Then
            ' Save the settings
            SaveSettings()
            initForm.SetTrayIcon()
        End If

        ' Reset the status bar in the mainForm
        If MainVisible Then
            ' The per-channel status text is cleared at the end.
            mainForm.StatusBar.Text = ""
        End If
    End Sub

    ''' <summary>
    ''' Turns the asynchronous request into a blocking call with a timeout. BeginGetResponse hands a
    ''' RequestState to RespCallback, a thread-pool wait aborts the request if its wait handle is
    ''' not signalled within 60 seconds, and this thread waits on allDone. The outcome is rethrown
    ''' unchanged, so callers can still catch WebException, for example to recognise Not Modified.
    ''' </summary>
    Public Function GetResponseAsynchronously(ByVal myHttpWebRequest As Net.HttpWebRequest) As Net.HttpWebResponse

        Dim result As String

        Dim myRequestState As RequestState = New RequestState()
        myRequestState.request = myHttpWebRequest

        ' Put the request into the state object so it can be passed around.
        myRequestState.allDone = New ManualResetEvent(False)

        ' Issue the async request. Under Mono the request's own steps would queue on the window
        ' thread's context, which the wait below blocks, so it is issued without that context.
        Dim windowContext As SynchronizationContext = SynchronizationContext.Current
        SynchronizationContext.SetSynchronizationContext(Nothing)
        Dim asyncResult As IAsyncResult = myHttpWebRequest.BeginGetResponse(New AsyncCallback(AddressOf RespCallback), myRequestState)
        SynchronizationContext.SetSynchronizationContext(windowContext)

        ' Time out the request after 60 seconds
        ThreadPool.RegisterWaitForSingleObject(asyncResult.AsyncWaitHandle, New WaitOrTimerCallback(AddressOf TimeoutCallback), myHttpWebRequest, 60000, True)
        ' Has no timeout of its own: it relies on the abort, which makes EndGetResponse in
        ' RespCallback throw and so still sets allDone.
        myRequestState.allDone.WaitOne()

        result = myRequestState.result

        Select Case result
            Case "OK"
                Return myRequestState.response
            Case "Web exception"
                Throw myRequestState.webex
            Case "Exception"
                Throw myRequestState.ex
            Case Else
                ' Any other result, including the initial empty string, becomes a generic
                ' not-responding error.
                Throw New Exception("Feed page is not responding")
        End Select
    End Function

    ''' <summary>
    ''' Runs on a pool thread; timedOut False means the request completed in time and nothing is
    ''' done.
    ''' </summary>
    Public Sub TimeoutCallback(ByVal state As Object, ByVal timedOut As Boolean)
        ' A callback if a response is not obtained.
        If timedOut Then
            ' Abort the request.
            Dim request As HttpWebRequest = CType(state, HttpWebRequest)
            If Not request Is Nothing Then
                request.Abort()
            End If
        End If
    End Sub

    ''' <summary>
    ''' Runs on a pool thread when the request finishes or is aborted. The outcome fields are
    ''' written before allDone.Set, so the waiting thread sees them once it is released.
    ''' </summary>
    Public Sub RespCallback(ByVal asynchronousResult As IAsyncResult)
        ' This is the call back used to get out of the wait process when the response is received.
        ' Complete the async request.
        Dim myState As RequestState = CType(asynchronousResult.AsyncState, RequestState)
        Dim request As HttpWebRequest = myState.request
        Try
            myState.response = CType(request.EndGetResponse(asynchronousResult), HttpWebResponse)
            myState.result = "OK"
        Catch WEx As WebException
            myState.webex = WEx
            myState.result = "Web exception"
        Catch Ex As Exception
            myState.ex = Ex
            myState.result = "Exception"
        End Try
        myState.allDone.Set()
    End Sub

    ''' <summary>
    ''' Adds conditional-GET and compression headers. Without a stored LastModified, or when
    ''' OverrideEtag is True, If-Modified-Since gets a fixed early date and no ETag is sent, so the
    ''' server returns the full feed. SuppressHTTPHeaders drops the conditional headers and the
    ''' User-Agent. Compression is requested unless DisableCompression is present, and
    ''' GetWebPageAsString decompresses the body itself.
    ''' </summary>
    Private Sub SetHeaderTags(ByVal myHttpWebRequest As HttpWebRequest, ByVal xmlChannel As XmlNode, ByVal OverrideEtag As Boolean)
        If xmlChannel.SelectSingleNode("SuppressHTTPHeaders") Is Nothing Then
            If OverrideEtag Or xmlChannel.SelectSingleNode("LastModified") Is Nothing Then
                myHttpWebRequest.IfModifiedSince = New Date(2000, 1, 1)
            Else
                ' Parses the sortable timestamp that UpdateChannels stored.
                myHttpWebRequest.IfModifiedSince = DateTime.Parse(xmlChannel.SelectSingleNode("LastModified").InnerText)
            End If

            If Not OverrideEtag Then
                If Not xmlChannel.SelectSingleNode("ETag") Is Nothing Then
                    ' The stored ETag is sent as If-None-Match so an unchanged feed can answer
                    ' 304.
                    myHttpWebRequest.Headers.Add("If-None-Match", xmlChannel.SelectSingleNode("ETag").InnerText)
                End If
            End If

            myHttpWebRequest.UserAgent = ("WELTENOR RSS Aggregator/" & versionNumber)
        End If

        If xmlChannel.SelectSingleNode("DisableCompression") Is Nothing Then
            ' The response's ContentEncoding later tells GetWebPageAsString which decompressor to
            ' use.
            myHttpWebRequest.Headers.Add("Accept-Encoding", "gzip, deflate")
        End If
    End Sub
    ''' <summary>
    ''' Reads the whole body into a byte buffer, decompresses it by Content-Encoding with
    ''' SharpZipLib, and then chooses a text encoding. It reads up to the first &gt; to inspect an
    ''' XML declaration and, when that names an encoding other than UTF-8, decodes the buffer again
    ''' from the start with it. Any error falls back to reading the response stream directly with
    ''' the default reader.
    ''' </summary>
    Public Function GetWebPageAsString(ByRef myHttpWebResponse As HttpWebResponse) As String
        ' varation to deal with compressed pages
        Dim getBuffer(1024) As Byte
        Dim bytesRead As Object
        Dim totalBytesRead As Long = 0
        Dim filesize As Long = myHttpWebResponse.ContentLength

        ' A declared length of zero returns empty text at once; an unknown length (-1) is read
        ' normally.
        If filesize = 0 Then Return ""

        Dim responseStrm As Stream = myHttpWebResponse.GetResponseStream()
        totalBytesRead = 0
        ' The buffer starts at 1025 bytes, and each Read writes at offset totalBytesRead.
        bytesRead = responseStrm.Read(getBuffer, totalBytesRead, 1024)
        While bytesRead <> 0
            totalBytesRead = totalBytesRead + bytesRead
            ' The buffer grows 1024 bytes past what has been read so each Read has room for a full
            ' block. The final ReDim trims it to exactly totalBytesRead bytes, or to an empty array when
            ' nothing arrived.
            ReDim Preserve getBuffer(totalBytesRead + 1023)
            bytesRead = responseStrm.Read(getBuffer, totalBytesRead, 1024)
        End While
        ReDim Preserve getBuffer(totalBytesRead - 1)

        ' The data is in the buffer - first find out whether it's compressed or not
        Try
            ' Assume we're trying to read an uncompressed document
            Dim memStream As Stream
            ' The same buffer, wrapped in a decompressor when the server compressed the body.
            Select Case myHttpWebResponse.ContentEncoding.ToLower
                Case "gzip"
                    memStream = New System.IO.MemoryStream(getBuffer)
                    responseStrm = New ICSharpCode.SharpZipLib.GZip.GZipInputStream(memStream)
                Case "deflate"
                    memStream = New System.IO.MemoryStream(getBuffer)
                    responseStrm = New ICSharpCode.SharpZipLib.Zip.Compression.Streams.InflaterInputStream(memStream)
                Case Else
                    responseStrm = New System.IO.MemoryStream(getBuffer)
            End Select
            Dim ResponseReader As StreamReader = New StreamReader(responseStrm)
            Dim d As Integer
            Dim tempFullXMLString As String = ""
            ' Characters are read one at a time up to the first >, which for a feed with a
            ' declaration ends the <?xml ... ?> line.
            d = ResponseReader.Read()
            While d <> -1
                tempFullXMLString &= ChrW(d)
                If tempFullXMLString.EndsWith(">") Then Exit While
                d = ResponseReader.Read()
            End While
            ' No > anywhere means the loop has consumed the whole text, which is returned as it
            ' is.
            If Not tempFullXMLString.EndsWith(">") Then Return tempFullXMLString
            ' With no declaration or no encoding attribute, the rest is read with StreamReader's
            ' default, UTF-8 unless a byte-order mark says otherwise, and appended to what was
            ' already read.
            If tempFullXMLString.IndexOf("<?xml") < 0 OrElse tempFullXMLString.IndexOf("encoding=""") < 0 Then
                Return tempFullXMLString & ResponseReader.ReadToEnd
            Else
                Dim xml As String
                Dim xmlEncoding As String = ""
                Dim x As Integer
                ' Ten is the length of encoding=" so the scan starts at the first character of the
                ' name and stops at the closing quote. A single-quoted encoding is not found and
                ' takes the default path.
                For x = tempFullXMLString.IndexOf("encoding=""") + 10 To tempFullXMLString.Length - 1
                    If tempFullXMLString.Substring(x, 1) = """" Then
                        Exit For
                    Else
                        xmlEncoding &= tempFullXMLString.Substring(x, 1)
                    End If
                Next
                ' UTF-8, in any case and ignoring surrounding spaces, continues with the reader
                ' already open.
                If xmlEncoding.Trim.ToUpper = "UTF-8" Then
                    Return tempFullXMLString & ResponseReader.ReadToEnd
                Else
                    ' re-read document in encoding form holding all English and XML codes
                    Select Case myHttpWebResponse.ContentEncoding.ToLower
                        Case "gzip"
                            ' The buffer is wrapped again from the start because the first reader
                            ' has already consumed part of it.
                            memStream = New System.IO.MemoryStream(getBuffer)
                            responseStrm = New ICSharpCode.SharpZipLib.GZip.GZipInputStream(memStream)
                        Case "deflate"
                            memStream = New System.IO.MemoryStream(getBuffer)
                            responseStrm = New ICSharpCode.SharpZipLib.Zip.Compression.Streams.InflaterInputStream(memStream)
                        Case Else
                            responseStrm = New System.IO.MemoryStream(getBuffer)
                    End Select
                    ' GetEncoding throws for a name it does not know, which sends the method to
                    ' the catch.
                    ResponseReader = New StreamReader(responseStrm, System.Text.Encoding.GetEncoding(xmlEncoding))
                    xml = ResponseReader.ReadToEnd()
                    Return xml
                End If
            End If
        Catch ex As Exception
            Select Case myHttpWebResponse.ContentEncoding.ToLower
                Case "gzip"
                    responseStrm = New ICSharpCode.SharpZipLib.GZip.GZipInputStream(myHttpWebResponse.GetResponseStream())
                Case "deflate"
                    responseStrm = New ICSharpCode.SharpZipLib.Zip.Compression.Streams.InflaterInputStream(myHttpWebResponse.GetResponseStream())
                Case Else
                    responseStrm = myHttpWebResponse.GetResponseStream()
            End Select
            Dim ResponseReader As StreamReader = New StreamReader(responseStrm)
            ' Just return the string
            Return ResponseReader.ReadToEnd()
        End Try

    End Function
    ''' <summary>
    ''' Returns the text between the first &lt;title&gt; (any case) and the next &lt;, or an empty
    ''' string. IndexOf's -1 plus the tag length 7 gives 6, which fails the &gt;= 7 test. A title
    ''' tag with attributes is not found.
    ''' </summary>
    Public Function GetWebPageTitle(ByVal strWebPage As String) As String
        Dim strPageTitle As String = ""
        Dim titleStartPosition = UCase(strWebPage).IndexOf("<TITLE>") + 7
        If titleStartPosition >= 7 Then
            Dim c As Integer
            For c = titleStartPosition To Len(strWebPage)
                If strWebPage.Substring(c, 1) = "<" Then
                    Exit For
                Else
                    strPageTitle += strWebPage.Substring(c, 1)
                End If
            Next
        End If
        Return strPageTitle
    End Function
    ''' <summary>
    ''' Finds the first case-insensitive occurrence of FieldName and skips spaces and = signs after
    ''' it. It then reads a quoted value up to the closing quote, or an unquoted one up to the next
    ''' space. For &lt;input name="tok" value="a b"&gt; and VALUE it returns a b.
    ''' </summary>
    Public Function ExtractValue(ByVal FromString As String, ByVal FieldName As String) As String
        ' Extracts a value such as ACTION="..." from a fragment of a web page
        ' Find field name, skip back to = sign then follow the string until the close double quotes
        Dim e = UCase(FromString).IndexOf(UCase(FieldName)) + Len(FieldName)
        ' Spaces and = between the name and the value are skipped, so NAME = "x" also works.
        While FromString.Substring(e, 1) = " " _
        OrElse FromString.Substring(e, 1) = "="
            e += 1
        End While
        Dim FieldValue As String = ""

        If FromString.Substring(e, 1) = """" Then
            ' Value surrounded by "s
            e += 1
            While FromString.Substring(e, 1) <> """"
                FieldValue &= FromString.Substring(e, 1)
                e += 1
            End While
        Else
            ' Value goes on to first space or end of string
            While FromString.Substring(e, 1) <> " "
                FieldValue &= FromString.Substring(e, 1)
                e += 1
            End While
        End If
        Return FieldValue
    End Function
    ''' <summary>
    ''' Reads an RSS 1.0 document. Channel metadata comes from rdf:RDF/rss:channel; image and items
    ''' come from the rdf:RDF element, where RSS 1.0 places them beside the channel. It updates the
    ''' channel's Title, htmlURL, Description, Image and RequestedPollingInterval and refills
    ''' channelItems. A False return leaves whatever was already written to the channel in place.
    ''' </summary>
    Private Function Process10Channel(ByRef xmlChannel As XmlNode, ByVal rssNode As XmlNode, ByVal xmlDocument As XmlDocument) As Boolean
        Dim nsmgr As New XmlNamespaceManager(xmlDocument.NameTable)
        nsmgr.AddNamespace("rss", "http://purl.org/rss/1.0/")
        nsmgr.AddNamespace("rdf", "http://www.w3.org/1999/02/22-rdf-syntax-ns#")
        nsmgr.AddNamespace("sy", "http://purl.org/rss/1.0/modules/syndication/")
        nsmgr.AddNamespace("content", "http://purl.org/rss/1.0/modules/content/")

        If rssNode.SelectSingleNode("rss:title", nsmgr) Is Nothing Then
            Return False    ' missing title element gives bad code - not RSS 1.0
        End If

        If Trim(rssNode.SelectSingleNode("rss:title", nsmgr).InnerText) <> "" Then
            xmlChannel.Attributes("Title").Value = Descript(rssNode.SelectSingleNode("rss:title", nsmgr).InnerText)
        Else
            ' A blank title is replaced, so the tree always has node text.
            xmlChannel.Attributes("Title").Value = "No channel name provided"
        End If

        Dim xmlAttr As XmlNode
        If xmlChannel.SelectSingleNode("htmlURL") Is Nothing Then
            xmlAttr = xmlSettings.CreateElement("htmlURL")
            xmlChannel.AppendChild(xmlAttr)
        End If
        If rssNode.SelectSingleNode("rss:link", nsmgr) Is Nothing Then
            xmlChannel.SelectSingleNode("htmlURL").InnerText = ""
        Else
            ' The link passes through CleanUpURL and then Descript, as do the image URL and link
            ' below.
            xmlChannel.SelectSingleNode("htmlURL").InnerText = Descript(CleanUpURL(rssNode.SelectSingleNode("rss:link", nsmgr).InnerText, xmlChannel))
        End If

        If rssNode.SelectSingleNode("rss:description", nsmgr) Is Nothing Then
            ' A missing description is replaced by fixed text; the Description element must
            ' already exist on the channel.
            xmlChannel.SelectSingleNode("Description").InnerText = "Feed has no channel description."
        Else
            xmlChannel.SelectSingleNode("Description").InnerText = Descript(rssNode.SelectSingleNode("rss:description", nsmgr).InnerText)
        End If

        ' Get the image stuff
        If Not xmlDocument.SelectSingleNode("rdf:RDF", nsmgr).SelectSingleNode("rss:image", nsmgr) Is Nothing _
        AndAlso Not xmlDocument.SelectSingleNode("rdf:RDF", nsmgr).SelectSingleNode("rss:image/rss:url", nsmgr) Is Nothing _
        AndAlso Not xmlDocument.SelectSingleNode("rdf:RDF", nsmgr).SelectSingleNode("rss:image/rss:title", nsmgr) Is Nothing _
        AndAlso Not xmlDocument.SelectSingleNode("rdf:RDF", nsmgr).SelectSingleNode("rss:image/rss:link", nsmgr) Is Nothing Then
            ' The Image element is created on first sight and otherwise updated in place. The feed
            ' must supply url, title and link, or any stored Image is removed.
            If xmlChannel.SelectSingleNode("Image") Is Nothing Then
                xmlAttr = xmlSettings.CreateElement("Image")
                xmlChannel.AppendChild(xmlAttr)
                xmlAttr = xmlSettings.CreateElement("URL")
                xmlAttr.InnerText = Descript(CleanUpURL(xmlDocument.SelectSingleNode("rdf:RDF", nsmgr).SelectSingleNode("rss:image/rss:url", nsmgr).InnerText, xmlChannel))
                xmlChannel.SelectSingleNode("Image").AppendChild(xmlAttr)
                xmlAttr = xmlSettings.CreateElement("Title")
                xmlAttr.InnerText = Descript(xmlDocument.SelectSingleNode("rdf:RDF", nsmgr).SelectSingleNode("rss:image/rss:title", nsmgr).InnerText)
                xmlChannel.SelectSingleNode("Image").AppendChild(xmlAttr)
                xmlAttr = xmlSettings.CreateElement("Link")
                xmlAttr.InnerText = Descript(CleanUpURL(xmlDocument.SelectSingleNode("rdf:RDF", nsmgr).SelectSingleNode("rss:image/rss:link", nsmgr).InnerText, xmlChannel))
                xmlChannel.SelectSingleNode("Image").AppendChild(xmlAttr)
            Else
                xmlChannel.SelectSingleNode("Image/URL").InnerText = Descript(CleanUpURL(xmlDocument.SelectSingleNode("rdf:RDF", nsmgr).SelectSingleNode("rss:image/rss:url", nsmgr).InnerText, xmlChannel))
                xmlChannel.SelectSingleNode("Image/Title").InnerText = Descript(xmlDocument.SelectSingleNode("rdf:RDF", nsmgr).SelectSingleNode("rss:image/rss:title", nsmgr).InnerText)
                xmlChannel.SelectSingleNode("Image/Link").InnerText = Descript(CleanUpURL(xmlDocument.SelectSingleNode("rdf:RDF", nsmgr).SelectSingleNode("rss:image/rss:link", nsmgr).InnerText, xmlChannel))
            End If
        Else
            ' No image description
            If Not xmlChannel.SelectSingleNode("Image") Is Nothing Then
                xmlChannel.RemoveChild(xmlChannel.SelectSingleNode("Image"))
            End If
        End If

        ' Now determine the polling frequency
        If Not rssNode.SelectSingleNode("sy:updateFrequency", nsmgr) Is Nothing _
        AndAlso Not rssNode.SelectSingleNode("sy:updatePeriod", nsmgr) Is Nothing _
        AndAlso IsNumeric(rssNode.SelectSingleNode("sy:updateFrequency", nsmgr).InnerText) _
        AndAlso CType(rssNode.SelectSingleNode("sy:updateFrequency", nsmgr).InnerText, Long) > 0 Then
            Dim SyncPeriod As Long
            ' Minutes between updates, from the syndication module. Daily with frequency 2 gives
            ' 720 and hourly with 1 gives 60. Hourly with 2 gives 30, which the checks below turn
            ' into 0, and yearly is capped at 1440.
            Dim SyncFrequency As Long = CType(rssNode.SelectSingleNode("sy:updateFrequency", nsmgr).InnerText, Long)
            Select Case rssNode.SelectSingleNode("sy:updatePeriod", nsmgr).InnerText
                Case "hourly"
                    SyncPeriod = 60 / SyncFrequency
                Case "daily"
                    SyncPeriod = 24 * 60 / SyncFrequency
                Case "weekly"
                    SyncPeriod = 7 * 24 * 60 / SyncFrequency
                Case "yearly"
                    SyncPeriod = 365 * 24 * 60 / SyncFrequency
                Case Else
                    SyncPeriod = 0
            End Select
            ' Don't ask to be called more than once a day
            If SyncPeriod > 24 * 60 Then
                SyncPeriod = 24 * 60
            End If
            ' Also don't be called more often than every hour as a rule
            If SyncPeriod < 60 Then
                SyncPeriod = 0
            End If
            ' Zero means no usable request, so the element is removed. When the sy elements are
            ' missing or invalid, this whole block is skipped and any stored value stays as it
            ' was.
            If SyncPeriod = 0 Then
                If Not xmlChannel.SelectSingleNode("RequestedPollingInterval") Is Nothing Then
                    xmlChannel.RemoveChild(xmlChannel.SelectSingleNode("RequestedPollingInterval"))
                End If
            Else
                If xmlChannel.SelectSingleNode("RequestedPollingInterval") Is Nothing Then
                    xmlAttr = xmlSettings.CreateElement("RequestedPollingInterval")
                    xmlChannel.AppendChild(xmlAttr)
                End If
                xmlChannel.SelectSingleNode("RequestedPollingInterval").InnerText = Format$(SyncPeriod, "#0")
            End If
        End If

        ' Handle "last update" for RSS 1.0 in case we have an ATOM feed disguised as RSS 1.0
        If Not xmlChannel.SelectSingleNode("feedUpdatedDate") Is Nothing Then
            xmlChannel.RemoveChild(xmlChannel.SelectSingleNode("feedUpdatedDate"))
        End If

        ' Now start looking at the items
        noOfItems = 0
        ' Resets the shared buffer that ProcessRSSItems reads next.
        ReDim channelItems(0)

        ' Loop through each item
        For Each xmlItem As XmlNode In xmlDocument.SelectSingleNode("rdf:RDF", nsmgr).SelectNodes("rss:item", nsmgr)
            ' AndAlso binds tighter than OrElse: an item is rejected when it lacks a title, lacks
            ' a link, or has neither a non-empty rdf:about nor a non-empty about attribute. One
            ' bad item fails the whole feed.
            If xmlItem.SelectSingleNode("rss:title", nsmgr) Is Nothing _
            OrElse xmlItem.SelectSingleNode("rss:link", nsmgr) Is Nothing _
            OrElse (xmlItem.Attributes("rdf:about") Is Nothing _
            OrElse xmlItem.Attributes("rdf:about").Value = "") _
            AndAlso (xmlItem.Attributes("about") Is Nothing _
            OrElse xmlItem.Attributes("about").Value = "") Then
                Return False
            End If
            ReDim Preserve channelItems(noOfItems)
            channelItems(noOfItems).Title = Descript(xmlItem.SelectSingleNode("rss:title", nsmgr).InnerText)
            channelItems(noOfItems).Link = Descript(CleanUpURL(xmlItem.SelectSingleNode("rss:link", nsmgr).InnerText, xmlChannel))

            ' content:encoded is preferred over description.
            If Not xmlItem.SelectSingleNode("content:encoded", nsmgr) Is Nothing Then
                channelItems(noOfItems).Description = xmlItem.SelectSingleNode("content:encoded", nsmgr).InnerText
            ElseIf Not xmlItem.SelectSingleNode("rss:description", nsmgr) Is Nothing Then
                channelItems(noOfItems).Description = xmlItem.SelectSingleNode("rss:description", nsmgr).InnerText
            End If

            ' GUID comes from rdf:about, falling back to a plain about attribute; the check above
            ' guarantees one of them.
            If xmlItem.Attributes("rdf:about") Is Nothing _
            OrElse xmlItem.Attributes("rdf:about").Value = "" Then
                channelItems(noOfItems).GUID = xmlItem.Attributes("about").Value
            Else
                channelItems(noOfItems).GUID = xmlItem.Attributes("rdf:about").Value
            End If

            noOfItems = noOfItems + 1
        Next

        Return True
    End Function
    ''' <summary>
    ''' Reads an Atom 0.3 or 1.0 feed with the namespace manager chosen by the caller. The feed and
    ''' each entry need a title and a link with rel="alternate", or the function returns False.
    ''' Feed-level author details serve as the default for entries that have none, and atom:updated
    ''' becomes feedUpdatedDate in local time.
    ''' </summary>
    Private Function ProcessAtomChannel(ByRef xmlChannel As XmlNode, ByVal atomNode As XmlNode, ByVal xmlDocument As XmlDocument, ByVal nsmgr As XmlNamespaceManager) As Boolean
        ' Usable channel, get the title
        If atomNode.SelectSingleNode("atom:title", nsmgr) Is Nothing Then
            Return False
        End If

        If Trim(atomNode.SelectSingleNode("atom:title", nsmgr).InnerText) <> "" Then
            xmlChannel.Attributes("Title").Value = GetAtomContent(atomNode.SelectSingleNode("atom:title", nsmgr), True)
        Else
            xmlChannel.Attributes("Title").Value = "No channel name provided"
        End If

        Dim xmlAttr As XmlNode

        ' Required: htmlURL
        Dim htmlURL As String = ""
        ' The first link whose rel is alternate gives the site address; links without a rel
        ' attribute are not considered.
        For Each xmlAttr In atomNode.SelectNodes("atom:link", nsmgr)
            If Not xmlAttr.Attributes("rel") Is Nothing AndAlso xmlAttr.Attributes("rel").Value = "alternate" Then
                htmlURL = CleanUpURL(xmlAttr.Attributes("href").Value, xmlChannel)
                Exit For
            End If
        Next
        ' A feed without an alternate link is rejected after only the title has been written.
        If htmlURL = "" Then
            Return False
        End If
        ' Propagate the URL into htmlURL
        If xmlChannel.SelectSingleNode("htmlURL") Is Nothing Then
            xmlAttr = xmlSettings.CreateElement("htmlURL")
            xmlChannel.AppendChild(xmlAttr)
        End If
        xmlChannel.SelectSingleNode("htmlURL").InnerText = CleanUpURL(htmlURL, xmlChannel)

        ' Optional: Description (tagline)
        If atomNode.SelectSingleNode("atom:tagline", nsmgr) Is Nothing Then
            If atomNode.SelectSingleNode("atom:subtitle", nsmgr) Is Nothing Then
                xmlChannel.SelectSingleNode("Description").InnerText = "Feed has no channel description."
            Else
                xmlChannel.SelectSingleNode("Description").InnerText = GetAtomContent(atomNode.SelectSingleNode("atom:subtitle", nsmgr), False)
            End If
        Else
            xmlChannel.SelectSingleNode("Description").InnerText = GetAtomContent(atomNode.SelectSingleNode("atom:tagline", nsmgr), False)
        End If

        ' Get the image description
        If Not atomNode.SelectSingleNode("atom:image", nsmgr) Is Nothing _
        AndAlso atomNode.SelectSingleNode("atom:image", nsmgr).InnerText <> "" Then
            If xmlChannel.SelectSingleNode("Image") Is Nothing Then
                xmlAttr = xmlSettings.CreateElement("Image")
                xmlChannel.AppendChild(xmlAttr)
                xmlAttr = xmlSettings.CreateElement("URL")
                xmlAttr.InnerText = Descript(CleanUpURL(atomNode.SelectSingleNode("atom:image", nsmgr).InnerText, xmlChannel))
                xmlChannel.SelectSingleNode("Image").AppendChild(xmlAttr)
                xmlAttr = xmlSettings.CreateElement("Title")
                xmlAttr.InnerText = GetAtomContent(atomNode.SelectSingleNode("atom:title", nsmgr), False)
                xmlChannel.SelectSingleNode("Image").AppendChild(xmlAttr)
                xmlAttr = xmlSettings.CreateElement("Link")
                xmlAttr.InnerText = Descript(CleanUpURL(htmlURL, xmlChannel))
                xmlChannel.SelectSingleNode("Image").AppendChild(xmlAttr)
            Else
                xmlChannel.SelectSingleNode("Image/URL").InnerText = Descript(CleanUpURL(atomNode.SelectSingleNode("atom:image", nsmgr).InnerText, xmlChannel))
                xmlChannel.SelectSingleNode("Image/Title").InnerText = GetAtomContent(atomNode.SelectSingleNode("atom:title", nsmgr), False)
                xmlChannel.SelectSingleNode("Image/Link").InnerText = Descript(CleanUpURL(htmlURL, xmlChannel))
            End If
        ElseIf Not atomNode.SelectSingleNode("atom:logo", nsmgr) Is Nothing _
        AndAlso atomNode.SelectSingleNode("atom:logo", nsmgr).InnerText <> "" Then
            If xmlChannel.SelectSingleNode("Image") Is Nothing Then
                xmlAttr = xmlSettings.CreateElement("Image")
                xmlChannel.AppendChild(xmlAttr)
                xmlAttr = xmlSettings.CreateElement("URL")
                xmlAttr.InnerText = Descript(CleanUpURL(atomNode.SelectSingleNode("atom:logo", nsmgr).InnerText, xmlChannel))
                xmlChannel.SelectSingleNode("Image").AppendChild(xmlAttr)
                xmlAttr = xmlSettings.CreateElement("Title")
                xmlAttr.InnerText = GetAtomContent(atomNode.SelectSingleNode("atom:title", nsmgr), False)
                xmlChannel.SelectSingleNode("Image").AppendChild(xmlAttr)
                xmlAttr = xmlSettings.CreateElement("Link")
                xmlAttr.InnerText = Descript(CleanUpURL(htmlURL, xmlChannel))
                xmlChannel.SelectSingleNode("Image").AppendChild(xmlAttr)
            Else
                xmlChannel.SelectSingleNode("Image/URL").InnerText = Descript(CleanUpURL(atomNode.SelectSingleNode("atom:logo", nsmgr).InnerText, xmlChannel))
                xmlChannel.SelectSingleNode("Image/Title").InnerText = GetAtomContent(atomNode.SelectSingleNode("atom:title", nsmgr), False)
                xmlChannel.SelectSingleNode("Image/Link").InnerText = Descript(CleanUpURL(htmlURL, xmlChannel))
            End If
        Else
            ' No image description
            If Not xmlChannel.SelectSingleNode("Image") Is Nothing Then xmlChannel.RemoveChild(xmlChannel.SelectSingleNode("Image"))
        End If

        ' Author
        Dim feedAuthor As String = ""
        Dim feedAuthorEmail As String = ""
        Dim feedAuthorURI As String = ""
        ' A feed author needs a non-blank name; email and uri are kept only alongside it.
        If Not atomNode.SelectSingleNode("atom:author", nsmgr) Is Nothing _
        AndAlso Not atomNode.SelectSingleNode("atom:author/atom:name", nsmgr) Is Nothing _
        AndAlso Trim(atomNode.SelectSingleNode("atom:author/atom:name", nsmgr).InnerText) <> "" Then
            ' Get the details
            feedAuthor = Trim(atomNode.SelectSingleNode("atom:author/atom:name", nsmgr).InnerText)
            If Not atomNode.SelectSingleNode("atom:author/atom:email", nsmgr) Is Nothing _
            AndAlso Trim(atomNode.SelectSingleNode("atom:author/atom:email", nsmgr).InnerText) <> "" Then
                ' Email and uri pass through Descript, the uri also through CleanUpURL, while the
                ' name is only trimmed.
                feedAuthorEmail = Descript(Trim(atomNode.SelectSingleNode("atom:author/atom:email", nsmgr).InnerText))
            End If
            If Not atomNode.SelectSingleNode("atom:author/atom:uri", nsmgr) Is Nothing _
            AndAlso Trim(atomNode.SelectSingleNode("atom:author/atom:uri", nsmgr).InnerText) <> "" Then
                feedAuthorURI = Descript(CleanUpURL(atomNode.SelectSingleNode("atom:author/atom:uri", nsmgr).InnerText, xmlChannel))
            End If
        End If

        ' Get the date of the update
        Dim feedUpdated As String = ""
        If Not atomNode.SelectSingleNode("atom:updated", nsmgr) Is Nothing _
        AndAlso atomNode.SelectSingleNode("atom:updated", nsmgr).InnerText <> "" Then
            Try
                ' A value that does not parse leaves feedUpdated empty, which removes any stored
                ' feedUpdatedDate below.
                Dim feedUpdateDate As DateTime = DateTime.Parse(atomNode.SelectSingleNode("atom:updated", nsmgr).InnerText)
                feedUpdated = feedUpdateDate.ToLocalTime.ToString("s")
            Catch ex As Exception

            End Try
        End If
        If feedUpdated <> "" Then
            If xmlChannel.SelectSingleNode("feedUpdatedDate") Is Nothing Then
                xmlAttr = xmlSettings.CreateElement("feedUpdatedDate")
                xmlChannel.AppendChild(xmlAttr)
            End If
            xmlChannel.SelectSingleNode("feedUpdatedDate").InnerText = feedUpdated
        Else
            ' No date of a last update so get rid of any previously set date so as not to mislead anyone
            If Not xmlChannel.SelectSingleNode("feedUpdatedDate") Is Nothing Then
                xmlChannel.RemoveChild(xmlChannel.SelectSingleNode("feedUpdatedDate"))
            End If
        End If

        ' Now start looking at the items
        noOfItems = 0
        ReDim channelItems(0)

        ' Loop through each item
        For Each xmlItem As XmlNode In atomNode.SelectNodes("atom:entry", nsmgr)
            ' A single entry without a title fails the whole feed.
            If xmlItem.SelectSingleNode("atom:title", nsmgr) Is Nothing Then
                Return False
            End If

            Dim itemURL As String = ""
            For Each xmlAttr In xmlItem.SelectNodes("atom:link", nsmgr)
                If Not xmlAttr.Attributes("rel") Is Nothing AndAlso xmlAttr.Attributes("rel").Value = "alternate" Then
                    itemURL = Descript(CleanUpURL(xmlAttr.Attributes("href").Value, xmlChannel))
                    Exit For
                End If
            Next
            If itemURL = "" Then
                Return False
            End If

            ReDim Preserve channelItems(noOfItems)
            ' Entry titles skip Descript, unlike the feed title and most other fields.
            channelItems(noOfItems).Title = GetAtomContent(xmlItem.SelectSingleNode("atom:title", nsmgr), False)
            channelItems(noOfItems).Link = CleanUpURL(itemURL, xmlChannel)

            If Not xmlItem.SelectSingleNode("atom:content", nsmgr) Is Nothing Then
                channelItems(noOfItems).Description = GetAtomContent(xmlItem.SelectSingleNode("atom:content", nsmgr), False)

                ' if content is not usable, then use summary instead
                If channelItems(noOfItems).Description = "" Then
                    If Not xmlItem.SelectSingleNode("atom:summary", nsmgr) Is Nothing Then
                        channelItems(noOfItems).Description = GetAtomContent(xmlItem.SelectSingleNode("atom:summary", nsmgr), False)
                    End If
                End If
            ElseIf Not xmlItem.SelectSingleNode("atom:summary", nsmgr) Is Nothing Then
                channelItems(noOfItems).Description = GetAtomContent(xmlItem.SelectSingleNode("atom:summary", nsmgr), False)
            End If

            ' Entries without an id are keyed by their link.
            If xmlItem.SelectSingleNode("atom:id", nsmgr) Is Nothing _
            OrElse xmlItem.SelectSingleNode("atom:id", nsmgr).InnerText = "" Then
                channelItems(noOfItems).GUID = CleanUpURL(itemURL, xmlChannel)
            Else
                channelItems(noOfItems).GUID = Descript(xmlItem.SelectSingleNode("atom:id", nsmgr).InnerText)
            End If

            ' Get the author
            If Not xmlItem.SelectSingleNode("atom:author", nsmgr) Is Nothing _
            AndAlso Not xmlItem.SelectSingleNode("atom:author/atom:name", nsmgr) Is Nothing _
            AndAlso Trim(xmlItem.SelectSingleNode("atom:author/atom:name", nsmgr).InnerText) <> "" Then
                ' The item has its own author section - use it instead of the feedAuthor details
                If Not xmlItem.SelectSingleNode("atom:author/atom:uri", nsmgr) Is Nothing _
                AndAlso Trim(xmlItem.SelectSingleNode("atom:author/atom:uri", nsmgr).InnerText) <> "" Then
                    ' Set the value to the anchorfied author name
                    channelItems(noOfItems).Author = "<a href=""" & _
                    Descript(xmlItem.SelectSingleNode("atom:author/atom:uri", nsmgr).InnerText) & """>" & _
                    Trim(xmlItem.SelectSingleNode("atom:author/atom:name", nsmgr).InnerText) & "</a>"
                Else
                    ' Just add the plain text author name
                    channelItems(noOfItems).Author = Descript(Trim(xmlItem.SelectSingleNode("atom:author/atom:name", nsmgr).InnerText))
                End If
                ' The email is appended in parentheses after the name or the linked name.
                If Not xmlItem.SelectSingleNode("atom:author/atom:email", nsmgr) Is Nothing _
                AndAlso Trim(xmlItem.SelectSingleNode("atom:author/atom:email", nsmgr).InnerText) <> "" Then
                    ' Add the email to the end
                    channelItems(noOfItems).Author &= " (" & Descript(Trim(xmlItem.SelectSingleNode("atom:author/atom:email", nsmgr).InnerText)) & ")"
                End If
            Else
                ' Use the feed level author instead
                If feedAuthorURI = "" Then
                    ' With no feed author at all, these give an empty Author, which
                    ' ProcessRSSItems then leaves out.
                    channelItems(noOfItems).Author = feedAuthor
                Else
                    channelItems(noOfItems).Author = "<a href=""" & feedAuthorURI & """>" & feedAuthor & "</a>"
                End If
                If feedAuthorEmail <> "" Then
                    ' Add the email to the end
                    channelItems(noOfItems).Author &= " (" & feedAuthorEmail & ")"
                End If
            End If

            ' Set the enclosure up if provided
            channelItems(noOfItems).EnclosureURL = ""
            channelItems(noOfItems).EnclosureSize = 0
            channelItems(noOfItems).EnclosureType = ""
            ' Only the first enclosure link is used; a length below 1 or a non-numeric length
            ' leaves the size at 0.
            For Each xmlAttr In xmlItem.SelectNodes("atom:link", nsmgr)
                If Not xmlAttr.Attributes("rel") Is Nothing _
                AndAlso xmlAttr.Attributes("rel").Value = "enclosure" _
                AndAlso Not xmlAttr.Attributes("href") Is Nothing _
                AndAlso xmlAttr.Attributes("href").Value <> "" Then
                    ' The enclosure address is cleaned like other links; the type is optional.
                    channelItems(noOfItems).EnclosureURL = Descript(CleanUpURL(xmlAttr.Attributes("href").Value, xmlChannel))
                    If Not xmlAttr.Attributes("type") Is Nothing _
                    Then channelItems(noOfItems).EnclosureType = Descript(xmlAttr.Attributes("type").Value)
                    If Not xmlAttr.Attributes("length") Is Nothing AndAlso IsNumeric(xmlAttr.Attributes("length").Value) Then
                        Dim sizeLong As Long = CType(xmlAttr.Attributes("length").Value, Long)
                        If sizeLong < 1 Then
                            channelItems(noOfItems).EnclosureSize = 0
                        Else
                            channelItems(noOfItems).EnclosureSize = sizeLong
                        End If
                    End If
                    Exit For
                End If
            Next

            noOfItems = noOfItems + 1
        Next

        Return True
    End Function

    ''' <summary>
    ''' Every supported case returns InnerText, which for XHTML children is their text with the
    ''' markup dropped. The checks run in order: "text/html" is handled by the text test, and "html"
    ''' or anything else ending in html by the next one. "application/xhtml+xml" ends in xml and
    ''' reaches the xhtml+xml test. An unknown type such as image/png yields a message for titles
    ''' and summaries and an empty string for content.
    ''' </summary>
    Public Function GetAtomContent(ByVal atomNode As XmlNode, ByVal DescriptNeeded As Boolean)
        ' Description of return values:
        ' DescriptNeeded indicates whether the result should be fed through the Descript function
        ' before return from this function. 
        ' Atom content can be represented as:
        '  plain text
        '  escaped HTML
        '  XHTML
        '  XHTML + XML
        '  Base64
        ' Handled Atom content:
        '  text* > text content
        '  *html > encoded HTML

        ' If no type attribute is provided then assume that text is fine
        If atomNode.Attributes("type") Is Nothing Then
            If DescriptNeeded Then
                Return Descript(atomNode.InnerText)
            Else
                Return atomNode.InnerText
            End If
        End If

        ' Escaped content is returned as it stands
        If Not atomNode.Attributes("mode") Is Nothing _
        AndAlso atomNode.Attributes("mode").Value = "escaped" Then
            ' Content is in the form of escaped HTML
            If DescriptNeeded Then
                Return Descript(atomNode.InnerText)
            Else
                Return atomNode.InnerText
            End If
        End If

        If atomNode.Attributes("type").Value.StartsWith("text") Then
            ' It's plain text
            If DescriptNeeded Then
                Return Descript(atomNode.InnerText)
            Else
                Return atomNode.InnerText
            End If
        End If

        ' HTML encoded
        If atomNode.Attributes("type").Value.EndsWith("html") Then
            If DescriptNeeded Then
                Return Descript(atomNode.InnerText)
            Else
                Return atomNode.InnerText
            End If
        End If

        ' Either "application/xhtml" or "xhtml"
        If atomNode.Attributes("type").Value.EndsWith("xhtml") Then
            If DescriptNeeded Then
                Return Descript(atomNode.InnerText)
            Else
                Return atomNode.InnerText
            End If
        ElseIf atomNode.Attributes("type").Value.EndsWith("xhtml+xml") Then
            If DescriptNeeded Then
                Return Descript(atomNode.InnerText)
            Else
                Return atomNode.InnerText
            End If
        Else
            ' Unsupported content type - mostly likely base64
            If atomNode.Name <> "content" Then
                Return "Unsupported content type: " & atomNode.Attributes("type").Value & "."
            Else
                Return ""
            End If
        End If
    End Function
    Private Function Process20Channel(ByRef xmlChannel As XmlNode, ByVal Document As XmlDocument, ByVal xmlDocument As XmlNode) As Boolean
        Dim nsmgr20 As New XmlNamespaceManager(Document.NameTable)
        nsmgr20.AddNamespace("content", "http://purl.org/rss/1.0/modules/content/")

        If xmlDocument.SelectSingleNode("title") Is Nothing Then
            Return False    ' missing title element gives bad code - not RSS .9x or 2.0
        ElseIf Trim(xmlDocument.SelectSingleNode("title").InnerText) <> "" Then
            xmlChannel.Attributes("Title").Value = Descript(xmlDocument.SelectSingleNode("title").InnerText)
        Else
            xmlChannel.Attributes("Title").Value = "No channel name provided"
        End If

        Dim xmlAttr As XmlNode
        If xmlChannel.SelectSingleNode("htmlURL") Is Nothing Then
            xmlAttr = xmlSettings.CreateElement("htmlURL")
            xmlChannel.AppendChild(xmlAttr)
        End If
        If xmlDocument.SelectSingleNode("link") Is Nothing Then
            xmlChannel.SelectSingleNode("htmlURL").InnerText = ""
        Else
            xmlChannel.SelectSingleNode("htmlURL").InnerText = Descript(CleanUpURL(xmlDocument.SelectSingleNode("link").InnerText, xmlChannel))
        End If

        If xmlDocument.SelectSingleNode("description") Is Nothing Then
            xmlChannel.SelectSingleNode("Description").InnerText = "Feed has no channel description."
        Else
            xmlChannel.SelectSingleNode("Description").InnerText = Descript(xmlDocument.SelectSingleNode("description").InnerText)
        End If

        ' Get the image stuff
        If Not xmlDocument.SelectSingleNode("image") Is Nothing _
        AndAlso Not xmlDocument.SelectSingleNode("image/url") Is Nothing _
        AndAlso Not xmlDocument.SelectSingleNode("image/title") Is Nothing _
        AndAlso Not xmlDocument.SelectSingleNode("image/link") Is Nothing Then
            If xmlChannel.SelectSingleNode("Image") Is Nothing Then
                xmlAttr = xmlSettings.CreateElement("Image")
                xmlChannel.AppendChild(xmlAttr)
                xmlAttr = xmlSettings.CreateElement("URL")
                xmlAttr.InnerText = Descript(CleanUpURL(xmlDocument.SelectSingleNode("image/url").InnerText, xmlChannel))
                xmlChannel.SelectSingleNode("Image").AppendChild(xmlAttr)
                xmlAttr = xmlSettings.CreateElement("Title")
                xmlAttr.InnerText = Descript(xmlDocument.SelectSingleNode("image/title").InnerText)
                xmlChannel.SelectSingleNode("Image").AppendChild(xmlAttr)
                xmlAttr = xmlSettings.CreateElement("Link")
                xmlAttr.InnerText = Descript(CleanUpURL(xmlDocument.SelectSingleNode("image/link").InnerText, xmlChannel))
                xmlChannel.SelectSingleNode("Image").AppendChild(xmlAttr)
            Else
                xmlChannel.SelectSingleNode("Image/URL").InnerText = Descript(CleanUpURL(xmlDocument.SelectSingleNode("image/url").InnerText, xmlChannel))
                xmlChannel.SelectSingleNode("Image/Title").InnerText = Descript(xmlDocument.SelectSingleNode("image/title").InnerText)
                xmlChannel.SelectSingleNode("Image/Link").InnerText = Descript(CleanUpURL(xmlDocument.SelectSingleNode("image/link").InnerText, xmlChannel))
            End If
            ' Height and Width are created when missing and set to an empty string when the feed
            ' omits them, so both are always present under Image.
            If xmlChannel.SelectSingleNode("Image/Height") Is Nothing Then
                xmlAttr = xmlSettings.CreateElement("Height")
                xmlChannel.SelectSingleNode("Image").AppendChild(xmlAttr)
            End If
            If xmlDocument.SelectSingleNode("image/height") Is Nothing Then
                xmlChannel.SelectSingleNode("Image/Height").InnerText = ""
            Else
                xmlChannel.SelectSingleNode("Image/Height").InnerText = Descript(xmlDocument.SelectSingleNode("image/height").InnerText.Trim)
            End If
            If xmlChannel.SelectSingleNode("Image/Width") Is Nothing Then
                xmlAttr = xmlSettings.CreateElement("Width")
                xmlChannel.SelectSingleNode("Image").AppendChild(xmlAttr)
            End If
            If xmlDocument.SelectSingleNode("image/width") Is Nothing Then
                xmlChannel.SelectSingleNode("Image/Width").InnerText = ""
            Else
                xmlChannel.SelectSingleNode("Image/Width").InnerText = Descript(xmlDocument.SelectSingleNode("image/width").InnerText.Trim)
            End If
        Else
            ' No image description
            If Not xmlChannel.SelectSingleNode("Image") Is Nothing Then
                xmlChannel.RemoveChild(xmlChannel.SelectSingleNode("Image"))
            End If
        End If

        ' Get the copyright details as present
        If Not xmlDocument.SelectSingleNode("copyright") Is Nothing Then
            If xmlChannel.SelectSingleNode("copyright") Is Nothing Then
                xmlAttr = xmlSettings.CreateElement("copyright")
                xmlChannel.AppendChild(xmlAttr)
            End If
            xmlChannel.SelectSingleNode("copyright").InnerText = Descript(xmlDocument.SelectSingleNode("copyright").InnerText.Trim)
        Else
            If Not xmlChannel.SelectSingleNode("copyright") Is Nothing Then
                xmlChannel.SelectSingleNode("copyright").InnerText = ""
            End If
        End If

        ' Get the Time To Live - development of updateFrequency 
        If Not xmlDocument.SelectSingleNode("ttl") Is Nothing _
        AndAlso IsNumeric(xmlDocument.SelectSingleNode("ttl").InnerText) _
        AndAlso CType(xmlDocument.SelectSingleNode("ttl").InnerText, Long) >= 60 Then
            ' A ttl below 60 minutes, or a non-numeric one, counts as absent and removes the
            ' element; above 1440 it is capped, so ttl 2000 gives 1440.
            Dim ttl As Long = CType(xmlDocument.SelectSingleNode("ttl").InnerText, Long)
            If ttl > 24 * 60 Then
                ttl = 24 * 60
            End If
            If xmlChannel.SelectSingleNode("RequestedPollingInterval") Is Nothing Then
                xmlAttr = xmlSettings.CreateElement("RequestedPollingInterval")
                xmlChannel.AppendChild(xmlAttr)
            End If
            ' Stored in minutes as a plain integer, which UpdateChannels reads back.
            xmlChannel.SelectSingleNode("RequestedPollingInterval").InnerText = Format(ttl, "#0")
        Else
            ' Get rid of it as it's no use
            If Not xmlChannel.SelectSingleNode("RequestedPollingInterval") Is Nothing Then
                xmlChannel.RemoveChild(xmlChannel.SelectSingleNode("RequestedPollingInterval"))
            End If
        End If

        ' Get the date of the update
        Dim feedUpdated As String = ""
        ' lastBuildDate takes precedence over pubDate.
        If Not xmlDocument.SelectSingleNode("lastBuildDate") Is Nothing _
        AndAlso xmlDocument.SelectSingleNode("lastBuildDate").InnerText <> "" Then
            feedUpdated = xmlDocument.SelectSingleNode("lastBuildDate").InnerText
        ElseIf Not xmlDocument.SelectSingleNode("pubDate") Is Nothing _
        AndAlso xmlDocument.SelectSingleNode("pubDate").InnerText <> "" Then
            feedUpdated = xmlDocument.SelectSingleNode("pubDate").InnerText
        End If
        Dim feedUpdatedDate As DateTime
        ' Accepted formats are RFC 1123 with a literal GMT zone ("r"), sortable ("s"), universal
        ' sortable ("u") and a compact form. Dates with numeric zone offsets such as +0100 match
        ' none of them, and feedUpdatedDate is then removed.
        Dim strFormats() As String = _
        {"r", _
        "s", _
        "u", _
        "yyyyMMddTHHmmss"}
        Dim UpdatedDateTime As String = ""
        ' An empty or unrecognised date throws, leaving UpdatedDateTime empty.
        Try
            feedUpdatedDate = DateTime.ParseExact(feedUpdated, _
            strFormats, _
            System.Globalization.CultureInfo.InvariantCulture, _
            System.Globalization.DateTimeStyles.AllowWhiteSpaces)
            ' Converted to local time and stored in sortable form.
            UpdatedDateTime = feedUpdatedDate.ToLocalTime.ToString("s")
        Catch ex As Exception

        End Try
        If UpdatedDateTime <> "" Then
            If xmlChannel.SelectSingleNode("feedUpdatedDate") Is Nothing Then
                xmlAttr = xmlSettings.CreateElement("feedUpdatedDate")
                xmlChannel.AppendChild(xmlAttr)
            End If
            xmlChannel.SelectSingleNode("feedUpdatedDate").InnerText = UpdatedDateTime
        Else
            ' No date of a last update so get rid of any previously set date so as not to mislead anyone
            If Not xmlChannel.SelectSingleNode("feedUpdatedDate") Is Nothing Then
                xmlChannel.RemoveChild(xmlChannel.SelectSingleNode("feedUpdatedDate"))
            End If
        End If

        ' Now start looking at the items
        noOfItems = 0
        ReDim channelItems(0)

        ' Loop through each item
        For Each xmlItem As XmlNode In xmlDocument.SelectNodes("item")
            If xmlItem.SelectSingleNode("title") Is Nothing And xmlItem.SelectSingleNode("description") Is Nothing Then
                Return False
            End If

            ReDim Preserve channelItems(noOfItems)
            ' Description priority: content:encoded, then description, then a fixed note for items
            ' that only carry an enclosure.
            If Not xmlItem.SelectSingleNode("content:encoded", nsmgr20) Is Nothing Then
                channelItems(noOfItems).Description = xmlItem.SelectSingleNode("content:encoded", nsmgr20).InnerText
            ElseIf Not xmlItem.SelectSingleNode("description") Is Nothing Then
                channelItems(noOfItems).Description = xmlItem.SelectSingleNode("description").InnerText
            ElseIf Not xmlItem.SelectSingleNode("enclosure") Is Nothing Then
                channelItems(noOfItems).Description = "This item provides an enclosure for downloading."
            End If

            If Not xmlItem.SelectSingleNode("title") Is Nothing Then
                ' A missing title leaves Title unset; ProcessRSSItems then uses the description as
                ' the title.
                channelItems(noOfItems).Title = Descript(xmlItem.SelectSingleNode("title").InnerText)
            End If
            ' Without a link, a guid marked isPermaLink true (any case) becomes the link, used
            ' exactly as written.
            If Not xmlItem.SelectSingleNode("link") Is Nothing Then
                channelItems(noOfItems).Link = Descript(CleanUpURL(xmlItem.SelectSingleNode("link").InnerText, xmlChannel))
            ElseIf Not xmlItem.SelectSingleNode("guid") Is Nothing AndAlso Not xmlItem.SelectSingleNode("guid").Attributes("isPermaLink") Is Nothing _
            AndAlso xmlItem.SelectSingleNode("guid").Attributes("isPermaLink").InnerText.ToUpper = "TRUE" Then
                channelItems(noOfItems).Link = xmlItem.SelectSingleNode("guid").InnerText
            Else
                channelItems(noOfItems).Link = ""
            End If

            ' An empty GUID makes ProcessRSSItems key a new item by its link, or by its title when
            ' the link is empty too.
            If Not xmlItem.SelectSingleNode("guid") Is Nothing Then
                channelItems(noOfItems).GUID = xmlItem.SelectSingleNode("guid").InnerText
            Else
                channelItems(noOfItems).GUID = ""
            End If

            If Not xmlItem.SelectSingleNode("author") Is Nothing Then
                channelItems(noOfItems).Author = Descript(xmlItem.SelectSingleNode("author").InnerText)
            Else
                channelItems(noOfItems).Author = ""
            End If

            channelItems(noOfItems).SourceAddress = ""
            If Not xmlItem.SelectSingleNode("source") Is Nothing Then
                channelItems(noOfItems).SourceText = Descript(xmlItem.SelectSingleNode("source").InnerText)
                If Not xmlItem.SelectSingleNode("source").Attributes("url") Is Nothing Then
                    channelItems(noOfItems).SourceAddress = Descript(CleanUpURL(xmlItem.SelectSingleNode("source").Attributes("url").InnerText, xmlChannel))
                End If
            End If

            channelItems(noOfItems).Comments = ""
            ' Comments are kept only when they differ from the link, compared case-insensitively.
            If Not xmlItem.SelectSingleNode("comments") Is Nothing AndAlso channelItems(noOfItems).Link.ToLower <> xmlItem.SelectSingleNode("comments").InnerText.ToLower Then
                channelItems(noOfItems).Comments = Descript(xmlItem.SelectSingleNode("comments").InnerText)
            End If

            channelItems(noOfItems).EnclosureURL = ""
            channelItems(noOfItems).EnclosureSize = 0
            channelItems(noOfItems).EnclosureType = ""
            If Not xmlItem.SelectSingleNode("enclosure") Is Nothing Then
                ' Each attribute read can throw, and values set before a failure are kept: a url
                ' without a length attribute leaves the size at 0 and the type empty.
                Try
                    channelItems(noOfItems).EnclosureURL = Descript(CleanUpURL(xmlItem.SelectSingleNode("enclosure").Attributes("url").InnerText, xmlChannel))
                    Dim sizeLong As Long = CType(xmlItem.SelectSingleNode("enclosure").Attributes("length").InnerText, Long)
                    If sizeLong < 0 Then
                        channelItems(noOfItems).EnclosureSize = 0
                    Else
                        channelItems(noOfItems).EnclosureSize = sizeLong
                    End If
                    channelItems(noOfItems).EnclosureType = Descript(xmlItem.SelectSingleNode("enclosure").Attributes("type").InnerText)
                Catch
                End Try
                ' Sometimes the link is the same as the enclosure - in which case don't repeat the link 
                ' It's a waste of space and will prejudice the first-line test for enclosures.
                If channelItems(noOfItems).Link.ToUpper = channelItems(noOfItems).EnclosureURL.ToUpper Then channelItems(noOfItems).Link = ""
            End If

            noOfItems = noOfItems + 1
        Next
        Return True
    End Function
    ''' <summary>
    ''' Runs three regex passes that replace script, embed and object elements, prefixed forms like
    ''' x:script included, with a red notice. Before each pass a closing tag is appended, so an
    ''' element that is never closed still matches to the end of the text. If that added tag is
    ''' still at the end afterwards, it was not consumed and is cut off again. "a&lt;script&gt;x"
    ''' gives "a" plus the notice; "ok" comes back unchanged.
    ''' </summary>
    Public Function Descript(ByVal htmlFragment As String) As String
        ' Replace suspicious code with innocent code
        If disableScriptCheck Then
            Return htmlFragment
        End If
        Dim strPattern As String
        Dim strReplace As String
        Dim tagContent As String

        ' (.|\n)*? is lazy, so each match ends at the nearest closing tag and two separate scripts
        ' are replaced separately.
        strPattern = "<\s*(script|\w*:script)(.|\n)*?<\s*/script(.|\n)*?>"
        strReplace = "<br /><font color=""Red"">Suspicious script removed by the Aggregator</font><br />"
        tagContent = Regex.Replace(htmlFragment & "</script>", strPattern, strReplace, RegexOptions.IgnoreCase)
        ' Nine is the length of </script>; the embed pass uses eight and the object pass nine.
        If tagContent.EndsWith("</script>") Then
            tagContent = tagContent.Substring(0, tagContent.Length - 9)
        End If

        strPattern = "<\s*(embed|\w*:embed)(.|\n)*?<\s*/embed(.|\n)*?>"
        strReplace = "<br /><font color=""Red"">Suspicious embed element removed by the Aggregator</font><br />"
        tagContent = Regex.Replace(tagContent & "</embed>", strPattern, strReplace, RegexOptions.IgnoreCase)
        If tagContent.EndsWith("</embed>") Then
            tagContent = tagContent.Substring(0, tagContent.Length - 8)
        End If

        strPattern = "<\s*(object|\w*:object)(.|\n)*?<\s*/object(.|\n)*?>"
        strReplace = "<br /><font color=""Red"">Suspicious object element removed by the Aggregator</font><br />"
        tagContent = Regex.Replace(tagContent & "</object>", strPattern, strReplace, RegexOptions.IgnoreCase)
        If tagContent.EndsWith("</object>") Then
            tagContent = tagContent.Substring(0, tagContent.Length - 9)
        End If
        Return tagContent
    End Function
    ''' <summary>
    ''' Merges the parsed feed in channelItems into the channel's stored Items. After descriptions
    ''' are cleaned, each stored item looks for a fresh item with the same identity, by its IdType
    ''' of URL, GUID or Title, and UpdateRSSItem updates it. Used fresh items get GUID %RSS
    ''' Deleted%; stored items with no match get it as Id and are removed. Unmarked fresh items are
    ''' new and are prepended. Returns True when an existing item changed, a plain new item was
    ''' added, or a new enclosure item raised an alert.
    ''' </summary>
    Public Function ProcessRSSItems(ByRef xmlItems As XmlNode, ByVal xmlChannel As XmlNode) As Boolean
        ' Process the RSS items that have been put in channelItems
        ' Updated items are pushed to the appropriate RSS channel item in the XML file

        ' First remove unwanted information
        Dim advertmask As String
        Dim d As Integer
        For d = 0 To noOfItems - 1
            ' Empty descriptions skip both advert removal and Descript.
            If channelItems(d).Description <> "" Then
                ' Each AdvertMatch element of the channel is one pattern, applied in document
                ' order.
                For Each xmlAdvertMatch As XmlNode In xmlChannel.SelectNodes("AdvertMatch")
                    ' Set up the string to be used as a regex
                    ' ensure \ and ^ are handled as ordinary text
                    Dim advertMatchstring As String = xmlAdvertMatch.InnerText.Replace("\", "\\")
                    ' Escape any regex characters - look at the regex class in .net help for more details of characters.
                    ' handle ignore characters
                    advertmask = advertMatchstring.Replace("^", "\^").Replace(".", "\."). _
                    Replace("[", "\[").Replace("]", "\]").Replace("(", "\(").Replace(")", "\)").Replace("|", "\|"). _
                    Replace("*", "\*").Replace("{", "\{").Replace("}", "\}").Replace("+", "\+").Replace("?", "\?").Replace("!", "\!")
                    ' Get the wildcard
                    advertmask = advertmask.Replace("<>", ".*?")
                    ' <> is the wildcard: Sponsored<>end becomes Sponsored.*?end. A mask ending in
                    ' the wildcard gets $ so the lazy match runs to the end of the text, and Ad:<>
                    ' removes everything from Ad: onward.
                    If advertmask.EndsWith(".*?") Then
                        advertmask = advertmask & "$"
                    End If

                    ' Now loop through to match it
                    Try
                        ' Singleline lets the wildcard cross line breaks; each matching stretch is
                        ' removed.
                        channelItems(d).Description = Regex.Replace(channelItems(d).Description, advertmask, "", RegexOptions.Singleline)
                    Catch ex As Exception
                        ' Carry on regardless!
                    End Try
                Next

                ' Replace Suspicious content
                channelItems(d).Description = Descript(channelItems(d).Description)
            End If

        Next

        ' Run through the existing items in the XML file resetting all existing items - marking them for deletion
        ' from the RSS feed - find them in the xml document starting at the first one (0)
        Dim xmlMatch, updateMade As Boolean
        Dim xmlItem As XmlNode
        updateMade = False
        ' The loop enumerates the Items children directly, so removals are postponed until after
        ' it.
        For Each xmlItem In xmlItems
            xmlMatch = False
            For d = 0 To noOfItems - 1
                ' Each fresh item can satisfy only one stored item, since it is marked once
                ' matched.
                If channelItems(d).GUID <> "%RSS Deleted%" Then
                    ' Not matched with this item
                    Select Case xmlItem.Attributes("IdType").Value
                        Case "URL"
                            If xmlItem.Attributes("Id").Value = channelItems(d).Link Then
                                ' update the news item
                                Dim itemChanged As Boolean = UpdateRSSItem(xmlItem, channelItems(d), xmlChannel)
                                If Not updateMade Then
                                    updateMade = itemChanged  ' Only changes a Boolean from false to true - never the reverse
                                End If
                                ' Because GUID doubles as the used marker, the adding loop below
                                ' sees only unmatched fresh items.
                                channelItems(d).GUID = "%RSS Deleted%"
                                xmlMatch = True
                                Exit For
                            End If
                        Case "GUID"
                            If xmlItem.Attributes("Id").Value = channelItems(d).GUID Then
                                ' update the news item
                                Dim itemChanged As Boolean = UpdateRSSItem(xmlItem, channelItems(d), xmlChannel)
                                If Not updateMade Then
                                    updateMade = itemChanged  ' Only changes a Boolean from false to true - never the reverse
                                End If
                                channelItems(d).GUID = "%RSS Deleted%"
                                xmlMatch = True
                                Exit For
                            End If
                        Case "Title"
                            If xmlItem.Attributes("Id").Value = channelItems(d).Title Then
                                ' update the news item
                                Dim itemChanged As Boolean = UpdateRSSItem(xmlItem, channelItems(d), xmlChannel)
                                If Not updateMade Then
                                    updateMade = itemChanged  ' Only changes a Boolean from false to true - never the reverse
                                End If
                                channelItems(d).GUID = "%RSS Deleted%"
                                xmlMatch = True
                                Exit For
                            End If
                    End Select
                End If
            Next d

            ' Marking instead of removing avoids changing the child list while it is being
            ' enumerated.
            If Not xmlMatch Then
                ' Item is not in RSS so mark it as deleted so that it can be deleted from the xml document
                xmlItem.Attributes("Id").Value = "%RSS Deleted%"
            End If
        Next

        ' Now get rid of all the flagged items
        While Not xmlItems.SelectSingleNode("Item[@Id=""%RSS Deleted%""]") Is Nothing
            ' Removed one at a time, because each XPath query returns only the first marked item.
            xmlItems.RemoveChild(xmlItems.SelectSingleNode("Item[@Id=""%RSS Deleted%""]"))
        End While

        ' Now add the remaining items from the RSS feed to the xmlItems collection
        Dim xmlItemAttr As XmlAttribute
        Dim xmlNode As XmlNode
        ' Walking backwards with PrependChild keeps feed order: unmatched A, B, C are prepended as
        ' C, then B, then A, and end up as A, B, C above the older items.
        For d = noOfItems - 1 To 0 Step -1
            If channelItems(d).GUID <> "%RSS Deleted%" Then
                ' This item must be added because it is a new one
                xmlItem = xmlSettings.CreateElement("Item")
                xmlItems.PrependChild(xmlItem)
                xmlItemAttr = xmlSettings.CreateAttribute("Id")
                Dim xmlItemIdType As XmlAttribute = xmlSettings.CreateAttribute("IdType")
                ' Identity preference is GUID, then link, then title, the same order UpdateRSSItem
                ' uses, so later runs find the item again.
                If channelItems(d).GUID <> "" Then
                    xmlItemAttr.Value = channelItems(d).GUID
                    xmlItemIdType.Value = "GUID"
                ElseIf channelItems(d).Link <> "" Then
                    xmlItemAttr.Value = channelItems(d).Link
                    xmlItemIdType.Value = "URL"
                Else
                    xmlItemAttr.Value = channelItems(d).Title
                    xmlItemIdType.Value = "Title"
                End If
                xmlItem.Attributes.Append(xmlItemAttr)
                xmlItem.Attributes.Append(xmlItemIdType)
                If channelItems(d).Link <> "" Then
                    xmlNode = xmlSettings.CreateElement("Link")
                    ' The link is passed through CleanUpURL again when it is stored.
                    xmlNode.InnerText = CleanUpURL(channelItems(d).Link, xmlChannel)
                    xmlItem.AppendChild(xmlNode)
                End If
                ' Title and Description fall back to each other, so both elements always exist;
                ' the tree refreshes and LookForFlash read them without null checks.
                If channelItems(d).Title <> "" Then
                    xmlNode = xmlSettings.CreateElement("Title")
                    xmlNode.InnerText = channelItems(d).Title
                    xmlItem.AppendChild(xmlNode)
                Else
                    xmlNode = xmlSettings.CreateElement("Title")
                    xmlNode.InnerText = channelItems(d).Description
                    xmlItem.AppendChild(xmlNode)
                End If
                If channelItems(d).Description <> "" Then
                    xmlNode = xmlSettings.CreateElement("Description")
                    xmlNode.InnerText = channelItems(d).Description
                    xmlItem.AppendChild(xmlNode)
                Else
                    xmlNode = xmlSettings.CreateElement("Description")
                    xmlNode.InnerText = channelItems(d).Title
                    xmlItem.AppendChild(xmlNode)
                End If
                ' Optional fields are written only when present, so readers must check for Author,
                ' SourceText, SourceAddress and Comments.
                If channelItems(d).Author <> "" Then
                    xmlNode = xmlSettings.CreateElement("Author")
                    xmlNode.InnerText = channelItems(d).Author
                    xmlItem.AppendChild(xmlNode)
                End If
                If channelItems(d).SourceText <> "" Then
                    xmlNode = xmlSettings.CreateElement("SourceText")
                    xmlNode.InnerText = channelItems(d).SourceText
                    xmlItem.AppendChild(xmlNode)
                End If
                If channelItems(d).SourceAddress <> "" Then
                    xmlNode = xmlSettings.CreateElement("SourceAddress")
                    xmlNode.InnerText = channelItems(d).SourceAddress
                    xmlItem.AppendChild(xmlNode)
                End If
                If channelItems(d).Comments <> "" Then
                    xmlNode = xmlSettings.CreateElement("Comments")
                    xmlNode.InnerText = channelItems(d).Comments
                    xmlItem.AppendChild(xmlNode)
                End If
                If Not channelItems(d).EnclosureURL = "" Or channelItems(d).EnclosureSize <> 0 Or channelItems(d).EnclosureType <> "" Then
                    xmlNode = xmlSettings.CreateElement("Enclosure")
                    xmlItemAttr = xmlSettings.CreateAttribute("URL")
                    xmlItemAttr.InnerText = CleanUpURL(channelItems(d).EnclosureURL, xmlChannel)
                    xmlNode.Attributes.Append(xmlItemAttr)
                    xmlItemAttr = xmlSettings.CreateAttribute("Size")
                    xmlItemAttr.InnerText = channelItems(d).EnclosureSize.ToString
                    xmlNode.Attributes.Append(xmlItemAttr)
                    xmlItemAttr = xmlSettings.CreateAttribute("Type")
                    xmlItemAttr.InnerText = channelItems(d).EnclosureType
                    xmlNode.Attributes.Append(xmlItemAttr)
                    xmlItem.AppendChild(xmlNode)
                End If

                ' Status and download
                xmlNode = xmlSettings.CreateElement("Status")

                ' Status is appended before LookForFlash because that routine reads it. Enclosure
                ' items get Track: when IsItemQueued says no and alerts are allowed, they also get
                ' an Alert and count as a change, while queued ones are tracked without one.
                If xmlItem.SelectSingleNode("Enclosure") Is Nothing Then
                    ' No enclosure so set the status to New and put up the news flash if required
                    xmlNode.InnerText = "New"
                    xmlItem.AppendChild(xmlNode)
                    ' A plain new item always counts as a change; LookForFlash may also add an
                    ' Alert.
                    LookForFlash(xmlItem)
                    updateMade = True


                ElseIf Not IsItemQueued(xmlItem) Then
                    ' Has an enclosure
                    ' Don't download them if the option is set in the xml file 
                    ' or if we have suppressed the download alerts.
                    If Not suppressAlerts AndAlso xmlChannel.SelectSingleNode("SuppressDownloadAlerts") Is Nothing Then
                        xmlNode.InnerText = "Track"
                        xmlItem.AppendChild(xmlNode)
                        If xmlItem.SelectSingleNode("Alert") Is Nothing Then
                            xmlNode = xmlSettings.CreateElement("Alert")
                            xmlItem.AppendChild(xmlNode)
                        End If

                        updateMade = True
                    Else
                        ' Set status to 'Track' but don't put the flash up.
                        xmlNode.InnerText = "Track"
                        xmlItem.AppendChild(xmlNode)
                    End If
                Else
                    xmlNode.InnerText = "Track"
                    xmlItem.AppendChild(xmlNode)
                End If
            End If
        Next
        Return updateMade
    End Function
    ''' <summary>
    ''' Brings one stored item into line with a fresh one and reports whether the change is news. Id
    ''' and IdType are rewritten to the fresh identity first, so an item stored by URL becomes
    ''' GUID-keyed once the feed supplies a GUID. Changes to title, description or enclosure, and
    ''' removal of the link or author, count as news; new or edited links and authors, source and
    ''' comments are updated quietly. News sets Status to Change, unless the item is ignored, and
    ''' runs LookForFlash.
    ''' </summary>
    Public Function UpdateRSSItem(ByVal xmlItem As XmlNode, ByVal CItem As ChannelItem, ByVal xmlChannel As XmlNode) As Boolean
        Dim NewsChanged As Boolean = False
        Dim UpdateType As String
        Dim UpdateId As String
        UpdateId = ""
        UpdateType = ""
        If CItem.GUID <> "" Then
            UpdateId = CItem.GUID
            UpdateType = "GUID"
        ElseIf CItem.Link <> "" Then
            UpdateId = CItem.Link
            UpdateType = "URL"
        Else
            UpdateId = CItem.Title
            UpdateType = "Title"
        End If
        If xmlItem.Attributes("Id").Value <> UpdateId Then
            xmlItem.Attributes("Id").Value = UpdateId
        End If
        If xmlItem.Attributes("IdType").Value <> UpdateType Then
            xmlItem.Attributes("IdType").Value = UpdateType
        End If

        ' Now go through the changeable items
        If CItem.Title = "" Then
            ' A blank fresh title is compared with the stored Title as the description, matching
            ' how ProcessRSSItems created the item.
            If CItem.Description <> xmlItem.SelectSingleNode("Title").InnerText Then
                xmlItem.SelectSingleNode("Title").InnerText = CItem.Description
                NewsChanged = True
            End If
        Else
            If CItem.Title <> xmlItem.SelectSingleNode("Title").InnerText Then
                xmlItem.SelectSingleNode("Title").InnerText = CItem.Title
                NewsChanged = True
            End If
        End If

        Dim newNode As XmlNode
        ' A link that appears for the first time is stored without counting as news.
        If xmlItem.SelectSingleNode("Link") Is Nothing Then
            If CItem.Link <> "" Then
                newNode = xmlSettings.CreateElement("Link")
                newNode.InnerText = CleanUpURL(CItem.Link, xmlChannel)
                xmlItem.AppendChild(newNode)
            End If
        Else
            ' A link that disappears counts as news; a changed link is stored quietly.
            If CItem.Link = "" Then
                xmlItem.RemoveChild(xmlItem.SelectSingleNode("Link"))
                NewsChanged = True
            ElseIf CleanUpURL(CItem.Link, xmlChannel) <> xmlItem.SelectSingleNode("Link").InnerText Then
                xmlItem.SelectSingleNode("Link").InnerText = CleanUpURL(CItem.Link, xmlChannel)
            End If
        End If

        If CItem.Description = "" Then
            If CItem.Title <> xmlItem.SelectSingleNode("Description").InnerText Then
                xmlItem.SelectSingleNode("Description").InnerText = CItem.Title
                NewsChanged = True
            End If
        Else
            If CItem.Description <> xmlItem.SelectSingleNode("Description").InnerText Then
                xmlItem.SelectSingleNode("Description").InnerText = CItem.Description
                NewsChanged = True
            End If
        End If

        ' Author follows the same rules as Link.
        If xmlItem.SelectSingleNode("Author") Is Nothing Then
            If CItem.Author <> "" Then
                newNode = xmlSettings.CreateElement("Author")
                newNode.InnerText = CItem.Author
                xmlItem.AppendChild(newNode)
            End If
        Else
            If CItem.Author = "" Then
                xmlItem.RemoveChild(xmlItem.SelectSingleNode("Author"))
                NewsChanged = True
            ElseIf CItem.Author <> xmlItem.SelectSingleNode("Author").InnerText Then
                xmlItem.SelectSingleNode("Author").InnerText = CItem.Author
            End If
        End If

        ' Changes to source and comments are stored without counting as news.
        If xmlItem.SelectSingleNode("SourceText") Is Nothing Then
            If CItem.SourceText <> "" Then
                newNode = xmlSettings.CreateElement("SourceText")
                newNode.InnerText = CItem.SourceText
                xmlItem.AppendChild(newNode)
            End If
        Else
            If CItem.SourceText = "" Then
                xmlItem.RemoveChild(xmlItem.SelectSingleNode("SourceText"))
            ElseIf CItem.SourceText <> xmlItem.SelectSingleNode("SourceText").InnerText Then
                xmlItem.SelectSingleNode("SourceText").InnerText = CItem.SourceText
            End If
        End If

        If xmlItem.SelectSingleNode("SourceAddress") Is Nothing Then
            If CItem.SourceAddress <> "" Then
                newNode = xmlSettings.CreateElement("SourceAddress")
                newNode.InnerText = CItem.SourceAddress
                xmlItem.AppendChild(newNode)
            End If
        Else
            If CItem.SourceAddress = "" Then
                xmlItem.RemoveChild(xmlItem.SelectSingleNode("SourceAddress"))
            ElseIf CItem.SourceAddress <> xmlItem.SelectSingleNode("SourceAddress").InnerText Then
                xmlItem.SelectSingleNode("SourceAddress").InnerText = CItem.SourceAddress
            End If
        End If

        If xmlItem.SelectSingleNode("Comments") Is Nothing Then
            If CItem.Comments <> "" Then
                newNode = xmlSettings.CreateElement("Comments")
                newNode.InnerText = CItem.Comments
                xmlItem.AppendChild(newNode)
            End If
        Else
            If CItem.Comments = "" Then
                xmlItem.RemoveChild(xmlItem.SelectSingleNode("Comments"))
            ElseIf CItem.Comments <> xmlItem.SelectSingleNode("Comments").InnerText Then
                xmlItem.SelectSingleNode("Comments").InnerText = CItem.Comments
            End If
        End If

        ' An Enclosure element is only added or edited here, never removed.
        If xmlItem.SelectSingleNode("Enclosure") Is Nothing Then
            If Not CItem.EnclosureURL = "" Or CItem.EnclosureSize <> 0 Or CItem.EnclosureType <> "" Then
                newNode = xmlSettings.CreateElement("Enclosure")
                Dim newAttr As XmlAttribute = xmlSettings.CreateAttribute("URL")
                newAttr.InnerText = CleanUpURL(CItem.EnclosureURL, xmlChannel)
                newNode.Attributes.Append(newAttr)
                newAttr = xmlSettings.CreateAttribute("Size")
                newAttr.InnerText = CItem.EnclosureSize.ToString
                newNode.Attributes.Append(newAttr)
                newAttr = xmlSettings.CreateAttribute("Type")
                newAttr.InnerText = CItem.EnclosureType
                newNode.Attributes.Append(newAttr)
                xmlItem.AppendChild(newNode)
                NewsChanged = True
            End If
        Else
            If Not CItem.EnclosureURL = "" Or CItem.EnclosureSize <> 0 Or CItem.EnclosureType <> "" Then
                With xmlItem.SelectSingleNode("Enclosure")
                    ' URL, size and type are compared separately, and any difference counts as
                    ' news; size is compared as text against the number.
                    If .Attributes("URL").InnerText <> CleanUpURL(CItem.EnclosureURL, xmlChannel) Then
                        .Attributes("URL").InnerText = CleanUpURL(CItem.EnclosureURL, xmlChannel)
                        NewsChanged = True
                    End If

                    If .Attributes("Size").InnerText <> CItem.EnclosureSize Then
                        .Attributes("Size").InnerText = CItem.EnclosureSize
                        NewsChanged = True
                    End If

                    If .Attributes("Type").InnerText <> CItem.EnclosureType Then
                        .Attributes("Type").InnerText = CItem.EnclosureType
                        NewsChanged = True
                    End If
                End With
            End If
        End If

        ' Update status and alert if required
        If NewsChanged Then
            ' An item without Status gets Change and a flash check.
            If xmlItem.SelectSingleNode("Status") Is Nothing Then
                ' It's new since the last play so record the fact that it has changed and put up a news flash
                newNode = xmlSettings.CreateElement("Status")
                newNode.InnerText = "Change"
                xmlItem.AppendChild(newNode)
                LookForFlash(xmlItem)
            Else
                ' Ignored items keep their Status and get no flash.
                If xmlItem.SelectSingleNode("Status").InnerText <> "Ignore" Then
                    ' It's already there but has changed since the last render
                    xmlItem.SelectSingleNode("Status").InnerText = "Change"
                    LookForFlash(xmlItem)
                End If
            End If
            Return True
        Else
            ' It hasn't changed
            Return False
        End If
    End Function

    ''' <summary>
    ''' Adds one Alert to an item when its channel's FlashPhrase list matches; Item sits in Items
    ''' under Channel, so two ParentNode steps reach the channel. Items already alerted, with an
    ''' enclosure, or ignored are skipped, as is every item of a channel whose ShowBalloons is not
    ''' 1.
    ''' </summary>
    Public Sub LookForFlash(ByVal xmlItem As XmlNode)
        ' Look for flash phrases in the item - if there are any put in the FLASH directive.
        ' Take the search down to item level as there could be a channel alert.
        Dim xmlFlash, xmlNode As XmlNode
        Dim combinedItemText As String

        xmlFlash = xmlItem.ParentNode.ParentNode
        If xmlFlash.SelectSingleNode("ShowBalloons").InnerText <> "1" Then Exit Sub
        If Not xmlItem.SelectSingleNode("Alert") Is Nothing Then Exit Sub
        If Not xmlItem.SelectSingleNode("Enclosure") Is Nothing Then Exit Sub
        ' Status is read without a null check; callers append it before calling.
        If xmlItem.SelectSingleNode("Status").InnerText = "Ignore" Then Exit Sub

        ' Title and description are joined without a separator, so a phrase can match across the
        ' seam: Big followed by bang matches gbang.
        combinedItemText = xmlItem.SelectSingleNode("Title").InnerText & xmlItem.SelectSingleNode("Description").InnerText

        ' Run through the group of flash phrases
        For Each xmlFlash In xmlFlash.SelectNodes("FlashPhrase")

            ' *ALL* (any case, trimmed) flashes everything; otherwise a non-blank phrase must
            ' occur in the text, ignoring case.
            If UCase(Trim(xmlFlash.InnerText)) = "*ALL*" _
            OrElse (Trim(xmlFlash.InnerText) <> "" AndAlso InStr(UCase(combinedItemText), UCase(xmlFlash.InnerText)) <> 0) Then
                ' Make a note the item is to be flashed up and exit as there is no need to check any more 
                ' flash phrases
                xmlNode = xmlSettings.CreateElement("Alert")
                ' One Alert is enough, so further phrases are not checked.
                xmlItem.AppendChild(xmlNode)
                Exit For
            End If
        Next
    End Sub

    ''' <summary>
    ''' Keeps one Problem element per channel holding the latest message. The tree refreshes show it
    ''' as icon 3, and UpdateChannels removes it after a successful read. The response is closed
    ''' inside a Try because it may be Nothing or already closed.
    ''' </summary>
    Public Sub RecordProblem(ByRef MyHttpWebResponse As HttpWebResponse, ByRef xmlChannel As XmlNode, ByVal ProblemText As String)
        ' Set xml details
        If xmlChannel.SelectSingleNode("Problem") Is Nothing Then
            Dim newNode As XmlNode = xmlSettings.CreateElement("Problem")
            ' ErrorText can contain markup from other RSS services(!) - rather frightening.
            newNode.InnerText = ProblemText
            xmlChannel.AppendChild(newNode)
        Else
            ' The text is only rewritten when it differs.
            If xmlChannel.SelectSingleNode("Problem").InnerText <> ProblemText Then
                xmlChannel.SelectSingleNode("Problem").InnerText = ProblemText
            End If
        End If

        ' Close the response if there is one
        Try
            MyHttpWebResponse.Close()
        Catch ex As Exception
        End Try

    End Sub

    ''' <summary>
    ''' Derives a Triple DES key and IV from the password and returns the ciphertext as decimal
    ''' digits. The password's ASCII bytes go into an array one byte longer than the password,
    ''' leaving a trailing zero, and that array is hashed with SHA-1. Each ciphertext byte is
    ''' written as three digits, so an 8-byte block becomes 24. On failure ciphertext receives the
    ''' exception message and the result is False.
    ''' </summary>
    Public Function Encrypt(ByVal plainText As String, ByRef ciphertext As String, ByVal password As String) As Boolean
        Try
            Dim desKey(Len(password)) As Byte
            Dim asc As New System.Text.ASCIIEncoding
            Dim s1 As Integer
            s1 = 0
            ' Copies the password's ASCII bytes into desKey from index 0; the last element stays
            ' 0.
            asc.GetBytes(password, s1, password.Length, desKey, s1)

            Dim sha1Crypto As New System.Security.Cryptography.SHA1CryptoServiceProvider
            Dim HashValue As Byte()
            ' The 20-byte SHA-1 hash supplies both the key and the IV.
            HashValue = sha1Crypto.ComputeHash(desKey)
            Dim tdesKey(15) As Byte

            s1 = 0
            While s1 <= 15
                ' Key: hash bytes 0 to 15, a 16-byte two-key Triple DES key.
                tdesKey(s1) = HashValue(s1)
                s1 += 1
            End While

            Dim tdesInitVector(7) As Byte
            s1 = 0
            While s1 <= 7
                ' IV: hash bytes 12 to 19, the last eight bytes of the hash.
                tdesInitVector(s1) = HashValue(s1 + 12)
                s1 += 1
            End While

            Dim UTF8 As New System.Text.UTF8Encoding
            Dim toEncryptArray As Byte() = UTF8.GetBytes(plainText)

            Dim cTransform As System.Security.Cryptography.ICryptoTransform
            ' A new encryptor per call, built from the derived key and IV.
            cTransform = tdesProvider.CreateEncryptor(tdesKey, tdesInitVector)

            Dim ms As System.IO.MemoryStream = New System.IO.MemoryStream()
            Dim cs As CryptoStream = New CryptoStream(ms, cTransform, CryptoStreamMode.Write)
            cs.Write(toEncryptArray, 0, toEncryptArray.Length)
            cs.FlushFinalBlock()
            ms.Position = 0
            ' After FlushFinalBlock the stream holds the padded ciphertext, a whole number of
            ' 8-byte blocks under the provider's default padding.
            Dim encryptedMessage(ms.Length - 1) As Byte
            ms.Read(encryptedMessage, 0, ms.Length)
            cs.Close()

            ciphertext = ""
            s1 = 0
            While s1 <= encryptedMessage.Length - 1
                ' Byte 7 is written as 007 and byte 200 as 200, so Decrypt can split the text
                ' every three characters.
                ciphertext &= Format(encryptedMessage(s1), "000")
                s1 += 1
            End While

            Return True
        Catch ex As Exception
            ciphertext = ex.Message
            Return False
        End Try
    End Function
    ''' <summary>
    ''' Reverses Encrypt with the same key derivation, so the same password must be given. Each
    ''' group of three digits becomes one byte: 007200 gives bytes 7 and 200. A group above 255 or a
    ''' non-digit throws, and plaintext then receives the exception message.
    ''' </summary>
    Public Function Decrypt(ByVal ciphertext As String, ByRef plaintext As String, ByVal password As String) As Boolean
        Try
            ' Text whose length is not a multiple of three cannot be split into byte triples.
            If Len(ciphertext) Mod 3 <> 0 Then
                plaintext = "Length of the cipher text is invalid"
                Return False
            End If

            Dim desKey(Len(password)) As Byte
            Dim asc As New System.Text.ASCIIEncoding
            Dim s1 As Integer
            s1 = 0
            asc.GetBytes(password, s1, password.Length, desKey, s1)

            Dim sha1Crypto As New System.Security.Cryptography.SHA1CryptoServiceProvider
            Dim HashValue As Byte()
            HashValue = sha1Crypto.ComputeHash(desKey)
            Dim tdesKey(15) As Byte

            s1 = 0
            While s1 <= 15
                tdesKey(s1) = HashValue(s1)
                s1 += 1
            End While

            Dim tdesInitVector(7) As Byte
            s1 = 0
            While s1 <= 7
                tdesInitVector(s1) = HashValue(s1 + 12)
                s1 += 1
            End While

            ' One byte per three characters: 24 characters give an 8-byte array.
            Dim toDecryptArray(CInt(Len(ciphertext) / 3 - 1)) As Byte
            For s1 = 1 To Len(ciphertext) - 2 Step 3
                ' s1 runs 1, 4, 7, ... and maps to byte indexes 0, 1, 2.
                toDecryptArray(CInt((s1 - 1) / 3)) = Mid$(ciphertext, s1, 3)
            Next

            Dim UTF8 As New System.Text.UTF8Encoding

            Dim ctransform As System.Security.Cryptography.ICryptoTransform
            ctransform = tdesProvider.CreateDecryptor(tdesKey, tdesInitVector)

            Dim ms As System.IO.MemoryStream
            ms = New System.IO.MemoryStream()
            Dim cs As CryptoStream = New CryptoStream(ms, ctransform, CryptoStreamMode.Write)
            cs.Write(toDecryptArray, 0, toDecryptArray.Length)
            cs.FlushFinalBlock()
            ms.Position = 0
            Dim decryptedMessage(ms.Length - 1) As Byte
            ms.Read(decryptedMessage, 0, ms.Length)
            cs.Close()

            Dim utf8Decoder As New System.Text.UTF8Encoding
            ' The decrypted bytes are read as UTF-8, mirroring Encrypt.
            plaintext = utf8Decoder.GetString(decryptedMessage)
            Return True
        Catch ex As Exception
            plaintext = ex.Message
            Return False
        End Try
    End Function

    ''' <summary>
    ''' Plays a sound file through PlaySound. True only means the call did not throw, since the
    ''' API's return value is not checked.
    ''' </summary>
    Public Function AlertBeep(ByVal FileName As String) As Boolean
        ' Sound a beep - kind of!
        Try
            PlaySound(FileName, 0, &H20000 Or &H1)   '  File name flag and async flag
            Return True
        Catch ex As Exception
            Return False
        End Try
    End Function

    ''' <summary>
    ''' True when WinINet reports a connection.
    ''' </summary>
    Public Function OnTheNet() As Boolean

        Dim flags As Integer = 0
        If InternetGetConnectedState(flags, 0) Then
            Return True
        End If
        Return False

    End Function

    Declare Function InternetGetConnectedState Lib "wininet.dll" (ByRef lpdwFlags As Integer, ByVal dwReserved As Integer) As Boolean
    Declare Auto Function PlaySound Lib "winmm.dll" Alias "PlaySound" (ByVal name As String, ByVal hmod As Integer, ByVal flags As Integer) As Integer

    ''' <summary>
    ''' Downloads a weather document into xmlWeather through the configured proxy, with the same
    ''' 60-second timeout as feeds. The text is decoded as ISO-8859-1 whatever the response says.
    ''' Each failure stores its text in weatherXMLProblem and returns False; when offline it returns
    ''' False with a not-connected message.
    ''' </summary>
    Public Function GetWeatherXML(ByVal URL As String) As Boolean

        ' Get the XML at www.weather.com
        If OnTheNet() Then
            Dim myHttpWebRequest As HttpWebRequest
            Try
                myHttpWebRequest = HttpWebRequest.Create(URL)
            Catch ex As Exception
                weatherXMLProblem = ex.Message
                Return False
            End Try
            myHttpWebRequest.KeepAlive = False
            myHttpWebRequest.ProtocolVersion = Net.HttpVersion.Version10
            ' Weather requests always ask for the configured proxy.
            Dim problem As String = SetProxy(myHttpWebRequest, True)
            If problem <> "" Then
                weatherXMLProblem = problem
                Return False
            End If
            Dim myHttpWebResponse As HttpWebResponse
            Try
                myHttpWebResponse = GetResponseAsynchronously(myHttpWebRequest)
            Catch ex As Exception
                weatherXMLProblem = ex.Message
                Return False
            End Try

            ' Read the XML from the response
            Dim ResponseStream As IO.Stream = myHttpWebResponse.GetResponseStream()
            ' Fixed ISO-8859-1 decoding, regardless of the response headers.
            Dim ResponseReader As IO.StreamReader = New IO.StreamReader(ResponseStream, System.Text.Encoding.GetEncoding("ISO-8859-1"))
            Try
                ' External DTDs and entities are not fetched while loading.
                xmlWeather.XmlResolver = Nothing
                xmlWeather.Load(ResponseReader)
            Catch ex As Exception
                weatherXMLProblem = "Problem interpreting XML document: " & ex.Message
                Return False
            Finally
                ' Closing the reader also releases the response stream.
                ResponseReader.Close()
            End Try
            weatherXMLProblem = ""
            Return True
        Else
            weatherXMLProblem = "You are not connected to the Internet."
        End If
    End Function


    ''' <summary>
    ''' Refreshes one location in two tiers. When DayfLastAccessed is empty or at least 120 minutes
    ''' old, it fetches conditions with the forecast and replaces loc, cc, dayf and lnks. Otherwise,
    ''' when CCLastAccessed is at least 30 minutes old, it fetches and replaces only cc. Returns
    ''' True only when settings changed: a forecast 90 minutes old with conditions 45 minutes old
    ''' takes the second tier, and a forecast 130 minutes old takes the first.
    ''' </summary>
    Public Function UpdateWeather(ByVal xmlLocation As XmlNode) As Boolean
        Dim timeNow As DateTime = Now()
        With xmlLocation
            ' DayfLastAccessed is either empty or a date string that CType can convert.
            If .SelectSingleNode("DayfLastAccessed").InnerText = "" _
            OrElse DateDiff("n", CType(.SelectSingleNode("DayfLastAccessed").InnerText, DateTime), timeNow) >= 120 Then
                If mainShowing Then mainForm.StatusBar.Text = "Retrieving data from the Weather Channel..."
                ' The location code comes from the stored loc element's id attribute, so a
                ' location needs loc before it can be refreshed.
                If GetWeatherXML("http://xoap.weather.com/weather/local/" & .SelectSingleNode("loc").Attributes("id").InnerText & _
                "?cc=*&dayf=" & .SelectSingleNode("Days2Forecast").InnerText & _
                "&prod=xoap&par=YOUR_PARTNER_ID&key=YOUR_LICENSE_KEY&link=xoap") Then

                    ' Get the correct nodes from the weather feed and do the update
                    If Not xmlWeather.DocumentElement.SelectSingleNode("err") Is Nothing Then
                        ' An err element in the reply becomes the problem text, and nothing is
                        ' replaced.
                        weatherXMLProblem = xmlWeather.DocumentElement.SelectSingleNode("err").InnerText
                    ElseIf xmlWeather.DocumentElement.SelectSingleNode("loc") Is Nothing _
                    OrElse xmlWeather.DocumentElement.SelectSingleNode("cc") Is Nothing Then
                        weatherXMLProblem = "The Weather Channel feed is missing a mandatory node"
                    Else
                        ' Old copies are removed first so each section appears only once under the
                        ' location.
                        If Not xmlLocation.SelectSingleNode("loc") Is Nothing Then
                            xmlLocation.RemoveChild(xmlLocation.SelectSingleNode("loc"))
                        End If
                        If Not xmlLocation.SelectSingleNode("cc") Is Nothing Then
                            xmlLocation.RemoveChild(xmlLocation.SelectSingleNode("cc"))
                        End If
                        If Not xmlLocation.SelectSingleNode("dayf") Is Nothing Then
                            xmlLocation.RemoveChild(xmlLocation.SelectSingleNode("dayf"))
                        End If
                        If Not xmlLocation.SelectSingleNode("lnks") Is Nothing Then
                            xmlLocation.RemoveChild(xmlLocation.SelectSingleNode("lnks"))
                        End If
                        ' ImportNode copies the subtree into xmlSettings, because nodes owned by
                        ' xmlWeather cannot be appended to this document directly.
                        Dim newNode As XmlNode = xmlSettings.ImportNode(xmlWeather.DocumentElement.SelectSingleNode("loc"), True)
                        xmlLocation.AppendChild(newNode)
                        newNode = xmlSettings.ImportNode(xmlWeather.DocumentElement.SelectSingleNode("cc"), True)
                        xmlLocation.AppendChild(newNode)
                        ' dayf and lnks are optional in the reply; loc and cc were checked above.
                        If Not xmlWeather.DocumentElement.SelectSingleNode("dayf") Is Nothing Then
                            newNode = xmlSettings.ImportNode(xmlWeather.DocumentElement.SelectSingleNode("dayf"), True)
                            xmlLocation.AppendChild(newNode)
                        End If
                        If Not xmlWeather.DocumentElement.SelectSingleNode("lnks") Is Nothing Then
                            newNode = xmlSettings.ImportNode(xmlWeather.DocumentElement.SelectSingleNode("lnks"), True)
                            xmlLocation.AppendChild(newNode)
                        End If
                        ' A full refresh also counts as a conditions refresh.
                        xmlLocation.SelectSingleNode("DayfLastAccessed").InnerText = Now().ToString("s")
                        xmlLocation.SelectSingleNode("CCLastAccessed").InnerText = Now().ToString("s")
                        Return True
                    End If
                End If
            ElseIf DateDiff("n", CType(.SelectSingleNode("CCLastAccessed").InnerText, DateTime), timeNow) >= 30 Then
                If mainShowing Then mainForm.StatusBar.Text = "Retrieving data from the Weather Channel..."
                If GetWeatherXML("http://xoap.weather.com/weather/local/" & .SelectSingleNode("loc").Attributes("id").InnerText & _
                "?cc=*&prod=xoap&par=YOUR_PARTNER_ID&key=YOUR_LICENSE_KEY&link=xoap") Then

                    ' Get the correct nodes from the weather feed and do the update
                    If Not xmlWeather.DocumentElement.SelectSingleNode("err") Is Nothing Then
                        weatherXMLProblem = xmlWeather.DocumentElement.SelectSingleNode("err").InnerText
                    ElseIf xmlWeather.DocumentElement.SelectSingleNode("loc") Is Nothing _
                    OrElse xmlWeather.DocumentElement.SelectSingleNode("cc") Is Nothing Then
                        weatherXMLProblem = "The Weather Channel feed is missing a mandatory node"
                    Else
                        If Not xmlLocation.SelectSingleNode("cc") Is Nothing Then
                            xmlLocation.RemoveChild(xmlLocation.SelectSingleNode("cc"))
                        End If
                        Dim newNode As XmlNode = xmlSettings.ImportNode(xmlWeather.DocumentElement.SelectSingleNode("cc"), True)
                        xmlLocation.AppendChild(newNode)
                        xmlLocation.SelectSingleNode("CCLastAccessed").InnerText = Now().ToString("s")
                        Return True
                    End If
                End If
            Else
                ' Nothing is due: the problem text is cleared and the result is False.
                weatherXMLProblem = ""
            End If
            Return False
        End With
    End Function

    ''' <summary>
    ''' Handles each location that has AutoUpdate entries, each entry giving an hour (0-23) in its
    ''' Time attribute. Once an entry's hour has passed, the location is refreshed, at most once per
    ''' call, if its forecast was never fetched, fetched on an earlier day, or fetched today before
    ''' that hour. With entries 7 and 18 at 19:00, after a fetch at 08:00 today, entry 7 is
    ''' satisfied but entry 18 triggers an update. Settings are saved once if anything changed.
    ''' </summary>
    Public Sub UpdateAllWeatherLocations()
        Dim xmlLocation, xmlAutoUpdate, xmlAttr As XmlNode
        Dim weatherChanged As Boolean = False

        Dim timeNow As DateTime = Now()
        Dim SaveSettingsNeeded As Boolean = False

        ' Loop through each of the weather locations checking those that have autoupdate on times specified
        For Each xmlLocation In xmlSettings.DocumentElement.SelectNodes("Weather/Location")
            If Not xmlLocation.SelectSingleNode("AutoUpdate") Is Nothing Then
                ' There is at least one autoupdate time
                weatherChanged = False
                ' Entries are tried in document order; the first one that triggers an update ends
                ' the loop.
                For Each xmlAutoUpdate In xmlLocation.SelectNodes("AutoUpdate")

                    ' Time is a whole hour; the entry applies once the current hour reaches it.
                    If timeNow.Hour >= CType(xmlAutoUpdate.Attributes("Time").Value, Integer) Then
                        ' get the update time
                        ' If the dayf data hasn't been got for the location get it!
                        If xmlLocation.SelectSingleNode("DayfLastAccessed").InnerText = "" Then
                            ' UpdateWeather may still find nothing due and return False.
                            weatherChanged = UpdateWeather(xmlLocation)
                            Exit For
                        Else
                            ' If the DayF data was not got today get it now
                            If CType(xmlLocation.SelectSingleNode("DayfLastAccessed").InnerText, DateTime).Date < timeNow.Date Then
                                weatherChanged = UpdateWeather(xmlLocation)
                                Exit For
                            Else
                                ' If the date was got today but before the specified time get it
                                If CType(xmlLocation.SelectSingleNode("DayfLastAccessed").InnerText, DateTime).Date <= timeNow.Date Then
                                    ' Fetched today, but in an hour before this entry's hour.
                                    If CType(xmlLocation.SelectSingleNode("DayfLastAccessed").InnerText, DateTime).Hour < CType(xmlAutoUpdate.Attributes("Time").Value, Integer) Then
                                        weatherChanged = UpdateWeather(xmlLocation)
                                        Exit For
                                    End If
                                End If
                            End If
                        End If
                    End If
                Next

                ' If required set up an alert that the data has been updated
                If Not xmlLocation.SelectSingleNode("AlertChanges") Is Nothing Then
                    If weatherChanged Then
                        ' Add the Alert directive
                        xmlAttr = xmlSettings.CreateElement("Alert")
                        xmlLocation.AppendChild(xmlAttr)
                    End If
                End If

                If weatherChanged Then SaveSettingsNeeded = True
            End If
        Next
        If SaveSettingsNeeded Then SaveSettings()
    End Sub

#Region "Download Directives"
    ''' <summary>
    ''' Opens a downloaded enclosure under the rules in EnclosureConfig.xml beside the executable.
    ''' With no file, or an unreadable one, the user is warned and asked. Otherwise the entry
    ''' matching the extension decides: ALLOW runs, WARN asks first, and DISALLOW or an unknown or
    ''' missing action refuses. In fileRunCommand, empty means no entry matched, the text Nothing
    ''' means do not run, the file name means open by association, and anything else is a command
    ''' line built from the run template.
    ''' </summary>
    Public Sub RunEnclosure(ByVal FullFileName As String)
        ' If the EnclosureConfig file is not present, then just use the user's
        ' default settings and show a warning.
        If Not File.Exists(IO.Path.Combine(Application.StartupPath, "EnclosureConfig.xml")) Then
            ' file is not present so just pop up a warning and try to open the enclosure.
            If MessageBox.Show("Warning: You are about to open enclosure: " & FullFileName & _
            "." & vbCrLf & "You should be aware that enclosures can be used to transmit malicious software." & vbCrLf & _
            "Continue only if you are sure the file is benign or if you are confident that the feed provider can be trusted." & vbCrLf & _
            "You can prevent this message from appearing by creating an enclosure configuration file - see help." & vbCrLf & _
            "Do you want to continue?", "Enclosure warning", MessageBoxButtons.YesNo, MessageBoxIcon.Warning) = DialogResult.Yes Then
                Try
                    ' Opens the file with its associated program.
                    System.Diagnostics.Process.Start(FullFileName)
                Catch ex As Exception
                    MessageBox.Show("Windows does not know what to do with file " & FullFileName & _
                    vbCrLf & vbCrLf & "It looks like you need to install some software that works with this type of file.", "Can't open", MessageBoxButtons.OK, MessageBoxIcon.Error)
                End Try
            End If
        Else
            ' OK, the file is there so check whether it's working.....
            Dim xmlEnclosureConfig As New XmlDocument

            Try
                xmlEnclosureConfig.Load(IO.Path.Combine(Application.StartupPath, "EnclosureConfig.xml"))
            Catch ex As Exception
                If MessageBox.Show("The enclosure configuration file '" & _
                IO.Path.Combine(Application.StartupPath, "EnclosureConfig.xml") & "' is corrupt." & _
                vbCrLf & "Problem is: " & ex.Message & vbCrLf & _
                 "See help text for more information about configuration files." & vbCrLf & _
                "Do you want to open the enclosure anyway (bearing in mind that enclosures can contain malicious software)?", "Bad enclosure configuration", MessageBoxButtons.YesNo, MessageBoxIcon.Warning) = DialogResult.Yes Then
                    Try
                        System.Diagnostics.Process.Start(FullFileName)
                    Catch ex2 As Exception
                        MessageBox.Show("Windows does not know what to do with file " & FullFileName & _
                        vbCrLf & vbCrLf & "It looks like you need to install some software that works with this type of file.", "Can't open", MessageBoxButtons.OK, MessageBoxIcon.Error)
                    End Try
                End If
                ' The configuration can't be used so there is nothing more to do
                Exit Sub
            End Try

            ' OK, so the XML is loaded and working - now let's decide what to do with this meat
            ' Start with recovering it
            Dim fileExtension As String = ""
            ' The extension includes its dot and is compared upper-case, e.g. .MP3. A name without
            ' an extension gives an empty string, which matches only an entry whose extension is
            ' empty.
            If System.IO.Path.GetExtension(FullFileName) IsNot Nothing Then
                fileExtension = System.IO.Path.GetExtension(FullFileName).ToUpper()
            End If

            Dim fileRunCommand As String = ""

            ' There is no Exit For: when several entries share an extension, each one shows its
            ' dialogs and the last one decides.
            For Each enclosureType As XmlNode In xmlEnclosureConfig.DocumentElement.SelectNodes("enclosureType")
                ' If we match the correct extension then act on what is in the file
                If Not enclosureType.SelectSingleNode("extension") Is Nothing _
                AndAlso enclosureType.SelectSingleNode("extension").InnerText.ToUpper = fileExtension Then
                    ' Right enclosure type, now do whatever is appropriate
                    If enclosureType.SelectSingleNode("action") Is Nothing Then
                        ' If we don't have a policy then offer a warning and breeze out
                        MessageBox.Show("The enclosure configuration file at '" & _
                        IO.Path.Combine(Application.StartupPath, "EnclosureConfig.xml") & _
                        "'" & vbCrLf & "does not describe an action for enclosures of the type implied by file name '" & FullFileName & _
                        "'." & vbCrLf & "The Aggregator cannot open the enclosure in this situation." & _
                        vbCrLf & vbCrLf & "See the Aggregator help text for more details about enclosure configuration files.", _
                        "No action specified", MessageBoxButtons.OK, MessageBoxIcon.Asterisk)
                        ' The text Nothing, not the VB Nothing value, marks an enclosure that must
                        ' not be run.
                        fileRunCommand = "Nothing"
                    ElseIf enclosureType.SelectSingleNode("action").InnerText.ToUpper = "WARN" Then
                        ' Action = Warn - if we have a warning message to show it up, OK to open, cancel to bin it
                        Dim warningString As String
                        If enclosureType.SelectSingleNode("message") Is Nothing _
                        OrElse enclosureType.SelectSingleNode("message").InnerText.Trim = "" Then
                            warningString = "Warning: the enclosure is a suspect one, continue only if you are sure the file comes from a trusted source."
                        Else
                            warningString = enclosureType.SelectSingleNode("message").InnerText
                        End If
                        If MessageBox.Show(warningString & _
                        vbCrLf & "File name is '" & FullFileName & _
                        "." & vbCrLf & "Do you want to continue?", "Suspicious enclosure", MessageBoxButtons.YesNo, MessageBoxIcon.Warning) = DialogResult.Yes Then
                            ' User is content - check for an actual run command and if not present call the file with its own name in the file type name
                            If enclosureType.SelectSingleNode("run") Is Nothing _
                            OrElse enclosureType.SelectSingleNode("run").InnerText.Trim = "" Then
                                ' Not provided so try running it as is
                                fileRunCommand = FullFileName
                            Else
                                fileRunCommand = BuildRunCommand(enclosureType.SelectSingleNode("run").InnerText.Trim, FullFileName)
                            End If
                        Else
                            ' If they say no then they say no!
                            fileRunCommand = "Nothing"
                        End If
                    ElseIf enclosureType.SelectSingleNode("action").InnerText.ToUpper = "ALLOW" Then
                        ' Run the enclosure as expected 
                        If enclosureType.SelectSingleNode("run") Is Nothing _
                        OrElse enclosureType.SelectSingleNode("run").InnerText.Trim = "" Then
                            ' Not provided so try running it as is
                            fileRunCommand = FullFileName
                        Else
                            fileRunCommand = BuildRunCommand(enclosureType.SelectSingleNode("run").InnerText.Trim, FullFileName)
                        End If
                    ElseIf enclosureType.SelectSingleNode("action").InnerText.ToUpper = "DISALLOW" Then
                        ' Never run this
                        MessageBox.Show("The enclosure configuration file at '" & _
                        IO.Path.Combine(Application.StartupPath, "EnclosureConfig.xml") & _
                        "'" & vbCrLf & "does not allow this file '" & FullFileName & _
                        "'." & vbCrLf & "to be opened." & _
                        vbCrLf & vbCrLf & "See the help text for more details about enclosure configuration files.", _
                        "Disallowed file", MessageBoxButtons.OK, MessageBoxIcon.Asterisk)

                        fileRunCommand = "Nothing"
                    Else
                        ' slightly strange problem - tell the user something odd has happened, but don't run
                        MessageBox.Show("The enclosure configuration file at '" & _
                        IO.Path.Combine(Application.StartupPath, "EnclosureConfig.xml") & _
                        "'" & vbCrLf & "describes an unknown action for enclosures of the type implied by file name '" & FullFileName & _
                        "'." & vbCrLf & "The Aggregator cannot open the enclosure in this situation." & _
                        vbCrLf & vbCrLf & "See the help text for more details about enclosure configuration files.", _
                        "No action specified", MessageBoxButtons.OK, MessageBoxIcon.Asterisk)

                        fileRunCommand = "Nothing"
                    End If
                End If
            Next

            ' Prepare to open the enclosure
            If fileRunCommand = "" Then
                ' The file type is not in the configuration file
                If MessageBox.Show("The enclosure configuration file at '" & _
                IO.Path.Combine(Application.StartupPath, "EnclosureConfig.xml") & _
                "'" & vbCrLf & "does not describe what to do for files of the type implied by file name '" & FullFileName & _
                "'." & vbCrLf & "You should be aware that enclosures can be used to transmit malicious software." & vbCrLf & _
                "Continue only if you are sure the file is benign or if you are confident that the feed provider can be trusted." & vbCrLf & _
                "You can prevent this message from appearing by updating the enclosure configuration file - see help for more information." & vbCrLf & _
                "Do you want to continue?", "Enclosure warning", MessageBoxButtons.YesNo, MessageBoxIcon.Warning) = DialogResult.Yes Then
                    ' Consent means opening by association, as with ALLOW without a run template.
                    fileRunCommand = FullFileName
                Else
                    fileRunCommand = "Nothing"
                End If
            End If

            ' Try to run the file
            If fileRunCommand <> "Nothing" Then
                Try
                    ' The bare file name is opened through its shell association; a built command
                    ' line is run with Shell.
                    If fileRunCommand = FullFileName Then
                        System.Diagnostics.Process.Start(fileRunCommand)
                    Else
                        ' Shell runs the command line in a normal, focused window.
                        Shell(fileRunCommand, AppWinStyle.NormalFocus)
                    End If
                Catch ex As Exception
                    ' Usually means Windows does not know what to do with the file...
                    MessageBox.Show("Windows does not know what to do with command " & fileRunCommand & _
                    vbCrLf & vbCrLf & "It looks like you need to install some software that works with this type of file.", "Can't open", MessageBoxButtons.OK, MessageBoxIcon.Error)
                End Try
            End If
        End If
    End Sub

    ''' <summary>
    ''' Removes double quotes from the file name, wraps it in quotes and substitutes it for %1. A
    ''' template that already quotes %1 has those quotes removed first, so the name is not quoted
    ''' twice: template player "%1" with song a.mp3 gives player "song a.mp3".
    ''' </summary>
    Private Function BuildRunCommand(ByVal runTemplate As String, ByVal fileName As String) As String
        ' Substitute the file name for %1 as a single quoted argument
        Dim quotedFileName As String = """" & fileName.Replace("""", "") & """"
        ' Quoted "%1" is unquoted first, then every %1 gets the quoted name.
        Return runTemplate.Replace("""%1""", "%1").Replace("%1", quotedFileName)
    End Function
#End Region

    Public Function CleanUpURL(ByVal URL As String, ByVal channel As XmlNode) As String
        Dim Result As String
        If channel.SelectSingleNode("DecodeURLs") Is Nothing Then
            ' Order: CR and LF removed, spaces encoded, then trimmed.
            Result = URL.Replace(Chr(13), "").Replace(Chr(10), "").Replace(" ", "%20").Trim
        Else
            ' URL has to be decoded if possible
            Result = Replace(HttpUtility.UrlDecode(URL.Replace(Chr(13), "").Replace(Chr(10), "").Trim), " ", "%20")
        End If
        If Not Result.ToUpper.StartsWith("HTTP") Then
            Result = "http://" & Result
        End If
        Return Result
    End Function

#Region "Download Handling"
    ''' <summary>
    ''' Returns False for an item that already has a Download element. AndAlso binds tighter than
    ''' OrElse, so automatic downloads alone qualify, and otherwise a known size below
    ''' ImmediateLimit does. With a limit of 5000000, a 1000-byte enclosure qualifies. Either route
    ''' then needs the time window, when one is configured.
    ''' </summary>
    Public Function IsItemQueued(ByVal xmlItem As XmlNode) As Boolean
        ' A new item without a download is queued if:
        ' (1) Download is forced, or
        ' (2) Automatic downloads are in operation, or
        ' (3) The size of the enclosure is less than the immediate limit
        ' and, for (2) and (3), the time is within any download time window
        Dim ImmediateLimit As Integer = 0
        If Not xmlSettings.DocumentElement.SelectSingleNode("DownloadControl/ImmediateLimit") Is Nothing Then
            ' Without ImmediateLimit the limit stays 0, so the size route never qualifies.
            ImmediateLimit = CType(xmlSettings.DocumentElement.SelectSingleNode("DownloadControl/ImmediateLimit").InnerText, Integer)
        End If

        With xmlItem
            If .SelectSingleNode("Download") Is Nothing Then
                ' New item to be downloaded
                If Not .SelectSingleNode("Force") Is Nothing Then
                    Return True
                ElseIf allowAutomaticDownloads OrElse .SelectSingleNode("Enclosure").Attributes("Size").InnerText <> "" _
                AndAlso CType(.SelectSingleNode("Enclosure").Attributes("Size").InnerText, Long) < ImmediateLimit Then
                    ' We can queue this item if we are either in the right time window or not using it.
                    If xmlSettings.DocumentElement.SelectSingleNode("DownloadControl/TimeLimitFrom") Is Nothing _
                    OrElse WithinTimeLimit() Then
                        Return True
                    Else
                        Return False
                    End If
                Else
                    Return False
                End If
            End If
        End With
    End Function

    ''' <summary>
    ''' Compares minutes since midnight with TimeLimitFrom and TimeLimitTo in HH:mm form, both ends
    ''' inclusive; 22:30 is 22 * 60 + 30 = 1350. A window from 22:00 to 06:00 (1320 to 360) wraps:
    ''' 23:00 (1380) and 05:00 (300) are inside, 12:00 (720) is not. Equal start and end, or no
    ''' TimeLimitFrom, gives False.
    ''' </summary>
    Public Function WithinTimeLimit() As Boolean
        ' Returns true if the current time is within the time limit specified for 
        ' downloading
        Dim xmlDL As XmlNode = xmlSettings.DocumentElement.SelectSingleNode("DownloadControl")
        If Not xmlDL.SelectSingleNode("TimeLimitFrom") Is Nothing Then
            ' Get the arguments for minutes late in the day (e.g. 10:04 = 604)
            Dim nowMinutes, startMinutes, EndMinutes As Integer
            ' DateDiff counts whole minutes from midnight today to now.
            nowMinutes = DateDiff(DateInterval.Minute, Today, Now)
            Dim Timeperiod As String = xmlDL.SelectSingleNode("TimeLimitFrom").InnerText
            ' Hours come from characters 0-1 and minutes from 3-4, so the stored text must be
            ' zero-padded HH:mm.
            startMinutes = CType(Timeperiod.Substring(0, 2), Integer) * 60 + CType(Timeperiod.Substring(3, 2), Integer)
            Timeperiod = xmlDL.SelectSingleNode("TimeLimitTo").InnerText
            EndMinutes = CType(Timeperiod.Substring(0, 2), Integer) * 60 + CType(Timeperiod.Substring(3, 2), Integer)

            ' Test whether we are are between the time limits - logic depends on whether the time limits "wrap" or not
            If startMinutes < EndMinutes AndAlso nowMinutes >= startMinutes AndAlso nowMinutes <= EndMinutes Then
                ' Within range that does not wrap
                Return True
            ElseIf startMinutes > EndMinutes Then
                ' Range that "wraps" over the start of the day
                If nowMinutes >= startMinutes OrElse nowMinutes <= EndMinutes Then
                    ' Within a "wrapped range"
                    Return True
                End If
            End If
        End If

        Return False
    End Function
#End Region

End Module
