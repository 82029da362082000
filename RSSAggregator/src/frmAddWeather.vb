' A dialog that searches weather locations by city or zip code, lets the user pick one match, and
' appends a Location element holding that choice plus unit, forecast-length and hourly auto-update
' settings to the shared xmlSettings document. btnLookup_Click calls GetWeatherXML with the search
' URL, then reads xmlWeather to fill lbCities and the parallel LocationIds array. btnAddCity_Click
' maps the selected list index back into that array, so a lookup must succeed before a city can be
' added. After adding, it refreshes the main form's weather tree, saves settings and closes.
Option Strict On
Option Explicit On 

Imports System.Xml

Public Class frmAddWeather

    Public Sub New()
        MyBase.New()

        'This call is required by the Windows Form Designer.
        InitializeComponent()

        'Add any initialization after the InitializeComponent() call

    End Sub

    '****************************************************************************
    Private LocationIds() As String
    ''' <summary>
    ''' Count of filled LocationIds entries, also used as the next index to write; reset to zero at
    ''' the start of each lookup.
    ''' </summary>
    Private NumberOfLocationIds As Integer
    '****************************************************************************

    Private Sub frmAddWeather_Load(ByVal sender As Object, ByVal e As System.EventArgs) Handles MyBase.Load

        ' Windows major version 6 or later gets Segoe UI 9pt. Any exception is swallowed, so
        ' controls set before the failure keep the new font and the rest keep their defaults.
        If Environment.OSVersion.Version.Major >= 6 Then
            Try
                Dim vistaFont As New Font("Segoe UI", 9.0!)
                labEnterCity.Font = vistaFont
                labForecast.Font = vistaFont
                cbA0.Font = vistaFont
                cbA1.Font = vistaFont
                cbA2.Font = vistaFont
                cbA3.Font = vistaFont
                cbA4.Font = vistaFont
                cbA5.Font = vistaFont
                cbA6.Font = vistaFont
                cbA7.Font = vistaFont
                cbA8.Font = vistaFont
                cbA9.Font = vistaFont
                cbA10.Font = vistaFont
                cbA11.Font = vistaFont
                cbA12.Font = vistaFont
                cbA13.Font = vistaFont
                cbA14.Font = vistaFont
                cbA15.Font = vistaFont
                cbA16.Font = vistaFont
                cbA17.Font = vistaFont
                cbA18.Font = vistaFont
                cbA19.Font = vistaFont
                cbA20.Font = vistaFont
                cbA21.Font = vistaFont
                cbA22.Font = vistaFont
                cbA23.Font = vistaFont
                cbAlertChanges.Font = vistaFont
                btnAddCity.Font = vistaFont
                btnCancel.Font = vistaFont
                btnHelp.Font = vistaFont
                btnLookup.Font = vistaFont
                lbCities.Font = vistaFont
                txtCityName.Font = vistaFont
                grpAutoupdate.Font = vistaFont
                grpDistanceUnits.Font = vistaFont
                grpPressureUnits.Font = vistaFont
                grpTempUnits.Font = vistaFont
            Catch ex As Exception
                'Ignore
            End Try
        End If

        ' Places the dialog 10 pixels below and right of the main form, and switches the main form
        ' to its third tab page (index 2).
        Me.Top = mainForm.Top + 10
        Me.Left = mainForm.Left + 10
        mainForm.MainTab.SelectedTab = mainForm.MainTab.TabPages(2)
        HelpProvider.HelpNamespace = System.IO.Path.Combine(Application.StartupPath, "RSSAggregator.chm")

    End Sub

    Private Sub btnCancel_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnCancel.Click
        Me.Close()
    End Sub

    Private Sub btnLookup_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnLookup.Click

        ' Trim makes whitespace-only input count as empty, so no search is sent for it.
        If txtCityName.Text.Trim = "" Then
            MessageBox.Show("You must specify a city or zip code to look up", _
                            "No city specified", MessageBoxButtons.OK, MessageBoxIcon.Error)
            txtCityName.Focus()
            Exit Sub
        End If

        ' The value is percent-encoded, so spaces become %20 and a multi-word city stays one query value.
        If Not GetWeatherXML("http://xoap.weather.com/search/search?where=" & Uri.EscapeDataString(txtCityName.Text.Trim)) Then
            ' The text in weatherXMLProblem is shown after the lookup fails, and the city box
            ' regains focus for another try.
            MessageBox.Show("Problem looking up the city/zip code you specified." & Chr(13) & Chr(10) & _
                            "Problem is: " & weatherXMLProblem, _
                            "Lookup Problem", MessageBoxButtons.OK, MessageBoxIcon.Error)
            txtCityName.Focus()
            Exit Sub
        End If
        Dim locNode As XmlNode
        ' Both the count and the list are cleared so ids from an earlier search never line up with
        ' new names.
        NumberOfLocationIds = 0
        lbCities.Items.Clear()
        For Each locNode In xmlWeather.DocumentElement.SelectNodes("loc")
            lbCities.Items.Add(locNode.InnerText)
            ' The array grows by one per node: three matches resize it to lengths 1, 2 and 3,
            ' ending with NumberOfLocationIds = 3.
            ReDim Preserve LocationIds(NumberOfLocationIds)
            LocationIds(NumberOfLocationIds) = locNode.Attributes("id").InnerText
            NumberOfLocationIds += 1
        Next
        ' With no matches, the list and Add button are disabled, so btnAddCity_Click cannot index
        ' into an empty lookup.
        If NumberOfLocationIds = 0 Then
            lbCities.Enabled = False
            btnAddCity.Enabled = False
            MessageBox.Show("There are no weather channel cities matching the text you have specified.  Please try again.", _
                            "No Match", MessageBoxButtons.OK, MessageBoxIcon.Error)
        Else
            lbCities.Enabled = True
            btnAddCity.Enabled = True
            ' A single match is preselected so the user can press Add at once.
            If NumberOfLocationIds = 1 Then
                lbCities.SelectedIndex = 0
            End If
        End If

    End Sub

    Private Sub btnAddCity_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnAddCity.Click

        ' SelectedIndex is -1 when nothing is chosen.
        If lbCities.SelectedIndex < 0 Then
            MessageBox.Show("You must select the city you want to add.", _
                            "No City Selected", MessageBoxButtons.OK, MessageBoxIcon.Error)
            Exit Sub
        End If

        Dim xmlWeatherTop As XmlNode
        ' The new Location element is appended under the Weather child of the settings root.
        xmlWeatherTop = xmlSettings.DocumentElement.SelectSingleNode("Weather")

        Dim xmlWeatherNode As XmlNode, xmlWeatherTemp As XmlNode, xmlWeatherAttr As XmlAttribute
        ' Builds Location > loc with an id attribute and a dnam child holding the displayed name.
        xmlWeatherNode = xmlSettings.CreateElement("Location")
        xmlWeatherTemp = xmlSettings.CreateElement("loc")
        Dim xmlWeatherTempDnam As XmlNode
        xmlWeatherTempDnam = xmlSettings.CreateElement("dnam")
        xmlWeatherTempDnam.InnerText = CType(lbCities.SelectedItem, String)
        xmlWeatherTemp.AppendChild(xmlWeatherTempDnam)
        xmlWeatherAttr = xmlSettings.CreateAttribute("id")
        ' Same index as the list selection, valid because items and ids were added in the same
        ' order.
        xmlWeatherAttr.InnerText = LocationIds(lbCities.SelectedIndex)
        xmlWeatherTemp.Attributes.Append(xmlWeatherAttr)
        xmlWeatherNode.AppendChild(xmlWeatherTemp)

        ' Empty last-accessed values for current conditions and the daily forecast.
        xmlWeatherTemp = xmlSettings.CreateElement("CCLastAccessed")
        xmlWeatherTemp.InnerText = ""
        xmlWeatherNode.AppendChild(xmlWeatherTemp)

        xmlWeatherTemp = xmlSettings.CreateElement("DayfLastAccessed")
        xmlWeatherTemp.InnerText = ""
        xmlWeatherNode.AppendChild(xmlWeatherTemp)

        ' The unit choices are stored as Y/N flags.
        xmlWeatherTemp = xmlSettings.CreateElement("UseFahrenheit")
        If rbFahrenheit.Checked Then
            xmlWeatherTemp.InnerText = "Y"
        Else
            xmlWeatherTemp.InnerText = "N"
        End If
        xmlWeatherNode.AppendChild(xmlWeatherTemp)

        xmlWeatherTemp = xmlSettings.CreateElement("UseInches")
        If rbInches.Checked Then
            xmlWeatherTemp.InnerText = "Y"
        Else
            xmlWeatherTemp.InnerText = "N"
        End If
        xmlWeatherNode.AppendChild(xmlWeatherTemp)

        xmlWeatherTemp = xmlSettings.CreateElement("UseMiles")
        If rbMiles.Checked Then
            xmlWeatherTemp.InnerText = "Y"
        Else
            xmlWeatherTemp.InnerText = "N"
        End If
        xmlWeatherNode.AppendChild(xmlWeatherTemp)

        xmlWeatherTemp = xmlSettings.CreateElement("Days2Forecast")
        xmlWeatherTemp.InnerText = nupdForecast.Value.ToString
        xmlWeatherNode.AppendChild(xmlWeatherTemp)

        ' Walks 24 controls in tab order starting at cbA0, so cbA0 through cbA23 must sit
        ' consecutively in the tab order; a non-CheckBox in that run makes CType throw.
        Dim ctrl As Control = cbA0
        For i As Integer = 0 To 23
            Dim cb As CheckBox = CType(ctrl, CheckBox)
            If cb.Checked Then
                xmlWeatherTemp = xmlSettings.CreateElement("AutoUpdate")
                xmlWeatherAttr = xmlSettings.CreateAttribute("Time")
                ' Drops the first three characters of the name, so cbA7 yields Time "7".
                xmlWeatherAttr.Value = ctrl.Name.Substring(3)
                xmlWeatherTemp.Attributes.Append(xmlWeatherAttr)
                xmlWeatherNode.AppendChild(xmlWeatherTemp)
            End If
            ctrl = GetNextControl(ctrl, True)
        Next

        ' AlertChanges is an empty element whose presence alone marks the option as on.
        If cbAlertChanges.Checked Then
            xmlWeatherTemp = xmlSettings.CreateElement("AlertChanges")
            xmlWeatherNode.AppendChild(xmlWeatherTemp)
        End If

        ' The element is appended before the tree refresh and the save, so both include the new
        ' location.
        xmlWeatherTop.AppendChild(xmlWeatherNode)
        xmlWeatherTop = Nothing

        With mainForm
            RefreshWeatherTreeView(.WeatherTreeView)
        End With

        SaveSettings()
        Me.Close()

    End Sub

    Private Sub btnHelp_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnHelp.Click
        ' Opens the AddWeather.htm topic in the help file in the application folder.
        Help.ShowHelp(Me, IO.Path.Combine(Application.StartupPath, "RSSAggregator.chm"), "AddWeather.htm")
    End Sub

End Class
