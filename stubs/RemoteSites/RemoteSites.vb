' Stand-in for the remote sites the programs call and that can't be had here: the weather
' service at xoap.weather.com (RSSAggregator's weather) and the list of aggregators at
' www.QuadeVik.example (RSSSubscribe's "Update list of aggregators"). It listens on 127.0.0.1
' and answers as an HTTP proxy would; the programs reach it through their proxy settings.
' Every answer is made from the data files in the RemoteSites folder beside it: Weather.xml and
' AggregatorList.xml.
'
'   mono RemoteSites.exe [port]        (port 8089 when none is given)

Public Module Server

    Public dataFolder As String = IO.Path.Combine(AppDomain.CurrentDomain.BaseDirectory, "RemoteSites")

    Public Sub Main(ByVal args() As String)
        Dim port As Integer = 8089
        If args.Length > 0 Then port = CInt(args(0))
        Start(port)
        Console.WriteLine("Remote sites stand-in listening on 127.0.0.1:" & port)
        Thread.Sleep(Timeout.Infinite)
    End Sub

    ''' <summary>
    ''' Starts listening on 127.0.0.1 and answers each connection on its own thread.
    ''' </summary>
    Public Function Start(ByVal port As Integer) As TcpListener
        Dim listener As New TcpListener(IPAddress.Loopback, port)
        listener.Start()
        Dim acceptThread As New Thread(AddressOf AcceptLoop)
        acceptThread.IsBackground = True
        acceptThread.Start(listener)
        Return listener
    End Function

    Private Sub AcceptLoop(ByVal state As Object)
        Dim listener As TcpListener = CType(state, TcpListener)
        Do
            Dim client As TcpClient
            Try
                client = listener.AcceptTcpClient()
            Catch ex As Exception
                Exit Sub ' Stopped
            End Try
            Dim clientThread As New Thread(AddressOf Answer)
            clientThread.IsBackground = True
            clientThread.Start(client)
        Loop
    End Sub

    Private Sub Answer(ByVal state As Object)
        Dim client As TcpClient = CType(state, TcpClient)
        Try
            ' Each connection carries one request. Only the request line and its headers are read,
            ' and any body is left unread. The answer then closes the connection, so a client's
            ' keep-alive is not kept.
            Dim stream As NetworkStream = client.GetStream()
            Dim reader As New StreamReader(stream, Encoding.ASCII)
            ' Request line, e.g. "GET http://host/path?query HTTP/1.1", then headers up to a blank line
            Dim requestLine As String = reader.ReadLine()
            If requestLine Is Nothing Then Exit Sub
            Dim host As String = ""
            Dim header As String = reader.ReadLine()
            Do While header IsNot Nothing AndAlso header <> ""
                If header.ToLower.StartsWith("host:") Then host = header.Substring(5).Trim
                header = reader.ReadLine()
            Loop

            Dim parts() As String = requestLine.Split(" "c)
            Dim target As String = ""
            If parts.Length > 1 Then target = parts(1)
            ' A request sent straight to the stand-in carries only the path
            If target.StartsWith("/") Then target = "http://" & host & target

            Dim status As String = "200 OK"
            Dim body() As Byte = Nothing
            Dim url As Uri = Nothing
            ' Only GET is answered. An HTTP proxy passes other methods, such as POST or HEAD, on
            ' to the site, but here they get 400 Bad Request.
            If parts(0) <> "GET" OrElse Not Uri.TryCreate(target, UriKind.Absolute, url) Then
                status = "400 Bad Request"
            Else
                body = Lookup(url)
                If body Is Nothing Then status = "404 Not Found"
            End If
            If body Is Nothing Then body = Encoding.ASCII.GetBytes(status)
            Console.WriteLine(requestLine & " -> " & status)

            Dim head() As Byte = Encoding.ASCII.GetBytes("HTTP/1.1 " & status & vbCrLf & _
                "Content-Type: text/xml" & vbCrLf & _
                "Content-Length: " & body.Length & vbCrLf & _
                "Connection: close" & vbCrLf & vbCrLf)
            stream.Write(head, 0, head.Length)
            stream.Write(body, 0, body.Length)
            stream.Flush()
        Catch ex As Exception
            Console.WriteLine("Problem answering: " & ex.Message)
        Finally
            client.Close()
        End Try
    End Sub

    ''' <summary>
    ''' The answer for a URL, or Nothing where the stand-in knows no such page.
    ''' </summary>
    Public Function Lookup(ByVal url As Uri) As Byte()
        Dim path As String = url.AbsolutePath
        Select Case url.Host.ToLower
            Case "xoap.weather.com"
                If path = "/search/search" Then
                    Return Latin1(Search(QueryValue(url, "where")))
                ElseIf path.StartsWith("/weather/local/") Then
                    Return Latin1(Forecast(path.Substring(15), QueryValue(url, "cc"), QueryValue(url, "dayf")))
                End If
            Case "www.quadevik.example"
                If path = "/RSSA/AggregatorList.xml" Then
                    Return File.ReadAllBytes(IO.Path.Combine(dataFolder, "AggregatorList.xml"))
                End If
        End Select
        Return Nothing
    End Function

    ''' <summary>
    ''' Weather search: every place whose name (or id) holds all the words searched for.
    ''' </summary>
    Private Function Search(ByVal where As String) As XmlDocument
        Dim places As XmlDocument = LoadPlaces()
        Dim answer As New XmlDocument
        answer.AppendChild(answer.CreateElement("search"))
        answer.DocumentElement.SetAttribute("ver", places.DocumentElement.GetAttribute("ver"))
        Dim words() As String = where.ToLower.Split(New Char() {" "c, ","c}, StringSplitOptions.RemoveEmptyEntries)
        If words.Length = 0 Then Return answer

        Dim locNode As XmlNode
        For Each locNode In places.DocumentElement.SelectNodes("place/loc")
            Dim name As String = locNode.SelectSingleNode("dnam").InnerText
            Dim id As String = locNode.Attributes("id").Value
            Dim matches As Boolean = True
            For Each word As String In words
                If Not name.ToLower.Contains(word) AndAlso id.ToLower <> word Then matches = False
            Next
            If matches Then
                Dim found As XmlElement = answer.CreateElement("loc")
                found.SetAttribute("id", id)
                found.SetAttribute("type", "1")
                found.InnerText = name
                answer.DocumentElement.AppendChild(found)
            End If
        Next
        Return answer
    End Function

    ''' <summary>
    ''' A location's weather: its loc, current conditions where cc is asked and the first dayf days
    ''' of its forecast, dated from today. An unknown id gets an err.
    ''' </summary>
    Private Function Forecast(ByVal id As String, ByVal cc As String, ByVal dayf As String) As XmlDocument
        Dim places As XmlDocument = LoadPlaces()
        Dim answer As New XmlDocument
        Dim place As XmlNode = Nothing
        For Each locNode As XmlNode In places.DocumentElement.SelectNodes("place/loc")
            If locNode.Attributes("id").Value.ToLower = id.ToLower Then place = locNode.ParentNode
        Next
        If place Is Nothing Then
            answer.AppendChild(answer.CreateElement("error"))
            Dim errNode As XmlElement = answer.CreateElement("err")
            errNode.SetAttribute("type", "2")
            errNode.InnerText = "Invalid location provided."
            answer.DocumentElement.AppendChild(errNode)
            Return answer
        End If

        Dim timeNow As DateTime = Now()
        Dim lastUpdate As String = timeNow.ToString("M/d/yy h:mm tt", Globalization.CultureInfo.InvariantCulture) & " Local Time"
        answer.AppendChild(answer.CreateElement("weather"))
        answer.DocumentElement.SetAttribute("ver", places.DocumentElement.GetAttribute("ver"))
        answer.DocumentElement.AppendChild(answer.ImportNode(places.DocumentElement.SelectSingleNode("head"), True))
        Dim loc As XmlNode = answer.DocumentElement.AppendChild(answer.ImportNode(place.SelectSingleNode("loc"), True))
        AddChild(loc, "tm", timeNow.ToString("h:mm tt", Globalization.CultureInfo.InvariantCulture), False)

        If cc <> "" Then
            Dim ccNode As XmlNode = answer.DocumentElement.AppendChild(answer.ImportNode(place.SelectSingleNode("cc"), True))
            AddChild(ccNode, "lsup", lastUpdate, True)
        End If

        Dim days As Integer = 0
        Integer.TryParse(dayf, days)
        If days > 0 Then
            Dim dayfNode As XmlNode = answer.DocumentElement.AppendChild(answer.CreateElement("dayf"))
            AddChild(dayfNode, "lsup", lastUpdate, False)
            Dim dayNodes As XmlNodeList = place.SelectNodes("dayf/day")
            For d As Integer = 0 To Math.Min(days, dayNodes.Count) - 1
                Dim dayNode As XmlElement = CType(dayfNode.AppendChild(answer.ImportNode(dayNodes(d), True)), XmlElement)
                dayNode.SetAttribute("d", d.ToString)
                dayNode.SetAttribute("t", timeNow.AddDays(d).ToString("dddd", Globalization.CultureInfo.InvariantCulture))
                dayNode.SetAttribute("dt", timeNow.AddDays(d).ToString("MMM d", Globalization.CultureInfo.InvariantCulture))
            Next
        End If
        If places.DocumentElement.SelectSingleNode("lnks") IsNot Nothing Then
            answer.DocumentElement.AppendChild(answer.ImportNode(places.DocumentElement.SelectSingleNode("lnks"), True))
        End If
        Return answer
    End Function

    Private Sub AddChild(ByVal parent As XmlNode, ByVal name As String, ByVal text As String, ByVal first As Boolean)
        Dim child As XmlNode = parent.OwnerDocument.CreateElement(name)
        child.InnerText = text
        If first Then
            parent.PrependChild(child)
        Else
            parent.AppendChild(child)
        End If
    End Sub

    ' Read on every request, so a change to the file shows in the next answer
    Private Function LoadPlaces() As XmlDocument
        Dim places As New XmlDocument
        places.Load(IO.Path.Combine(dataFolder, "Weather.xml"))
        Return places
    End Function

    Private Function QueryValue(ByVal url As Uri, ByVal name As String) As String
        For Each pair As String In url.Query.TrimStart("?"c).Split("&"c)
            Dim equals As Integer = pair.IndexOf("="c)
            If equals > 0 AndAlso pair.Substring(0, equals).ToLower = name Then
                Return Uri.UnescapeDataString(pair.Substring(equals + 1).Replace("+", " "))
            End If
        Next
        Return ""
    End Function

    Private Function Latin1(ByVal answer As XmlDocument) As Byte()
        answer.InsertBefore(answer.CreateXmlDeclaration("1.0", "ISO-8859-1", Nothing), answer.DocumentElement)
        Return Encoding.GetEncoding("ISO-8859-1").GetBytes(answer.OuterXml)
    End Function

End Module
