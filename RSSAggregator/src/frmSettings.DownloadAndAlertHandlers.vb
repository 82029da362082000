' Handles part of the settings form: choosing a BitTorrent command line, the two alert-disable
' checkboxes, saving the window geometry, and browsing for the channel download folder. The two
' alert checkboxes exclude each other, because checking one clears the other. Both handlers then
' call UpdateAlertSettingStatus, which enables or disables the group boxes from the combined
' state. When the form closes, its size, position and channel-list width are written into the
' SettingsWindow element of the shared xmlSettings document, and that element is created first if
' it is missing.
Option Strict Off
Option Explicit On
Imports ICSharpCode.SharpZipLib.Zip
Imports System.Xml
Imports System.IO
Imports System.Web
Partial Public Class frmSettings
    Inherits System.Windows.Forms.Form

#Region "Windows Form Designer generated code "

#End Region

    Private Sub btnBitTorrent_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles btnBitTorrent.Click
        ' When BitTornado exists at this fixed path and the user agrees, a ready-made command line
        ' is written whose response-file and save-directory arguments hold the literal tokens &1
        ' and &2. Answering No, or not having the program installed, falls through to the file
        ' picker.
        If System.IO.File.Exists("C:\Program Files\BitTornado\btdownloadgui.exe") Then
            If MessageBox.Show("The Aggregator has detected that you have BitTornado installed.  Do you want to create a command line to run it?", "BitTornado Found", MessageBoxButtons.YesNo, MessageBoxIcon.Question) = DialogResult.Yes Then
                Me.txtBitTorrent.Text = """C:\Program Files\BitTornado\btdownloadgui.exe"" --responsefile ""&1"" --gui_default_savedir ""&2"" --gui_saveas_ask 0"
                Exit Sub
            End If
        End If

        Dim dlg As New System.Windows.Forms.OpenFileDialog
        ' The dialog starts from the current text, and cancelling it leaves the text unchanged.
        dlg.FileName = Me.txtBitTorrent.Text
        dlg.Title = "Select a BitTorrent program"
        dlg.Filter = "Program files (*.exe)|*.exe|All files|*.*"
        If dlg.ShowDialog() = DialogResult.OK Then
            Me.txtBitTorrent.Text = dlg.FileName
        End If
        dlg.Dispose()

    End Sub

    Private Sub cbAlertDisable_CheckedChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles cbAlertDisable.CheckedChanged

        '// This sub will handle the checkbox's checked event

        'Unclick the "cbDisableNormalAlerts" checkbox
        If cbAlertDisable.Checked Then cbDisableNormalAlerts.Checked = False

        'Update the status of the other settings
        UpdateAlertSettingStatus()

    End Sub

    ''' <summary>
    ''' The full disable takes precedence. With it checked, all five groups are off. With only
    ''' normal alerts disabled, just gbAlertBox is off. With neither checked, all five are on.
    ''' </summary>
    Private Sub UpdateAlertSettingStatus()

        '// This function will handle the updating of status of all settings
        If cbAlertDisable.Checked Then
            'If "Alert Disable" checkbutton is checked - disable all controls
            gbAlertBox.Enabled = False
            gbAlertSound.Enabled = False
            gbDownloadSettings.Enabled = False
            gbNewsflashSettings.Enabled = False
            gbShowAt.Enabled = False
        ElseIf cbDisableNormalAlerts.Checked = True Then
            'If Disable normal alerts is checked - disable alert box
            gbAlertBox.Enabled = False
            gbAlertSound.Enabled = True
            gbDownloadSettings.Enabled = True
            gbNewsflashSettings.Enabled = True
            gbShowAt.Enabled = True
        Else
            'Enable everything
            gbAlertBox.Enabled = True
            gbAlertSound.Enabled = True
            gbDownloadSettings.Enabled = True
            gbNewsflashSettings.Enabled = True
            gbShowAt.Enabled = True
        End If

    End Sub

    Private Sub cbDisableNormalAlerts_CheckedChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles cbDisableNormalAlerts.CheckedChanged
        '// This sub will handle the checkbox's checked event

        'Unclick the "cbAlertDisable" checkbox
        If cbDisableNormalAlerts.Checked Then cbAlertDisable.Checked = False

        'Update the status of the other settings
        UpdateAlertSettingStatus()
    End Sub

    ''' <summary>
    ''' The SettingsWindow element is created with its five children only when it is absent. An
    ''' existing one is used as it is, so it must already contain FormWidth, FormHeight, FormTop,
    ''' FormLeft and FormSplitterLeft.
    ''' </summary>
    Private Sub frmSettings_Closing(ByVal sender As Object, ByVal e As System.ComponentModel.CancelEventArgs) Handles Me.Closing
        Dim xn, xn2 As XmlNode
        With xmlSettings.DocumentElement
            'Settings Window
            If .SelectSingleNode("SettingsWindow") Is Nothing Then
                xn = xmlSettings.CreateElement("SettingsWindow")
                'Form width
                xn2 = xmlSettings.CreateElement("FormWidth") : xn.AppendChild(xn2)
                'Form height
                xn2 = xmlSettings.CreateElement("FormHeight") : xn.AppendChild(xn2)
                'Form top
                xn2 = xmlSettings.CreateElement("FormTop") : xn.AppendChild(xn2)
                'Form left
                xn2 = xmlSettings.CreateElement("FormLeft") : xn.AppendChild(xn2)
                'Form splitter left edge
                xn2 = xmlSettings.CreateElement("FormSplitterLeft") : xn.AppendChild(xn2)
                .AppendChild(xn)
            End If

        End With

        'Form size and position
        With xmlSettings.DocumentElement.SelectSingleNode("SettingsWindow")
            ' Values are stored as integer strings. The splitter position is taken from the
            ' current width of ChannelList.
            .SelectSingleNode("FormWidth").InnerText = Me.Width.ToString
            .SelectSingleNode("FormHeight").InnerText = Me.Height.ToString
            .SelectSingleNode("FormTop").InnerText = Me.Top.ToString
            .SelectSingleNode("FormLeft").InnerText = Me.Left.ToString
            .SelectSingleNode("FormSplitterLeft").InnerText = ChannelList.Width.ToString
        End With

    End Sub

    Private Sub FixFPU()
        ' With the C runtime's _controlfp(new, mask), only the bits selected by _EM_INVALID
        ' change, and they take their value from _MCW_EW. This leaves the invalid-operation
        ' floating-point exception masked.
        _controlfp(_MCW_EW, _EM_INVALID)
    End Sub

    Private Structure RefreshRate
        Dim feedAddress As String
        Dim refreshRate As Integer
    End Structure

    Private Sub btnChannelDirBrowse_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles btnChannelDirBrowse.Click
        ' The folder browser opens at the current directory text, and only OK replaces it.
        dlgDownloadDir.SelectedPath = txtChannelDirectory.Text
        If dlgDownloadDir.ShowDialog() = DialogResult.OK Then txtChannelDirectory.Text = dlgDownloadDir.SelectedPath
    End Sub
End Class
