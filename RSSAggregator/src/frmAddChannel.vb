' Lets the user add a feed address to the aggregator's shared settings document, optionally
' checking it first by fetching and parsing it. On load the address box is filled from one of
' three sources: text read byte by byte from a named pipe, the list of feeds already found in the
' current page, or the browser's current location. The category list is built from the existing
' channels. When Add is clicked, the address is normalised, checked for duplicates and fetched
' with gzip or deflate decoding, and the feed's title is looked up as RSS 2.0, RSS 1.0, Atom 0.3
' or Atom 1.0. Every accepted path then meets at the AddTheChannel label, which appends a Channel
' element with default settings and saves. SuppliedFeeds is filled during Load in the same order
' the dropdown items are added, so the combo's SelectedIndex can index it directly.
Option Explicit On 
Imports System.Windows.Forms
Imports System.Net
Imports System.IO
Imports System.Text
Imports System.Xml
Imports ICSharpCode.SharpZipLib.Zip
Imports ICSharpCode.SharpZipLib.GZip

Public Class frmAddChannel
    Inherits System.Windows.Forms.Form
    ''' <summary>
    ''' Copy of the page's feed list taken at load; entry N matches dropdown item N, which lets
    ''' btnAdd_Click turn a selected "Title (href)" item back into its bare href.
    ''' </summary>
    Private SuppliedFeeds() As FeedInPage
    ''' <summary>
    ''' Stays zero when the address came from the pipe or an external browser is in use, and in
    ''' those cases no dropdown items are added.
    ''' </summary>
    Private NumberOfSuppliedFeeds As Integer

    ''' <summary>
    ''' ANSI pipe call; the buffers are passed ByRef As Byte, so each call sends exactly one byte
    ''' and can receive at most one, with a nonzero result meaning success.
    ''' </summary>
    Public Declare Function CallNamedPipe Lib "kernel32" Alias "CallNamedPipeA" (ByVal lpNamedPipeName As String, ByRef lpInBuffer As Byte, ByVal nInBufferSize As Integer, ByRef lpOutBuffer As Byte, ByVal nOutBufferSize As Integer, ByRef lpBytesRead As Integer, ByVal nTimeOut As Integer) As Integer

#Region " Windows Form Designer generated code "

    Public Sub New()
        MyBase.New()

        'This call is required by the Windows Form Designer.
        InitializeComponent()

        'Add any initialization after the InitializeComponent() call

    End Sub

#End Region

    Private Sub btnCancel_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnCancel.Click
        ' Discard the new channel and close the form
        Me.Close()
    End Sub

    Private Sub btnAdd_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnAdd.Click
        ' Removes every space, not only the outer ones, so "example.org/my feed" becomes
        ' "example.org/myfeed".
        comboRSSSource.Text = comboRSSSource.Text.Replace(" ", "")
        If comboRSSSource.Text = "" Then
            ' The dropdown is only mentioned when there is more than one item; with a single feed,
            ' Load has already put its href in the text.
            If comboRSSSource.Items.Count > 1 Then
                MessageBox.Show("You must enter the address of the RSS channel you want to add" & Microsoft.VisualBasic.vbNewLine & "or select one of the drop down options.", "Missing address", MessageBoxButtons.OK)
            Else
                MessageBox.Show("You must enter the address of the RSS channel you want to add.", "Missing address", MessageBoxButtons.OK)
            End If
            comboRSSSource.Focus()
            Exit Sub
        End If
        ' A picked item shows as "Title (href)", so the matching SuppliedFeeds entry supplies the
        ' plain address instead.
        If comboRSSSource.SelectedIndex <> -1 Then
            ' Get the href from the list (in case it's changed title)
            comboRSSSource.Text = SuppliedFeeds(comboRSSSource.SelectedIndex).Href
        End If
        If Not comboRSSSource.Text.ToLower().StartsWith("http") Then
            comboRSSSource.Text = "http://" & comboRSSSource.Text
        End If

        ' Processes pending window messages so the rewritten address can repaint before the loop
        ' and the blocking request hold the UI thread.
        Application.DoEvents()
        ' Does feed already exist (could be other way round, but this seems more sensible)
        Dim xmlFeed As XmlNode
        ' Compares case-insensitively with every stored xmlURL, which holds this same normalised
        ' form; answering Yes lets a duplicate through.
        For Each xmlFeed In xmlSettings.DocumentElement.SelectNodes("Channels/Channel/xmlURL")
            If UCase(xmlFeed.InnerText) = UCase(comboRSSSource.Text) Then
                If MessageBox.Show("This feed is already being monitored by the aggregator.  Are you sure you want to add it again?", "Already present", MessageBoxButtons.YesNo, MessageBoxIcon.Question) = DialogResult.No Then
                    comboRSSSource.Focus()
                    Exit Sub
                End If
            End If
        Next

        ' OK, Try to access it
        Dim xmlNews, xmlAtom As XmlNode
        Cursor.Current = Cursors.WaitCursor
        ' When offline, all checks are skipped and the channel is stored with xmlNews and xmlAtom
        ' both Nothing, so its title becomes "New channel".
        If OnTheNet() Then
            Dim RSSRequest As HttpWebRequest
            Try
                RSSRequest = CType(WebRequest.Create(comboRSSSource.Text), HttpWebRequest)
            Catch exp As Exception
                MessageBox.Show("Problem with the URL you provided." & vbNewLine & "Problem found: " & exp.Message, "Invalid RSS source", MessageBoxButtons.OK, MessageBoxIcon.Error)
                Exit Sub
            End Try
            ' Single HTTP/1.0 request with no persistent connection; the old fixed
            ' If-Modified-Since date means a server that honours the header sends a full body for
            ' almost any feed.
            RSSRequest.KeepAlive = False
            RSSRequest.ProtocolVersion = HttpVersion.Version10
            RSSRequest.IfModifiedSince = New Date(2000, 1, 1)
            SetProxy(RSSRequest, True)
            ' Asks for compressed content; the response's Content-Encoding decides further down
            ' how the body is decoded.
            RSSRequest.Headers.Add("Accept-Encoding", "gzip, deflate")
            Dim RSSResponse As HttpWebResponse
            Try
                RSSResponse = CType(RSSRequest.GetResponse(), HttpWebResponse)
            Catch exp As Exception
                ' Choosing Yes stores the address without a title lookup, so the channel is named
                ' "New channel".
                If MessageBox.Show("Cannot access the RSS source.  Do you want to keep this reference anyway?" & vbNewLine & "Problem found: " & exp.Message, "Invalid RSS source", MessageBoxButtons.YesNo, MessageBoxIcon.Error) = DialogResult.No Then
                    comboRSSSource.Focus()
                    Cursor.Current = Cursors.Default
                    Exit Sub
                Else
                    GoTo AddTheChannel
                End If
            End Try

            ' Create a new XML document from our new file...
            Dim rssNewDoc As New XmlDataDocument
            ' With no resolver, external DTDs and entities referenced by the feed are not fetched
            ' while loading.
            rssNewDoc.XmlResolver = Nothing

            Dim RSSStream As System.IO.Stream
            Dim stringContentEncoding As String
            ' Lowercased so "GZIP" also matches; any other value, including empty, reads the body
            ' as it arrives.
            stringContentEncoding = RSSResponse.ContentEncoding.ToLower()
            If stringContentEncoding = "gzip" Then
                RSSStream = New GZipInputStream(RSSResponse.GetResponseStream)
            ElseIf stringContentEncoding = "deflate" Then
                RSSStream = New ICSharpCode.SharpZipLib.Zip.Compression.Streams.InflaterInputStream(RSSResponse.GetResponseStream)
            Else
                RSSStream = RSSResponse.GetResponseStream
            End If
            ' The whole body is read to a string before parsing, so LoadXml works from text that
            ' the StreamReader has already decoded.
            Dim sr As New System.IO.StreamReader(RSSStream)
            Try
                rssNewDoc.LoadXml(sr.ReadToEnd())
            Catch exp As Exception
                If MessageBox.Show("RSS source does not provide a valid XML document.  Do you want to keep this reference anyway?" & vbNewLine & "Problem found: " & exp.Message, "Invalid RSS source", MessageBoxButtons.YesNo) = DialogResult.No Then
                    comboRSSSource.Focus()
                    Cursor.Current = Cursors.Default
                    Exit Sub
                Else
                    GoTo AddTheChannel
                End If
            End Try
            RSSResponse.Close()

            Dim xmlRssRoot As XmlNode
            ' Matches only a root element named rss with no namespace; any other document drops to
            ' the RSS 1.0 and Atom checks.
            xmlRssRoot = rssNewDoc.SelectSingleNode("rss")
            If Not (xmlRssRoot Is Nothing) Then
                ' Should be RSS 2.0, we already checked
                xmlNews = rssNewDoc.SelectSingleNode("rss/channel/title")
            Else
                ' RSS 1.0 is recognised by an RDF root containing a channel element in the RSS 1.0
                ' namespace, and each prefix must be registered before the XPath can use it.
                Dim xnmRSS1Manager As New XmlNamespaceManager(rssNewDoc.NameTable)
                xnmRSS1Manager.AddNamespace("rss", "http://purl.org/rss/1.0/")
                xnmRSS1Manager.AddNamespace("rdf", "http://www.w3.org/1999/02/22-rdf-syntax-ns#")
                If rssNewDoc.SelectSingleNode("rdf:RDF/rss:channel", xnmRSS1Manager) Is Nothing Then
                    ' Tried only when neither RSS form matched; Atom 0.3 is checked first, then
                    ' the 2005 Atom namespace.
                    Dim atom03NsManager As New XmlNamespaceManager(rssNewDoc.NameTable)
                    atom03NsManager.AddNamespace("atom", "http://purl.org/atom/ns#")
                    xmlAtom = rssNewDoc.SelectSingleNode("atom:feed/atom:title", atom03NsManager)
                    ' A found Atom title jumps straight to the label with xmlNews still Nothing,
                    ' which selects the Atom branch of the title choice.
                    If Not (xmlAtom Is Nothing) Then
                        GoTo AddTheChannel
                    Else
                        ' Try RC1 Atom, just in case
                        Dim atom10NsManager As New XmlNamespaceManager(rssNewDoc.NameTable)
                        atom10NsManager.AddNamespace("atom", "http://www.w3.org/2005/Atom")
                        xmlAtom = rssNewDoc.SelectSingleNode("atom:feed/atom:title", atom10NsManager)
                        ' A document with neither Atom title falls through to the format prompt.
                        If Not (xmlAtom Is Nothing) Then GoTo AddTheChannel
                    End If
                Else
                    ' An RSS 1.0 channel without a title leaves xmlNews Nothing and so reaches the
                    ' format prompt below.
                    xmlNews = rssNewDoc.SelectSingleNode("rdf:RDF/rss:channel/rss:title", xnmRSS1Manager)
                End If
            End If
            ' Reached for an RSS feed with no title or an unrecognised format; answering Yes falls
            ' through to the label and the title becomes "New channel".
            If xmlNews Is Nothing Then
                If MessageBox.Show("The RSS source you specified does not conform to a supported format.  Do you want to keep this reference anyway?", "Invalid RSS source", MessageBoxButtons.YesNo) = DialogResult.No Then
                    comboRSSSource.Focus()
                    Cursor.Current = Cursors.Default
                    Exit Sub
                End If
            End If
        Else
            MessageBox.Show("Warning: You do not appear to be connected to the internet so the RSS source cannot be checked.", "Not connected", MessageBoxButtons.OK)
        End If
' Reached by falling through from the checks, by the offline path, or by the GoTo jumps after a
' failed request, after a parse error the user chose to keep, or after an Atom title was found.
AddTheChannel:
        ' Yay!  channel added
        Dim xmlChannelNode As XmlNode
        xmlChannelNode = xmlSettings.CreateElement("Channel")
        Dim attChannel As XmlAttribute
        attChannel = xmlSettings.CreateAttribute("Title")
        ' Title choice: neither node found gives "New channel", only the RSS title uses its text
        ' as is, and an Atom title goes through GetAtomContent.
        If xmlNews Is Nothing And xmlAtom Is Nothing Then
            attChannel.value = "New channel"
        ElseIf (xmlAtom Is Nothing) Then
            attChannel.Value = xmlNews.InnerText
        Else
            attChannel.Value = GetAtomContent(xmlAtom, True)
        End If
        xmlChannelNode.Attributes.Append(attChannel)
        ' Attached to Channels before its children exist; the child elements added below still end
        ' up in the settings document because they are appended to this same node.
        xmlSettings.DocumentElement.SelectSingleNode("Channels").AppendChild(xmlChannelNode)
        With xmlChannelNode
            Dim xmlChannelProperty As XmlNode
            ' Settings
            xmlChannelProperty = xmlSettings.CreateElement("xmlURL")
            ' Stores the normalised address, which is the value the duplicate check compares
            ' against next time.
            xmlChannelProperty.InnerText = comboRSSSource.Text
            .AppendChild(xmlChannelProperty)
            ' Description (New channels get a special description until first update)
            xmlChannelProperty = xmlSettings.CreateElement("Description")
            xmlChannelProperty.InnerText = "New channel.  This description will be replaced when the channel is updated."
            .AppendChild(xmlChannelProperty)
            ' Set Defaults
            xmlChannelProperty = xmlSettings.CreateElement("UpdateFrequency")
            ' Defaults are stored as strings: update every 1 hour, balloons on ("1"), proxy off
            ' ("0").
            xmlChannelProperty.InnerText = "1"
            .AppendChild(xmlChannelProperty)
            xmlChannelProperty = xmlSettings.CreateElement("UpdateUnit")
            xmlChannelProperty.InnerText = "Hours"
            .AppendChild(xmlChannelProperty)
            .AppendChild(xmlChannelProperty)
            xmlChannelProperty = xmlSettings.CreateElement("ShowBalloons")
            xmlChannelProperty.InnerText = "1"
            .AppendChild(xmlChannelProperty)
            xmlChannelProperty = xmlSettings.CreateElement("UseProxy")
            xmlChannelProperty.InnerText = "0"
            .AppendChild(xmlChannelProperty)
            ' Items container
            xmlChannelProperty = xmlSettings.CreateElement("Items")
            .AppendChild(xmlChannelProperty)
            ' Flash Phrase
            xmlChannelProperty = xmlSettings.CreateElement("FlashPhrase")
            xmlChannelProperty.InnerText = ""
            .AppendChild(xmlChannelProperty)
            ' No Category element is written for a blank name or "Uncategorised"; Load treats a
            ' missing or empty Category as "Uncategorised" anyway.
            If Not Trim(comboCategory.Text) = "" And Not Trim(comboCategory.Text) = "Uncategorised" Then
                xmlChannelProperty = xmlSettings.CreateElement("Category")
                xmlChannelProperty.InnerText = Trim(comboCategory.Text)
                .AppendChild(xmlChannelProperty)
            End If
        End With
        ' Saves only after every child element has been attached, so the stored channel is
        ' complete.
        SaveSettings()
        MessageBox.Show("The channel you have requested has been added to the Aggregator.  It has been created with default settings." & vbNewLine & "You can change those settings by going to the 'Options' screen." & vbNewLine & "The channel currently has no items.  It will be updated from the RSS source shortly.", "Channel added", MessageBoxButtons.OK)
        ' Close the Add Channel form
        Me.Close()
    End Sub

    Private Sub cbRSSSource_DragEnter(ByVal sender As Object, ByVal e As System.Windows.Forms.DragEventArgs) Handles comboRSSSource.DragEnter
        ' Accepting text or file lists as Copy is what allows DragDrop to fire; any other data
        ' gets None and is refused.
        If e.Data.GetDataPresent(DataFormats.StringFormat) Then
            ' a string has been dragged from some other application
            e.Effect = DragDropEffects.Copy
        ElseIf e.Data.GetDataPresent(DataFormats.FileDrop) Then
            ' a file has been dragged and dropped
            e.Effect = DragDropEffects.Copy
        Else
            ' something else has been dropped... ignore it
            e.Effect = DragDropEffects.None
        End If
    End Sub

    Private Sub cbRSSSource_DragDrop(ByVal sender As Object, ByVal e As System.Windows.Forms.DragEventArgs) Handles comboRSSSource.DragDrop
        If e.Data.GetDataPresent(DataFormats.StringFormat) Then
            ' Dropped text is used unchanged; spaces and the missing scheme are dealt with when
            ' Add is clicked.
            comboRSSSource.Text = e.Data.GetData(DataFormats.StringFormat).ToString()
        ElseIf e.Data.GetDataPresent(DataFormats.FileDrop) Then
            ' a file has been dragged and dropped
            ' for now we simply fetch the filename
            Dim filenames As Object
            Dim item As String
            filenames = e.Data.GetData(DataFormats.FileDrop)
            ' Only the first dropped file is looked at; filenames is an Object, so this index is
            ' resolved at run time.
            item = filenames(0)
            If UCase(Microsoft.VisualBasic.Right(item, 4)) = ".URL" Then
                Dim oReader As System.IO.StreamReader
                oReader = New System.IO.StreamReader(CStr(e.Data.GetData(DataFormats.FileDrop)(0)))
                Dim ReadLine, strPotentialURL As String
                ReadLine = oReader.ReadLine
                strPotentialURL = ""
                Do While Not ReadLine Is Nothing
                    ' A length above 4 means a bare "URL=" line is skipped, so an empty address is
                    ' never picked up.
                    If Len(ReadLine) > 4 Then
                        If UCase(Microsoft.VisualBasic.Left(ReadLine, 4)) = "URL=" Then
                            strPotentialURL = Mid(ReadLine, 5)
                        End If
                    End If
                    ReadLine = oReader.ReadLine
                Loop
                oReader.Close()
                If Not strPotentialURL = "" Then
                    comboRSSSource.Text = strPotentialURL
                Else
                    MessageBox.Show("That link does not appear to contain a URL.  Sorry.", "No URL found.", MessageBoxButtons.OK)
                End If
            ElseIf UCase(Microsoft.VisualBasic.Right(item, 4)) = ".LNK" Then
                MessageBox.Show("You have dragged a link to a program.  The Aggregator cannot use it.", "Inappropriate drop", MessageBoxButtons.OK)
            Else
                ' Any other file path goes into the box as is.
                comboRSSSource.Text = item
            End If
        End If
    End Sub

    Private Sub frmAddChannel_Load(ByVal sender As Object, ByVal e As System.EventArgs) Handles MyBase.Load
        ' Set Form position
        If Environment.OSVersion.Version.Major >= 6 Then
            ' Vista or later (should be Segoe but sometimes the functions don't work)
            Try
                Dim uiFont As Font = New Drawing.Font("Segoe UI", 9)
                labAddCategory.Font = uiFont
                labAddChannel.Font = uiFont
                comboCategory.Font = uiFont
                comboRSSSource.Font = uiFont
                btnAdd.Font = uiFont
                btnCancel.Font = uiFont
                btnHelp.Font = uiFont
            Catch exp As Exception
            End Try
        End If
        ' Points F1 help at the help file in the application's start folder.
        Me.HelpProvider.HelpNamespace = System.IO.Path.Combine(System.Windows.Forms.Application.StartupPath, "RSSAggregator.chm")
        Dim xmlRoot As XmlElement
        xmlRoot = xmlSettings.DocumentElement
        Dim savedPosition As String
        ' Offsets 10 pixels from the saved main-form position so the dialog cascades over it; an
        ' empty value keeps the default position. The FormTop and FormLeft nodes must exist.
        savedPosition = xmlRoot.SelectSingleNode("FormTop").InnerText
        If savedPosition <> "" Then Me.Top = CInt(savedPosition) + 10
        savedPosition = xmlRoot.SelectSingleNode("FormLeft").InnerText
        If savedPosition <> "" Then Me.Left = CInt(savedPosition) + 10
        xmlRoot = Nothing

        ' If we're possibly receiving a named pipe, try to open it
        Dim replyByte As Byte
        Dim pipeRequestByte As Byte
        Dim bytesRead As Integer
        Dim intSuccess As Integer
        Dim intCurrent As Integer
        pipeRequestByte = 0
        bytesRead = 0
        ' pipeRequestByte is the one byte sent as the request and bytesRead receives the count
        ' read. Each call sends one byte, gets one byte back and waits up to 1000 ms.
        intSuccess = CallNamedPipe("\\.\pipe\CITARSSAggregator", pipeRequestByte, 1, replyByte, 1, bytesRead, 1000)

        ' A successful first call that reads a byte means the pipe is supplying an address. Later
        ' calls send 1 instead of 0, and each reply byte is appended as a character until a zero
        ' byte, a failed call or an empty read, so replies 'a', 'b', 0 give "ab".
        If intSuccess > 0 And bytesRead > 0 Then
            ' Talk to the pipe first
            pipeRequestByte = 1
            comboRSSSource.Text = ""
            Do While replyByte <> 0 And intSuccess > 0 And bytesRead > 0
                comboRSSSource.Text = comboRSSSource.Text & Microsoft.VisualBasic.Chr(replyByte)
                intSuccess = CallNamedPipe("\\.\pipe\CITARSSAggregator", pipeRequestByte, 1, replyByte, 1, bytesRead, 1000)
            Loop
            ' A piped address gets no dropdown items, so SelectedIndex stays -1 in btnAdd_Click.
            NumberOfSuppliedFeeds = 0
        ElseIf useExternalBrowser = False Then
            ' With the internal browser, the page's feed list is copied so this form keeps its own
            ' entries matching the dropdown order.
            NumberOfSuppliedFeeds = numberOfFeedsInPage
            If NumberOfSuppliedFeeds > 0 Then
                ReDim SuppliedFeeds(0 To NumberOfSuppliedFeeds - 1)
                For intCurrent = 0 To NumberOfSuppliedFeeds - 1
                    SuppliedFeeds(intCurrent).Title = feedsInPage(intCurrent).Title
                    SuppliedFeeds(intCurrent).Href = feedsInPage(intCurrent).Href
                Next
            End If
            ' No feeds in the page: the browser's current address is offered as the feed address.
            If NumberOfSuppliedFeeds <= 0 Then
                ' If no feed found, just use URL and hope
                ' Don't insert a default if using an external browser or that also overwrites the copied/dragged link
                comboRSSSource.Text = mainForm.Browser.LocationURL
            ElseIf NumberOfSuppliedFeeds = 1 Then
                ' One feed: the item is listed and its href is prefilled. With several feeds, only
                ' the list is filled and the user must pick or type.
                comboRSSSource.Items.Add(SuppliedFeeds(0).Title & " (" & SuppliedFeeds(0).Href & ")")
                comboRSSSource.Text = SuppliedFeeds(0).Href
            Else
                For intCurrent = 0 To NumberOfSuppliedFeeds - 1
                    comboRSSSource.Items.Add(SuppliedFeeds(intCurrent).Title & " (" & SuppliedFeeds(intCurrent).Href & ")")
                Next
            End If
        Else
            NumberOfSuppliedFeeds = 0
        End If

        ' Get list of categories
        Dim xmlChannel, xmlCat As XmlNode
        Dim strChannelCategory As String
        ' This array is never used; categories are collected straight into comboCategory.
        Dim arrChannelCategories(0) As String
        Dim numberOfChannelCats As Integer
        numberOfChannelCats = 0 ' Only store number of actual channels (to calm down stoopid error checker)
        ' Collects each channel's category for the dropdown. A channel with no Category element
        ' gets an empty one added in memory; this form only saves in btnAdd_Click, so on Cancel
        ' that change is not stored here.
        For Each xmlChannel In xmlSettings.DocumentElement.SelectSingleNode("Channels").ChildNodes
            If Not xmlChannel.SelectSingleNode("Category") Is Nothing Then
                strChannelCategory = xmlChannel.SelectSingleNode("Category").InnerText
                If strChannelCategory = "" Then strChannelCategory = "Uncategorised"
            Else
                strChannelCategory = "Uncategorised"
                xmlCat = xmlSettings.CreateElement("Category")
                xmlChannel.AppendChild(xmlCat)
            End If
            For intCurrent = 0 To comboCategory.Items.Count - 1
                ' Case-insensitive duplicate check that keeps the first spelling seen: "News" then
                ' "news" give one entry, "News"; a match jumps past the Add.
                If UCase(comboCategory.Items(intCurrent)) = UCase(strChannelCategory) Then GoTo DoneCategory
            Next
            comboCategory.Items.Add(strChannelCategory)
DoneCategory:
        Next
    End Sub

    Private Sub btnHelp_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnHelp.Click
        ' Opens the add-channels topic of the same help file used by the HelpProvider.
        Help.ShowHelp(Me, System.IO.Path.Combine(System.Windows.Forms.Application.StartupPath, "RSSAggregator.chm"), "AddChannels.htm")
    End Sub
End Class
