Imports System.Web
Imports System.Net
Imports System.Text.RegularExpressions
Imports System.Xml
Imports System.IO
Imports System.Threading
Imports System.Text
Imports System.Environment
Imports Microsoft.Win32
Imports System.Windows.Forms
Imports System.Diagnostics

''' <summary>
''' Registers the .rss file type, the feed: protocol and four feed MIME types under
''' HKEY_CLASSES_ROOT when started with no arguments; otherwise it turns a FEED, URL, FILE or bare
''' command-line argument into a feed address. Each argument path fills the shared fields feedURL,
''' feedTitle, updateDescription and feedProvided, then shows the Main form modally and calls its
''' CloseDown. For FILE, the saved XML is classified as RSS 2, RSS 1 (RDF) or Atom. A start or self
''' link is used if present; otherwise GetFeedURL fetches the feed's home page through GetPageText,
''' collects its alternate link tags through GETURLFromLink and picks one by title. Unhandled
''' exceptions go to ErrorHandler, which logs them and ends the process.
''' </summary>
Module Module1

    ''' <summary>
    ''' Written into every error report by ErrorHandler so a log entry can be tied to the build that
    ''' produced it.
    ''' </summary>
    Public versionNumber As String = "1.7"
    ''' <summary>
    ''' Resolved feed address. Every argument branch of Main sets it before the Main form is shown.
    ''' GetFeedURL declares a local of the same name, so the module field changes only when Main
    ''' assigns GetFeedURL's return value.
    ''' </summary>
    Public feedURL As String
    ''' <summary>
    ''' Title taken from the saved feed on the FILE path only. It stays "" when the feed has no
    ''' title element, and GetFeedURL compares it exactly against candidate feed titles.
    ''' </summary>
    Public feedTitle As String
    ''' <summary>
    ''' Explanatory text assembled by Main before the Main form is shown. It is the only field whose
    ''' wording depends on which branch ran and, for FILE, on feed type and title.
    ''' </summary>
    Public updateDescription As String
    ''' <summary>
    ''' True for the FEED, URL and bare-argument paths, where the address came directly from the
    ''' command line. False for FILE, where the address was worked out from the downloaded feed.
    ''' </summary>
    Public feedProvided As Boolean
    ''' <summary>
    ''' Local path that follows the FILE keyword. It is loaded as XML, and it is the file handed to
    ''' OpenInNotepad when loading or recognising the feed fails.
    ''' </summary>
    Public feedFileName As String
    ''' <summary>
    ''' Message text set just before each Result form is created, covering install success, refusal,
    ''' and registry failure.
    ''' </summary>
    Public registrationResult As String
    ''' <summary>
    ''' Cache for GetTempFilesFolder. "" means no folder has been chosen yet. Once set, later calls
    ''' return it without touching the file system.
    ''' </summary>
    Public tempFilesFolder As String = ""
    Public aggregatorListFileName As String = ""
    Public aggregatorListFileNameCanBeOverridden As Boolean = False

    ''' <summary>
    ''' Windows Forms dialogs need a single-threaded apartment. Main uses the Command string to pick
    ''' one of five paths: install when empty, otherwise FEED, URL, FILE, or a bare address. Each
    ''' path ends by showing exactly one modal form and returning, or by ending the process.
    ''' </summary>
    <STAThread()> _
    Public Sub Main()
        ' Reused for whichever form a branch shows: Result after installation, or Main for a feed.
        ' Each use is disposed before the method returns.
        Dim NewEntryForm As Form
        ' Passed ByRef to every CheckChange call so the user is asked at most once. It turns True
        ' on the first Yes and afterwards decides which success message is shown.
        Dim AlreadyChecked As Boolean = False

        ' Both handlers are attached before any registry or network work, so an exception from any
        ' later step, UI thread or not, ends in ErrorHandler rather than the default crash dialog.
        AddHandler AppDomain.CurrentDomain.UnhandledException, AddressOf HandleUnhandledException
        AddHandler Application.ThreadException, AddressOf HandleThreadException
        ' An empty argument string means the program was launched directly rather than by the
        ' shell, so the registry associations are checked and repaired. Every block below follows
        ' one pattern: open the key writable, create it if missing, and overwrite its value if
        ' absent or different. Each write happens only after CheckChange consent, and a refusal
        ' exits immediately while earlier writes remain in place.
        If Trim(Command) = "" Then ' This is first time install or reinstall
            Try
                ' OpenSubKey with writable True returns Nothing for a missing key. Opening for
                ' writing needs write access to HKEY_CLASSES_ROOT, and a refusal throws into the
                ' Catch below.
                Dim subKey As RegistryKey = Registry.ClassesRoot.OpenSubKey(".rss", True)
                If subKey Is Nothing Then
                    ' Example: on a machine where every key and value already matches, CheckChange
                    ' is never called, AlreadyChecked stays False, and the "already installed"
                    ' message is shown without any registry write.
                    If CheckChange(AlreadyChecked) Then
                        subKey = Registry.ClassesRoot.CreateSubKey(".rss")
                    Else
                        Application.Exit()
                        Exit Sub
                    End If
                End If
                ' GetValue("") reads the key's default value. Mapping .rss to the rss.feed ProgID
                ' ties the extension to the open command and icon registered further down.
                If subKey.GetValue("") Is Nothing OrElse CStr(subKey.GetValue("")) <> "rss.feed" Then
                    If CheckChange(AlreadyChecked) Then
                        subKey.SetValue("", "rss.feed")
                    Else
                        Application.Exit()
                        Exit Sub
                    End If
                End If
                '*********************************************************************************
                subKey = Registry.ClassesRoot.OpenSubKey(".rss\\shell\\open\\command", True)
                ' Direct open command for the extension itself, kept identical to the one under
                ' rss.feed so either lookup route launches this program the same way.
                If subKey Is Nothing Then
                    If CheckChange(AlreadyChecked) Then
                        subKey = Registry.ClassesRoot.CreateSubKey(".rss\\shell\\open\\command")
                    Else
                        Application.Exit()
                        Exit Sub
                    End If
                End If
                ' The shell replaces %1 with the opened file's path. The FILE keyword in front
                ' lets Main's FILE branch recognise the call and strip four characters to recover
                ' that path.
                If subKey.GetValue("") Is Nothing OrElse CStr(subKey.GetValue("")) <> Application.StartupPath & "\RSSSub~1.exe FILE %1" Then
                    If CheckChange(AlreadyChecked) Then
                        subKey.SetValue("", Application.StartupPath & "\RSSSub~1.exe FILE %1")
                    Else
                        Application.Exit()
                        Exit Sub
                    End If
                End If
                '*********************************************************************************
                subKey = Registry.ClassesRoot.OpenSubKey(".rss\\DefaultIcon", True)
                ' DefaultIcon points at the executable, so .rss files show this program's own
                ' icon.
                If subKey Is Nothing Then
                    If CheckChange(AlreadyChecked) Then
                        subKey = Registry.ClassesRoot.CreateSubKey(".rss\\DefaultIcon")
                    Else
                        Application.Exit()
                        Exit Sub
                    End If
                End If
                If subKey.GetValue("") Is Nothing OrElse CStr(subKey.GetValue("")) <> (Application.StartupPath & "\RSSSub~1.exe") Then
                    If CheckChange(AlreadyChecked) Then
                        subKey.SetValue("", Application.StartupPath & "\RSSSub~1.exe")
                    Else
                        Application.Exit()
                        Exit Sub
                    End If
                End If
                '*********************************************************************************
                subKey = Registry.ClassesRoot.OpenSubKey("feed", True)
                ' The feed key makes feed: a URL scheme. Without the "URL Protocol" value set
                ' below, the shell would not treat feed: links as launchable through the open
                ' command registered under it.
                If subKey Is Nothing Then
                    If CheckChange(AlreadyChecked) Then
                        subKey = Registry.ClassesRoot.CreateSubKey("feed")
                    Else
                        Application.Exit()
                        Exit Sub
                    End If
                End If
                If subKey.GetValue("") Is Nothing OrElse CStr(subKey.GetValue("")) <> "feed: protocol" Then
                    If CheckChange(AlreadyChecked) Then
                        subKey.SetValue("", "feed: protocol")
                    Else
                        Application.Exit()
                        Exit Sub
                    End If
                End If
                ' The data of "URL Protocol" is compared and rewritten like every other value
                ' here, so a different existing string also counts as a needed change.
                If subKey.GetValue("URL Protocol") Is Nothing OrElse CStr(subKey.GetValue("URL Protocol")) <> "WELTENOR RSS Aggregator" Then
                    If CheckChange(AlreadyChecked) Then
                        subKey.SetValue("URL Protocol", "WELTENOR RSS Aggregator")
                    Else
                        Application.Exit()
                        Exit Sub
                    End If
                End If
                '*********************************************************************************
                subKey = Registry.ClassesRoot.OpenSubKey("feed\\shell\\open\\command", True)
                ' The FEED keyword followed by %1 delivers the whole clicked feed: address, scheme
                ' included, to Main's FEED branch.
                If subKey Is Nothing Then
                    If CheckChange(AlreadyChecked) Then
                        subKey = Registry.ClassesRoot.CreateSubKey("feed\\shell\\open\\command")
                    Else
                        Application.Exit()
                        Exit Sub
                    End If
                End If
                If subKey.GetValue("") Is Nothing OrElse CStr(subKey.GetValue("")) <> Application.StartupPath & "\RSSSub~1.exe FEED %1" Then
                    If CheckChange(AlreadyChecked) Then
                        subKey.SetValue("", Application.StartupPath & "\RSSSub~1.exe FEED %1")
                    Else
                        Application.Exit()
                        Exit Sub
                    End If
                End If
                '*********************************************************************************
                subKey = Registry.ClassesRoot.OpenSubKey("rss.feed", True)
                ' The ProgID named by the .rss default value. Its default value is the friendly
                ' type name shown by the shell.
                If subKey Is Nothing Then
                    If CheckChange(AlreadyChecked) Then
                        subKey = Registry.ClassesRoot.CreateSubKey("rss.feed")
                    Else
                        Application.Exit()
                        Exit Sub
                    End If
                End If
                If subKey.GetValue("") Is Nothing OrElse CStr(subKey.GetValue("")) <> "RSS Feed" Then
                    If CheckChange(AlreadyChecked) Then
                        subKey.SetValue("", "RSS Feed")
                    Else
                        Application.Exit()
                        Exit Sub
                    End If
                End If
                '*********************************************************************************
                subKey = Registry.ClassesRoot.OpenSubKey("rss.feed\\shell\\open\\command", True)
                ' Same FILE command as the .rss extension key, so files opened through the ProgID
                ' arrive at the same branch.
                If subKey Is Nothing Then
                    If CheckChange(AlreadyChecked) Then
                        subKey = Registry.ClassesRoot.CreateSubKey("rss.feed\\shell\\open\\command")
                    Else
                        Application.Exit()
                        Exit Sub
                    End If
                End If
                If subKey.GetValue("") Is Nothing OrElse CStr(subKey.GetValue("")) <> Application.StartupPath & "\RSSSub~1.exe FILE %1" Then
                    If CheckChange(AlreadyChecked) Then
                        subKey.SetValue("", Application.StartupPath & "\RSSSub~1.exe FILE %1")
                    Else
                        Application.Exit()
                        Exit Sub
                    End If
                End If
                '*********************************************************************************
                subKey = Registry.ClassesRoot.OpenSubKey("rss.feed\\DefaultIcon", True)
                ' Same executable-as-icon setting as the extension's DefaultIcon, kept in step
                ' with it.
                If subKey Is Nothing Then
                    If CheckChange(AlreadyChecked) Then
                        subKey = Registry.ClassesRoot.CreateSubKey("rss.feed\\DefaultIcon")
                    Else
                        Application.Exit()
                        Exit Sub
                    End If
                End If
                If subKey.GetValue("") Is Nothing OrElse CStr(subKey.GetValue("")) <> Application.StartupPath & "\RSSSub~1.exe" Then
                    If CheckChange(AlreadyChecked) Then
                        subKey.SetValue("", Application.StartupPath & "\RSSSub~1.exe")
                    Else
                        Application.Exit()
                        Exit Sub
                    End If
                End If
                '*********************************************************************************
                subKey = Registry.ClassesRoot.OpenSubKey("MIME\\Database\\Content Type\\application/rdf+xml", True)
                ' Each of the four feed content types, rdf+xml, rss+xml, atom+xml and x.atom+xml,
                ' gets ".rss" as its Extension. Content served with these types is therefore saved
                ' as .rss and reaches the FILE command above.
                If subKey Is Nothing Then
                    If CheckChange(AlreadyChecked) Then
                        subKey = Registry.ClassesRoot.CreateSubKey("MIME\\Database\\Content Type\\application/rdf+xml")
                    Else
                        Application.Exit()
                        Exit Sub
                    End If
                End If
                If subKey.GetValue("Extension") Is Nothing OrElse CStr(subKey.GetValue("Extension")) <> ".rss" Then
                    If CheckChange(AlreadyChecked) Then
                        subKey.SetValue("Extension", ".rss")
                    Else
                        Application.Exit()
                        Exit Sub
                    End If
                End If
                '*********************************************************************************
                subKey = Registry.ClassesRoot.OpenSubKey("MIME\\Database\\Content Type\\application/rss+xml", True)
                If subKey Is Nothing Then
                    If CheckChange(AlreadyChecked) Then
                        subKey = Registry.ClassesRoot.CreateSubKey("MIME\\Database\\Content Type\\application/rss+xml")
                    Else
                        Application.Exit()
                        Exit Sub
                    End If
                End If
                If subKey.GetValue("Extension") Is Nothing OrElse CStr(subKey.GetValue("Extension")) <> ".rss" Then
                    If CheckChange(AlreadyChecked) Then
                        subKey.SetValue("Extension", ".rss")
                    Else
                        Application.Exit()
                        Exit Sub
                    End If
                End If
                ''MSFT: If the following are present already, probably will be replaced by '.xml' which will then conflict.
                '*********************************************************************************
                subKey = Registry.ClassesRoot.OpenSubKey("MIME\\Database\\Content Type\\application/atom+xml", True)
                If subKey Is Nothing Then
                    If CheckChange(AlreadyChecked) Then
                        subKey = Registry.ClassesRoot.CreateSubKey("MIME\\Database\\Content Type\\application/atom+xml")
                    Else
                        Application.Exit()
                        Exit Sub
                    End If
                End If
                If subKey.GetValue("Extension") Is Nothing OrElse CStr(subKey.GetValue("Extension")) <> ".rss" Then
                    If CheckChange(AlreadyChecked) Then
                        subKey.SetValue("Extension", ".rss")
                    Else
                        Application.Exit()
                        Exit Sub
                    End If
                End If
                '*********************************************************************************
                subKey = Registry.ClassesRoot.OpenSubKey("MIME\\Database\\Content Type\\application/x.atom+xml", True)
                If subKey Is Nothing Then
                    If CheckChange(AlreadyChecked) Then
                        subKey = Registry.ClassesRoot.CreateSubKey("MIME\\Database\\Content Type\\application/x.atom+xml")
                    Else
                        Application.Exit()
                        Exit Sub
                    End If
                End If
                If subKey.GetValue("Extension") Is Nothing OrElse CStr(subKey.GetValue("Extension")) <> ".rss" Then
                    If CheckChange(AlreadyChecked) Then
                        subKey.SetValue("Extension", ".rss")
                    Else
                        Application.Exit()
                        Exit Sub
                    End If
                End If
                '*********************************************************************************
            Catch e As System.Exception
                ' Any registry exception, such as missing rights, is reported through the Result
                ' form and the program stops. Keys and values already written before the failure
                ' are not rolled back.
                registrationResult = "Problem updating the registry.  The RSS subscription utility is not fully installed.  Re-run this program to retry installation." & vbCrLf & vbCrLf & _
                                     "Problem is: " & e.Message
                NewEntryForm = New Result
                NewEntryForm.ShowDialog()
                NewEntryForm.Dispose()
                Application.Exit()
                Exit Sub
            End Try
            ' True only if the user approved at least one change, so it distinguishes a fresh or
            ' repaired install from one that already matched.
            If AlreadyChecked Then
                registrationResult = "The WELTENOR RSS Subscription utility has been installed successfully."
            Else
                registrationResult = "The WELTENOR RSS Subscription utility was already installed correctly.  No change needed."
            End If
            NewEntryForm = New Result
            NewEntryForm.ShowDialog()
            NewEntryForm.Dispose()
            Exit Sub
        End If
        If Trim(Command).StartsWith("FEED") Then
            feedURL = Trim(Trim(Command).Substring(4))
            If feedURL.ToLower.StartsWith("feed://") Then
                feedURL = "http://" & feedURL.Substring(7)
            ElseIf feedURL.ToLower.StartsWith("feed:") Then
                feedURL = feedURL.Substring(5)
            Else
                ' Any argument after FEED without a feed prefix is rejected here rather than
                ' guessed at.
                MessageBox.Show("The feed URL:" & vbCrLf & vbCrLf & _
                                feedURL & vbCrLf & vbCrLf & _
                                "Does not start with a 'feed' prefix.  The subscription" & vbCrLf & _
                                "utility cannot handle this URL.", _
                                "Invalid feed URL", _
                                MessageBoxButtons.OK, MessageBoxIcon.Error)
                Application.Exit()
                Exit Sub
            End If
            updateDescription = "You have clicked a link that has identified itself as an RSS or Atom feed.  " & _
                                "If you want, you can add this feed to the WELTENOR RSS Aggregator.  " & _
                                "To do that, open the Aggregator's main screen by clicking the 'RSS' icon in " & _
                                "your system tray and click 'Tools', 'Add a channel'.  " & _
                                "The address of the feed you clicked will appear automatically " & _
                                "and this screen will close." & _
                                vbCrLf & vbCrLf & _
                                "The feed location has already been copied to the clipboard.  " & _
                                "If you want to add the feed to another Aggregator, just follow " & _
                                "that Aggregator's procedure for adding new feeds and use ctrl-v to paste " & _
                                "the address (otherwise known as a URL) when needed."
            ' Marks the address as taken from the command line rather than derived from a feed
            ' file.
            feedProvided = True
            ' ShowDialog blocks until the form closes. CloseDown is then called while the object
            ' is still undisposed, and Dispose comes last.
            NewEntryForm = New Main()
            NewEntryForm.ShowDialog()
            CType(NewEntryForm, Main).CloseDown()
            NewEntryForm.Dispose()
            Exit Sub
        End If

        If Trim(Command).StartsWith("URL") Then
            feedURL = Trim(Trim(Command).Substring(3))
            If Not feedURL.ToLower.StartsWith("http://") AndAlso Not feedURL.ToLower.StartsWith("https://") Then
                feedURL = "http://" & feedURL
            End If
            '************ Coming here, the file will be copied to the clipboard in show      
            updateDescription = "You have identified an RSS or Atom feed.  " & _
                                "If you want, you can add this feed to the WELTENOR RSS Aggregator.  " & _
                                "To do that, open the Aggregator's main screen by clicking the 'RSS' icon in " & _
                                "your system tray and click 'Tools', 'Add a channel'.  " & _
                                "The address of the feed you clicked will appear automatically " & _
                                "and this screen will close." & _
                                vbCrLf & vbCrLf & _
                                "The feed location has already been copied to the clipboard.  " & _
                                "If you want to add the feed to another Aggregator, just follow " & _
                                "that Aggregator's procedure for adding new feeds and use ctrl-v to paste " & _
                                "the address (otherwise known as a URL) when needed."
            feedProvided = True
            NewEntryForm = New Main()
            NewEntryForm.ShowDialog()
            CType(NewEntryForm, Main).CloseDown()
            NewEntryForm.Dispose()
            Exit Sub
        End If

        ' FILE branch. The argument is a local file holding the feed. The path is loaded as XML,
        ' classified by its root element, and searched for the feed's own address.
        If Trim(Command).StartsWith("FILE") Then
            Dim myXMLFeed As XmlDocument
            Dim pageFeedIsRSS As Boolean
            Dim myXMLProblem As Exception

            Try
                ' Substring(4) removes the FILE keyword. The rest, trimmed, is the path that the
                ' shell substituted for %1.
                feedFileName = Trim(Trim(Command).Substring(4))
                myXMLFeed = New XmlDocument
                ' Load both reads and parses the file, so a missing file and malformed XML end in
                ' the same Catch.
                myXMLFeed.Load(feedFileName)
            Catch myXMLProblem
                ' The Catch reuses the variable declared above. On either answer the process ends
                ' with End, so later code never sees an unloaded myXMLFeed.
                If MessageBox.Show("There is a problem in the RSS feed that renders it invalid." & vbCrLf & _
                   "The feed subscription process has failed." & vbCrLf & _
                   "You should tell the feed provider and/or try again later." & vbCrLf & vbCrLf & _
                   "Problem is: " & myXMLProblem.Message & vbCrLf & vbCrLf & _
                   "Do you want to see the feed page?", _
                   "WELTENOR RSS Feed subscriber", _
                   MessageBoxButtons.YesNo, MessageBoxIcon.Error) = DialogResult.Yes Then
                    OpenInNotepad(feedFileName)
                End If
                Application.Exit()
                End
            End Try

            ' Both are cleared before detection, so an empty feedURL after the classification
            ' below means no address was found by any route.
            feedTitle = ""
            feedURL = ""
            'pageFeed is RSS2
            If Not myXMLFeed.SelectSingleNode("rss") Is Nothing Then
                ' Reached when the document root is an unqualified rss element, the RSS 2 layout.
                ' XPath prefixes must be bound in a namespace manager, and two Atom namespaces are
                ' bound because feeds may use either the older one or the 1.0 one.
                Dim nameSpaceManager As XmlNamespaceManager
                nameSpaceManager = New XmlNamespaceManager(myXMLFeed.NameTable)
                nameSpaceManager.AddNamespace("atom", "http://purl.org/atom/ns#")
                nameSpaceManager.AddNamespace("atom1", "http://www.w3.org/2005/Atom")

                ' channel/title is read relative to the root element. A missing title leaves
                ' feedTitle as "", which later selects the untitled wording.
                If Not myXMLFeed.DocumentElement.SelectSingleNode("channel/title") Is Nothing Then
                    feedTitle = myXMLFeed.DocumentElement.SelectSingleNode("channel/title").InnerText
                End If
                'Favor a start link, then self link.  This can be changed by simply swapping them around.
                If Not myXMLFeed.DocumentElement.SelectSingleNode("channel/atom:link[@rel='start']", nameSpaceManager) Is Nothing Then
                    ' Precedence is Atom start link, Atom self link, then the same two in the 1.0
                    ' namespace. The first element found wins even without an href. In that case
                    ' feedURL stays "" and the home-page fallback below takes over, with the
                    ' remaining links left untried.
                    If Not myXMLFeed.DocumentElement.SelectSingleNode("channel/atom:link[@rel='start']", nameSpaceManager).Attributes("href") Is Nothing Then
                        ' CleanUpURL strips line breaks and surrounding spaces and URL-decodes the
                        ' href before it is stored.
                        feedURL = CleanUpURL(myXMLFeed.DocumentElement.SelectSingleNode("channel/atom:link[@rel='start']", nameSpaceManager).Attributes("href").InnerText)
                    End If
                ElseIf Not myXMLFeed.DocumentElement.SelectSingleNode("channel/atom:link[@rel='self']", nameSpaceManager) Is Nothing Then
                    If Not myXMLFeed.DocumentElement.SelectSingleNode("channel/atom:link[@rel='self']", nameSpaceManager).Attributes("href") Is Nothing Then
                        feedURL = CleanUpURL(myXMLFeed.DocumentElement.SelectSingleNode("channel/atom:link[@rel='self']", nameSpaceManager).Attributes("href").InnerText)
                    End If
                ElseIf Not myXMLFeed.DocumentElement.SelectSingleNode("channel/atom1:link[@rel='start']", nameSpaceManager) Is Nothing Then
                    If Not myXMLFeed.DocumentElement.SelectSingleNode("channel/atom1:link[@rel='start']", nameSpaceManager).Attributes("href") Is Nothing Then
                        feedURL = CleanUpURL(myXMLFeed.DocumentElement.SelectSingleNode("channel/atom1:link[@rel='start']", nameSpaceManager).Attributes("href").InnerText)
                    End If
                ElseIf Not myXMLFeed.DocumentElement.SelectSingleNode("channel/atom1:link[@rel='self']", nameSpaceManager) Is Nothing Then
                    If Not myXMLFeed.DocumentElement.SelectSingleNode("channel/atom1:link[@rel='self']", nameSpaceManager).Attributes("href") Is Nothing Then
                        feedURL = CleanUpURL(myXMLFeed.DocumentElement.SelectSingleNode("channel/atom1:link[@rel='self']", nameSpaceManager).Attributes("href").InnerText)
                    End If
                End If
                '************************RSS2  
                If feedURL = "" Then
                    ' With no start or self link, the RSS 2 channel link, the site's home page, is
                    ' used to rediscover the feed address over the network.
                    feedURL = GetFeedURL(myXMLFeed, "RSS2", feedTitle)
                End If
                pageFeedIsRSS = True
            Else
                ' Not RSS 2. RSS 1 is tried first with a root of rdf:RDF, then Atom. A document
                ' matching none of these is rejected with a message.
                Dim nameSpaceManager As XmlNamespaceManager
                'MSFT: At this point an attempt should be made to figure out if the XML
                '      contents are radically different (e.g. non-recognizable namespaces)
                '      This can be done either by checking several known indicator tags (and namespaces)
                '      or just checking that there is a <channel>
                '**********************RSS1
                nameSpaceManager = New XmlNamespaceManager(myXMLFeed.NameTable)
                ' RSS 1 elements live in their own namespace, so channel and title must be
                ' addressed with the rss prefix bound here.
                nameSpaceManager.AddNamespace("rss", "http://purl.org/rss/1.0/")
                nameSpaceManager.AddNamespace("rdf", "http://www.w3.org/1999/02/22-rdf-syntax-ns#")
                nameSpaceManager.AddNamespace("atom", "http://purl.org/atom/ns#")
                nameSpaceManager.AddNamespace("atom1", "http://www.w3.org/2005/Atom")
                If Not myXMLFeed.SelectSingleNode("rdf:RDF", nameSpaceManager) Is Nothing Then
                    If Not myXMLFeed.DocumentElement.SelectSingleNode("rss:channel/rss:title", nameSpaceManager) Is Nothing Then
                        feedTitle = myXMLFeed.DocumentElement.SelectSingleNode("rss:channel/rss:title", nameSpaceManager).InnerText
                    End If
                    'Favor a start link, then self link.  This can be changed by simply swapping them around.
                    If Not myXMLFeed.DocumentElement.SelectSingleNode("rss:channel/atom:link[@rel='start']", nameSpaceManager) Is Nothing Then
                        If Not myXMLFeed.DocumentElement.SelectSingleNode("channel/atom:link[@rel='start']", nameSpaceManager) Is Nothing Then
                            If Not myXMLFeed.DocumentElement.SelectSingleNode("channel/atom:link[@rel='start']", nameSpaceManager).Attributes("href") Is Nothing Then
                                feedURL = CleanUpURL(myXMLFeed.DocumentElement.SelectSingleNode("channel/atom:link[@rel='start']", nameSpaceManager).Attributes("href").InnerText)
                            End If
                        ElseIf Not myXMLFeed.DocumentElement.SelectSingleNode("channel/atom:link[@rel='self']", nameSpaceManager) Is Nothing Then
                            If Not myXMLFeed.DocumentElement.SelectSingleNode("channel/atom:link[@rel='self']", nameSpaceManager).Attributes("href") Is Nothing Then
                                feedURL = CleanUpURL(myXMLFeed.DocumentElement.SelectSingleNode("channel/atom:link[@rel='self']", nameSpaceManager).Attributes("href").InnerText)
                            End If
                        ElseIf Not myXMLFeed.DocumentElement.SelectSingleNode("channel/atom1:link[@rel='start']", nameSpaceManager) Is Nothing Then
                            If Not myXMLFeed.DocumentElement.SelectSingleNode("channel/atom1:link[@rel='start']", nameSpaceManager).Attributes("href") Is Nothing Then
                                feedURL = CleanUpURL(myXMLFeed.DocumentElement.SelectSingleNode("channel/atom1:link[@rel='start']", nameSpaceManager).Attributes("href").InnerText)
                            End If
                        ElseIf Not myXMLFeed.DocumentElement.SelectSingleNode("channel/atom1:link[@rel='self']", nameSpaceManager) Is Nothing Then
                            If Not myXMLFeed.DocumentElement.SelectSingleNode("channel/atom1:link[@rel='self']", nameSpaceManager).Attributes("href") Is Nothing Then
                                feedURL = CleanUpURL(myXMLFeed.DocumentElement.SelectSingleNode("channel/atom1:link[@rel='self']", nameSpaceManager).Attributes("href").InnerText)
                            End If
                        End If
                    End If
                    ' Same home-page fallback as RSS 2, but GetFeedURL looks up the RSS 1
                    ' namespaced channel link.
                    If feedURL = "" Then
                        feedURL = GetFeedURL(myXMLFeed, "RSS1", feedTitle)
                    End If
                    pageFeedIsRSS = True
                    '**************************ATOM
                Else
                    ' A fresh manager with only the two Atom prefixes is enough for the Atom
                    ' checks below.
                    nameSpaceManager = New XmlNamespaceManager(myXMLFeed.NameTable)
                    nameSpaceManager.AddNamespace("atom", "http://purl.org/atom/ns#")
                    nameSpaceManager.AddNamespace("atom1", "http://www.w3.org/2005/Atom")
                    ' Accepts a root feed element in either Atom namespace, so feeds in the older
                    ' and 1.0 formats are both handled.
                    If Not myXMLFeed.SelectSingleNode("atom:feed", nameSpaceManager) Is Nothing OrElse _
                       Not myXMLFeed.SelectSingleNode("atom1:feed", nameSpaceManager) Is Nothing Then
                        ' The older-namespace title is preferred. The 1.0 title is read only if
                        ' the older one is absent.
                        If Not myXMLFeed.DocumentElement.SelectSingleNode("atom:title", nameSpaceManager) Is Nothing Then
                            feedTitle = myXMLFeed.DocumentElement.SelectSingleNode("atom:title", nameSpaceManager).InnerText
                        ElseIf Not myXMLFeed.DocumentElement.SelectSingleNode("atom1:title", nameSpaceManager) Is Nothing Then
                            feedTitle = myXMLFeed.DocumentElement.SelectSingleNode("atom1:title", nameSpaceManager).InnerText
                        End If
                        'Favor a start link, then self link.  This can be changed by simply swapping them around.
                        If Not myXMLFeed.DocumentElement.SelectSingleNode("atom:link[@rel='start']", nameSpaceManager) Is Nothing Then
                            ' Same start-then-self precedence as the RSS branches, with links
                            ' taken as direct children of the feed root rather than of a channel.
                            If Not myXMLFeed.DocumentElement.SelectSingleNode("atom:link[@rel='start']", nameSpaceManager).Attributes("href") Is Nothing Then
                                feedURL = CleanUpURL(myXMLFeed.DocumentElement.SelectSingleNode("atom:link[@rel='start']", nameSpaceManager).Attributes("href").InnerText)
                            End If
                        ElseIf Not myXMLFeed.DocumentElement.SelectSingleNode("atom:link[@rel='self']", nameSpaceManager) Is Nothing Then
                            If Not myXMLFeed.DocumentElement.SelectSingleNode("atom:link[@rel='self']", nameSpaceManager).Attributes("href") Is Nothing Then
                                feedURL = CleanUpURL(myXMLFeed.DocumentElement.SelectSingleNode("atom:link[@rel='self']", nameSpaceManager).Attributes("href").InnerText)
                            End If
                        ElseIf Not myXMLFeed.DocumentElement.SelectSingleNode("atom1:link[@rel='start']", nameSpaceManager) Is Nothing Then
                            If Not myXMLFeed.DocumentElement.SelectSingleNode("atom1:link[@rel='start']", nameSpaceManager).Attributes("href") Is Nothing Then
                                feedURL = CleanUpURL(myXMLFeed.DocumentElement.SelectSingleNode("atom1:link[@rel='start']", nameSpaceManager).Attributes("href").InnerText)
                            End If
                        ElseIf Not myXMLFeed.DocumentElement.SelectSingleNode("atom1:link[@rel='self']", nameSpaceManager) Is Nothing Then
                            If Not myXMLFeed.DocumentElement.SelectSingleNode("atom1:link[@rel='self']", nameSpaceManager).Attributes("href") Is Nothing Then
                                feedURL = CleanUpURL(myXMLFeed.DocumentElement.SelectSingleNode("atom1:link[@rel='self']", nameSpaceManager).Attributes("href").InnerText)
                            End If
                        End If
                        If feedURL = "" Then
                            ' For Atom, GetFeedURL looks for the feed's alternate link as the home
                            ' page.
                            feedURL = GetFeedURL(myXMLFeed, "ATOM", feedTitle)
                        End If
                        ' Selects the Atom wording of updateDescription below.
                        pageFeedIsRSS = False
                    Else
                        ' Neither RSS 2, RSS 1 nor Atom was recognised. The user may view the raw
                        ' file, and then the process ends.
                        If MessageBox.Show("The feed subscription program cannot identify the feed as a valid RSS or Atom feed." & vbCrLf & _
                       "The feed subscription process has failed." & vbCrLf & _
                       "You should tell the feed provider and/or try again later." & vbCrLf & vbCrLf & _
                       "Do you want to see the feed page?", _
                       "WELTENOR RSS Feed subscriber", _
                       MessageBoxButtons.YesNo, MessageBoxIcon.Error) = DialogResult.Yes Then
                            OpenInNotepad(feedFileName)
                        End If
                        Application.Exit()
                        End
                    End If
                End If
            End If
            '**************
            If feedURL = "" Then
                ' Reached when neither a start or self link nor GetFeedURL produced an address.
                ' The user may view the file before the process ends.
                If MessageBox.Show("The feed subscription program cannot identify the feed's address from the feed page." & vbCrLf & _
                   "The feed subscription process has failed." & vbCrLf & _
                   "You should tell the feed provider and/or try again later." & vbCrLf & vbCrLf & _
                   "Do you want to see the feed page?", _
                   "WELTENOR RSS Feed subscriber", _
                   MessageBoxButtons.YesNo, MessageBoxIcon.Error) = DialogResult.Yes Then
                    OpenInNotepad(feedFileName)
                End If
                Application.Exit()
                End
            End If
            ' Four wordings are built: RSS or Atom, each with or without the title quoted. Only
            ' these two inputs change the text.
            If pageFeedIsRSS Then
                If feedTitle = "" Then
                    updateDescription = "You have clicked a link that has identified itself as an RSS feed.  " & _
                                        "If you want, you can add this feed to the WELTENOR RSS Aggregator.  " & _
                                        "To do that, open the Aggregator's main screen by clicking the 'RSS' icon in " & _
                                        "your system tray and click 'Tools', 'Add a channel'.  " & _
                                        "The address of the feed you clicked will appear automatically " & _
                                        "and this screen will close." & _
                                        vbCrLf & vbCrLf & _
                                        "The feed location has already been copied to the clipboard.  " & _
                                        "If you want to add the feed to another Aggregator, just follow " & _
                                        "that Aggregator's procedure for adding new feeds and use ctrl-v to paste " & _
                                        "the address (otherwise known as a URL) when needed."
                Else
                    updateDescription = "You have clicked a link that has identified itself as RSS feed: '" & feedTitle & _
                                        "'.  If you want, you can add this feed to the WELTENOR RSS Aggregator.  " & _
                                        "To do that, open the Aggregator's main screen by clicking the 'RSS' icon in " & _
                                        "your system tray and click 'Tools', 'Add a channel'.  " & _
                                        "The address of the feed you clicked will appear automatically " & _
                                        "and this screen will close." & _
                                        vbCrLf & vbCrLf & _
                                        "The feed location has already been copied to the clipboard.  " & _
                                        "If you want to add the feed to another Aggregator, just follow " & _
                                        "that Aggregator's procedure for adding new feeds and use ctrl-v to paste " & _
                                        "the address (otherwise known as a URL) when needed."
                End If
            Else
                If feedTitle = "" Then
                    updateDescription = "You have clicked a link that has identified itself as an Atom feed.  " & _
                                        "If you want, you can add this feed to the WELTENOR RSS Aggregator.  " & _
                                        "To do that, open the Aggregator's main screen by clicking the 'RSS' icon in " & _
                                        "your system tray and click 'Tools', 'Add a channel'.  " & _
                                        "The address of the feed you clicked will appear automatically " & _
                                        "and this screen will close." & _
                                        vbCrLf & vbCrLf & _
                                        "The feed location has already been copied to the clipboard.  " & _
                                        "If you want to add the feed to another Aggregator, just follow " & _
                                        "that Aggregator's procedure for adding new feeds and use ctrl-v to paste " & _
                                        "the address (otherwise known as a URL) when needed."
                Else
                    updateDescription = "You have clicked a link that has identified itself as Atom feed: '" & feedTitle & _
                                        "'.  If you want, you can add this feed to the WELTENOR RSS Aggregator.  " & _
                                        "To do that, open the Aggregator's main screen by clicking the 'RSS' icon in " & _
                                        "your system tray and click 'Tools', 'Add a channel'.  " & _
                                        "The address of the feed you clicked will appear automatically " & _
                                        "and this screen will close." & _
                                        vbCrLf & vbCrLf & _
                                        "The feed location has already been copied to the clipboard.  " & _
                                        "If you want to add the feed to another Aggregator, just follow " & _
                                        "that Aggregator's procedure for adding new feeds and use ctrl-v to paste " & _
                                        "the address (otherwise known as a URL) when needed."
                End If
            End If
            ' False here distinguishes an address derived from a feed file from one passed in
            ' directly.
            feedProvided = False
            NewEntryForm = New Main()
            NewEntryForm.ShowDialog()
            CType(NewEntryForm, Main).CloseDown()
            NewEntryForm.Dispose()
            Exit Sub
        End If
        '****************** We end here if the command starts with neither URL nor FILE
        feedURL = Trim(Command)
        ' Fallback for any argument not starting with FEED, URL or FILE in upper case, including a
        ' lower-case keyword. The whole trimmed argument is treated as an address and given an
        ' http scheme when it has none.
        If Not feedURL.ToLower.StartsWith("http://") AndAlso Not feedURL.ToLower.StartsWith("https://") Then
            feedURL = "http://" & feedURL
        End If
        '************ Coming here, the file will be copied to the clipboard in show      
        updateDescription = "You have identified an RSS or Atom feed.  " & _
                            "If you want, you can add this feed to the WELTENOR RSS Aggregator.  " & _
                            "To do that, open the Aggregator's main screen by clicking the 'RSS' icon in " & _
                            "your system tray and click 'Tools', 'Add a channel'.  " & _
                            "The address of the feed you clicked will appear automatically " & _
                            "and this screen will close." & _
                            vbCrLf & vbCrLf & _
                            "The feed location has already been copied to the clipboard.  " & _
                            "If you want to add the feed to another Aggregator, just follow " & _
                            "that Aggregator's procedure for adding new feeds and use ctrl-v to paste " & _
                            "the address (otherwise known as a URL) when needed."
        ' Same hand-off to the Main form as the URL branch, with the address flagged as supplied
        ' directly.
        feedProvided = True
        NewEntryForm = New Main()
        NewEntryForm.ShowDialog()
        CType(NewEntryForm, Main).CloseDown()
        NewEntryForm.Dispose()
    End Sub

    ''' <summary>
    ''' Consent gate for the install steps in Main. Once AlreadyChecked is True, it returns True
    ''' without asking. On the first call it asks. A Yes records consent through the ByRef flag, and
    ''' a No shows the Result form and returns False, on which every caller exits.
    ''' </summary>
    Public Function CheckChange(ByRef AlreadyChecked As Boolean) As Boolean
        If AlreadyChecked Then Return True
        If MessageBox.Show("The WELTENOR RSS Subscription utility is either not installed or not fully installed." & vbCrLf & vbCrLf & _
                           "Do you want to install it now?", _
                           "Utility needs to be installed", _
                           MessageBoxButtons.YesNo, _
                           MessageBoxIcon.Information) = DialogResult.Yes Then
            ' Written back through ByRef so the caller's flag, and every later call in Main, sees
            ' the consent.
            AlreadyChecked = True
            Return True
        End If
        ' Only the refusal path shows a dialog here. The Result form reads registrationResult, so
        ' the message is set first.
        registrationResult = "The Subscription utility has not been fully installed.  To complete installation, rerun the subscription utility"
        Dim NewEntryForm As Form
        NewEntryForm = New Result
        NewEntryForm.ShowDialog()
        NewEntryForm.Dispose()
        Return False ' User said no to install
    End Function

    ''' <summary>
    ''' Fallback discovery of a feed's address in two stages. First the feed's home page is found
    ''' from its channel link or Atom alternate link. That page is then downloaded, and alternate
    ''' link tags in its head with a feed MIME type are collected. One candidate is returned as it
    ''' is; several are downloaded and matched by title. Every failure returns "", after a message
    ''' box except for an unknown feedType.
    ''' </summary>
    Public Function GetFeedURL(ByVal xmlFile As XmlDocument, ByVal feedType As String, ByVal feedTitle As String) As String
        ' Local shadow of the module field. Until the end it holds the home-page address, which is
        ' also the base for relative hrefs.
        Dim feedURL As String = ""

        ' feedType must be exactly "RSS1", "RSS2" or "ATOM". Any other string returns "" with no
        ' message.
        Select Case feedType
            Case "RSS1"
                Dim nameSpaceManager As XmlNamespaceManager
                nameSpaceManager = New XmlNamespaceManager(xmlFile.NameTable)
                nameSpaceManager.AddNamespace("rss", "http://purl.org/rss/1.0/")
                nameSpaceManager.AddNamespace("rdf", "http://www.w3.org/1999/02/22-rdf-syntax-ns#")
                ' In RSS 1 the channel link is the site's home page, which is where the feed link
                ' tags are expected.
                If Not xmlFile.DocumentElement.SelectSingleNode("rss:channel/rss:link", nameSpaceManager) Is Nothing Then
                    feedURL = CleanUpURL(xmlFile.DocumentElement.SelectSingleNode("rss:channel/rss:link", nameSpaceManager).InnerText)
                End If
            Case "RSS2"
                ' The RSS 2 channel link is unqualified, so no namespace manager is needed.
                If Not xmlFile.DocumentElement.SelectSingleNode("channel/link") Is Nothing Then
                    feedURL = CleanUpURL(xmlFile.DocumentElement.SelectSingleNode("channel/link").InnerText)
                End If
            Case "ATOM" 'Look for an Atom home page
                Dim nameSpaceManager As XmlNamespaceManager
                nameSpaceManager = New XmlNamespaceManager(xmlFile.NameTable)
                nameSpaceManager.AddNamespace("atom", "http://purl.org/atom/ns#")
                nameSpaceManager.AddNamespace("atom1", "http://www.w3.org/2005/Atom")
                'Favor an 'alternate' link for the Home page            
                If Not xmlFile.DocumentElement.SelectSingleNode("atom:link[@rel='alternate']", nameSpaceManager) Is Nothing Then
                    ' Alternate links are preferred as the home page, older namespace first. As
                    ' with start links in Main, an alternate element without href ends the search
                    ' with "".
                    If Not xmlFile.DocumentElement.SelectSingleNode("atom:link[@rel='alternate']", nameSpaceManager).Attributes("href") Is Nothing Then
                        feedURL = CleanUpURL(xmlFile.DocumentElement.SelectSingleNode("atom:link[@rel='alternate']", nameSpaceManager).Attributes("href").InnerText)
                    End If
                ElseIf Not xmlFile.DocumentElement.SelectSingleNode("atom1:link[@rel='alternate']", nameSpaceManager) Is Nothing Then
                    If Not xmlFile.DocumentElement.SelectSingleNode("atom1:link[@rel='alternate']", nameSpaceManager).Attributes("href") Is Nothing Then
                        feedURL = CleanUpURL(xmlFile.DocumentElement.SelectSingleNode("atom1:link[@rel='alternate']", nameSpaceManager).Attributes("href").InnerText)
                    End If
                End If
            Case Else
                Return ""
        End Select

        ' Without a home page there is nothing to scan, so the search stops here.
        If feedURL = "" Then
            MessageBox.Show("The feed page does not link back to its originating page.", _
                            "WELTENOR RSS feed subscriber", _
                            MessageBoxButtons.OK)
            Return ""
        End If

        Dim pageResponse As HttpWebResponse
        ' GetPageText also fills pageResponse ByRef. Its ResponseUri reflects any redirect, and
        ' its Authority is the host and port used to complete root-relative hrefs.
        Dim pageText As String = GetPageText(pageResponse, feedURL)
        Dim elementIndex As Integer = 0
        Dim headRegExpression As Regex
        Dim headText As String
        Dim linkRegExpression As Regex
        Dim linkMatches As Match
        Dim link As String
        Dim headURLs() As String

        ' Singleline lets .* cross line breaks, and the greedy match runs from the first opening
        ' head tag to the last closing one. With no head element, Value is "" and no links are
        ' found.
        headRegExpression = New Regex("<HEAD[^>]*>.*</HEAD\s*>", RegexOptions.IgnoreCase Or RegexOptions.Singleline)
        headText = headRegExpression.Match(pageText).Value

        ' [^>]* stops each match at the first '>', so every match is one complete link tag ending
        ' in '>'.
        linkRegExpression = New Regex("<LINK[^>]*>", _
                                      RegexOptions.IgnoreCase Or RegexOptions.Singleline)

        ' Walks every link tag in document order. elementIndex counts the accepted ones and is
        ' also the next free array slot.
        linkMatches = linkRegExpression.Match(headText)
        While linkMatches.Success
            link = linkMatches.Value
            ' Removing spaces and both quote kinds normalises rel = "alternate" and
            ' rel='alternate' to rel=alternate. For example, a tag with rel='alternate'
            ' type="application/rss+xml" becomes one containing
            ' rel=alternatetype=application/rss+xml, so one IndexOf covers every quoting style.
            If link.Replace(" ", "").Replace("""", "").Replace("'", "").ToLower.IndexOf("rel=alternate") <> -1 Then
                ' Only tags whose type suits the feed being resolved are kept: Atom types for
                ' ATOM, and rss+xml, rdf+xml or text/xml for the RSS variants.
                If feedType = "ATOM" Then
                    If link.Replace(" ", "").Replace("""", "").Replace("'", "").ToLower.IndexOf("application/atom+xml") <> -1 _
                    OrElse link.Replace(" ", "").Replace("""", "").ToLower.IndexOf("application/x.atom+xml") <> -1 Then
                        ' GETURLFromLink works only on strings, so calling it twice yields the
                        ' same value. The first call filters out tags without an href, and the
                        ' second result is stored.
                        If GETURLFromLink(link, pageResponse.ResponseUri.Authority, feedURL) <> "" Then 'feedURL has the current URL at this point (not changed to page URL yet).  GETURLFromLink does not change it
                            ' ReDim Preserve grows the array by one for each accepted link.
                            ' headURLs stays Nothing until the first hit.
                            ReDim Preserve headURLs(elementIndex)
                            headURLs(elementIndex) = CleanUpURL(GETURLFromLink(link, pageResponse.ResponseUri.Authority, feedURL))
                            elementIndex += 1
                        End If
                    End If
                Else
                    If link.Replace(" ", "").Replace("""", "").Replace("'", "").ToLower.IndexOf("application/rss+xml") <> -1 _
                    OrElse link.Replace(" ", "").Replace("""", "").ToLower.IndexOf("application/rdf+xml") <> -1 _
                    OrElse link.Replace(" ", "").Replace("""", "").ToLower.IndexOf("text/xml") <> -1 Then
                        If GETURLFromLink(link, pageResponse.ResponseUri.Authority, feedURL) <> "" Then 'feedURL has the current URL at this point (not changed to page URL yet).  GETURLFromLink does not change it
                            ReDim Preserve headURLs(elementIndex)
                            headURLs(elementIndex) = CleanUpURL(GETURLFromLink(link, pageResponse.ResponseUri.Authority, feedURL))
                            elementIndex += 1
                        End If
                    End If
                End If
            End If
            linkMatches = linkMatches.NextMatch()
        End While

        ' No matching link means no candidate. Exactly one is returned without downloading it or
        ' checking its title.
        If elementIndex = 0 Then
            MessageBox.Show("The page linked to by the site's feed page..." & vbCrLf & _
                            "   " & feedURL & vbCrLf & _
                            "...does not include any references to feed pages." & vbCrLf & vbCrLf & _
                            "The WELTENOR RSS subscription utility cannot identify the feed page's address.", _
                            "WELTENOR RSS feed subscriber", _
                            MessageBoxButtons.OK, MessageBoxIcon.Error)
            Return ""
        ElseIf elementIndex = 1 Then
            Return headURLs(0)
        End If

        Dim pageXMLFeed As XmlDocument
        Dim pageFeedTitle As String

        ' Several candidates: each is downloaded and parsed in order, and the first whose title
        ' equals feedTitle wins. One unparsable candidate aborts the whole search.
        For Each thePage As String In headURLs
            ' pageResponse is overwritten here. It is no longer needed for resolving links at this
            ' point.
            pageText = GetPageText(pageResponse, thePage)
            pageXMLFeed = New XmlDocument
            Try
                ' LoadXml parses the downloaded text. When GetPageText failed and returned "",
                ' parsing fails and this Catch reports it.
                pageXMLFeed.LoadXml(pageText)
            Catch myXMLProblem As Exception
                MessageBox.Show("Invalid feed page (" & thePage & ")" & vbCrLf & _
                                "pointed to by the originating page (" & feedURL & ")." & vbCrLf & vbCrLf & _
                                "Problem found: " & myXMLProblem.Message, _
                                "WELTENOR RSS feed subscriber", _
                                MessageBoxButtons.OK)
                Return ""
            End Try
            'Lines to check that the pages have the same title as feedTitle
            'MSFT: In general the page title may include the feed title, and be longer, adding by example "RSS" or "RSS "
            '      It would be good to check if the feedTitle is included in the page title
            pageFeedTitle = ""
            ' Title detection mirrors the classification in Main. The union XPath
            ' atom:feed|atom1:feed below covers both Atom namespaces in one query.
            If Not pageXMLFeed.SelectSingleNode("rss") Is Nothing Then
                If Not pageXMLFeed.DocumentElement.SelectSingleNode("channel/title") Is Nothing Then
                    pageFeedTitle = pageXMLFeed.DocumentElement.SelectSingleNode("channel/title").InnerText
                End If
            Else
                Dim nameSpaceManager As XmlNamespaceManager
                '**********************RSS1
                nameSpaceManager = New XmlNamespaceManager(pageXMLFeed.NameTable)
                nameSpaceManager.AddNamespace("rss", "http://purl.org/rss/1.0/")
                nameSpaceManager.AddNamespace("rdf", "http://www.w3.org/1999/02/22-rdf-syntax-ns#")
                If Not pageXMLFeed.SelectSingleNode("rdf:RDF", nameSpaceManager) Is Nothing Then
                    If Not pageXMLFeed.DocumentElement.SelectSingleNode("rss:channel/rss:title", nameSpaceManager) Is Nothing Then
                        pageFeedTitle = pageXMLFeed.DocumentElement.SelectSingleNode("rss:channel/rss:title", nameSpaceManager).InnerText
                    End If
                Else
                    nameSpaceManager = New XmlNamespaceManager(pageXMLFeed.NameTable)
                    nameSpaceManager.AddNamespace("atom", "http://purl.org/atom/ns#")
                    nameSpaceManager.AddNamespace("atom1", "http://www.w3.org/2005/Atom")
                    If Not pageXMLFeed.SelectSingleNode("atom:feed|atom1:feed", nameSpaceManager) Is Nothing Then
                        If Not pageXMLFeed.DocumentElement.SelectSingleNode("atom:title|atom1:title", nameSpaceManager) Is Nothing Then
                            pageFeedTitle = pageXMLFeed.DocumentElement.SelectSingleNode("atom:title|atom1:title", nameSpaceManager).InnerText
                        End If
                    Else
                        ' A candidate in none of the three formats is skipped rather than treated
                        ' as a failure.
                        Continue For
                    End If
                End If
            End If
            ' Exact, case-sensitive equality. If feedTitle is "" and a candidate has no title,
            ' both are "" and that candidate is returned.
            If pageFeedTitle = feedTitle Then
                Return thePage
            End If
        Next
        ' Every candidate loaded, but no title matched.
        MessageBox.Show("None of the feeds pointed to by the originating page (" & feedURL & ")" & vbCrLf & _
                        "matches the feed you clicked." & vbCrLf & vbCrLf & _
                        "The subscription utility cannot determine the feed's address.", _
                        "WELTENOR RSS feed subscriber", _
                        MessageBoxButtons.OK)
        Return ""
    End Function

    Public Function GETURLFromLink(ByVal pageLink As String, ByVal serverURL As String, ByVal sPageLink As String) As String
        '*************** Given a link line, trims it to URL and checks that the page pointed to is an RSS or Atom Feed and adds the page pointed to to the result list
        Dim hrefLocation As Integer = pageLink.ToLower.IndexOf("href")
        ' The search is on a lower-cased copy, so HREF and Href also match. A tag without href
        ' yields "", which the caller skips.
        If hrefLocation = -1 Then
            Return ""
        End If
        ' Adding 4 skips the letters of "href" itself, leaving the equals sign and value.
        Dim lineRemainder As String = pageLink.Substring(hrefLocation + 4)
        Dim trimResult As String
        ' Skips the separator between name and value in any mix of spaces, '=' and quotes.
        While lineRemainder.StartsWith(" ") OrElse lineRemainder.StartsWith("=") _
            OrElse lineRemainder.StartsWith("""") OrElse lineRemainder.StartsWith("'")
            lineRemainder = lineRemainder.Substring(1)
        End While
        trimResult = ""
        ' Collects characters up to a space, quote or '>'. Link text from GetFeedURL always ends
        ' in '>', so the loop stops before the string runs out.
        While Not lineRemainder.StartsWith(" ") AndAlso Not lineRemainder.StartsWith("""") _
                AndAlso Not lineRemainder.StartsWith("'") AndAlso Not lineRemainder.StartsWith(">")
            trimResult &= lineRemainder.Substring(0, 1)
            lineRemainder = lineRemainder.Substring(1)
        End While
        If trimResult.ToLower.StartsWith("http") Then
            Return trimResult
        End If
        If trimResult.ToLower.StartsWith("www") Then
            Return "http://" & trimResult
        End If
        If trimResult.StartsWith("//") Then
            Return "http:" & trimResult
        End If
        If trimResult.StartsWith("/") Then
            Return "http://" & serverURL & trimResult
        End If
        ' Anything else is appended to the whole page address with one separating slash, added
        ' only when the address does not already end in one.
        If sPageLink.EndsWith("/") Then
            Return sPageLink & trimResult
        End If
        Return sPageLink & "/" & trimResult
    End Function

    ''' <summary>
    ''' Downloads a page and returns its body as text, handing the response object back through the
    ''' ByRef parameter. An address that cannot be turned into a request returns "" after a message,
    ''' with the response left unset.
    ''' </summary>
    Public Function GetPageText(ByRef myHTTPWebResponse As HttpWebResponse, ByVal pageAddress As String) As String
        Dim myHTTPWebRequest As HttpWebRequest
        Dim myStreamReader As StreamReader

        Try
            myHTTPWebRequest = CType(WebRequest.Create(pageAddress), HttpWebRequest)
        Catch myProblem As Exception
            MessageBox.Show("Cannot access page (" & pageAddress & ")." & vbCrLf & vbCrLf & _
                            "Problem found: " & myProblem.Message, _
                            "WELTENOR RSS feed subscriber", _
                            MessageBoxButtons.YesNo, MessageBoxIcon.Question)
            Return ""
        End Try

        'Lets track changes to the feed that are not older than
        myHTTPWebRequest.IfModifiedSince = New DateTime(2000, 1, 1)
        ' The system default proxy and the current user's credentials are installed process-wide,
        ' so every later request in this run goes through them.
        System.Net.GlobalProxySelection.Select = System.Net.WebProxy.GetDefaultProxy()
        System.Net.GlobalProxySelection.Select.Credentials = CredentialCache.DefaultCredentials

        ' On a failed request the user chooses: Yes loops back and tries again, No returns "".
        ' Success leaves through Exit Do.
        Do
            Try
                myHTTPWebResponse = CType(myHTTPWebRequest.GetResponse(), HttpWebResponse)
            Catch myProblem As Exception
                If MessageBox.Show("Cannot access page (" & pageAddress & ")." & vbCrLf & _
                               "Do you want to try again?" & vbCrLf & vbCrLf & _
                               "Problem found: " & myProblem.Message, _
                               "WELTENOR RSS feed subscriber", _
                               MessageBoxButtons.YesNo, MessageBoxIcon.Question) = DialogResult.Yes Then
                    Continue Do
                End If
                Return ""
            End Try
            Exit Do
        Loop

        ' StreamReader reads the whole body with its default UTF-8 decoding and byte-order-mark
        ' detection. The response is closed after reading.
        myStreamReader = New StreamReader(myHTTPWebResponse.GetResponseStream())
        ' Assigning to the function name sets the return value, which is returned when the method
        ' ends.
        GetPageText = myStreamReader.ReadToEnd()
        myHTTPWebResponse.Close()
    End Function

    ''' <summary>
    ''' Receives exceptions raised on the Windows Forms UI thread and passes them to the shared
    ''' logger.
    ''' </summary>
    Private Sub HandleThreadException(ByVal Sender As Object, ByVal e As ThreadExceptionEventArgs)
        ErrorHandler(e.Exception)
    End Sub
    ''' <summary>
    ''' Receives exceptions from any thread that nothing else caught. ExceptionObject is typed
    ''' Object and is converted to Exception when passed on.
    ''' </summary>
    Private Sub HandleUnhandledException(ByVal Sender As Object, ByVal SuppliedException As UnhandledExceptionEventArgs)
        ErrorHandler(SuppliedException.ExceptionObject)
    End Sub
    ''' <summary>
    ''' Appends a report to RSSSubscribeError.log in the user's Personal folder and tells the user
    ''' where it is. If logging fails, it shows both error messages instead. Finally always exits
    ''' and ends the process, so this handler never returns to the failed code.
    ''' </summary>
    Private Sub ErrorHandler(ByVal e As System.Exception)
        Dim ErrorLogFileName As String
        Dim displayedException As String = e.Message
        ' The message is copied before the Try so the fallback dialog can still show it if writing
        ' the log throws.
        Try
            ErrorLogFileName = Path.Combine( _
                Environment.GetFolderPath( _
                Environment.SpecialFolder.Personal), "RSSSubscribeError.log")
            ' FileMode.Append creates the file when absent and otherwise writes at its end, so
            ' successive failures build up one after another, each set apart by the separator
            ' line.
            Dim myFileStream As New FileStream(ErrorLogFileName, _
                                IO.FileMode.Append)
            ' ASCII encoding replaces any non-ASCII character in the message or stack trace with
            ' '?'.
            Dim myStreamWriter As New StreamWriter(myFileStream, Encoding.ASCII)
            myStreamWriter.WriteLine("=========================================================================================")
            myStreamWriter.WriteLine("Please send this file to errors@subscriber.example")
            myStreamWriter.WriteLine("Thank you for your assistance and our apology")
            myStreamWriter.WriteLine("for the inconvenience.")
            myStreamWriter.WriteLine("")
            myStreamWriter.WriteLine("Error encountered at " & Format(Now, "d MMMM yyyy HH:mm"))
            myStreamWriter.WriteLine("")
            myStreamWriter.WriteLine("Subscriber version: " & versionNumber)
            myStreamWriter.WriteLine("")
            myStreamWriter.WriteLine("Error was:")
            myStreamWriter.WriteLine("  " & e.Message)
            myStreamWriter.WriteLine("")
            myStreamWriter.WriteLine("Error was in object: " & e.Source)
            myStreamWriter.WriteLine("")
            myStreamWriter.WriteLine("Stack trace follows:")
            myStreamWriter.WriteLine(e.StackTrace)
            myStreamWriter.WriteLine("")
            myStreamWriter.WriteLine("")
            ' Close flushes and releases the file before the dialog appears, so the log is
            ' complete while the user reads the message.
            myStreamWriter.Close()
            MessageBox.Show("We are sorry, but an unexpected problem has occurred in the WELTENOR RSS Subscriber." & vbCrLf & vbCrLf & _
               "Details of the problem have been written to file:" & vbCrLf & _
               ErrorLogFileName & "." & vbCrLf & vbCrLf & _
               "It would help us understand and correct the problem if you could send a copy of" & vbCrLf & _
               "this file to us at Email address errors@subscriber.example" & vbCrLf & vbCrLf & _
               "The Subscriber will close when you click 'OK'.", _
               "Unexpected Problem", _
               MessageBoxButtons.OK, MessageBoxIcon.Error)
        Catch reportException As Exception
            ' Shown when the log file could not be opened or written. Both the original and the
            ' logging error messages are included.
            MessageBox.Show("We are sorry, but an unexpected problem has occurred in the WELTENOR RSS Subscriber." & vbCrLf & vbCrLf & _
                "Unfortunately we have also been unable to log the error." & vbCrLf & vbCrLf & _
                "It would help us understand and correct the problem if you could Email us at errors@subscriber.example" & _
                " with this detail:" & vbCrLf & vbCrLf & _
                "Original error:" & vbCrLf & displayedException & vbCrLf & _
                "Logging error:" & vbCrLf & reportException.Message & vbCrLf & vbCrLf & _
                "The database will close when you click 'OK'.", _
                "Unexpected Problem", _
                MessageBoxButtons.OK, MessageBoxIcon.Error)
        Finally
            ' Runs on both paths. End stops the process at once, so no code after the failure
            ' point runs.
            Application.Exit()
            End
        End Try
    End Sub

    ''' <summary>
    ''' Removes CR and LF anywhere in the value, trims the ends, then URL-decodes: for example "%2F"
    ''' becomes "/" and "+" becomes a space. Feed elements often wrap their text in line breaks,
    ''' which the first two steps remove.
    ''' </summary>
    Public Function CleanUpURL(ByVal URL As String) As String
        Return HttpUtility.UrlDecode(URL.Replace(ChrW(13), "").Replace(ChrW(10), "").Trim)
    End Function

    Private Sub OpenInNotepad(ByVal fileName As String)
        ' Existing quotes are removed from the path and the whole path is wrapped in one pair, so
        ' a path with spaces reaches Notepad as a single argument.
        Dim startInfo As New ProcessStartInfo("Notepad.exe", """" & fileName.Replace("""", "") & """")
        ' UseShellExecute False starts Notepad.exe directly as a process rather than through a
        ' shell association.
        startInfo.UseShellExecute = False
        startInfo.WindowStyle = ProcessWindowStyle.Normal
        Process.Start(startInfo)
    End Sub

    ''' <summary>
    ''' Returns a folder for temporary files, created on first use and cached afterwards. It tries a
    ''' fixed subfolder of the roaming application data folder, then the same subfolder under local
    ''' application data, then a TempFiles folder beside the executable. If all three fail, it shows
    ''' a message and ends the process.
    ''' </summary>
    Public Function GetTempFilesFolder() As String
        If tempFilesFolder <> "" Then
            Return tempFilesFolder
        End If
        Dim tempFolder As String = ""
        ' The roaming location is tried only if its base folder exists. CreateDirectory succeeds
        ' when the folder is already there, and tempFolder is set only after creation succeeds.
        If Directory.Exists(Environment.GetFolderPath(Environment.SpecialFolder.ApplicationData)) Then
            Try
                Directory.CreateDirectory(Path.Combine(Environment.GetFolderPath( _
                                          Environment.SpecialFolder.ApplicationData), _
                                          "WELTENOR\RSSA\TempFiles"))
                tempFolder = Path.Combine(Environment.GetFolderPath( _
                             Environment.SpecialFolder.ApplicationData), _
                             "WELTENOR\RSSA\TempFiles")
            Catch tempError As Exception
            End Try
        End If
        ' An empty tempFolder means the previous attempt failed or was skipped, so the next
        ' location is tried.
        If tempFolder = "" Then
            Try
                Directory.CreateDirectory(Path.Combine(Environment.GetFolderPath( _
                                          Environment.SpecialFolder.LocalApplicationData), _
                                          "WELTENOR\RSSA\TempFiles"))
                tempFolder = Path.Combine(Environment.GetFolderPath( _
                             Environment.SpecialFolder.LocalApplicationData), _
                             "WELTENOR\RSSA\TempFiles")
            Catch tempError As Exception
            End Try
        End If
        ' Last resort beside the executable. Unlike the first two attempts, a failure here is
        ' fatal.
        If tempFolder = "" Then
            Try
                Directory.CreateDirectory(Path.Combine(Application.StartupPath, "TempFiles"))
                tempFolder = Path.Combine(Application.StartupPath, "TempFiles")
            Catch tempError As Exception
                MessageBox.Show("Unable to create a temporary files folder.  Program cannot continue.", "Can't create temp files folder", _
                    MessageBoxButtons.OK, MessageBoxIcon.Error)
                Application.Exit()
                End
            End Try
        End If
        ' Cached, so every later call returns the same folder without retrying creation.
        tempFilesFolder = tempFolder
        Return tempFilesFolder
    End Function

End Module
