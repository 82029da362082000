#Region "Imports statements"
Imports System.Runtime.InteropServices
Imports System.Threading
Imports Microsoft.Win32
Imports System.Xml
Imports System.Xml.XPath
Imports System.Xml.Xsl
Imports System.Windows.Forms
Imports System.Reflection
Imports System.IO
Imports System.Text
Imports System.Text.RegularExpressions
Imports System.Net
Imports System.Web
Imports ICSharpCode.SharpZipLib.Core
#End Region

Public Class frmNotify

    Public Sub New()
        MyBase.New()

        'This call is required by the Windows Form Designer.
        InitializeComponent()

        'Add any initialization after the InitializeComponent() call

        Me.Hide()

        InitializeRSSA()

    End Sub

    Private RSSIcon As New Icon(GetType(frmMain).Assembly.GetManifestResourceStream("RSSAggregator.RSS.ico"))
    Private RSSNewsIcon As New Icon(GetType(frmMain).Assembly.GetManifestResourceStream("RSSAggregator.RSSNews.ico"))
    Public RSSOffIcon As New Icon(GetType(frmMain).Assembly.GetManifestResourceStream("RSSAggregator.RSSOff.ico"))

    <STAThread()> _
    Public Shared Sub Main()
        initForm = New frmNotify()
        Application.Run()
    End Sub

    Public Structure LastInputInfo

        Public cbsize As Int32  'UINT cbSize;
        Public dwtime As Int32  'DWORD dwTime;

    End Structure

    Private Shared WM_QUERYENDSESSION As Integer = 17

    Public Declare Function GetThreadDesktop Lib "User32" (ByVal dwThread As Integer) As Integer

    Public Declare Function OpenInputDesktop Lib "User32" (ByVal dwFlags As Integer, ByVal fInherit As Boolean, ByVal dwDesiredAccess As Integer) As Integer

    Public Declare Function GetUserObjectInformation Lib "User32" Alias "GetUserObjectInformationA" (ByVal hObj As Integer, ByVal nIndex As Integer, ByRef pvInfo As Byte, ByVal nLength As Integer, ByRef lpnLengthNeeded As Integer) As Integer

    Public Declare Function CloseDesktop Lib "User32" (ByVal hObj As Integer) As Integer

    Public Declare Auto Function GetLastInputInfo Lib "user32.dll" (ByRef value As LastInputInfo) As LastInputInfo

    Private Sub InitializeRSSA()

        ' Handle unhandled exceptions.
        AddHandler AppDomain.CurrentDomain.UnhandledException, AddressOf HandleUnhandledException
        AddHandler Application.ThreadException, AddressOf HandleThreadException

        'Allow everything needed for pages that need forms login: security and cookies.
        ServicePointManager.CertificatePolicy = New RSSACertificatePolicy

        Dim iconMenu() As Windows.Forms.MenuItem
        Dim Menu As ContextMenu
        Dim childChannel As XmlNode
        Dim newOption As XmlNode
        Dim newSettings As XmlNode
        Dim miscNode As XmlNode
        Dim newUserDirectory As Boolean = False
        Dim strDecrypted As String

        ' Get the application path.
        Dim args As String() = Environment.GetCommandLineArgs()
        If args.GetUpperBound(0) > 0 AndAlso args(1).Trim <> "" Then
            ' A command line option to find XML file has been passed
            settingsFileName = args(1).Trim
            If settingsFileName.ToLower = "/useprogramdirectory" Then
                ' Use the program directory (not the suggested one) for the settings file
                settingsFileName = Path.Combine(Application.StartupPath, "Settings.rssa")
                userDirectory = Application.StartupPath
            Else
                Dim theFileInfo As FileInfo
                Try
                    theFileInfo = New FileInfo(settingsFileName)
                Catch ex As Exception
                    ' Tell the user of the problem
                    MessageBox.Show("Settings file name '" & settingsFileName & "' passed as a parameter is invalid." & ControlChars.CrLf & "Program cannot proceed.", _
                        "Invalid command line parameter", MessageBoxButtons.OK)
                    Application.Exit()
                    End
                End Try
                ' The settings file must exist
                If Not (theFileInfo.Exists) Then
                    ' Tell the user of the problem
                    MessageBox.Show("Settings file name '" & settingsFileName & "' passed as a parameter is invalid." & ControlChars.CrLf & "Program cannot proceed.", _
                        "Invalid command line parameter", MessageBoxButtons.OK)
                    Application.Exit()
                    End
                End If
                userDirectory = theFileInfo.DirectoryName
            End If
        Else
            ' No command line parameter
            ' Find 'Settings.rssa' and try the different locations that it might be in
            If File.Exists(Path.Combine(Path.Combine(Environment.GetFolderPath(Environment.SpecialFolder.ApplicationData), "WELTENOR\RSSA"), "Settings.rssa")) Then
                settingsFileName = Path.Combine(Path.Combine(Environment.GetFolderPath(Environment.SpecialFolder.ApplicationData), "WELTENOR\RSSA"), "Settings.rssa")
                userDirectory = Path.Combine(Environment.GetFolderPath(Environment.SpecialFolder.ApplicationData), "WELTENOR\RSSA")
            ElseIf File.Exists(Path.Combine(Path.Combine(Environment.GetFolderPath(Environment.SpecialFolder.LocalApplicationData), "WELTENOR\RSSA"), "Settings.rssa")) Then
                settingsFileName = Path.Combine(Path.Combine(Environment.GetFolderPath(Environment.SpecialFolder.LocalApplicationData), "WELTENOR\RSSA"), "Settings.rssa")
                userDirectory = Path.Combine(Environment.GetFolderPath(Environment.SpecialFolder.LocalApplicationData), "WELTENOR\RSSA")
            Else
                newUserDirectory = True
                settingsFileName = Path.Combine(Application.StartupPath, "Settings.rssa")
                userDirectory = Application.StartupPath
            End If
        End If

        ' Load the settings
        Try
            xmlSettings.Load(settingsFileName)
        Catch ex As Exception
            MessageBox.Show("Problem in the settings file.  Program cannot proceed.  Restore a backup of " & settingsFileName & " or reinstall the Aggregator." & ControlChars.CrLf & ControlChars.CrLf & "Problem is: " & ex.Message, "Settings problem", MessageBoxButtons.OK)
            NotifyIcon.Visible = False
            Application.Exit()
            End
        End Try
        If newUserDirectory Then
            ' New installation - pick up settings file
            userDirectory = ""
            ' Create the default folder if it exists or try an alternative.
            If Directory.Exists(Environment.GetFolderPath(Environment.SpecialFolder.ApplicationData)) Then
                Try
                    Directory.CreateDirectory(Path.Combine(Environment.GetFolderPath(Environment.SpecialFolder.ApplicationData), "WELTENOR\RSSA"))
                    userDirectory = Path.Combine(Environment.GetFolderPath(Environment.SpecialFolder.ApplicationData), "WELTENOR\RSSA")
                Catch ex As Exception
                End Try
            End If
            If userDirectory = "" Then
                Try
                    Directory.CreateDirectory(Path.Combine(Environment.GetFolderPath(Environment.SpecialFolder.LocalApplicationData), "WELTENOR\RSSA"))
                    userDirectory = Path.Combine(Environment.GetFolderPath(Environment.SpecialFolder.LocalApplicationData), "WELTENOR\RSSA")
                Catch ex As Exception
                End Try
            End If
            ' Copy the new settings file to the user directory (unless an error was encountered)
            If userDirectory <> "" Then
                Try
                    File.Copy(settingsFileName, Path.Combine(userDirectory, "Settings.rssa"))
                    settingsFileName = Path.Combine(userDirectory, "Settings.rssa")
                Catch ex As Exception
                End Try
            End If
        End If

        ' Make sure nothing else is running this program
        If xmlSettings.DocumentElement.SelectSingleNode("DisableDoubleRunningCheck") Is Nothing Then
            Try
                Dim currentProcess As System.Diagnostics.Process = System.Diagnostics.Process.GetCurrentProcess()
                Dim nameOfExe As String = currentProcess.ProcessName
                Dim listOfExes() As System.Diagnostics.Process = System.Diagnostics.Process.GetProcessesByName(nameOfExe)
                If listOfExes.Length > 1 Then
                    ' Tell the user of the problem
                    If MessageBox.Show("The WELTENOR RSS Aggregator has detected that it might already be running." & ControlChars.CrLf & _
                            "This might be due to an installation problem described at www.aggregator-help.example/RSSA/RSSAFeed15.shtml." & ControlChars.CrLf & ControlChars.CrLf & _
                            "You can suppress this message if you want: from the main window, click 'Tools', 'Options' and 'General settings'." & ControlChars.CrLf & ControlChars.CrLf & _
                            "Do you want to cancel this version of the program?", _
                            "WELTENOR RSS Aggregator running twice?", MessageBoxButtons.YesNo, MessageBoxIcon.Exclamation) = vbYes Then

                        Application.Exit()
                        End

                    End If
                End If
            Catch ex As Exception
            End Try
        End If

        ' Deal with the encryption options
        With xmlSettings.DocumentElement
            Select Case .SelectSingleNode("EncryptionOption").InnerText
                Case "1"
                    ' No encryption - no action necessary
                Case "2"
                    ' Encryption without password - decrypt

                    ' In case we already have a clear password here (maybe due to user running old and new versions of the Aggregator), remove it
                    If Not .SelectSingleNode("Proxy/EncryptedProxyPassword") Is Nothing Then
                        ' Remove unencrypted proxy password if it is there
                        If Not .SelectSingleNode("Proxy/ProxyPassword") Is Nothing Then
                            .SelectSingleNode("Proxy").RemoveChild(.SelectSingleNode("Proxy/ProxyPassword"))
                        End If

                        ' Decrypt the proxy password
                        If Not Decrypt(.SelectSingleNode("Proxy/EncryptedProxyPassword").InnerText, strDecrypted, "ENCRYPTION_KEY_PLACEHOLDER") Then
                            ' Tell the user of the problem
                            MessageBox.Show("Decryption of the proxy password failed.  Problem is: " & strDecrypted, "Decryption problem", MessageBoxButtons.OK)
                            Application.Exit()
                            End
                        End If
                        ' Write the clear proxy password back to the XML
                        miscNode = xmlSettings.CreateElement("ProxyPassword")
                        miscNode.InnerText = strDecrypted
                        .SelectSingleNode("Proxy").AppendChild(miscNode)
                    End If

                    ' Decrypt the channel passwords
                    ' Loop through each child node looking for 'Channel' elements
                    For Each childChannel In .SelectSingleNode("Channels").ChildNodes

                        ' In case we already have a clear password here (maybe due to user running old and new versions of the Aggregator), remove it
                        If Not childChannel.SelectSingleNode("EncryptedPassword") Is Nothing Then
                            ' Remove unencrypted channel password if it is there
                            If Not childChannel.SelectSingleNode("Password") Is Nothing Then
                                childChannel.RemoveChild(childChannel.SelectSingleNode("Password"))
                            End If

                            ' Decrypt the channel password
                            If Not Decrypt(childChannel.SelectSingleNode("EncryptedPassword").InnerText, strDecrypted, "ENCRYPTION_KEY_PLACEHOLDER") Then
                                ' Tell the user of the problem
                                MessageBox.Show("Decryption of the channel password failed.  Problem is: " & strDecrypted, "Decryption problem", MessageBoxButtons.OK)
                                Application.Exit()
                                End
                            End If
                            ' Write the clear channel password back to the XML
                            miscNode = xmlSettings.CreateElement("Password")
                            miscNode.InnerText = strDecrypted
                            childChannel.AppendChild(miscNode)
                        End If
                    Next

                Case "3"
                    ' Encryption with password
                    Dim passwordEntry As New frmPasswordEntry
                    If passwordEntry.ShowDialog() = DialogResult.Cancel Then
                        Application.Exit()
                        End
                    End If
            End Select
        End With

        ' Set download alert behaviour to the default if it has never been done (an upgrade of some sort)
        If xmlSettings.DocumentElement.SelectSingleNode("DownloadAlert") Is Nothing Then
            newOption = xmlSettings.CreateElement("DownloadAlert")

            newSettings = xmlSettings.CreateElement("WindowColour")
            newSettings.InnerText = "&H80FF80"
            newOption.AppendChild(newSettings)

            newSettings = xmlSettings.CreateElement("TextColour")
            newSettings.InnerText = "&H000000" 'black
            newOption.AppendChild(newSettings)

            newSettings = xmlSettings.CreateElement("Font")
            newSettings.InnerText = "Arial"
            newOption.AppendChild(newSettings)

            newSettings = xmlSettings.CreateElement("FontSize")
            newSettings.InnerText = "9.8"
            newOption.AppendChild(newSettings)

            newSettings = xmlSettings.CreateElement("FontBold")
            newSettings.InnerText = "1"
            newOption.AppendChild(newSettings)

            newSettings = xmlSettings.CreateElement("FontItalic")
            newSettings.InnerText = "0"
            newOption.AppendChild(newSettings)

            newSettings = xmlSettings.CreateElement("Opacity")
            newSettings.InnerText = "75"
            newOption.AppendChild(newSettings)
            xmlSettings.DocumentElement.AppendChild(newOption)

        End If

        ' See if the user is on Vista
        If Environment.OSVersion.Version.Major >= 6 AndAlso xmlSettings.DocumentElement.SelectSingleNode("AlreadyAskedAboutVista") Is Nothing Then
            ' We have not asked this user to upgrade

            ' We are on Vista - may want to upgrade
            Dim vistaDialog As New frmVistaUpgrade
            vistaDialog.DialogResult = DialogResult.Cancel
            Dim newDialogResult As DialogResult = vistaDialog.ShowDialog()
            If newDialogResult <> DialogResult.Cancel And newDialogResult <> DialogResult.Abort Then
                ' The proposal to do the site upgrade is pending - so the user will be asked again.
                ' The alternative is that it is never asked again, and the upgrade option is the main way, so it could be lost.
                Dim vistaNode As XmlNode = xmlSettings.CreateElement("AlreadyAskedAboutVista")
                xmlSettings.DocumentElement.AppendChild(vistaNode)
            End If
            vistaDialog.Dispose()
        End If

        ' Set 'poll when inactive' default
        If xmlSettings.DocumentElement.SelectSingleNode("InactivityInterval") Is Nothing Then
            newOption = xmlSettings.CreateElement("InactivityInterval")
            newOption.InnerText = "5"
            xmlSettings.DocumentElement.AppendChild(newOption)
        End If

        ' Get automatic download options

        ' Set automatic download behaviour to the default if it has never been done (an upgrade of some sort)
        If xmlSettings.DocumentElement.SelectSingleNode("DownloadControl") Is Nothing Then
            allowAutomaticDownloads = False
        ElseIf xmlSettings.DocumentElement.SelectSingleNode("DownloadControl/State").InnerText = "Auto" Then
            allowAutomaticDownloads = True
        Else
            allowAutomaticDownloads = False
        End If

        ' See if alerts are disabled
        If xmlSettings.DocumentElement.SelectSingleNode("DisableAlerts") Is Nothing Then
            suppressAlerts = False
        Else
            suppressAlerts = True
        End If

        ' See if normal alerts are disabled
        If xmlSettings.DocumentElement.SelectSingleNode("DisableNormalAlerts") Is Nothing Then
            suppressNormalAlerts = False
        Else
            suppressNormalAlerts = True
        End If

        ' Set alert margin default
        If xmlSettings.DocumentElement.SelectSingleNode("AlertMargin") Is Nothing Then
            alertMargin = 0
        Else
            alertMargin = CInt(xmlSettings.DocumentElement.SelectSingleNode("AlertMargin").InnerText)
        End If

        ' See if alert translucency is disable on Vista
        If xmlSettings.DocumentElement.SelectSingleNode("DisableVista3D") Is Nothing Then
            disableVista3D = False
        Else
            disableVista3D = True
        End If

        ' See if the script check is disabled
        If xmlSettings.DocumentElement.SelectSingleNode("DisableScriptCheck") Is Nothing Then
            disableScriptCheck = False
        Else
            disableScriptCheck = True
        End If

        ' Add a tray icon for control
        NotifyIcon = New System.Windows.Forms.NotifyIcon
        SetTrayIcon()

        iconMenu = New MenuItem(6) {}
        iconMenu(0) = New MenuItem("Open", New EventHandler(AddressOf IconOpen))
        iconMenu(0).DefaultItem = True
        iconMenu(1) = New MenuItem("Downloads", New EventHandler(AddressOf IconDownloads))
        iconMenu(2) = New MenuItem("Help", New EventHandler(AddressOf IconHelp))
        iconMenu(3) = New MenuItem("About", New EventHandler(AddressOf IconAbout))
        iconMenu(4) = New MenuItem("Snooze", New EventHandler(AddressOf IconSnooze))
        iconMenu(5) = New MenuItem("-")
        iconMenu(6) = New MenuItem("Shutdown", New EventHandler(AddressOf IconShutDown))
        Menu = New ContextMenu(iconMenu)
        NotifyIcon.ContextMenu = Menu
        NotifyIcon.Visible = True

        ' Create a random number generator
        randomNumber = New Random()

        useExternalBrowser = CInt(xmlSettings.DocumentElement.SelectSingleNode("UseExternalBrowser").InnerText) = 1

        ' Create a new window
        If alertDialog Is Nothing Then
            alertDialog = New frmNewsFlash
        End If
        Try
            alertDialog.ShowAlert()
        Catch ex2 As System.ObjectDisposedException
        End Try

        ' Start polling
        Timer.Enabled = True
    End Sub

    Private Sub HandleThreadException(ByVal Sender As Object, ByVal e As ThreadExceptionEventArgs)
        '  Use this to handle the exception from the main thread.
        ErrorHandler(e.Exception)
    End Sub

    Private Sub HandleUnhandledException(ByVal Sender As Object, ByVal SuppliedException As UnhandledExceptionEventArgs)
        ' Use this to handle the exception from a thread other than the main one
        ErrorHandler(SuppliedException.ExceptionObject)
    End Sub

    Private Sub ErrorHandler(ByVal e As System.Exception)

        ' Get first error.
        Dim outerMessage As String = e.Message

        Try

            ' Log the error in the documents directory
            Dim theFileName As String = Path.Combine(Environment.GetFolderPath(Environment.SpecialFolder.MyDocuments), "RSSAError.log")
            Dim fs As New FileStream(theFileName, FileMode.Append)
            Dim errorWriter As New StreamWriter(fs, Encoding.ASCII)

            ' Write the title and warning text
            errorWriter.WriteLine("=========================================================================================")
            errorWriter.WriteLine("Please send this file to RSSAError@aggregator-help.example")
            errorWriter.WriteLine("Thank you for your assistance and our apology")
            errorWriter.WriteLine("for the inconvenience.")
            errorWriter.WriteLine("")

            ' Write the error details
            errorWriter.WriteLine("Error encountered at " & Format(Now(), "d MMMM yyyy HH:mm"))
            errorWriter.WriteLine("")
            errorWriter.WriteLine("Aggregator version: " & versionNumber)
            errorWriter.WriteLine("Settings file location: " & settingsFileName)
            errorWriter.WriteLine("")
            errorWriter.WriteLine("Error was:")
            errorWriter.WriteLine("  " & e.Message)
            errorWriter.WriteLine("")
            errorWriter.WriteLine("Error was in object: " & e.Source)
            errorWriter.WriteLine("")
            If additionalErrorInformation <> "" Then
                errorWriter.WriteLine("Additional information: " & additionalErrorInformation)

            End If
            errorWriter.WriteLine("Stack trace follows:")
            errorWriter.WriteLine(e.StackTrace)
            errorWriter.WriteLine("")
            errorWriter.WriteLine("")


            ' Close file
            errorWriter.Close()

            ' Tell the user of the problem
            MessageBox.Show("We are sorry, but an unexpected problem has occurred in the WELTENOR RSS Aggregator." & ControlChars.CrLf & ControlChars.CrLf & _
                "Details of the problem have been written to file:" & ControlChars.CrLf & theFileName & "." & ControlChars.CrLf & ControlChars.CrLf & _
                "It would help us understand and correct the problem if you could send a copy of" & ControlChars.CrLf & _
                "this file to us at Email address RSSAError@aggregator-help.example" & ControlChars.CrLf & ControlChars.CrLf & _
                "The Aggregator will close when you click 'OK'.", _
                "Unexpected Problem", MessageBoxButtons.OK, MessageBoxIcon.Stop)

        Catch e1 As Exception
            ' Tell the user of the problem
            MessageBox.Show("We are sorry, but an unexpected problem has occurred in the WELTENOR RSS Aggregator." & ControlChars.CrLf & ControlChars.CrLf & _
                "Unfortunately we have also been unable to log the error." & ControlChars.CrLf & ControlChars.CrLf & _
                "It would help us understand and correct the problem if you could Email us at RSSAError@aggregator-help.example " & _
                "with this detail:" & ControlChars.CrLf & ControlChars.CrLf & "Original error:" & ControlChars.CrLf & outerMessage & ControlChars.CrLf & "Logging error:" & ControlChars.CrLf & e1.Message & ControlChars.CrLf & ControlChars.CrLf & "The database will close when you click 'OK'.", _
                "Unexpected Problem", MessageBoxButtons.OK, MessageBoxIcon.Error)

        Finally
            ' And finish by exiting
            Try
                initForm.NotifyIcon.Visible = False
            Catch ex As Exception
            End Try
            Application.Exit()
            End

        End Try

    End Sub

    Private Sub IconOpen(ByVal sender As Object, ByVal e As EventArgs)
        If Not mainShowing Then
            mainForm = New frmMain
            mainForm.Show()
        End If
        mainForm.Activate()
        If mainForm.WindowState = FormWindowState.Minimized Then
            mainForm.WindowState = FormWindowState.Normal
        End If
    End Sub

    Private Sub IconHelp(ByVal sender As Object, ByVal e As EventArgs)
        Help.ShowHelp(Me, Path.Combine(Application.StartupPath, "RSSAggregator.chm"), "TrayIcon.htm")
    End Sub

    Private Sub IconAbout(ByVal sender As Object, ByVal e As EventArgs)
        Dim aboutForm As New frmAbout
        aboutForm.Show()
    End Sub

    Private Sub IconSnooze(ByVal sender As Object, ByVal e As EventArgs)
        Dim snoozeChoice As DialogResult
        If alertShowing Then
            alertDialog.ShowSnooze()
        Else
            Dim getSnooze As New frmSnoozeUntil
            snoozeChoice = getSnooze.ShowDialog()
            getSnooze.Dispose()
        End If
    End Sub

    Private Sub IconShutDown(ByVal sender As Object, ByVal e As EventArgs)
        Shutdown()
    End Sub

    Private Sub IconDownloads(ByVal sender As Object, ByVal e As EventArgs)
        If Not downloadShowing Then
            downloadsForm = New frmDownloads
            downloadsForm.Show()
        End If
        If downloadsForm.WindowState = FormWindowState.Minimized Then
            downloadsForm.WindowState = FormWindowState.Normal
        End If
        downloadsForm.Activate()
    End Sub

    Private blnRightMouseClicked As Boolean

    Private Sub NotifyIcon_MouseDown(ByVal sender As Object, ByVal e As System.Windows.Forms.MouseEventArgs) Handles NotifyIcon.MouseDown
        blnRightMouseClicked = False

        If e.Button = Windows.Forms.MouseButtons.Right Then blnRightMouseClicked = True
    End Sub

    Private Sub NotifyIcon_Click1(ByVal sender As Object, ByVal e As System.EventArgs) Handles NotifyIcon.Click
        If Not blnRightMouseClicked Then
            If Not mainShowing Then
                mainForm = New frmMain
                mainShowing = True
                mainForm.Show()
            End If
            mainForm.Activate()
            If mainForm.WindowState = FormWindowState.Minimized Then
                mainForm.WindowState = FormWindowState.Normal
            End If
        End If
    End Sub

    Private Sub Timer_Tick(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Timer.Tick
        ' Handle the Tick event
        Dim threadDesktopHandle As Integer
        Dim result As Integer
        Const MAXLEN As Integer = 255
        Const UOI_NAME As Integer = 2
        Dim loopCheck As Integer
        Dim threadDesktopName(254) As Byte
        Dim nLengthNeeded As Integer
        Dim inputDesktopHandle As Integer
        Dim inputDesktopName(254) As Byte
        Dim nLengthNeeded2 As Integer
        Dim theLastInputInfo As LastInputInfo


        ' Allow for snoozing
        If snoozeUntil > Now() Then
            NotifyIcon.Icon = RSSOffIcon
            NotifyIcon.Text = "RSS Aggregator is snoozing"
            ' Start the downloader
            EnableDownLoadTimer()
            Exit Sub
        End If

        ' Check whether we are connected to the net
        If Not OnTheNet() Then
            NotifyIcon.Icon = RSSOffIcon
            NotifyIcon.Text = "No internet access"
            ' Start the downloader
            EnableDownLoadTimer()
            Exit Sub
        End If

        ' See if we should put this back to the regular icons
        If NotifyIcon.Text = "RSS Aggregator is snoozing" OrElse NotifyIcon.Text = "No internet access" Then
            SetTrayIcon()
        End If


        ' Check whether we are inactive
        If xmlSettings.DocumentElement.SelectSingleNode("InactivityInterval").InnerText <> "0" Then
            Try

                theLastInputInfo.cbsize = Marshal.SizeOf(theLastInputInfo)

                GetLastInputInfo(theLastInputInfo)

                If System.Environment.TickCount - theLastInputInfo.dwtime > (CLng(xmlSettings.DocumentElement.SelectSingleNode("InactivityInterval").InnerText) * 60000) Then
                    ' We are idle!

                    If pollingSuspended Then Exit Sub
                    ' We are idle and this is the first time we've realized it
                    NotifyIcon.Icon = RSSOffIcon
                    NotifyIcon.Text = "RSS Aggregator waiting for keyboard or mouse activity"
                    Timer.Interval = 5000
                    pollingSuspended = True
                    Exit Sub

                Else

                    If pollingSuspended Then

                        ' We are getting active and polling before 60 seconds has elapsed
                        SetTrayIcon()

                        Timer.Interval = 60000
                        pollingSuspended = False

                    End If

                End If

            Catch ex As Exception
                If pollingSuspended Then

                    ' We are getting active and polling before 60 seconds has elapsed
                    SetTrayIcon()

                    Timer.Interval = 60000
                    pollingSuspended = False

                End If


            End Try
        End If

        If mainShowing Or alertShowing Then
            EnableDownLoadTimer()
            SetTrayIcon()
            Exit Sub
        End If

        ' Disable timer while in the middle of a poll - avoid overlap.
        ' (Possible problem mentioned by two users)
        Timer.Enabled = False

        Try
            'The return value is the handle
            'of the calling thread's current desktop.
            threadDesktopHandle = GetThreadDesktop(AppDomain.GetCurrentThreadId)
            result = GetUserObjectInformation(threadDesktopHandle, UOI_NAME, threadDesktopName(0), MAXLEN, nLengthNeeded)
            result = CloseDesktop(threadDesktopHandle)


        Catch ex As Exception
            GoTo afterScreenSaver

        End Try


        Try
            'The return value is the handle of an open
            'input desktop (or NULL on failure).
            inputDesktopHandle = OpenInputDesktop(0, False, 0)
            result = GetUserObjectInformation(inputDesktopHandle, UOI_NAME, inputDesktopName(0), MAXLEN, nLengthNeeded2)
            result = CloseDesktop(inputDesktopHandle)

        Catch ex As Exception
            GoTo afterScreenSaver

        End Try

        For loopCheck = 0 To 254
            If inputDesktopName(loopCheck) <> threadDesktopName(loopCheck) Then
                Timer.Enabled = True
                Exit Sub
            Else
                If inputDesktopName(loopCheck) = 0 Then
                    Exit For
                End If
            End If
        Next

afterScreenSaver:

        ' Update all RSS channels and their items 
        UpdateChannels(False, "", False)

        ' Update all Weather feed information
        UpdateAllWeatherLocations()

        ' Start the downloader
        EnableDownLoadTimer()


        If Not xmlSettings.DocumentElement.SelectSingleNode("Channels/Channel/Alert") Is Nothing _
        OrElse Not xmlSettings.DocumentElement.SelectSingleNode("Channels/Channel/Items/Item/Alert") Is Nothing _
        OrElse Not xmlSettings.DocumentElement.SelectSingleNode("Weather/Location/Alert") Is Nothing Then
            ' There are alerts for the user

            ' If alerts are disabled, they won't get created here, but will happen when the alerts are re-enabled

            ' See if alerts are currently being displayed
            If Not alertShowing Then
                If suppressAlerts Then
                    ' Do nothing
                Else
                    ' Create a new window
                    If alertDialog Is Nothing Then
                        alertDialog = New frmNewsFlash
                    End If
                    Try
                        alertDialog.ShowAlert()
                    Catch ex2 As System.ObjectDisposedException
                    End Try

                End If
            Else
                ' We'll deal with the changes in the next interval
            End If
        End If

        Timer.Enabled = True

    End Sub

    Private Sub EnableDownLoadTimer()
        ' Start the DownloaderTimer
        If Not DownloaderTimer.Enabled AndAlso Not downloadProcessIsRunning AndAlso xmlSettings.DocumentElement.SelectSingleNode("DownloadControl") IsNot Nothing Then
            For Each childChannel As XmlNode In xmlSettings.DocumentElement.SelectSingleNode("Channels").ChildNodes
                For Each childItem As XmlNode In childChannel.SelectSingleNode("Items").ChildNodes
                    If childItem.SelectSingleNode("Enclosure") IsNot Nothing AndAlso childItem.SelectSingleNode("Download") Is Nothing Then
                        ' An enclosed item is available to download that has not been downloaded
                        DownloaderTimer.Interval = 1000
                        DownloaderTimer.Enabled = True
                        Exit Sub
                    End If
                Next
            Next
        End If
    End Sub

    Public Sub SetTrayIcon()
        Dim alertActive As Boolean = False

        ' Check whether there are any new news items and set the tray icon accordingly
        For Each childChannel As XmlNode In xmlSettings.DocumentElement.SelectSingleNode("Channels").ChildNodes
            ' Loop through each child node looking for 'Channel' elements
            If Not childChannel.SelectSingleNode("New") Is Nothing Then
                NotifyIcon.Icon = RSSNewsIcon
                alertActive = True
                NotifyIcon.Text = "RSS Aggregator has found news for you"
                Exit For
            End If
        Next

        If Not alertActive Then
            NotifyIcon.Icon = RSSIcon
            NotifyIcon.Text = "RSS Aggregator monitoring for news"
        End If

    End Sub

    Private Sub DownloaderTimer_Tick(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles DownloaderTimer.Tick
        ' Handle the Tick event
        Dim alreadyInactive As Boolean
        Dim strBitTorrentCommand As String

        If mainShowing Then
            mainForm.DownloadWaiting.Text = "Waiting"
        End If

        ' Reset the timer to once per minute if no longer on the internet (may have been reset to on-second when last on the internet)
        If Not OnTheNet() Then
            DownloaderTimer.Interval = 60000
        End If

        ' Set a flag - if we get another tick while still in the middle of sorting out a download we'll not try again
        downloadProcessIsRunning = True

        ' Disable the timer
        DownloaderTimer.Enabled = False

        ' Get the auto download limit
        If xmlSettings.DocumentElement.SelectSingleNode("DownloadControl") Is Nothing Then
            ' Downloads were turned off in the options while the timer waited
            downloadProcessIsRunning = False
            Exit Sub
        End If

        Dim autoDownloadLimit As Integer = 0
        Dim alertDownloadDirectory As String = ""
        Dim downloadDirectory As String = ""
        strBitTorrentCommand = ""

        With xmlSettings.DocumentElement.SelectSingleNode("DownloadControl")
            If Not .SelectSingleNode("ImmediateLimit") Is Nothing Then
                autoDownloadLimit = CInt(.SelectSingleNode("ImmediateLimit").InnerText)
            End If
            downloadDirectory = .SelectSingleNode("Directory").InnerText

            If Not .SelectSingleNode("BitTorrentCommand") Is Nothing Then
                strBitTorrentCommand = .SelectSingleNode("BitTorrentCommand").InnerText.Trim
            End If
        End With
        alreadyInactive = False
        For Each theChannel As XmlNode In xmlSettings.DocumentElement.SelectSingleNode("Channels").ChildNodes
            ' Loop through each child node looking for 'Channel' elements

            ' Set the download directory for this channel
            alertDownloadDirectory = downloadDirectory
            If Not theChannel.SelectSingleNode("Directory") Is Nothing Then
                alertDownloadDirectory = theChannel.SelectSingleNode("Directory").InnerText
            End If


            For Each chiItem As XmlNode In theChannel.SelectSingleNode("Items").ChildNodes
                ' Loop through each child node looking for 'Item' elements

                If Not chiItem.SelectSingleNode("Enclosure") Is Nothing AndAlso chiItem.SelectSingleNode("Enclosure").Attributes("URL").InnerText <> "" Then
                    ' There is a downloadable file
                    ' Check it has not already been downloaded
                    If chiItem.SelectSingleNode("Download") Is Nothing Then
                        ' Not yet downloaded, so apply the download criteria
                        If Not chiItem.SelectSingleNode("Force") Is Nothing Then
                            ' Force - download no matter what
                            DownloadFile(theChannel, chiItem, alertDownloadDirectory, strBitTorrentCommand)
                        ElseIf allowAutomaticDownloads OrElse (chiItem.SelectSingleNode("Enclosure").Attributes("Size").InnerText <> "" AndAlso CLng(chiItem.SelectSingleNode("Enclosure").Attributes("Size").InnerText) < autoDownloadLimit) Then
                            ' We can always download
                            ' File is of a size that we can download

                            If xmlSettings.DocumentElement.SelectSingleNode("DownloadControl/TimeLimitFrom") Is Nothing OrElse WithinTimeLimit() Then
                                ' There is no time constraint, or we are within the time constraint - download anyway
                                DownloadFile(theChannel, chiItem, alertDownloadDirectory, strBitTorrentCommand)
                            Else
                                ' Outside the time constraint
                                alreadyInactive = True
                            End If
                        Else

                            ' Not downloading
                            alreadyInactive = True
                        End If
                    End If

                    downloadInProgress = False
                    If mainShowing Then
                        mainForm.DownloadStatus.Text = ""
                    End If
                End If
            Next
        Next

        ' We have completed the loop
        If alreadyInactive Then
            ' We'll check again in a minute
            DownloaderTimer.Interval = 60000
            DownloaderTimer.Enabled = True
        Else
            ' Nothing more to download - don't start again till there is a new file
            If mainShowing Then
                mainForm.DownloadWaiting.Text = ""
            End If
        End If

        ' Reset the flag variable
        downloadProcessIsRunning = False

    End Sub

    Public Sub DownloadFile(ByVal xmlChannel As XmlNode, ByRef xmlItem As XmlNode, ByVal strDownloadDirectory As String, ByVal strBitTorrentCommand As String)
        ' Function to download files

        ' Set a flag
        downloadInProgress = True

        Dim theFileStream As FileStream
        Dim theBinaryWriter As BinaryWriter
        Dim theBinaryReader As BinaryReader
        Dim theBuffer As Byte()
        'Create a stream for reading the web response.
        Dim webStream As Stream

        'Create and send the request to the ISP.
        Dim MyHttpWebRequest As HttpWebRequest = Nothing
        Dim MyHttpWebResponse As HttpWebResponse = Nothing
        Try
            If xmlItem.SelectSingleNode("Enclosure").Attributes("URL").InnerText.ToLower.StartsWith("http") Then
                MyHttpWebRequest = WebRequest.Create(xmlItem.SelectSingleNode("Enclosure").Attributes("URL").InnerText)
            Else
                MyHttpWebRequest = WebRequest.Create("http://" & xmlItem.SelectSingleNode("Enclosure").Attributes("URL").InnerText)
            End If

        Catch ex As Exception
            RecordDownloadProblem(MyHttpWebResponse, xmlItem, "Problem creating download request: " & ex.Message)
            Exit Sub
        End Try

        MyHttpWebRequest.KeepAlive = False
        MyHttpWebRequest.ProtocolVersion = System.Net.HttpVersion.Version10
        SetProxy(MyHttpWebRequest, Not (xmlChannel.SelectSingleNode("UseProxy").InnerText = "1"))
        MyHttpWebRequest.UserAgent = "WELTENOR RSS Aggregator/" & versionNumber

        ' Support for sites having their own identification and login
        ' Supply credentials from the channel for the page, unless the software has already encountered an entry page
        If (Not xmlChannel.SelectSingleNode("UserId") Is Nothing) AndAlso xmlChannel.SelectSingleNode("UserId").InnerText <> "" Then
            ' If this channel has an entry page and we have found that page, don't pass credentials - we'll use the form entry method to login
            If xmlChannel.SelectSingleNode("PasswordPageTitle") Is Nothing OrElse xmlChannel.SelectSingleNode("PasswordPageTitle").InnerText = "" Then
                MyHttpWebRequest.Credentials = New System.Net.NetworkCredential(xmlChannel.SelectSingleNode("UserId").InnerText, xmlChannel.SelectSingleNode("Password").InnerText)
            End If
        End If

        Try
            'Assign the response object of 'HttpWebRequest' to a 'HttpWebResponse' variable.
            MyHttpWebResponse = MyHttpWebRequest.GetResponse()
        Catch ex As Exception
            RecordDownloadProblem(MyHttpWebResponse, xmlItem, "Problem getting the file: " & ex.Message)
            Exit Sub
        End Try

        ' Support for sites having their own identification and login

        If Not xmlChannel.SelectSingleNode("PasswordPageTitle") Is Nothing AndAlso xmlChannel.SelectSingleNode("PasswordPageTitle").InnerText <> "" AndAlso MyHttpWebResponse.ContentType.ToLower.StartsWith("text/html") Then
            ' Check whether the page returned is the password page.

            ' Get the HTML for the page
            Dim pageHtml As String
            Try
                pageHtml = GetWebPageAsString(MyHttpWebResponse)

                ' Close response stream
                MyHttpWebResponse.Close()

            Catch ex As Exception
                RecordDownloadProblem(MyHttpWebResponse, xmlItem, "Problem getting text of potential login page: " & ex.Message)
                Exit Sub
            End Try


            ' Check the title
            Dim pageTitle As String = GetWebPageTitle(pageHtml)

            If pageTitle <> "" AndAlso Not (pageTitle.IndexOf(xmlChannel.SelectSingleNode("PasswordPageTitle").InnerText) < 0) Then
                ' This is the password page
                Dim localPostData As String = ""
                Dim loginurl As String

                ' Get the userId and password field names from the XML and build them into the login command
                localPostData = localPostData & xmlChannel.SelectSingleNode("UIDFieldName").InnerText & "=" & HttpUtility.UrlEncode(xmlChannel.SelectSingleNode("UserId").InnerText) & "&" & xmlChannel.SelectSingleNode("PwdFieldName").InnerText & "=" & HttpUtility.UrlEncode(xmlChannel.SelectSingleNode("Password").InnerText)


                Dim RegularExpressionObject As New System.Text.RegularExpressions.Regex("<input[^>]*>", RegexOptions.IgnoreCase)

                Dim RegularExpressionMatch As System.Text.RegularExpressions.Match
                RegularExpressionMatch = RegularExpressionObject.Match(pageHtml)
                Do While RegularExpressionMatch.Success
                    Dim inputTag As String = pageHtml.Substring(RegularExpressionMatch.Groups(0).Index, RegularExpressionMatch.Groups(0).Length)

                    If UCase$(inputTag).IndexOf("NAME=") >= 0 AndAlso UCase$(inputTag).IndexOf("VALUE=") >= 0 Then
                        localPostData = localPostData & "&" & ExtractValue(inputTag, "NAME") & "=" & HttpUtility.UrlEncode(ExtractValue(inputTag, "VALUE"))
                    End If

                    RegularExpressionMatch = RegularExpressionMatch.NextMatch
                Loop

                'Create the action URL for the account manager script

                loginurl = ExtractValue(pageHtml, "ACTION")

                ' Login
                ' Create the request, the action read against the file's address
                Try
                    loginurl = New Uri(MyHttpWebRequest.Address, loginurl).AbsoluteUri
                    MyHttpWebRequest = WebRequest.Create(loginurl)
                Catch ex As Exception
                    RecordDownloadProblem(MyHttpWebResponse, xmlItem, "Problem creating login request: " & ex.Message)
                    Exit Sub
                End Try

                'Create and send the request to the ISP.
                MyHttpWebRequest.KeepAlive = False
                MyHttpWebRequest.ProtocolVersion = System.Net.HttpVersion.Version10
                SetProxy(MyHttpWebRequest, Not (xmlChannel.SelectSingleNode("UseProxy").InnerText = "1"))
                MyHttpWebRequest.UserAgent = "WELTENOR RSS Aggregator/" & versionNumber
                MyHttpWebRequest.ContentType = "application/x-www-form-urlencoded"
                MyHttpWebRequest.ContentLength = localPostData.Length
                MyHttpWebRequest.Method = "POST"
                MyHttpWebRequest.AllowAutoRedirect = True


                ' Set cookie handling
                MyHttpWebRequest.CookieContainer = New CookieContainer()

                'Send the account and password
                Try
                    Dim requestWriter As Stream = MyHttpWebRequest.GetRequestStream()
                    Dim theEncoder As ASCIIEncoding = New ASCIIEncoding
                    Dim loginBytes() As Byte = theEncoder.GetBytes(localPostData)
                    requestWriter.Write(loginBytes, 0, loginBytes.Length)

                    requestWriter.Close()
                Catch ex As Exception
                    RecordDownloadProblem(MyHttpWebResponse, xmlItem, "Problem sending user id and password: " & ex.Message)
                    Exit Sub
                End Try


                ' Get the page/file after logging in
                Try
                    'Assign the response object of 'HttpWebRequest' to a 'HttpWebResponse' variable.
                    MyHttpWebResponse = MyHttpWebRequest.GetResponse()
                Catch ex As Exception
                    RecordDownloadProblem(MyHttpWebResponse, xmlItem, "Problem getting file after login: " & ex.Message)
                    Exit Sub
                End Try

                If MyHttpWebResponse.ContentType.ToLower.StartsWith("text/html") Then
                    ' Unexpected web page encountered
                    RecordDownloadProblem(MyHttpWebResponse, xmlItem, "Login attempt failed")
                    Exit Sub
                End If


                ' Login over

            Else
                ' Unexpected web page encountered
                RecordDownloadProblem(MyHttpWebResponse, xmlItem, "Unexpected web page encountered")
                Exit Sub
            End If
        End If

        If MyHttpWebResponse.ContentType.ToLower.StartsWith("text/html") Then
            ' Unexpected web page encountered
            RecordDownloadProblem(MyHttpWebResponse, xmlItem, "Unexpected web page encountered")
            Exit Sub
        End If

        ' Check the file size
        Dim downloadSize As Long = MyHttpWebResponse.ContentLength

        If downloadSize <= 0 Then
            RecordDownloadProblem(MyHttpWebResponse, xmlItem, "File provided by the server has zero or negative size")
            Exit Sub
        End If

        ' Create new FileStream object
        Dim downloadSoFar As Long = 0

        ' Destination of file

        Dim baseName As String = MyHttpWebResponse.ResponseUri.Segments(MyHttpWebResponse.ResponseUri.Segments.GetUpperBound(0))
        Dim fullName As String = Path.Combine(strDownloadDirectory, baseName)

        If mainShowing Then
            mainForm.DownloadStatus.Text = baseName
            mainForm.DownloadWaiting.Text = "Waiting"
        End If

        Try
            theFileStream = New FileStream(fullName, FileMode.Create)

        Catch ex As Exception
            RecordDownloadProblem(MyHttpWebResponse, xmlItem, "Can't create file " & fullName & ": " & ex.Message)
            Exit Sub
        End Try

        theBinaryWriter = New BinaryWriter(theFileStream)
        ' Size of download buffer
        theBuffer = New Byte(10240 - 1) {}


        'Create a stream for reading the web response.
        webStream = MyHttpWebResponse.GetResponseStream()
        theBinaryReader = New BinaryReader(webStream)

        ' Get the current time
        Dim nowTime As Date = Now()
        Try

            ' Loop through the buffer until buffer is empty
            Dim bytesSoFar As Integer = theBinaryReader.Read(theBuffer, 0, 10240)
            Do While bytesSoFar > 0

                If Not xmlItem.SelectSingleNode("Download") Is Nothing AndAlso downloadShowing Then
                    ' This download is no longer needed (file has been downloaded manually or the user has cancelled the download)

                    With downloadsForm
                        .capDirectory.Text = "You have cancelled the download of file " & baseName
                        .capFileName.Visible = False
                        .capDirectory.Visible = True
                        .capProgress.Visible = False
                        .capTimeToComplete.Visible = False
                        .progressBar.Visible = False
                        .btnCancel.Visible = False

                        .ShowDownloads()

                    End With

                    Try
                        theBinaryWriter.Close()
                        theFileStream.Close()
                        theBinaryReader.Close()
                    Catch

                    End Try

                    If File.Exists(fullName) Then
                        Try
                            File.Delete(fullName)
                        Catch

                        End Try
                    End If

                    Exit Sub
                End If

                ' Download is required to continue

                downloadSoFar = downloadSoFar + bytesSoFar
                theBinaryWriter.Write(theBuffer, 0, bytesSoFar)

                ' Handle the downloads window
                If downloadShowing Then
                    With downloadsForm
                        If Not .capFileName.Visible Then
                            ' Loading details for the first time
                            .capChannel.Text = PlainText(Trim(xmlChannel.Attributes("Title").Value))
                            .capItem.Text = PlainText(Trim(xmlItem.SelectSingleNode("Title").InnerText))
                            .capFileName.Text = "File: " & baseName
                            .capFileName.Visible = True
                            .capDirectory.Text = "Directory: " & strDownloadDirectory
                            .capDirectory.Visible = True
                            .capProgress.Visible = True
                            .capTimeToComplete.Visible = True
                            .progressBar.Maximum = 100
                            .progressBar.Visible = True
                            .btnCancel.Visible = True
                        End If
                        .progressBar.Value = CInt(downloadSoFar / downloadSize * 100)
                        .capProgress.Text = "Downloaded " & Format(downloadSoFar, "#,##0") & " bytes of " & Format(downloadSize, "#,##0")
                        ' Get estimate of time till completion
                        ' We have downloaded downloadSoFar bytes in DateDiff(DateInterval.Second, nowTime, Now()) seconds
                        Dim secondsSinceStart As Long = DateDiff(DateInterval.Second, nowTime, Now())
                        Dim expectedSecondsLeft As Integer = CInt(Int((downloadSize - downloadSoFar) * (secondsSinceStart / downloadSoFar)))
                        Dim minutesLeft As Integer = CInt(Int(expectedSecondsLeft / 60))
                        Dim secondsLeft As Integer = expectedSecondsLeft - minutesLeft * 60
                        If minutesLeft > 1 Then
                            .capTimeToComplete.Text = "Estimated completion in " & minutesLeft.ToString & " minutes and " & secondsLeft.ToString & " seconds"
                        ElseIf minutesLeft = 1 Then
                            .capTimeToComplete.Text = "Estimated completion in 1 minute and " & secondsLeft.ToString & " seconds"
                        Else
                            .capTimeToComplete.Text = "Estimated completion in " & secondsLeft.ToString & " seconds"
                        End If

                    End With
                End If
                If mainShowing Then
                    mainForm.DownloadStatus.Text = baseName
                    mainForm.DownloadWaiting.Text = "Waiting"
                End If

                Application.DoEvents()
                bytesSoFar = theBinaryReader.Read(theBuffer, 0, 10240)

            Loop

        Catch ex As Exception
            RecordDownloadProblem(MyHttpWebResponse, xmlItem, "Problem writing to file " & baseName & ": " & ex.Message)
            ' Clean up
            Try
                theBinaryWriter.Close()
                theFileStream.Close()
                theBinaryReader.Close()
            Catch
            End Try
            Exit Sub
        End Try

        ' Record that we have downloaded this file
        Try
            theBinaryWriter.Close()
            theFileStream.Close()
            theBinaryReader.Close()
            MyHttpWebResponse.Close()
        Catch
        End Try

        ' Create an element for the application's 'Downloads' node.
        Dim theDownloadNode As XmlNode = xmlSettings.CreateElement("Download")

        ' Create an element for the file
        Dim theFileNode As XmlNode = xmlSettings.CreateElement("FileName")
        theFileNode.InnerText = baseName
        theDownloadNode.AppendChild(theFileNode)

        ' Create an element for the full file name
        theFileNode = xmlSettings.CreateElement("FullFileName")
        theFileNode.InnerText = fullName
        theDownloadNode.AppendChild(theFileNode)

        xmlItem.AppendChild(theDownloadNode)

        ' Add an 'Alert' element in case it did not exist
        If xmlItem.SelectSingleNode("Alert") Is Nothing Then
            theDownloadNode = xmlSettings.CreateElement("Alert")
            xmlItem.AppendChild(theDownloadNode)
        End If

        ' Remove any 'Force' node
        If Not xmlItem.SelectSingleNode("Force") Is Nothing Then
            xmlItem.RemoveChild(xmlItem.SelectSingleNode("Force"))
        End If

        ' OK, the download is complete and the new item is now ready for the XSL to be able to pick it up
        If downloadShowing Then
            With downloadsForm
                .capChannel.Text = ""
                .capItem.Text = ""
                .capFileName.Visible = False
                .capDirectory.Visible = False
                .capProgress.Visible = False
                .capTimeToComplete.Visible = False
                .progressBar.Visible = False
                .btnCancel.Visible = False
                .ShowDownloads()

            End With

        End If

        ' Launch torrent file if necessary
        If baseName.Trim.ToUpper.EndsWith("TORRENT") AndAlso strBitTorrentCommand <> "" Then
            Shell(strBitTorrentCommand.Replace("&1", fullName).Replace("&2", strDownloadDirectory), AppWinStyle.NormalFocus)
        End If

    End Sub

    Public Sub RecordDownloadProblem(ByRef MyHttpWebResponse As HttpWebResponse, ByRef xmlItem As XmlNode, ByVal ProblemMessage As String)
        ' Create an element for the application's 'Downloads' node.
        Dim theDownloadNode As XmlNode = xmlSettings.CreateElement("Download")

        Dim theProblemNode As XmlNode = xmlSettings.CreateElement("Problem")
        theProblemNode.InnerText = ProblemMessage
        theDownloadNode.AppendChild(theProblemNode)
        xmlItem.AppendChild(theDownloadNode)

        ' OK, the download is complete and the new item is now ready for the XSL to be able to pick it up
        If downloadShowing Then
            downloadsForm.ShowDownloads()
        End If

        ' Add an 'Alert' element in case it did not exist
        If xmlItem.SelectSingleNode("Alert") Is Nothing Then
            theDownloadNode = xmlSettings.CreateElement("Alert")
            xmlItem.AppendChild(theDownloadNode)
        End If
        Try
            MyHttpWebResponse.Close()
        Catch
        End Try

    End Sub

End Class
