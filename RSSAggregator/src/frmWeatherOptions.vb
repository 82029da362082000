Imports System.IO
Imports System.Xml
Public Class frmWeatherOptions

#Region " Declarations "

    Dim xmlLocation As XmlNode

#End Region

#Region " Form Events "

    ' Respond to a Load event on the form
    Private Sub frmWeatherOptions_Load(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles MyBase.Load
        Dim ctlControl As Control
        Dim cbCurrentBox As CheckBox
        Dim xmlTime As XmlNode
        ' Version 6 is Windows Vista and later. If the font can't be created, the designer font
        ' stays.
        If Environment.OSVersion.Version.Major >= 6 Then
            Try
                Dim NewFont As New Font("Segoe UI", CType(9, Single))
                Me.labForecast.Font = NewFont
                Me.cbA0.Font = NewFont
                Me.CBA1.Font = NewFont
                Me.cbA2.Font = NewFont
                Me.cbA3.Font = NewFont
                Me.cbA4.Font = NewFont
                Me.cbA5.Font = NewFont
                Me.cbA6.Font = NewFont
                Me.cbA7.Font = NewFont
                Me.cbA8.Font = NewFont
                Me.cbA9.Font = NewFont
                Me.cbA10.Font = NewFont
                Me.cbA11.Font = NewFont
                Me.cbA12.Font = NewFont
                Me.cbA13.Font = NewFont
                Me.cbA14.Font = NewFont
                Me.cbA15.Font = NewFont
                Me.cbA16.Font = NewFont
                Me.cbA17.Font = NewFont
                Me.cbA18.Font = NewFont
                Me.cbA19.Font = NewFont
                Me.cbA20.Font = NewFont
                Me.cbA21.Font = NewFont
                Me.cbA22.Font = NewFont
                Me.cbA23.Font = NewFont
                Me.cbAlertChanges.Font = NewFont
                Me.btnCancel.Font = NewFont
                Me.btnHelp.Font = NewFont
                Me.btnUpdate.Font = NewFont
                Me.grpAutoupdates.Font = NewFont
                Me.grpDistanceUnits.Font = NewFont
                Me.grpPressureUnits.Font = NewFont
                Me.grpTempUnits.Font = NewFont
            Catch Exc As Exception
                ' Ignore
            End Try
        End If
        ' Position the top left corner of the form 10 pixels below and to the right of the main form to ensure that it's visible
        Me.Top = mainForm.Top + 10
        Me.Left = mainForm.Left + 10
        ' Find the Location that we're changing options for
        xmlLocation = xmlSettings.DocumentElement.SelectSingleNode("Weather/Location[" & Format(weatherOptionsLocationNumber, "#0") & "]")
        ' Alter the form to show the options for this location
        Me.Text = "Change Options for " & xmlLocation.SelectSingleNode("loc/dnam").InnerText
        ' First, the units to use
        If xmlLocation.SelectSingleNode("UseFahrenheit").InnerText = "Y" Then
            rbFahrenheit.Checked = True
        Else
            rbCentigrade.Checked = True
        End If
        If xmlLocation.SelectSingleNode("UseInches").InnerText = "Y" Then
            rbInches.Checked = True
        Else
            rbMillibars.Checked = True
        End If
        If xmlLocation.SelectSingleNode("UseMiles").InnerText = "Y" Then
            rbMiles.Checked = True
        Else
            rbKilometres.Checked = True
        End If
        ' Next, the number of days to forecast
        nupdForecast.Value = CInt(xmlLocation.SelectSingleNode("Days2Forecast").InnerText)
        ' Next, whether or not to alert on weather changes
        If xmlLocation.SelectSingleNode("AlertChanges") Is Nothing Then
            cbAlertChanges.Checked = False
        Else
            cbAlertChanges.Checked = True
        End If
        ' Then, the times (on or after) to update the information
        For Each xmlTime In xmlLocation.SelectNodes("AutoUpdate")
            For Each ctlControl In grpAutoupdates.Controls
                ' Any Time value with no matching box is ignored. The cast assumes every control
                ' in grpAutoupdates is a CheckBox.
                If ctlControl.Name.Substring(3) = xmlTime.Attributes("Time").Value Then
                    cbCurrentBox = CType(ctlControl, CheckBox)
                    cbCurrentBox.Checked = True
                End If
            Next
        Next
        ' A full path lets the help file be found whatever the current directory is.
        Me.HelpProvider.HelpNamespace = Path.Combine(Application.StartupPath, "RSSAggregator.chm")
    End Sub

#End Region

#Region " Buttons "

    ' Respond to a Click event on the btnCancel button
    Private Sub btnCancel_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnCancel.Click
        ' Close this form
        Me.Close()
    End Sub

    ' Respond to a Click event on the btnUpdate button
    Private Sub btnUpdate_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnUpdate.Click
        Dim xmlTempNode, xmlOldNode As XmlNode
        Dim ctlControl As Control
        Dim cbCurrentBox As CheckBox
        Dim attributUpdateTime As XmlAttribute
        Dim intCounter As Integer
        ' First, the units to use
        If rbFahrenheit.Checked Then
            xmlLocation.SelectSingleNode("UseFahrenheit").InnerText = "Y"
        Else
            xmlLocation.SelectSingleNode("UseFahrenheit").InnerText = "N"
        End If
        If rbInches.Checked Then
            xmlLocation.SelectSingleNode("UseInches").InnerText = "Y"
        Else
            xmlLocation.SelectSingleNode("UseInches").InnerText = "N"
        End If
        If rbMiles.Checked Then
            xmlLocation.SelectSingleNode("UseMiles").InnerText = "Y"
        Else
            xmlLocation.SelectSingleNode("UseMiles").InnerText = "N"
        End If
        ' Next, the number of days to forecast
        xmlLocation.SelectSingleNode("Days2Forecast").InnerText = nupdForecast.Value.ToString
        ' Next, whether or not to alert on weather changes
        If cbAlertChanges.Checked Then
            ' Check whether there's an AlertChanges element in the XML - if not, add one because the user has requested this option
            If xmlLocation.SelectSingleNode("AlertChanges") Is Nothing Then
                xmlTempNode = xmlSettings.CreateElement("AlertChanges")
                ' An empty element is enough to turn the option on.
                xmlLocation.AppendChild(xmlTempNode)
            End If
        Else
            ' Check whether there's an AlertChanges element in the XML - if so, delete one because the user has cancelled this option
            If Not xmlLocation.SelectSingleNode("AlertChanges") Is Nothing Then xmlLocation.RemoveChild(xmlLocation.SelectSingleNode("AlertChanges"))
        End If
        ' Finally, the times (on or after) to update the information
        xmlOldNode = xmlLocation.SelectSingleNode("AutoUpdate")
        Do While Not xmlOldNode Is Nothing
            xmlLocation.RemoveChild(xmlOldNode)
            xmlOldNode = xmlLocation.SelectSingleNode("AutoUpdate")
        Loop
        ctlControl = cbA0
        For intCounter = 0 To 23
            cbCurrentBox = CType(ctlControl, CheckBox)
            If cbCurrentBox.Checked Then
                xmlTempNode = xmlSettings.CreateElement("AutoUpdate")
                attributUpdateTime = xmlSettings.CreateAttribute("Time")
                ' Cutting the first three characters leaves the hour, e.g. "cbA14" gives "14" and
                ' "CBA1" gives "1". Load matches on the same text, so renaming a box breaks the
                ' round trip.
                attributUpdateTime.Value = ctlControl.Name.Substring(3)
                xmlTempNode.Attributes.Append(attributUpdateTime)
                xmlLocation.AppendChild(xmlTempNode)
            End If
            ' Steps through the hour boxes in tab order. This only works while cbA0 to cbA23 keep
            ' TabIndex 0 to 23 in one group, so changing their tab order changes which hours are
            ' saved.
            ctlControl = Me.GetNextControl(ctlControl, True)
        Next
        ' Save the settings
        SaveSettings()
        ' Close this form
        Me.Close()
    End Sub

    ' Respond to a Click event on the btnHelp button
    Private Sub btnHelp_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnHelp.Click
        Help.ShowHelp(Me, Path.Combine(Application.StartupPath, "RSSAggregator.chm"), "WeatherOptions.htm")
    End Sub

#End Region

End Class
