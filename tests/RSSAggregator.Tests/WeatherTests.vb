''' <summary>
''' Weather jobs against the remote-sites stand-in, reached through the aggregator's own proxy
''' setting (Use 3 = Address and Port).
''' </summary>
<Collection("Aggregator")>
Public Class WeatherTests
    Implements IDisposable

    ''' <summary>
    ''' Fields are set in declaration order before New runs, so the listener on a system-chosen port
    ''' is up before Aggregator.Start, and folder holds the folder Start returns.
    ''' </summary>
    Private ReadOnly remoteSites As Net.Sockets.TcpListener = Global.RemoteSites.Server.Start(0)
    Private ReadOnly folder As String = Aggregator.Start()

    Public Sub New()
        ' Use 3 selects the Address and Port written here, and the port is the one the system gave
        ' the listener.
        With xmlSettings.DocumentElement.SelectSingleNode("Proxy")
            .SelectSingleNode("Use").InnerText = "3"
            .SelectSingleNode("Address").InnerText = "http://127.0.0.1"
            .SelectSingleNode("Port").InnerText = CType(remoteSites.LocalEndpoint, Net.IPEndPoint).Port.ToString
            .SelectSingleNode("ByPassLocal").InnerText = "0"
        End With
        ' Open shows the main window, so mainForm and its weather tree exist for the tests.
        initForm.NotifyIcon.ContextMenu.MenuItems(0).PerformClick()
    End Sub

    Public Sub Dispose() Implements IDisposable.Dispose
        Aggregator.Stop()
        remoteSites.Stop()
    End Sub

    ''' <summary>A location as frmAddWeather writes it: Centigrade, millibars, km, 3 days, hour 0.</summary>
    Private Function AddLocation(ByVal id As String, Optional ByVal extra As String = "<AlertChanges />") As XmlNode
        ' The new Location goes after any existing ones, so weather.LastChild is the node just
        ' added; its two LastAccessed elements start empty until an update fills them.
        Dim weather As XmlNode = xmlSettings.DocumentElement.SelectSingleNode("Weather")
        Dim location As XmlDocumentFragment = xmlSettings.CreateDocumentFragment()
        ' extra defaults to an AlertChanges element; passing "" leaves it out, as the quiet
        ' location in the alert test does.
        location.InnerXml = "<Location><loc id=""" & id & """><dnam>" & id & "</dnam></loc><CCLastAccessed /><DayfLastAccessed />" &
            "<UseFahrenheit>N</UseFahrenheit><UseInches>N</UseInches><UseMiles>N</UseMiles><Days2Forecast>3</Days2Forecast><AutoUpdate Time=""0"" />" & extra & "</Location>"
        weather.AppendChild(location)
        ' The tree is rebuilt from the settings so that the new location shows as a node.
        RefreshWeatherTreeView(mainForm.WeatherTreeView)
        Return weather.LastChild
    End Function

    ''' <summary>Presses a mouse button on the tree's first node, as a user's click does.</summary>
    Private Sub ClickLocation(ByVal button As MouseButtons)
        ' The weather tab comes forward first, so the tree's first node has bounds to click on.
        mainForm.MainTab.SelectedIndex = 2
        Dim node As Rectangle = mainForm.WeatherTreeView.Nodes(0).Bounds
        ' The point lies 2 pixels in from the node's left edge, halfway down; a node at Y 16 that
        ' is 16 high is pressed at Y 24.
        Dim e As New MouseEventArgs(button, 1, node.X + 2, node.Y + node.Height \ 2, 0)
        ' OnMouseDown and OnMouseUp are protected members of Control, so reflection calls them on
        ' the tree, which raises its mouse events as a real press and release would.
        For Each handler As String In {"OnMouseDown", "OnMouseUp"}
            GetType(Control).GetMethod(handler, Reflection.BindingFlags.Instance Or Reflection.BindingFlags.NonPublic).Invoke(mainForm.WeatherTreeView, {e})
        Next
    End Sub

    Private Function WeatherPage() As String
        ' Reads the page that the program writes into its folder for the location shown.
        Return File.ReadAllText(Path.Combine(folder, "WeatherDetail.html"))
    End Function

    <Fact>
    Public Sub AddWeatherLooksTheCityUpAndAddsTheChosenLocation()
        Dim boxes As New List(Of String)
        Dim started As Boolean = False
        Aggregator.WhileAnswering(
            Sub(shown)
                ' started makes the steps run once, on the first visible add dialog. BeginInvoke
                ' queues them on the dialog's own message loop, so the menu click that opened it
                ' keeps waiting while the boxes are answered.
                If TypeOf shown Is frmAddWeather AndAlso shown.Visible AndAlso Not started Then
                    started = True
                    shown.BeginInvoke(New MethodInvoker(
                        Sub()
                            With CType(shown, frmAddWeather)
                                ' The first lookup has an empty name and raises "No city
                                ' specified"; "Atlantis" then raises "No Match".
                                .btnLookup.PerformClick()
                                .txtCityName.Text = "Atlantis"
                                .btnLookup.PerformClick()
                                ' A third request through the proxy: each reply must free its connection.
                                .txtCityName.Text = "london"
                                .btnLookup.PerformClick()
                                ' "london" gives one match, recorded as the selected item;
                                ' "springfield" gives three, recorded joined by "|".
                                boxes.Add(CStr(.lbCities.SelectedItem))
                                .txtCityName.Text = "springfield"
                                .btnLookup.PerformClick()
                                boxes.Add(String.Join("|", .lbCities.Items.Cast(Of String)()))
                                ' Index 1 picks "Springfield, MA". Centigrade, millibars and 2
                                ' days come out as N, N and 2 in the saved location, UseMiles
                                ' comes out Y, and cbA7 adds hour 7 to the dialog's other times, 8
                                ' and 14.
                                .lbCities.SelectedIndex = 1
                                .rbCentigrade.Checked = True
                                .rbMillibars.Checked = True
                                .nupdForecast.Value = 2
                                .cbA7.Checked = True
                                .btnAddCity.PerformClick()
                            End With
                        End Sub))
                ElseIf shown.Visible AndAlso (shown.Text = "No city specified" OrElse shown.Text = "No Match") Then
                    boxes.Add(shown.Text)
                    shown.DialogResult = DialogResult.OK
                End If
            End Sub,
            Sub() mainForm.mnuTAddWeather.PerformClick())

        Assert.Equal({"No city specified", "No Match", "London, United Kingdom", "Springfield, IL|Springfield, MA|Springfield, MO"}, boxes)
        Assert.Equal("Springfield, MA", mainForm.WeatherTreeView.Nodes(0).Text)
        Dim saved As New XmlDocument
        saved.Load(settingsFileName)
        ' The chosen location is read back from the file, which shows the add also saved the
        ' settings.
        Dim location As XmlNode = saved.SelectSingleNode("/Settings/Weather/Location")
        Assert.Equal("USMA0408|Springfield, MA|N|N|Y|2|7,8,14|True",
                     String.Join("|", location.SelectSingleNode("loc/@id").Value, location.SelectSingleNode("loc/dnam").InnerText,
                                 location.SelectSingleNode("UseFahrenheit").InnerText, location.SelectSingleNode("UseInches").InnerText,
                                 location.SelectSingleNode("UseMiles").InnerText, location.SelectSingleNode("Days2Forecast").InnerText,
                                 String.Join(",", location.SelectNodes("AutoUpdate/@Time").Cast(Of XmlNode)().Select(Function(n) n.Value)),
                                 location.SelectSingleNode("AlertChanges") IsNot Nothing))
    End Sub

    <Fact>
    Public Sub UpdateAllWeatherLocationsStoresTheForecastAndConditions()
        Dim location As XmlNode = AddLocation("USMA0408")

        ' One pass over every location refreshes loc, stores cc and as many dayf days as
        ' Days2Forecast (3), names the first day by today's weekday and saves the file.
        UpdateAllWeatherLocations()

        Assert.Equal("Springfield, MA", location.SelectSingleNode("loc/dnam").InnerText)
        Assert.Equal("31", location.SelectSingleNode("cc/tmp").InnerText)
        Assert.Equal(3, location.SelectNodes("dayf/day").Count)
        Assert.Equal(Now.ToString("dddd", Globalization.CultureInfo.InvariantCulture), location.SelectSingleNode("dayf/day/@t").Value)
        Assert.NotEqual("", location.SelectSingleNode("DayfLastAccessed").InnerText)
        Dim saved As New XmlDocument
        saved.Load(settingsFileName)
        Assert.Equal(3, saved.SelectNodes("/Settings/Weather/Location/dayf/day").Count)
    End Sub

    <Fact>
    Public Sub AfterThirtyMinutesOnlyTheCurrentConditionsAreRefreshed()
        Dim location As XmlNode = AddLocation("USMA0408")
        ' The first update fills both parts, and the 99s then mark which part a second update
        ' replaces.
        UpdateWeather(location)
        location.SelectSingleNode("cc/tmp").InnerText = "99"
        location.SelectSingleNode("dayf/day/hi").InnerText = "99"
        ' With both timestamps 40 minutes back, cc is fetched again (31 returns) while dayf keeps
        ' its 99; the options test moves dayf 3 hours back to get it refetched.
        location.SelectSingleNode("CCLastAccessed").InnerText = Now.AddMinutes(-40).ToString("s")
        location.SelectSingleNode("DayfLastAccessed").InnerText = Now.AddMinutes(-40).ToString("s")

        Assert.True(UpdateWeather(location))

        Assert.Equal("31", location.SelectSingleNode("cc/tmp").InnerText)
        ' The refreshed cc and loc replace the old ones rather than being added beside them.
        Assert.Equal(1, location.SelectNodes("cc").Count)
        Assert.Equal("99", location.SelectSingleNode("dayf/day/hi").InnerText)
        Assert.Equal(1, location.SelectNodes("loc").Count)
    End Sub

    <Fact>
    Public Sub ClickingALocationShowsItsWeatherInItsUnits()
        AddLocation("USMA0408")

        ClickLocation(MouseButtons.Left)

        Dim page As String = WeatherPage()
        Assert.Contains("<h1>Weather for Springfield, MA</h1>", page)
        ' cc/tmp holds 31 after an update, and here the page shows -1°C, which matches (31 − 32) ×
        ' 5/9 ≈ −0.56 rounded; after the switch to Fahrenheit in the next test, the page shows
        ' 31°F.
        Assert.Contains("Temperature: -1°C", page)
        Assert.Contains("Pressure: 1002 mb and steady", page)
        ' Splitting on "<h3>" yields one more piece than there are headings, so this counts 3
        ' headings for the 3 forecast days.
        Assert.Equal(3, page.Split({"<h3>"}, StringSplitOptions.None).Length - 1)
        ' The embedded browser is left pointing at the page just written.
        Assert.EndsWith("WeatherDetail.html", mainForm.Browser.LocationURL)
    End Sub

    <Fact>
    Public Sub WeatherOptionsChangeTheUnitsAndTheDaysOfTheNextUpdate()
        Dim location As XmlNode = AddLocation("USMA0408")
        UpdateWeather(location)
        ' The options form works on the location numbered here, counted from 1.
        weatherOptionsLocationNumber = 1
        Using options As New frmWeatherOptions
            options.Show()
            options.rbFahrenheit.Checked = True
            options.nupdForecast.Value = 5
            options.btnUpdate.PerformClick()
        End Using
        ' DayfLastAccessed moves 3 hours back, so the click's update fetches the forecast again,
        ' now with 5 days.
        location.SelectSingleNode("DayfLastAccessed").InnerText = Now.AddHours(-3).ToString("s")

        ClickLocation(MouseButtons.Left)

        Assert.Contains("Temperature: 31°F", WeatherPage())
        Assert.Equal(5, location.SelectNodes("dayf/day").Count)
    End Sub

    <Fact>
    Public Sub DeleteThisLocationRemovesIt()
        AddLocation("USMA0408")
        AddLocation("UKXX0085")
        mainForm.MainTab.SelectedIndex = 2

        ' A right click on the first node, USMA0408 since it was added first, opens the tree's
        ' context menu; item 2 deletes the location once "Are you sure?" is answered Yes.
        ClickLocation(MouseButtons.Right)
        Aggregator.WhileAnswering(Sub(shown)
                                      If shown.Text = "Are you sure?" Then shown.DialogResult = DialogResult.Yes
                                  End Sub,
                                  Sub() mainForm.WeatherTreeView.ContextMenu.MenuItems(2).PerformClick())

        ' Only UKXX0085 stays, both in the settings and in the tree.
        Assert.Equal("UKXX0085", xmlSettings.DocumentElement.SelectSingleNode("Weather/Location/loc/dnam").InnerText)
        Assert.Equal(1, mainForm.WeatherTreeView.Nodes.Count)
    End Sub

    <Fact>
    Public Sub AnUpdatedLocationThatAsksForAlertsRaisesAWeatherAlert()
        Dim alerting As XmlNode = AddLocation("USMA0408")
        Dim quiet As XmlNode = AddLocation("UKXX0085", "")

        UpdateAllWeatherLocations()

        ' Only the location with AlertChanges gets an Alert element from the update; ShowAlert
        ' shows it and removes it.
        Assert.NotNull(alerting.SelectSingleNode("Alert"))
        Assert.Null(quiet.SelectSingleNode("Alert"))
        alertDialog.ShowAlert()
        Assert.Equal("Weather update for Springfield, MA", alertDialog.capItemTitle.Text)
        Assert.Null(alerting.SelectSingleNode("Alert"))
    End Sub

    <Fact>
    Public Sub AnUnknownLocationShowsTheServicesError()
        Dim location As XmlNode = AddLocation("XXXX0000")

        ' An unknown id makes UpdateWeather return False, keeps the service's error text in
        ' weatherXMLProblem and stores no cc.
        Assert.False(UpdateWeather(location))

        Assert.Equal("Invalid location provided.", weatherXMLProblem)
        Assert.Null(location.SelectSingleNode("cc"))
        ' ShowWeather writes that error into the page in place of readings.
        mainForm.ShowWeather(location)
        Assert.Contains("Problem getting data: Invalid location provided.", WeatherPage())
    End Sub
End Class
