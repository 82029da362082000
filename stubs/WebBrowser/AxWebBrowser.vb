' Stand-in for the IE browser control (AxSHDocVw.AxWebBrowser), which is not to be had here.
' It is no renderer: Navigate loads the page's text (a local file, or http through WebClient),
' shows it in a read-only TextBox with the page's links in a list below (double-click follows
' one), and keeps the address, a history, the zoom and a plain document (mshtml.HTMLDocument).
' Only the members and events that the aggregator uses are here.
Namespace AxSHDocVw

    Public Class AxWebBrowser
        Inherits Control
        Implements ISupportInitialize

        Public Event BeforeNavigate2(ByVal sender As Object, ByVal e As DWebBrowserEvents2_BeforeNavigate2Event)
        Public Event DocumentComplete(ByVal sender As Object, ByVal e As DWebBrowserEvents2_DocumentCompleteEvent)
        Public Event NavigateError(ByVal sender As Object, ByVal e As DWebBrowserEvents2_NavigateErrorEvent)
        Public Event NewWindow2(ByVal sender As Object, ByVal e As DWebBrowserEvents2_NewWindow2Event)
        Public Event StatusTextChange(ByVal sender As Object, ByVal e As DWebBrowserEvents2_StatusTextChangeEvent)

        ' Font sizes for the zoom levels 0 (smallest) to 4 (largest); 2 is the normal size.
        Private Shared ReadOnly ZoomSizes As Single() = {7.0F, 8.25F, 9.75F, 12.0F, 14.25F}

        Private ReadOnly page As New TextBox
        Private ReadOnly linkList As New ListBox
        Private ReadOnly history As New List(Of String)
        Private historyIndex As Integer = -1
        Private _document As mshtml.HTMLDocument
        Private _locationURL As String = ""
        Private zoom As Integer = 2
        Private loader As WebClient

        Public Sub New()
            page.Multiline = True
            page.ReadOnly = True
            page.BackColor = SystemColors.Window
            page.ScrollBars = ScrollBars.Vertical
            page.Dock = DockStyle.Fill
            page.Font = New Font(page.Font.FontFamily, ZoomSizes(zoom))
            linkList.Dock = DockStyle.Bottom
            linkList.BackColor = SystemColors.Window
            linkList.IntegralHeight = False
            linkList.Height = 80
            Controls.Add(page)
            Controls.Add(linkList)
            AddHandler linkList.SelectedIndexChanged, AddressOf linkList_SelectedIndexChanged
            AddHandler linkList.DoubleClick, AddressOf linkList_DoubleClick
            AddHandler linkList.KeyDown, AddressOf linkList_KeyDown
        End Sub

#Region " Members the designer sets "

        Public Property ContainingControl() As ContainerControl

        ' The saved state of the ActiveX control; the stand-in keeps it and needs none.
        Public Property OcxState() As AxHost.State

        Public Sub BeginInit() Implements ISupportInitialize.BeginInit
        End Sub

        Public Sub EndInit() Implements ISupportInitialize.EndInit
        End Sub

#End Region

        ' Focus (as after Navigate) goes to the page's text.
        Protected Overrides Sub OnGotFocus(ByVal e As EventArgs)
            MyBase.OnGotFocus(e)
            page.Focus()
        End Sub

        Public ReadOnly Property LocationURL() As String
            Get
                Return _locationURL
            End Get
        End Property

        ' Nothing until a page has loaded.
        Public ReadOnly Property Document() As mshtml.HTMLDocument
            Get
                Return _document
            End Get
        End Property

        ''' <summary>
        ''' Takes only the address. The IE control's Navigate also accepts flags, a target frame,
        ''' post data and headers.
        ''' </summary>
        Public Sub Navigate(ByVal URL As String)
            LoadPage(FullURL(URL), -1, True)
        End Sub

        Public Sub GoBack()
            If historyIndex <= 0 Then Throw New InvalidOperationException("There is no page to go back to.")
            LoadPage(history(historyIndex - 1), historyIndex - 1, True)
        End Sub

        Public Sub GoForward()
            If historyIndex < 0 OrElse historyIndex >= history.Count - 1 Then Throw New InvalidOperationException("There is no page to go forward to.")
            LoadPage(history(historyIndex + 1), historyIndex + 1, True)
        End Sub

        Public Sub [Stop]()
            If loader IsNot Nothing Then
                loader.CancelAsync()
                loader = Nothing
                RaiseEvent StatusTextChange(Me, New DWebBrowserEvents2_StatusTextChangeEvent("Stopped"))
            End If
        End Sub

        ' Reloads the current page (every level loads afresh; the stand-in keeps no cache).
        Public Sub Refresh2(ByRef Level As Object)
            ' The IE control raises no DocumentComplete after a refresh. Here the reload ends in
            ' Loaded or Failed, and so it raises DocumentComplete again.
            If historyIndex >= 0 Then LoadPage(history(historyIndex), historyIndex, False)
        End Sub

        ' OLECMDID_ZOOM: a level 0 to 4 in pvaIn sets the text size; pvaOut gets the level in force.
        Public Sub ExecWB(ByVal cmdID As SHDocVw.OLECMDID, ByVal cmdexecopt As SHDocVw.OLECMDEXECOPT, ByRef pvaIn As Object, ByRef pvaOut As Object)
            ' cmdexecopt is ignored, and any command but zoom throws. The IE control carries out
            ' many other commands, such as printing or copying.
            If cmdID <> SHDocVw.OLECMDID.OLECMDID_ZOOM Then Throw New NotSupportedException("Only the zoom command is supported.")
            If pvaIn IsNot Nothing AndAlso Not IsDBNull(pvaIn) Then
                Dim level As Integer = CInt(pvaIn)
                If level < 0 OrElse level >= ZoomSizes.Length Then Throw New ArgumentOutOfRangeException("pvaIn", "The zoom level runs from 0 to 4.")
                zoom = level
                page.Font = New Font(page.Font.FontFamily, ZoomSizes(zoom))
            End If
            pvaOut = zoom
        End Sub

#Region " Loading "

        ' A path becomes a file: URL, an address without a scheme an http one, as IE takes them.
        Private Shared Function FullURL(ByVal url As String) As String
            url = url.Trim
            If url.StartsWith("/") OrElse url.StartsWith("\") OrElse Regex.IsMatch(url, "^[A-Za-z]:[\\/]") OrElse File.Exists(url) Then
                Return New Uri(Path.GetFullPath(url)).AbsoluteUri
            End If
            If url.Contains("://") OrElse Regex.IsMatch(url, "^(about|file|mailto|javascript):", RegexOptions.IgnoreCase) Then Return url
            Return "http://" & url
        End Function

        ' entry: the history place the page takes, or -1 for a new one after the current page.
        Private Sub LoadPage(ByVal url As String, ByVal entry As Integer, ByVal announce As Boolean)
            Dim address As Uri = Nothing

            If announce Then
                Dim e As New DWebBrowserEvents2_BeforeNavigate2Event(url)
                RaiseEvent BeforeNavigate2(Me, e)
                If e.cancel Then Exit Sub
            End If
            [Stop]()
            RaiseEvent StatusTextChange(Me, New DWebBrowserEvents2_StatusTextChangeEvent("Opening page " & url & "..."))

            ' Except over http and https, the page loads before Navigate returns, so NavigateError
            ' or DocumentComplete is raised inside the call. The IE control raises them later,
            ' from the message loop.
            If Not Uri.TryCreate(url, UriKind.Absolute, address) Then
                Failed(url, entry, 0, "The address is not valid.")
            ElseIf address.Scheme = "about" Then
                Loaded(url, entry, New Byte() {}, "text/html")
            ElseIf address.IsFile Then
                Dim content As Byte()
                Try
                    content = File.ReadAllBytes(address.LocalPath)
                Catch ex As Exception
                    Failed(url, entry, 0, ex.Message)
                    Exit Sub
                End Try
                Loaded(url, entry, content, "")
            ElseIf address.Scheme = Uri.UriSchemeHttp OrElse address.Scheme = Uri.UriSchemeHttps Then
                loader = New WebClient
                AddHandler loader.DownloadDataCompleted, AddressOf loader_DownloadDataCompleted
                loader.DownloadDataAsync(address, New Object() {url, entry})
            Else
                ' Other schemes fail here. One example is mailto, which the IE control hands to
                ' the mail program.
                Failed(url, entry, 0, "The stand-in browser opens only files and http pages.")
            End If
        End Sub

        Private Sub loader_DownloadDataCompleted(ByVal sender As Object, ByVal e As DownloadDataCompletedEventArgs)
            Dim client As WebClient = CType(sender, WebClient)
            Dim state As Object() = CType(e.UserState, Object())

            client.Dispose()
            ' A stopped or superseded load shows nothing.
            If e.Cancelled OrElse client IsNot loader Then Exit Sub
            loader = Nothing
            If e.Error IsNot Nothing Then
                Dim status As Integer = 0
                Dim web As WebException = TryCast(e.Error, WebException)
                If web IsNot Nothing AndAlso TypeOf web.Response Is HttpWebResponse Then status = CInt(CType(web.Response, HttpWebResponse).StatusCode)
                Failed(CStr(state(0)), CInt(state(1)), status, e.Error.Message)
            Else
                Loaded(CStr(state(0)), CInt(state(1)), e.Result, client.ResponseHeaders(HttpResponseHeader.ContentType))
            End If
        End Sub

        Private Sub Loaded(ByVal url As String, ByVal entry As Integer, ByVal content As Byte(), ByVal contentType As String)
            Dim text As String = Decode(content, contentType)
            ShowPage(url, entry, New mshtml.HTMLDocument(text, url, IsMarkup(text, contentType)))
            RaiseEvent DocumentComplete(Me, New DWebBrowserEvents2_DocumentCompleteEvent(url))
            RaiseEvent StatusTextChange(Me, New DWebBrowserEvents2_StatusTextChangeEvent("Done"))
        End Sub

        ' As IE does, an error page takes the address unless a NavigateError handler cancels it.
        Private Sub Failed(ByVal url As String, ByVal entry As Integer, ByVal statusCode As Integer, ByVal problem As String)
            Dim e As New DWebBrowserEvents2_NavigateErrorEvent(url, statusCode)
            RaiseEvent NavigateError(Me, e)
            If e.cancel Then Exit Sub
            ShowPage(url, entry, New mshtml.HTMLDocument("<html><head><title>Cannot display the page</title></head><body><p>The page " & _
                WebUtility.HtmlEncode(url) & " cannot be displayed.</p><p>" & WebUtility.HtmlEncode(problem) & "</p></body></html>", url, True))
            RaiseEvent DocumentComplete(Me, New DWebBrowserEvents2_DocumentCompleteEvent(url))
            RaiseEvent StatusTextChange(Me, New DWebBrowserEvents2_StatusTextChangeEvent(""))
        End Sub

        Private Sub ShowPage(ByVal url As String, ByVal entry As Integer, ByVal document As mshtml.HTMLDocument)
            If entry < 0 Then
                history.RemoveRange(historyIndex + 1, history.Count - historyIndex - 1)
                history.Add(url)
                historyIndex = history.Count - 1
            Else
                historyIndex = entry
            End If
            _locationURL = url
            _document = document
            page.Text = document.Text.Replace(vbCrLf, vbLf).Replace(vbLf, vbCrLf)
            linkList.Items.Clear()
            For Each link As mshtml.HTMLElement In document.Links
                linkList.Items.Add(If(link.innerText = "", link.href, link.innerText & "  (" & link.href & ")"))
            Next
            linkList.Visible = linkList.Items.Count > 0
        End Sub

        ' The charset that the server, a BOM, or the page's own meta or XML declaration names; else UTF-8.
        Private Shared Function Decode(ByVal content As Byte(), ByVal contentType As String) As String
            Dim encoding As Encoding = New UTF8Encoding(False)
            Dim charset As Match = Regex.Match(contentType & "", "charset=[""']?([\w.:-]+)", RegexOptions.IgnoreCase)
            If Not charset.Success Then
                charset = Regex.Match(Encoding.ASCII.GetString(content, 0, Math.Min(content.Length, 1024)), "(?:charset|encoding)\s*=\s*[""']?([\w.:-]+)", RegexOptions.IgnoreCase)
            End If
            If charset.Success Then
                Try
                    encoding = Encoding.GetEncoding(charset.Groups(1).Value)
                Catch
                End Try
            End If
            Using reader As New StreamReader(New MemoryStream(content), encoding, True)
                Return reader.ReadToEnd
            End Using
        End Function

        ' HTML is read tag by tag; a feed, other XML or plain text is shown as it is.
        Private Shared Function IsMarkup(ByVal text As String, ByVal contentType As String) As Boolean
            contentType = LCase(contentType & "")
            If contentType.Contains("html") Then Return True
            If contentType.Contains("xml") OrElse contentType.Contains("plain") Then Return False
            Dim root As String = LCase(Regex.Match(text, "<([A-Za-z][\w:.-]*)").Groups(1).Value)
            If root = "" OrElse root = "rss" OrElse root = "feed" OrElse root = "rdf:rdf" OrElse root = "opml" Then Return False
            Return Not (text.TrimStart.StartsWith("<?xml") AndAlso root <> "html")
        End Function

#End Region

#Region " Links "

        Private Function SelectedLink() As mshtml.HTMLElement
            If _document Is Nothing OrElse linkList.SelectedIndex < 0 OrElse linkList.SelectedIndex >= _document.Links.Count Then Return Nothing
            Return _document.Links(linkList.SelectedIndex)
        End Function

        ' Choosing a link shows its address in the status text, as pointing at it in IE does.
        Private Sub linkList_SelectedIndexChanged(ByVal sender As Object, ByVal e As EventArgs)
            Dim link As mshtml.HTMLElement = SelectedLink()
            If link IsNot Nothing Then RaiseEvent StatusTextChange(Me, New DWebBrowserEvents2_StatusTextChangeEvent(link.href))
        End Sub

        Private Sub linkList_DoubleClick(ByVal sender As Object, ByVal e As EventArgs)
            FollowLink(SelectedLink())
        End Sub

        Private Sub linkList_KeyDown(ByVal sender As Object, ByVal e As KeyEventArgs)
            If e.KeyCode = Keys.Enter Then FollowLink(SelectedLink())
        End Sub

        ' A link with target _blank asks NewWindow2 first and, unless cancelled, opens in a new window.
        Private Sub FollowLink(ByVal link As mshtml.HTMLElement)
            Dim address As Uri = Nothing
            If link Is Nothing OrElse Not Uri.TryCreate(New Uri(_locationURL), link.href, address) Then Exit Sub
            ' No script runs here, so a javascript: link does nothing, where the IE control would
            ' run it.
            If address.Scheme = "javascript" Then Exit Sub
            Dim target As String = LCase(link.GetAttribute("target"))
            If target = "_blank" OrElse target = "_new" Then
                Dim e As New DWebBrowserEvents2_NewWindow2Event
                RaiseEvent NewWindow2(Me, e)
                If e.cancel Then Exit Sub
                Dim window As New Form
                Dim browser As New AxWebBrowser
                browser.Dock = DockStyle.Fill
                window.Size = New Size(640, 480)
                window.Text = address.AbsoluteUri
                window.Controls.Add(browser)
                window.Show()
                browser.Navigate(address.AbsoluteUri)
            Else
                Navigate(address.AbsoluteUri)
            End If
        End Sub

#End Region

    End Class

    ''' <summary>
    ''' Unlike the IE control's event object, this one has no pDisp, flags, targetFrameName,
    ''' postData or headers.
    ''' </summary>
    Public Class DWebBrowserEvents2_BeforeNavigate2Event
        Public uRL As String
        Public cancel As Boolean

        Public Sub New(ByVal uRL As String)
            Me.uRL = uRL
        End Sub
    End Class

    ''' <summary>
    ''' The IE control also passes pDisp, the frame that finished, and raises this event once per
    ''' frame. With no frames here, it comes once per page.
    ''' </summary>
    Public Class DWebBrowserEvents2_DocumentCompleteEvent
        Public uRL As String

        Public Sub New(ByVal uRL As String)
            Me.uRL = uRL
        End Sub
    End Class

    ' statusCode: the HTTP status, or 0 where the page could not be reached or read.
    Public Class DWebBrowserEvents2_NavigateErrorEvent
        ''' <summary>
        ''' Where the page cannot be reached, the IE control puts an INET_E error code in
        ''' statusCode. It also passes pDisp and the frame name, which this class lacks.
        ''' </summary>
        Public uRL As String
        Public statusCode As Integer
        Public cancel As Boolean

        Public Sub New(ByVal uRL As String, ByVal statusCode As Integer)
            Me.uRL = uRL
            Me.statusCode = statusCode
        End Sub
    End Class

    ''' <summary>
    ''' The IE control also passes ppDisp, through which a handler can supply the browser for the
    ''' new window. Here only cancel can be set.
    ''' </summary>
    Public Class DWebBrowserEvents2_NewWindow2Event
        Public cancel As Boolean
    End Class

    Public Class DWebBrowserEvents2_StatusTextChangeEvent
        Public text As String

        Public Sub New(ByVal text As String)
            Me.text = text
        End Sub
    End Class

End Namespace
