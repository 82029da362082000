' Stand-in for the IE browser control's document model (mshtml), which is not to be had here.
' It is no renderer: HTMLDocument reads the loaded text tag by tag, one element per opening tag,
' with only the members that the aggregator calls (title, location, all; tagName, type, href,
' title, innerText).
Namespace mshtml

    Public Class HTMLDocument
        Private Shared ReadOnly VoidTags As String() = {"area", "base", "br", "col", "embed", "hr", "img", "input", "link", "meta", "param", "source", "wbr"}
        Private Shared ReadOnly BlockTags As String() = {"address", "blockquote", "br", "dd", "div", "dl", "dt", "form", "h1", "h2", "h3", "h4", "h5", "h6", "hr", "li", "ol", "p", "pre", "table", "td", "th", "title", "tr", "ul"}
        Private Shared ReadOnly TagPattern As New Regex("\G<(/?)([A-Za-z][\w:.-]*)((?:[^>""']|""[^""]*""|'[^']*')*)>")
        Private Shared ReadOnly AttributePattern As New Regex("([^\s=/]+)(?:\s*=\s*(?:""([^""]*)""|'([^']*)'|([^\s>]+)))?")

        Private ReadOnly _all As New HTMLElementCollection
        Private ReadOnly _location As HTMLLocation
        Private _title As String = ""
        ' The text that the stand-in shows, and the page's <a href> elements.
        Friend ReadOnly Text As String
        Friend ReadOnly Links As New List(Of HTMLElement)

        ' asMarkup False (a feed, XML or plain text) keeps the text as it is, as IE shows an XML file:
        ' one root element whose innerText is the whole source.
        Friend Sub New(ByVal source As String, ByVal url As String, ByVal asMarkup As Boolean)
            _location = New HTMLLocation(url)
            If Not asMarkup Then
                Dim root As New HTMLElement("html", "")
                root.Content.Append(source)
                _all.Items.Add(root)
                Text = source
                Exit Sub
            End If
            Parse(source)
            Dim body As HTMLElement = Nothing
            For Each element As HTMLElement In _all.Items
                If element.tagName = "TITLE" AndAlso _title = "" Then _title = element.innerText
                If element.tagName = "BODY" AndAlso body Is Nothing Then body = element
                If element.tagName = "A" AndAlso element.href <> "" Then Links.Add(element)
            Next
            If body Is Nothing Then body = _all.Items(0)
            Text = body.innerText
        End Sub

        Public ReadOnly Property title() As String
            Get
                Return _title
            End Get
        End Property

        Public ReadOnly Property location() As HTMLLocation
            Get
                Return _location
            End Get
        End Property

        Public ReadOnly Property all() As HTMLElementCollection
            Get
                Return _all
            End Get
        End Property

        Private Sub Parse(ByVal source As String)
            Dim open As New List(Of HTMLElement)
            Dim pos As Integer = 0
            Dim lt, tagEnd As Integer
            Dim tag As Match
            Dim name As String
            Dim element As HTMLElement

            ' A page without an <html> tag still gets a root element holding the whole page.
            tag = Regex.Match(source, "<([A-Za-z][\w:.-]*)")
            If Not tag.Success OrElse tag.Groups(1).Value.ToLower <> "html" Then
                element = New HTMLElement("html", "")
                _all.Items.Add(element)
                open.Add(element)
            End If

            Do While pos < source.Length
                lt = source.IndexOf("<"c, pos)
                If lt < 0 Then lt = source.Length
                AddText(open, source.Substring(pos, lt - pos))
                If lt >= source.Length Then Exit Do
                pos = lt + 1

                If String.CompareOrdinal(source, lt, "<!--", 0, 4) = 0 Then
                    tagEnd = source.IndexOf("-->", lt + 4)
                    pos = If(tagEnd < 0, source.Length, tagEnd + 3)
                    Continue Do
                End If
                If lt + 1 < source.Length AndAlso (source(lt + 1) = "!"c OrElse source(lt + 1) = "?"c) Then
                    tagEnd = source.IndexOf(">"c, lt)
                    pos = If(tagEnd < 0, source.Length, tagEnd + 1)
                    Continue Do
                End If

                tag = TagPattern.Match(source, lt)
                If Not tag.Success Then
                    AddText(open, "<")
                    Continue Do
                End If
                pos = lt + tag.Length
                name = tag.Groups(2).Value.ToLower

                If tag.Groups(1).Value = "/" Then
                    For i As Integer = open.Count - 1 To 0 Step -1
                        If open(i).tagName = name.ToUpper Then
                            open.RemoveRange(i, open.Count - i)
                            Exit For
                        End If
                    Next
                    If Array.IndexOf(BlockTags, name) >= 0 Then AddText(open, vbLf)
                    Continue Do
                End If

                element = New HTMLElement(name, tag.Groups(3).Value)
                _all.Items.Add(element)
                If Array.IndexOf(BlockTags, name) >= 0 Then AddText(open, vbLf)
                ' Script and style text is skipped and no script is run, whereas IE runs the
                ' script while it parses the page.
                If name = "script" OrElse name = "style" Then
                    ' Their text is code, not page text.
                    tagEnd = source.IndexOf("</" & name, pos, StringComparison.OrdinalIgnoreCase)
                    pos = If(tagEnd < 0, source.Length, tagEnd)
                ElseIf Array.IndexOf(VoidTags, name) < 0 AndAlso Not tag.Groups(3).Value.EndsWith("/") Then
                    ' Elements close only at a matching end tag, so an unclosed p or li keeps
                    ' taking the text that follows. IE's parser closes such elements itself when
                    ' the next one starts.
                    open.Add(element)
                End If
            Loop
        End Sub

        Private Shared Sub AddText(ByVal open As List(Of HTMLElement), ByVal text As String)
            If text = "" Then Exit Sub
            If text <> vbLf Then text = WebUtility.HtmlDecode(Regex.Replace(text, "\s+", " "))
            For Each element As HTMLElement In open
                element.Content.Append(text)
            Next
        End Sub

        Friend Shared Function ReadAttributes(ByVal text As String) As Dictionary(Of String, String)
            Dim attributes As New Dictionary(Of String, String)(StringComparer.OrdinalIgnoreCase)
            For Each attribute As Match In AttributePattern.Matches(text)
                If Not attributes.ContainsKey(attribute.Groups(1).Value) Then
                    attributes.Add(attribute.Groups(1).Value, WebUtility.HtmlDecode(attribute.Groups(2).Value & attribute.Groups(3).Value & attribute.Groups(4).Value))
                End If
            Next
            Return attributes
        End Function

    End Class

    ' document.all: Item gives Nothing past the end, as IE's collection does.
    Public Class HTMLElementCollection
        Friend ReadOnly Items As New List(Of HTMLElement)

        Default Public ReadOnly Property Item(ByVal index As Integer) As HTMLElement
            Get
                If index < 0 OrElse index >= Items.Count Then Return Nothing
                Return Items(index)
            End Get
        End Property

        Public ReadOnly Property length() As Integer
            Get
                Return Items.Count
            End Get
        End Property
    End Class

    Public Class HTMLElement
        Private ReadOnly _tagName As String
        Private ReadOnly attributes As Dictionary(Of String, String)
        Friend ReadOnly Content As New StringBuilder

        Friend Sub New(ByVal name As String, ByVal attributeText As String)
            _tagName = name.ToUpper
            attributes = HTMLDocument.ReadAttributes(attributeText)
        End Sub

        Friend Function GetAttribute(ByVal name As String) As String
            Dim value As String = Nothing
            If attributes.TryGetValue(name, value) Then Return value
            Return ""
        End Function

        Public ReadOnly Property tagName() As String
            Get
                Return _tagName
            End Get
        End Property

        Public ReadOnly Property [type]() As String
            Get
                Return GetAttribute("type")
            End Get
        End Property

        ' The attribute as the page writes it, relative or not.
        Public ReadOnly Property href() As String
            Get
                ' IE's href gives the address already resolved against the page. Here callers must
                ' resolve it themselves, as FollowLink does against LocationURL.
                Return GetAttribute("href")
            End Get
        End Property

        Public ReadOnly Property title() As String
            Get
                Return GetAttribute("title")
            End Get
        End Property

        ' The element's text without tags: blank runs as one space, one line per block.
        Public ReadOnly Property innerText() As String
            Get
                Dim lines As New List(Of String)
                For Each line As String In Content.ToString.Split(ControlChars.Lf)
                    line = line.Trim
                    If line <> "" OrElse (lines.Count > 0 AndAlso lines(lines.Count - 1) <> "") Then lines.Add(line)
                Next
                Return String.Join(vbCrLf, lines.ToArray).Trim
            End Get
        End Property
    End Class

    Public Class HTMLLocation
        Private ReadOnly address As Uri

        Friend Sub New(ByVal url As String)
            If Not Uri.TryCreate(url, UriKind.Absolute, address) Then address = New Uri("about:blank")
        End Sub

        Public ReadOnly Property hostname() As String
            Get
                Return address.Host
            End Get
        End Property

        Public ReadOnly Property pathname() As String
            Get
                Return address.AbsolutePath
            End Get
        End Property
    End Class

    ' A page's window and its event object. The stand-in runs no script, so none raises errors.
    Public Class HTMLWindow2
    End Class

    Public Class DispHTMLWindow2
        Inherits HTMLWindow2
        Private ReadOnly _event As New HTMLEventObj

        Public ReadOnly Property [event]() As HTMLEventObj
            Get
                Return _event
            End Get
        End Property
    End Class

    Public Class HTMLEventObj
        Public returnValue As Object
    End Class

End Namespace
