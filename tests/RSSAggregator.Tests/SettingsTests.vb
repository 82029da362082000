Imports RSSAggregator

' The settings dialog works on the program's global xmlSettings, so these tests run one at a time.
<Collection("Aggregator")>
Public Class SettingsTests

    ' A copy of the shipped Settings.rssa in a temp folder, as the program's start loads it, with two
    ' channels, then the dialog opened on the given tab.
    Private Shared Function OpenSettings(ByVal iTab As Integer) As frmSettings
        ' Every call gets its own random temp folder, so a file saved by one test never becomes
        ' the starting point of another; settingsFileName is the global path that the dialog's
        ' saves write to.
        Dim sDir As String = Path.Combine(Path.GetTempPath(), Path.GetRandomFileName())
        Directory.CreateDirectory(sDir)
        settingsFileName = Path.Combine(sDir, "Settings.rssa")
        File.Copy(Path.Combine(AppDomain.CurrentDomain.BaseDirectory, "Settings.rssa"), settingsFileName)
        ' The in-memory xmlSettings is replaced outright, so nothing an earlier test left in it
        ' reaches the dialog.
        xmlSettings = New XmlDocument()
        xmlSettings.Load(settingsFileName)
        ' Appending a fragment moves its children into the document and leaves the fragment empty,
        ' so the same fragment can be filled again for the channels.
        Dim frag As XmlDocumentFragment = xmlSettings.CreateDocumentFragment()
        frag.InnerXml = "<SettingsWindow><FormWidth>660</FormWidth><FormHeight>580</FormHeight><FormTop>0</FormTop><FormLeft>0</FormLeft><FormSplitterLeft>150</FormSplitterLeft></SettingsWindow>"
        xmlSettings.DocumentElement.AppendChild(frag)
        ' Channel One keeps a plain UserId and Password so the encryption test can see them
        ' re-encrypted. Channel Two has a period of 90 in hours, which the minutes test moves to
        ' another unit.
        frag.InnerXml = "<Channel Title=""One""><xmlURL>http://127.0.0.1:9/one.xml</xmlURL><UpdateFrequency>2</UpdateFrequency><UpdateUnit>Hours</UpdateUnit>" & _
            "<ShowBalloons>1</ShowBalloons><UseProxy>0</UseProxy><LastRead>2026-01-01T10:00:00</LastRead><UserId>me</UserId><Password>secret</Password></Channel>" & _
            "<Channel Title=""Two""><xmlURL>http://127.0.0.1:9/two.xml</xmlURL><UpdateFrequency>90</UpdateFrequency><UpdateUnit>Hours</UpdateUnit><ShowBalloons>1</ShowBalloons><UseProxy>0</UseProxy>" & _
            "<LastRead>2026-01-01T10:00:00</LastRead></Channel>"
        ' The shipped file must already hold a Channels element, or SelectSingleNode gives Nothing
        ' and this line throws; the two channels go at its end.
        xmlSettings.DocumentElement.SelectSingleNode("Channels").AppendChild(frag)
        ' The form is shown before the tab is chosen. These tests use 0 for general options, 1 for
        ' alerts, 2 for channel settings, 3 for channel order and 4 for the proxy.
        Dim f As New frmSettings()
        f.Show()
        f.TabControl.SelectedIndex = iTab
        Return f
    End Function

    ''' <summary>
    ''' Reads the in-memory settings that the dialog updates on save, by a path relative to the root
    ''' element; a path with no match gives Nothing, and the test then fails with a
    ''' NullReferenceException.
    ''' </summary>
    Private Shared Function Setting(ByVal sPath As String) As String
        Return xmlSettings.DocumentElement.SelectSingleNode(sPath).InnerText
    End Function

    ''' <summary>
    ''' Loads the file afresh on every call, so assertions made through it see what the save wrote
    ''' to disk rather than what sits in memory.
    ''' </summary>
    Private Shared Function Saved() As XmlDocument
        Saved = New XmlDocument()
        Saved.Load(settingsFileName)
    End Function

    <Fact>
    Public Sub GeneralTabSavesOptionsAndPasswordEncryption()
        Dim f As frmSettings = OpenSettings(0)
        f.nupdInactivityInterval.Value = 17
        f.cbAutoTrack.Checked = True
        f.cbMinimise.Checked = True
        f.rbDownloadAll.Checked = True
        f.txtDownloadDir.Text = "/tmp/dl"
        f.rbExternalEncryption.Checked = True
        f.txtEncryptionPassword.Text = "pw"
        f.txtEncryptionPassword2.Text = "pw"
        ' Saving through the tab's own button also hides the dialog, which the next assertion
        ' checks.
        f.btnSaveExit4.PerformClick()
        Assert.False(f.Visible)

        ' s is passed by reference to Decrypt, which returns whether decryption worked and puts
        ' the plain text in s; the same variable is reused for each password.
        Dim s As String = ""
        Assert.Equal("17", Setting("InactivityInterval"))
        Assert.Equal("1", Setting("AutoTrack"))
        Assert.Equal("Auto", Setting("DownloadControl/State"))
        ' Choosing rbDownloadAll stores the state "Auto" and also sets the global
        ' allowAutomaticDownloads.
        Assert.True(allowAutomaticDownloads)
        ' The stored encryption password decrypts, under the password just typed, to a fixed text
        ' prefix followed by that password.
        Assert.True(Decrypt(Setting("EncryptedEncryptionPassword"), s, "pw"))
        Assert.Equal("Jordan Blakepw", s)
        ' The channel's existing password and the proxy password are re-encrypted under the new
        ' password; for the proxy, only the successful decryption is checked.
        Assert.True(Decrypt(Setting("Channels/Channel/EncryptedPassword"), s, "pw"))
        Assert.Equal("secret", s)
        Assert.True(Decrypt(Setting("Proxy/EncryptedProxyPassword"), s, "pw"))
        ' The file holds the option and the encrypted passwords only.
        Assert.Equal("3", Saved.SelectSingleNode("Settings/EncryptionOption").InnerText)
        ' For Minimise, only the presence of the element in the file is checked, not its text.
        Assert.NotNull(Saved.SelectSingleNode("Settings/Minimise"))
        ' "//Channel/Password" searches the whole file, so no channel may keep a plain password
        ' after the save.
        Assert.Null(Saved.SelectSingleNode("//Channel/Password"))

        ' A second dialog loads from the updated xmlSettings and so shows what the first one
        ' saved; once external encryption is set, rbNoEncryption comes up disabled.
        f = New frmSettings()
        f.Show()
        Assert.Equal(17D, f.nupdInactivityInterval.Value)
        Assert.True(f.rbExternalEncryption.Checked)
        Assert.False(f.rbNoEncryption.Enabled)
        Assert.Equal("/tmp/dl", f.txtDownloadDir.Text)
        f.Close()
    End Sub

    <Fact>
    Public Sub AlertTabSavesStylePositionSoundAndMargin()
        Dim f As frmSettings = OpenSettings(1)
        f.rbTopLeft.Checked = True
        f.nupdNormOpacity.Value = 60
        f.rbSelect.Checked = True
        ' Picking rbSelect makes the sound-file button visible.
        Assert.True(f.btnSelectSound.Visible)
        f.capSoundFile.Text = "/tmp/ding.wav"
        f.nupdAlertMargin.Value = 12
        f.cbVistaEffect.Checked = False
        f.cbAlertDisable.Checked = True
        f.btnSaveExit2.PerformClick()
        Assert.False(f.Visible)

        ' rbTopLeft is stored as position 1 and the rbSelect sound choice as BeepOnAlert 2; the
        ' bottom-left position appears as 3 in the preview test below.
        Assert.Equal("1", Setting("AlertPosition"))
        Assert.Equal("60", Setting("NormalAlert/Opacity"))
        Assert.Equal("9.8", Setting("NormalAlert/FontSize"))
        Assert.Equal("2", Setting("BeepOnAlert"))
        Assert.Equal("/tmp/ding.wav", Setting("SoundFile"))
        Assert.Equal("12", Saved.SelectSingleNode("Settings/AlertMargin").InnerText)
        ' An unchecked cbVistaEffect is written as a DisableVista3D element and sets the global
        ' disableVista3D to True, so the box and the setting run opposite ways.
        Assert.NotNull(Saved.SelectSingleNode("Settings/DisableVista3D"))
        ' Saving also copies the options into globals: cbAlertDisable into suppressAlerts and the
        ' margin into alertMargin.
        Assert.True(suppressAlerts AndAlso disableVista3D AndAlso alertMargin = 12)

        f = New frmSettings()
        f.Show()
        ' The tab is selected again on the new dialog before its controls are checked; the
        ' no-authentication test shows that a tab reads xmlSettings when it is selected.
        f.TabControl.SelectedIndex = 1
        Assert.True(f.rbTopLeft.Checked)
        Assert.Equal(60D, f.nupdNormOpacity.Value)
        Assert.Equal("/tmp/ding.wav", f.capSoundFile.Text)
        f.Close()
    End Sub

    <Fact>
    Public Sub ProxyTabSavesServerAndEncryptsItsPassword()
        Dim f As frmSettings = OpenSettings(4)
        ' With EncryptionOption set to 2 before the save, the proxy password is encrypted under
        ' the key string that the decryption below passes.
        xmlSettings.DocumentElement.SelectSingleNode("EncryptionOption").InnerText = "2"
        f.rbUseSettings.Checked = True
        Assert.True(f.txtProxyAddress.Enabled)
        f.txtProxyAddress.Text = "http://127.0.0.1"
        f.txtProxyPort.Text = "3128"
        f.cbByPassProxy.Checked = False
        ' The id and password are for the provided credentials only.
        f.rbWindowsAuth.Checked = True
        ' Windows authentication leaves the id box disabled; switching to provided credentials
        ' enables the boxes.
        Assert.False(f.txtProxyUserId.Enabled)
        f.rbUseProvided.Checked = True
        Assert.True(f.txtProxyPassword.Enabled)
        f.txtProxyUserId.Text = "pxuser"
        f.txtProxyPassword.Text = "pxpass"
        f.btnSaveExit3.PerformClick()
        Assert.False(f.Visible)

        Dim s As String = ""
        ' rbUseSettings is stored as Use 3, rbUseProvided as ProxyAuthentication 3 and the
        ' unchecked bypass box as ByPassLocal 0.
        Assert.Equal("3", Setting("Proxy/Use"))
        Assert.Equal("3", Setting("Proxy/ProxyAuthentication"))
        Assert.Equal("0", Setting("Proxy/ByPassLocal"))
        ' The proxy id stays plain text in the file; only the password is encrypted.
        Assert.Equal("pxuser", Saved.SelectSingleNode("Settings/Proxy/ProxyId").InnerText)
        Assert.True(Decrypt(Saved.SelectSingleNode("Settings/Proxy/EncryptedProxyPassword").InnerText, s, "ENCRYPTION_KEY_PLACEHOLDER"))
        Assert.Equal("pxpass", s)

        f = New frmSettings()
        f.Show()
        f.TabControl.SelectedIndex = 4
        Assert.Equal("http://127.0.0.1", f.txtProxyAddress.Text)
        Assert.True(f.rbUseProvided.Checked)
        f.Close()
    End Sub

    <Fact>
    Public Sub CancelKeepsTheOldValue()
        Dim f As frmSettings = OpenSettings(0)
        f.nupdInactivityInterval.Value = 42
        ' Cancel hides the dialog without writing, so both the in-memory value and the file keep
        ' the shipped 5 instead of 42.
        f.btnCancel4.PerformClick()
        Assert.False(f.Visible)
        Assert.Equal("5", Setting("InactivityInterval"))
        Assert.Equal("5", Saved.SelectSingleNode("Settings/InactivityInterval").InnerText)
    End Sub

    <Fact>
    Public Sub TestShowsThePreviewInTheTabsStyle()
        Dim f As frmSettings = OpenSettings(1)
        f.rbBottomLeft.Checked = True
        f.nupdFlashOpacity.Value = 50
        Dim shownOpacity As Double = -1
        ' The timer ticks while btnFlashTest's preview is on screen, and the first tick that finds
        ' testForm visible records its opacity and closes it. If no tick finds it, shownOpacity
        ' stays -1 and the check below fails.
        Dim closer As New Timer()
        closer.Interval = 200
        AddHandler closer.Tick, Sub()
                                    If testForm IsNot Nothing AndAlso testForm.Visible Then
                                        shownOpacity = testForm.Opacity
                                        testForm.Close()
                                    End If
                                End Sub
        closer.Start()
        f.btnFlashTest.PerformClick()
        closer.Stop()
        f.Close()

        ' The 50 in the opacity box becomes 0.5 on the form, compared to two decimal places; the
        ' flash style also puts its colour, bold font and position 3 into the test globals.
        Assert.Equal(0.5, shownOpacity, 2)
        Assert.Equal("This is how a newsflash will appear", testText)
        Assert.Equal("&HFF0000", testWindowColour)
        Assert.True(testFontBold)
        Assert.Equal(3, testAlertPosition)
    End Sub

    <Fact>
    Public Sub NoProxyAuthenticationLoadsIntoItsOwnButton()
        Dim f As frmSettings = OpenSettings(0)
        ' Proxy/Use changes after the dialog has opened, and selecting tab 4 afterwards still
        ' shows it, so the proxy tab reads its values when selected, not when the dialog opens.
        xmlSettings.DocumentElement.SelectSingleNode("Proxy/Use").InnerText = "3"
        f.TabControl.SelectedIndex = 4
        Assert.True(f.rbUseSettings.Checked)
        Assert.True(f.rbNoAuth.Checked)
        f.Close()
    End Sub

    <Fact>
    Public Sub ChannelPeriodInMinutesMovesCheckDueByMinutes()
        Dim f As frmSettings = OpenSettings(2)
        ' The second channel's period (90) is checked as its box shows it, though under Mono the
        ' box's Value still holds the first channel's (2).
        f.ChannelList.SelectedIndex = 1
        ' Unit index 0 is stored as "Minutes", so channel Two's 90 becomes 90 minutes.
        f.dupdUnits.SelectedIndex = 0
        ' WhileAnswering runs the save and answers the "Update interval problem" box with OK as it
        ' appears, so the save can go on.
        Aggregator.WhileAnswering(Sub(shown) If shown.Text = "Update interval problem" Then shown.DialogResult = DialogResult.OK,
                                  Sub() f.btnSaveExit.PerformClick())
        Assert.Equal("Minutes", Setting("Channels/Channel[2]/UpdateUnit"))
        ' CheckDue is LastRead plus the new period: 10:00 plus 90 minutes gives 11:30.
        Assert.Equal("2026-01-01T11:30:00", Saved.SelectSingleNode("//Channel/CheckDue").InnerText)
    End Sub

    <Fact>
    Public Sub ChannelSequenceMovesAChannelDown()
        Dim f As frmSettings = OpenSettings(3)
        ' Its buttons stay on the tab when Mono scales the dialog.
        Assert.True(f.btnMoveDown.Right <= f.ChannelSequence.Width)
        ' Moving the selected channel down leaves Two first, and btnDone writes that order to the
        ' file read below.
        f.btnMoveDown.PerformClick()
        f.btnDone.PerformClick()
        Assert.Equal("Two", Saved.SelectSingleNode("//Channel[1]/@Title").Value)
    End Sub

    <Fact>
    Public Sub LeavingATabWritesItBackForTheNextSave()
        Dim f As frmSettings = OpenSettings(4)
        f.rbUseSettings.Checked = True
        ' The port box takes focus and is edited, then the tab is left; the port still reaches the
        ' file, though the save uses the general tab's button.
        f.txtProxyPort.Focus()
        f.txtProxyPort.Text = "8080"
        f.TabControl.SelectedIndex = 0
        f.btnSaveExit4.PerformClick()
        Assert.Equal("8080", Saved.SelectSingleNode("Settings/Proxy/Port").InnerText)
    End Sub

    <Fact>
    Public Sub ChangedChannelUrlIsProbedThroughTheProxyItNeeds()
        ' A local feed; the channel needs the proxy (UseProxy 0), which SetProxy then selects for
        ' the whole process.
        Dim server As New FeedServer
        ' Files maps a path under the server's root to the body served for it.
        server.Files("feed.xml") = "<rss version=""2.0""><channel><title>Local feed</title><link>http://127.0.0.1/</link></channel></rss>"
        Dim f As frmSettings = OpenSettings(2)
        ' EncryptionOption 2 and a proxy on a loopback port taken from FreePort are set in memory
        ' before the channel address changes.
        xmlSettings.DocumentElement.SelectSingleNode("EncryptionOption").InnerText = "2"
        xmlSettings.DocumentElement.SelectSingleNode("Proxy/Use").InnerText = "3"
        xmlSettings.DocumentElement.SelectSingleNode("Proxy/Address").InnerText = "http://127.0.0.1"
        xmlSettings.DocumentElement.SelectSingleNode("Proxy/Port").InnerText = CStr(FreePort())
        ' Clearing the process-wide default proxy first means the IsType check can pass only if
        ' UpdateChannelSettings set it; the Finally block clears it again so later tests start
        ' without it.
        Net.WebRequest.DefaultWebProxy = Nothing
        Try
            f.txtRSSSource.Text = server.Root & "feed.xml"
            ' UpdateChannelSettings reports success with True and renames the first channel to the
            ' title the feed gives.
            Assert.True(f.UpdateChannelSettings())
            Assert.Equal("Local feed", Setting("Channels/Channel/@Title"))
            Assert.IsType(Of Net.WebProxy)(Net.WebRequest.DefaultWebProxy)
        Finally
            Net.WebRequest.DefaultWebProxy = Nothing
            server.Dispose()
            f.Close()
        End Try
    End Sub

    ''' <summary>
    ''' Binding to port 0 lets the system pick an unused port; the listener stops at once, so
    ''' nothing is listening on the port it returns.
    ''' </summary>
    Private Shared Function FreePort() As Integer
        Dim probe As New Net.Sockets.TcpListener(Net.IPAddress.Loopback, 0)
        probe.Start()
        FreePort = CType(probe.LocalEndpoint, Net.IPEndPoint).Port
        probe.Stop()
    End Function

End Class
