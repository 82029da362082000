' RSSSubscribe's jobs, each run from the program's start as a user would, and the faults they rest on.
' One collection: the programs share the display, the clipboard and the aggregator pipe's name.
<Collection("RSSSubscribe windows")>
Public Class SubscribeTests

    ''' <summary>
    ''' Starts the program with no arguments and answers Yes to its install question. It then
    ''' dismisses the success box and expects the program to end by itself within 15 seconds.
    ''' </summary>
    Private Shared Sub Install(ByVal ui As Ui)
        Dim program As Process = ui.Start()
        Ui.Click("^Yes$")
        Assert.NotEqual("", Ui.Window("has been installed successfully"))
        Ui.Click("^OK$")
        Assert.True(program.WaitForExit(15000))
    End Sub

    <Fact>
    Public Sub NoArgumentsInstallsThenSaysAlreadyInstalled()
        Using ui As New Ui
            Install(ui)
            ' Mono's registry is a folder tree under Home's registry folder, with each key's
            ' values in a values.xml file.
            Dim classes As String = Path.Combine(ui.Home, "registry", "ClassesRoot")
            Assert.Contains("rss.feed", File.ReadAllText(Path.Combine(classes, ".rss", "values.xml")))
            ' The feed protocol's open command is expected to pass FEED and the link to the
            ' program.
            Assert.Contains("RSSSub~1.exe FEED %1", File.ReadAllText(Path.Combine(classes, "feed", "shell", "open", "command", "values.xml")))
            ' A second start with no arguments is expected only to report that everything is
            ' already installed.
            ui.Start()
            Assert.NotEqual("", Ui.Window("already installed correctly"))
        End Using
    End Sub

    <Fact>
    Public Sub NoToAMissingKeyDoesNotSayInstalled()
        Using ui As New Ui
            Install(ui)
            ' Emptying one key's values.xml makes the install incomplete. The next start is
            ' expected to ask again, and answering No must not claim success.
            File.WriteAllText(Path.Combine(ui.Home, "registry", "ClassesRoot", "mime", "database", "content type", "application", "atom+xml", "values.xml"), "<values></values>")
            Dim program As Process = ui.Start()
            Ui.Click("^No$")
            Assert.NotEqual("", Ui.Window("has not been fully installed"))
            Ui.Click("^OK$")
            Assert.True(program.WaitForExit(15000))
        End Using
    End Sub

    <Fact>
    Public Sub FileShowsTitleAndFeedAddress()
        Using ui As New Ui, site As New Pages
            ' The home page lists two feeds: each is fetched and the one whose title matches is taken.
            site.Page("/") = "<html><head><link rel=""alternate"" type=""application/rss+xml"" href=""" & site.Address & "other.rss"">" & _
                             "<link rel=""alternate"" type=""application/rss+xml"" href=""" & site.Address & "one.rdf""></head></html>"
            ' "Other" does not match the feed's title, so the one.rdf link is expected to be
            ' chosen.
            site.Page("/other.rss") = "<rss version=""2.0""><channel><title>Other</title></channel></rss>"
            ' Each row holds file content, the expected window text and the expected address
            ' suffix. The RSS 2.0 and Atom rows carry self links; the RDF row links only to the
            ' site's home page.
            Dim feeds(,) As String = { _
                {"<rss version=""2.0"" xmlns:atom=""http://www.w3.org/2005/Atom""><channel><title>Two</title><link>http://two.example/</link>" & _
                 "<atom:link rel=""self"" href=""" & site.Address & "two.rss""/></channel></rss>", "RSS feed: 'Two'", "two.rss"}, _
                {"<rdf:RDF xmlns:rdf=""http://www.w3.org/1999/02/22-rdf-syntax-ns#"" xmlns=""http://purl.org/rss/1.0/"">" & _
                 "<channel><title>One</title><link>" & site.Address & "</link></channel></rdf:RDF>", "RSS feed: 'One'", "one.rdf"}, _
                {"<feed xmlns=""http://www.w3.org/2005/Atom""><title>Three</title><link rel=""self"" href=""" & site.Address & "three.xml""/></feed>", _
                 "Atom feed: 'Three'", "three.xml"}}
            ' Only one.rdf has to be served for the feeds, because the other two addresses are
            ' expected to come from their self links.
            site.Page("/one.rdf") = feeds(1, 0)
            For i As Integer = 0 To 2
                ' Feed files go under Home, so Ui's Dispose removes them with it.
                Dim feedFile As String = Path.Combine(ui.Home, "feed" & i & ".rss")
                File.WriteAllText(feedFile, feeds(i, 0))
                Dim program As Process = ui.Start("FILE", feedFile)
                Assert.NotEqual("", Ui.Window(feeds(i, 1)))
                ' ClipboardText polls until the expected address shows up, or for up to 30
                ' seconds.
                Assert.Equal(site.Address & feeds(i, 2), Ui.ClipboardText(site.Address & feeds(i, 2)))
                ' The shipped list of aggregators loads without its problem box.
                Assert.Equal("", Ui.Window("^WELTENOR RSS Subscriber$", 2))
                program.Kill()
                program.WaitForExit()
            Next
        End Using
    End Sub

    <Fact>
    Public Sub FeedLinkShowsHttpAddress()
        Using ui As New Ui
            For Each link As String In New String() {"feed://127.0.0.1:9/a.xml", "feed:http://127.0.0.1:9/b.xml"}
                Dim program As Process = ui.Start("FEED", link)
                Assert.Equal("http://127.0.0.1:9/" & link.Substring(link.Length - 5), Ui.ClipboardText("http://127.0.0.1:9/" & link.Substring(link.Length - 5)))
                program.Kill()
                program.WaitForExit()
            Next
            ' A value that is not a link is expected to raise the Invalid feed URL box.
            ui.Start("FEED", "nonsense")
            Assert.NotEqual("", Ui.Window("^Invalid feed URL$"))
        End Using
    End Sub

    <Fact>
    Public Sub UrlAndBareAddressGetHttp()
        Using ui As New Ui
            Dim program As Process = ui.Start("URL", "127.0.0.1:9/c.xml")
            Assert.Equal("http://127.0.0.1:9/c.xml", Ui.ClipboardText("http://127.0.0.1:9/c.xml"))
            program.Kill()
            program.WaitForExit()
            ui.Start("127.0.0.1:9/d.xml")
            Assert.Equal("http://127.0.0.1:9/d.xml", Ui.ClipboardText("http://127.0.0.1:9/d.xml"))
        End Using
    End Sub

    <Fact>
    Public Sub NotepadAboutAndExitDeletingTempFiles()
        Using ui As New Ui, site As New Pages
            Dim feedFile As String = Path.Combine(ui.Home, "five.rss")
            File.WriteAllText(feedFile, "<rss version=""2.0"" xmlns:atom=""http://www.w3.org/2005/Atom""><channel><title>Five</title>" & _
                              "<atom:link rel=""self"" href=""http://127.0.0.1:9/five.rss""/></channel></rss>")
            Dim program As Process = ui.Start("FILE", feedFile)
            Ui.Click("^Show page in Notepad$")
            Assert.NotEqual("", Ui.Window("^five.rss.xml - Notepad$"))
            Ui.Click("^About this utility$")
            Assert.NotEqual("", Ui.Window("^RSS Feed Subscriber version 1.7$"))
            Ui.Click("^OK$")
            ' The page file exists while the program runs, and Exit is expected to delete it.
            Assert.Single(Directory.GetFiles(ui.Home, "five.rss.xml", SearchOption.AllDirectories))
            Ui.Click("^Exit$")
            Assert.True(program.WaitForExit(15000))
            Assert.Empty(Directory.GetFiles(ui.Home, "five.rss.xml", SearchOption.AllDirectories))

            ' A feed link's page is fetched at the first click only (a fetch after that fails), and each
            ' click opens it in a Notepad of its own.
            site.Page("/six.rss") = "<rss version=""2.0""><channel><title>Six</title></channel></rss>"
            ' The page is removed after each click, so only the first fetch can succeed, yet every
            ' click is expected to open a new Notepad.
            Dim linked As Process = ui.Start("FEED", "feed:" & site.Address & "six.rss")
            For i As Integer = 1 To 3
                Ui.Click("^Show page in Notepad$")
                Assert.NotEqual("", Ui.Window("^Feed.xml - Notepad$"))
                ' Unmapping the last Notepad lets the next search find only the window from the
                ' next click.
                Ui.Hide("^Feed.xml - Notepad$")
                site.Page.Clear()
            Next

            ' Closing the window from its title bar ends the program as Exit does.
            Ui.CloseByTitleBar("^Subscribe to an RSS feed$")
            ' Closing from the title bar must also delete the Feed.xml copies.
            Assert.True(linked.WaitForExit(15000))
            Assert.Empty(Directory.GetFiles(ui.Home, "Feed.xml", SearchOption.AllDirectories))
        End Using
    End Sub

    <Fact>
    Public Sub AddWithNoAggregatorListAsksForOne()
        Using ui As New Ui
            Dim listFolder As String = Path.Combine(ui.Home, ".config", "WELTENOR", "RSSA")
            Directory.CreateDirectory(listFolder)
            ' The aggregator list is placed where the program looks under XDG_CONFIG_HOME, but its
            ' content is not XML. The first OK dismisses the box the start shows.
            File.WriteAllText(Path.Combine(listFolder, "AggregatorList.xml"), "not a list")
            ui.Start("URL", "127.0.0.1:9/e.xml")
            Ui.Click("^OK$")
            ' With no usable list, Add is expected to ask for an aggregator.
            Ui.Click("^Add feed to selected aggregator$")
            Assert.NotEqual("", Ui.Window("^Need an aggregator$"))
        End Using
    End Sub

    <Fact>
    Public Sub AtomFeedFoundThroughItsHomePage()
        Using site As New Pages
            site.Page("/") = "<html><head><link rel=""alternate"" type=""application/atom+xml"" href=""/other.xml"">" & _
                             "<link rel=""alternate"" type=""application/atom+xml"" href=""/atom.xml""></head></html>"
            site.Page("/other.xml") = "<feed xmlns=""http://www.w3.org/2005/Atom""><title>Other</title></feed>"
            site.Page("/atom.xml") = "<feed xmlns=""http://www.w3.org/2005/Atom""><title>Atom</title></feed>"
            Dim feed As New XmlDocument
            ' The feed has only an alternate link to the site's home page. GetFeedURL is expected
            ' to fetch both Atom links there and take the one whose title is "Atom".
            feed.LoadXml("<feed xmlns=""http://www.w3.org/2005/Atom""><title>Atom</title><link rel=""alternate"" href=""" & site.Address & """/></feed>")
            Dim found As String = Nothing
            ' A failure shows a message box, which keeps the worker waiting until it is closed.
            Dim worker As New Thread(Sub() found = RSSSubscribe.Module1.GetFeedURL(feed, "ATOM", "Atom"))
            worker.IsBackground = True
            ' STA is set so that any message box GetFeedURL shows can run on this worker.
            worker.SetApartmentState(ApartmentState.STA)
            worker.Start()
            ' After 30 seconds every open form is closed on its own thread through Invoke, so the
            ' worker can finish. In that case found stays Nothing and the assertion fails.
            If Not worker.Join(30000) Then
                For Each box As Form In Application.OpenForms.Cast(Of Form).ToArray()
                    box.Invoke(New MethodInvoker(AddressOf box.Close))
                Next
            End If
            Assert.Equal(site.Address & "atom.xml", found)
        End Using
    End Sub

End Class
