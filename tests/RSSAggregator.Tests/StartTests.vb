Imports RSSAggregator

<Collection("Aggregator")>
Public Class StartTests
    Implements IDisposable

    ''' <summary>
    ''' xUnit creates and disposes the class for every test, so Aggregator.Stop tears down what that
    ''' test's Start built.
    ''' </summary>
    Public Sub Dispose() Implements IDisposable.Dispose
        Aggregator.Stop()
    End Sub

    <Fact>
    Public Sub StartReadsTheSettingsAndPutsItsMenuInTheTray()
        ' Start returns the folder it uses for settings, the same path it puts in userDirectory.
        Dim folder As String = Aggregator.Start()

        Assert.Equal(folder, userDirectory)
        Assert.Equal("0", xmlSettings.DocumentElement.SelectSingleNode("UseExternalBrowser").InnerText)
        With initForm.NotifyIcon
            Assert.True(.Visible)
            Assert.Equal("RSS Aggregator monitoring for news", .Text)
            ' The menu's order gives the indexes used below: 0 Open, 3 About, 5 a separator, 6
            ' Shutdown.
            Assert.Equal("Open Downloads Help About Snooze - Shutdown", String.Join(" ", .ContextMenu.MenuItems.Cast(Of MenuItem)().Select(Function(m) m.Text)))
        End With
        Assert.True(initForm.Timer.Enabled)
    End Sub

    <Fact>
    Public Sub OpenShowsTheMainWindowWithItsTabs()
        Aggregator.Start()

        ' Open creates and shows mainForm and sets mainShowing.
        initForm.NotifyIcon.ContextMenu.MenuItems(0).PerformClick()

        Assert.True(mainShowing)
        Assert.True(mainForm.Visible)
        Assert.Equal({"News", "Categories", "Weather"}, mainForm.MainTab.TabPages.Cast(Of TabPage)().Select(Function(t) t.Text).ToArray())
        Assert.Equal("Main", xmlSettings.DocumentElement.SelectSingleNode("TreeView").InnerText)

        mainForm.Close()
        ' After closing, TreeView is set to "Weather" with one saved location, so the next Open
        ' selects tab 2 and fills the weather tree with the location's dnam, while the news tree
        ' stays empty.
        xmlSettings.DocumentElement.SelectSingleNode("TreeView").InnerText = "Weather"
        xmlSettings.DocumentElement.SelectSingleNode("Weather").InnerXml = "<Location><loc id=""UKXX0085""><dnam>London</dnam></loc></Location>"
        initForm.NotifyIcon.ContextMenu.MenuItems(0).PerformClick()

        Assert.Equal(2, mainForm.MainTab.SelectedIndex)
        Assert.Equal("London", mainForm.WeatherTreeView.Nodes(0).Text)
        Assert.Empty(mainForm.TreeView.Nodes)
    End Sub

    <Fact>
    Public Sub AboutShowsTheVersionAndTheSettingsFile()
        Aggregator.Start()

        initForm.NotifyIcon.ContextMenu.MenuItems(3).PerformClick()

        ' Single throws unless exactly one frmAbout is open, and Using disposes it when the checks
        ' end.
        Using about As frmAbout = Application.OpenForms.OfType(Of frmAbout)().Single()
            Assert.Equal("RSS Aggregator version 2.7", about.capRSSAVersion.Text)
            Assert.Equal("Settings stored at: " & settingsFileName, about.labSettingsDirectory.Text)
        End Using
    End Sub

    <Fact>
    Public Sub ShutdownSavesTheSettingsAndTakesTheIconAway()
        Dim folder As String = Aggregator.Start()
        Dim asked As String = ""

        ' The confirmation box is answered Yes from inside the shutdown click; DoEvents then lets
        ' queued messages run before the icon is checked.
        Aggregator.WhileAnswering(Sub(shown)
                                      If shown.Text = "Are you sure?" Then
                                          asked = shown.Text
                                          shown.DialogResult = DialogResult.Yes
                                      End If
                                  End Sub,
                                  Sub() initForm.NotifyIcon.ContextMenu.MenuItems(6).PerformClick())
        Application.DoEvents()

        Assert.Equal("Are you sure?", asked)
        Assert.False(initForm.NotifyIcon.Visible)
        ' The backup sits beside the settings file under its name plus ".bak"; when
        ' settingsFileName is already a full path, Path.Combine returns it unchanged.
        Assert.True(File.Exists(Path.Combine(folder, settingsFileName & ".bak")))
    End Sub

    <Fact>
    Public Sub StartAsksTheVistaQuestionOnceTheOSVersionIsSix()
        Dim asked As Boolean = False

        ' Start gets an XML fragment as its argument, and the answer clicks btnExit on the upgrade
        ' form as soon as it is visible.
        Aggregator.WhileAnswering(Sub(shown)
                                      If TypeOf shown Is frmVistaUpgrade AndAlso shown.Visible Then
                                          asked = True
                                          CType(shown, frmVistaUpgrade).btnExit.PerformClick()
                                      End If
                                  End Sub,
                                  Sub() Aggregator.Start("<DisableDoubleRunningCheck />"))

        ' The question is expected exactly when the OS major version is 6 or higher.
        Assert.Equal(Environment.OSVersion.Version.Major >= 6, asked)
        ' Exit leaves the question to be asked again at the next start.
        Assert.Null(xmlSettings.DocumentElement.SelectSingleNode("AlreadyAskedAboutVista"))
        ' Start carries on after Exit and puts the icon in the tray.
        Assert.True(initForm.NotifyIcon.Visible)
    End Sub

    <Fact>
    Public Sub PreviewShowsTheThreeAlertStylesAtTheAlertCorner()
        Aggregator.Start()
        Dim seen As New List(Of String)

        ' The upgrade form only supplies btnShow, which shows the three preview styles one after
        ' another; each is closed here so the next can appear.
        Using vista As New frmVistaUpgrade
            vista.Show()
            Aggregator.WhileAnswering(Sub(shown)
                                          If shown Is testForm AndAlso shown.Visible Then
                                              Dim area As Rectangle = Screen.GetWorkingArea(shown)
                                              ' Each entry joins the text, the RGB colour in hex
                                              ' with the alpha byte masked off, the font style and
                                              ' the gaps to the working area's right and bottom
                                              ' edges.
                                              seen.Add(testForm.capTestText.Text & "|" & Hex(testForm.BackColor.ToArgb() And &HFFFFFF) & "|" & testForm.capTestText.Font.Style.ToString() & "|" & (area.Right - shown.Right) & "," & (area.Bottom - shown.Bottom))
                                              shown.Close()
                                          End If
                                      End Sub,
                                      Sub() vista.btnShow.PerformClick())
        End Using

        ' All three previews sit 20 pixels in from the working area's right and bottom, for
        ' example area.Right minus the form's Right equals 20.
        Assert.Equal({"This is how a 'normal' alert will appear|3B3B3B|Regular|20,20",
                      "This is how a newsflash will appear|FF0000|Bold, Italic|20,20",
                      "This is how a download alert will appear|C0C0C0|Regular|20,20"}, seen)
    End Sub
End Class
