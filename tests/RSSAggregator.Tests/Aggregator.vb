''' <summary>
''' Tests that start RSSAggregator share its globals (xmlSettings, initForm, mainForm...), so they
''' run one at a time in this collection.
''' </summary>
<CollectionDefinition("Aggregator", DisableParallelization:=True)>
Public Class AggregatorCollection
End Class

''' <summary>
''' Starts RSSAggregator in this process as "RSSAggregator.exe SETTINGSFILE" does. Under the test
''' host the program's first command-line argument is "--port", so the shipped Settings.rssa is
''' written under that name into a new temp folder, which becomes the current folder.
''' </summary>
Friend Module Aggregator
    Private ReadOnly startFolder As String = Environment.CurrentDirectory
    Private settingsFolder As String

    ''' <summary>
    ''' extraSettings are added to the settings' root. By default the double-running check (the
    ''' test host may run twice) and the Vista question are turned off.
    ''' </summary>
    Friend Function Start(Optional ByVal extraSettings As String = "<DisableDoubleRunningCheck /><AlreadyAskedAboutVista />") As String
        Dim folder As String = Path.Combine(Path.GetTempPath(), Path.GetRandomFileName())
        Directory.CreateDirectory(folder)
        settingsFolder = folder
        Dim settings As New XmlDocument
        settings.Load(Path.Combine(AppDomain.CurrentDomain.BaseDirectory, "Settings.rssa"))
        Dim extra As XmlDocumentFragment = settings.CreateDocumentFragment()
        extra.InnerXml = extraSettings
        settings.DocumentElement.AppendChild(extra)
        settings.Save(Path.Combine(folder, Environment.GetCommandLineArgs()(1)))
        Environment.CurrentDirectory = folder
        RSSAggregator.initForm = New RSSAggregator.frmNotify()
        Return folder
    End Function

    ''' <summary>
    ''' Closes the main window, takes the tray icon and timers away and deletes the settings folder.
    ''' </summary>
    Friend Sub [Stop]()
        If RSSAggregator.mainShowing Then RSSAggregator.mainForm.Close()
        If RSSAggregator.initForm IsNot Nothing Then
            RSSAggregator.initForm.Timer.Enabled = False
            RSSAggregator.initForm.DownloaderTimer.Enabled = False
            RSSAggregator.initForm.NotifyIcon.Visible = False
        End If
        Environment.CurrentDirectory = startFolder
        If settingsFolder IsNot Nothing Then Directory.Delete(settingsFolder, True)
        settingsFolder = Nothing
    End Sub

    ''' <summary>
    ''' Runs action while a timer, ticking inside the modal loops that action opens, hands each open
    ''' form to answer.
    ''' </summary>
    Friend Sub WhileAnswering(ByVal answer As Action(Of Form), ByVal action As Action)
        Using ticker As New Timer With {.Interval = 100}
            AddHandler ticker.Tick, Sub()
                                        For Each shown As Form In Application.OpenForms.Cast(Of Form)().ToArray()
                                            answer(shown)
                                        Next
                                    End Sub
            ticker.Start()
            action()
        End Using
    End Sub

    ''' <summary>Lets the program's timers and windows run until done() or the seconds pass.</summary>
    Friend Function PumpUntil(ByVal done As Func(Of Boolean), Optional ByVal seconds As Integer = 20) As Boolean
        Dim limit As Date = Now.AddSeconds(seconds)
        Do Until done()
            If Now > limit Then Return False
            Application.DoEvents()
            Threading.Thread.Sleep(20)
        Loop
        Return True
    End Function
End Module
