' Loads the settings window from the settings XML and fills its controls. At load time it restores
' the saved window geometry and the general download options. It also appends each refresh-rate
' override, found in an item of the provider's own channel, to the shared refreshRates array and
' its numberOfRefreshRates count. ShowChannelDetail reads the selected channel's node from
' xmlSettings and fills the per-channel controls, using that override table to set
' minimumRefreshInterval. The link handler opens only http or https addresses, and the update
' button hands off to UpdateChannelSettings.
Option Explicit On 

Imports System
Imports System.Xml
Imports System.Drawing
Imports Microsoft.Win32
Imports System.Runtime.InteropServices
Imports ICSharpCode.SharpZipLib.Zip
Imports ICSharpCode.SharpZipLib.Core
Imports System.IO

Partial Public Class frmSettings
    Inherits System.Windows.Forms.Form


#Region " Windows Form Designer generated code "
#End Region

    ''' <summary>
    ''' The flash phrase box and its caption are usable only while balloons are switched on, so they
    ''' follow this check box.
    ''' </summary>
    Private Sub cbShowBalloons_CheckedChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles cbShowBalloons.CheckedChanged
        If cbShowBalloons.Checked Then
            txtFlash.Enabled = True
            capFlash.Enabled = True
        Else
            txtFlash.Enabled = False
            capFlash.Enabled = False
        End If
    End Sub

    Private Sub frmSettings_Load(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles MyBase.Load
        blnFormClosing = False

        'Set the size and position of the form
        Dim xmn As XmlNode
        Dim xmnSettingsWindow As XmlNode
        xmn = xmlSettings.DocumentElement()

        ' Without a saved SettingsWindow node, the designer size is kept and the form is offset 10
        ' pixels from the main form. Otherwise all five child values must exist and be integers,
        ' or CInt throws.
        If xmn.SelectSingleNode("SettingsWindow") Is Nothing Then
            Me.Top = mainForm.Top + 10
            Me.Left = mainForm.Left + 10
        Else
            xmnSettingsWindow = xmn.SelectSingleNode("SettingsWindow")
            Me.Width = CInt(xmnSettingsWindow.SelectSingleNode("FormWidth").InnerText)
            Me.Height = CInt(xmnSettingsWindow.SelectSingleNode("FormHeight").InnerText)
            Me.Top = CInt(xmnSettingsWindow.SelectSingleNode("FormTop").InnerText)
            Me.Left = CInt(xmnSettingsWindow.SelectSingleNode("FormLeft").InnerText)
            ChannelList.Width = CInt(xmnSettingsWindow.SelectSingleNode("FormSplitterLeft").InnerText)
            xmnSettingsWindow = Nothing
        End If

        ' The password is copied into both the entry box and the confirmation box so the two match
        ' on opening. The EncryptionPassword node must exist when external encryption is selected.
        If rbExternalEncryption.Checked Then
            txtEncryptionPassword.Text = xmn.SelectSingleNode("EncryptionPassword").InnerText
            txtEncryptionPassword2.Text = xmn.SelectSingleNode("EncryptionPassword").InnerText
        End If

        Dim xmnDownload As XmlNode

        ' A missing DownloadControl node means no downloads, and none of the other download
        ' controls are touched.
        If xmn.SelectSingleNode("DownloadControl") Is Nothing Then
            rbDownloadNone.Checked = True
        Else
            xmnDownload = xmn.SelectSingleNode("DownloadControl")
            If Not xmnDownload.SelectSingleNode("BitTorrentCommand") Is Nothing Then
                txtBitTorrent.Text = xmnDownload.SelectSingleNode("BitTorrentCommand").InnerText
            Else
                txtBitTorrent.Text = ""
            End If
            ' Only the exact text "Auto" selects download-all; a missing State node or any other
            ' value selects manual.
            If Not xmnDownload.SelectSingleNode("State") Is Nothing AndAlso xmnDownload.SelectSingleNode("State").InnerText = "Auto" Then
                rbDownloadNone.Checked = False
                rbDownloadAll.Checked = True
            Else
                rbDownloadNone.Checked = False
                rbDownloadManual.Checked = True
            End If
            ' The stored value is in bytes and CLng rounds the quotient. For example, 1536000
            ' becomes 1500, and 2560 (2.5) rounds to even, giving 2.
            If Not xmnDownload.SelectSingleNode("ImmediateLimit") Is Nothing Then
                'Convert stored value in bytes to KB for display
                nupdImmediateLimit.Value = CLng(CLng(xmnDownload.SelectSingleNode("ImmediateLimit").InnerText) / 1024)
            Else
                nupdImmediateLimit.Value = 0
            End If
            ' The time limits keep their current text when their nodes are absent, unlike the
            ' download directory, which is cleared.
            If Not xmnDownload.SelectSingleNode("TimeLimitFrom") Is Nothing Then
                cbTimeLimit1.Text = xmnDownload.SelectSingleNode("TimeLimitFrom").InnerText
            End If
            If Not xmnDownload.SelectSingleNode("TimeLimitTo") Is Nothing Then
                cbTimeLimit2.Text = xmnDownload.SelectSingleNode("TimeLimitTo").InnerText
            End If
            If Not xmnDownload.SelectSingleNode("Directory") Is Nothing Then
                txtDownloadDir.Text = xmnDownload.SelectSingleNode("Directory").InnerText
            Else
                txtDownloadDir.Text = ""
            End If
            xmnDownload = Nothing
        End If

        'Read the refresh rate overrides published in the provider's own channel
        Dim xmnChannel As XmlNode
        Dim xmnItem As XmlNode
        Dim posStart As Object
        Dim posEnd As Object
        Dim xmlOverrides As XmlDocument
        Dim xmnFeed As XmlNode
        ' The channel URL is lowercased before the search, so the match ignores case against the
        ' lowercase provider address.
        For Each xmnChannel In xmn.SelectNodes("Channels/Channel")
            If xmnChannel.SelectSingleNode("xmlURL").InnerText.ToLower.IndexOf("www.feedpublisher.example/rssa/channel.xml") >= 0 Then
                For Each xmnItem In xmnChannel.SelectNodes("Items/Item")
                    If xmnItem.Attributes("Id").Value = "RefreshRates" Then
                        ' Both positions come from the Description text of the RefreshRates item.
                        ' The override block is used only when both tags are found, neither at
                        ' index 0, and the closing tag comes after the opening one.
                        posStart = xmnItem.SelectSingleNode("Description").InnerText.IndexOf("<refreshOverrides>")
                        posEnd = xmnItem.SelectSingleNode("Description").InnerText.IndexOf("</refreshOverrides>")
                        If posStart > 0 And posEnd > 0 And posEnd > posStart Then
                            xmlOverrides = New XmlDocument()
                            Try
                                ' The length adds 19, the length of "</refreshOverrides>", so the
                                ' substring runs through the closing tag. For example, start 40
                                ' and end 200 give Substring(40, 179), ending at index 218, the
                                ' final '>'.
                                xmlOverrides.LoadXml(xmnItem.SelectSingleNode("Description").InnerText.Substring(CInt(posStart), CInt(posEnd - posStart + 19)))
                                For Each xmnFeed In xmlOverrides.DocumentElement.SelectNodes("feed")
                                    ' The array grows by one slot per feed, starting at the
                                    ' current count. Nothing here resets numberOfRefreshRates, so
                                    ' each load appends to whatever is already there.
                                    ReDim Preserve refreshRates(numberOfRefreshRates)
                                    refreshRates(numberOfRefreshRates).feedAddress = xmnFeed.SelectSingleNode("feedAddress").InnerText
                                    ' If the XML is malformed or a refreshRate is not an integer,
                                    ' the empty Catch stops parsing. Entries completed before the
                                    ' failure stay counted.
                                    refreshRates(numberOfRefreshRates).refreshRate = CInt(xmnFeed.SelectSingleNode("refreshRate").InnerText)
                                    numberOfRefreshRates = numberOfRefreshRates + 1
                                Next
                            Catch ex As Exception
                            End Try
                        End If
                    End If
                Next
            End If
        Next

        'Fudge to get first channel's information to display at start
        TabControl.SelectedIndex = 1 : TabControl.SelectedIndex = 0
        xmn = Nothing

    End Sub

    ''' <summary>
    ''' Fills the per-channel controls from the channel at the list's selected position, and
    ''' recomputes minimumRefreshInterval for it.
    ''' </summary>
    Private Sub ShowChannelDetail()
        Dim xmnChannel As XmlNode
        Dim xmnFlashPhrase As XmlNode
        Dim xmnAdverts As XmlNode
        Dim blnFirstLine As Boolean
        Dim I As Integer

        ' With no channels there is nothing to save or update, so both buttons are disabled. The
        ' else branch does not re-enable them.
        If ChannelList.Items.Count = 0 Then
            btnSaveExit.Enabled = False
            btnUpdate.Enabled = False
        Else
            ' XPath positions are 1-based, so selected index 2 reads Channel[3].
            xmnChannel = xmlSettings.DocumentElement().SelectSingleNode("Channels/Channel[" & Format(ChannelList.SelectedIndex + 1, "#0") & "]")

            'Process the refresh rate override table to take into account
            Dim s As String
            ' 60 is the default. Every override whose feed address appears, ignoring case, in the
            ' channel URL is applied in table order, so the last match wins. For example,
            ' overrides for "example.org" (30) then "example.org/news" (120) give 120 for a URL
            ' containing both.
            minimumRefreshInterval = 60
            For I = 0 To numberOfRefreshRates - 1
                If xmnChannel.SelectSingleNode("xmlURL").InnerText.ToLower().IndexOf(refreshRates(I).feedAddress.ToLower) >= 0 Then
                    minimumRefreshInterval = refreshRates(I).refreshRate
                End If
            Next

            'Channel name
            capTitle.Text = "Title: " & PlainText(xmnChannel.Attributes("Title").Value)
            'Source & Link
            txtRSSSource.Text = xmnChannel.SelectSingleNode("xmlURL").InnerText
            sInitialRSSSourceValue = txtRSSSource.Text
            If Not xmnChannel.SelectSingleNode("htmlURL") Is Nothing Then
                capLink.Text = xmnChannel.SelectSingleNode("htmlURL").InnerText
            Else
                capLink.Text = ""
            End If
            'Frequency
            nudFrequency.Text = xmnChannel.SelectSingleNode("UpdateFrequency").InnerText
            ' The unit is compared in lowercase. An unrecognised unit leaves the drop-down on its
            ' previous selection.
            s = xmnChannel.SelectSingleNode("UpdateUnit").InnerText.ToLower()
            If s = "minutes" Then
                dupdUnits.SelectedIndex = 0
            ElseIf s = "hours" Then
                dupdUnits.SelectedIndex = 1
            ElseIf s = "days" Then
                dupdUnits.SelectedIndex = 2
            ElseIf s = "weeks" Then
                dupdUnits.SelectedIndex = 3

            End If
            ' Both fields are cleared first so values from the previously shown channel do not
            ' linger.
            txtRequestedIntervalMinutes.Text = ""
            capRequesterMinimum.Text = ""

            ' A provider-requested interval takes precedence over the override table, and its
            ' caption is formatted with thousands separators, so 1440 shows as "1,440". The
            ' override branch runs only when the table changed the value from 60.
            If Not xmnChannel.SelectSingleNode("RequestedPollingInterval") Is Nothing Then
                txtRequestedIntervalMinutes.Text = xmnChannel.SelectSingleNode("RequestedPollingInterval").InnerText
                capRequesterMinimum.Text = "Provider requests minimum " & Format(CLng(xmnChannel.SelectSingleNode("RequestedPollingInterval").InnerText), "#,##0") & " minutes"
            ElseIf minimumRefreshInterval <> 60 Then
                'If there is a minimum stored in the refresh override table
                txtRequestedIntervalMinutes.Text = minimumRefreshInterval.ToString()
                capRequesterMinimum.Text = "Minimum allowed is " & minimumRefreshInterval.ToString() & " minutes"
            End If

            'Display user id and password
            If xmnChannel.SelectSingleNode("UserId") Is Nothing Then
                txtUserId.Text = ""
                txtPassword.Text = ""
            ElseIf xmnChannel.SelectSingleNode("UserId").InnerText = "" Then
                txtUserId.Text = ""
                txtPassword.Text = ""
            Else
                txtUserId.Text = xmnChannel.SelectSingleNode("UserId").InnerText
                txtPassword.Text = xmnChannel.SelectSingleNode("Password").InnerText
            End If

            'Display authentication by intercepted HTML page setting, if any
            If xmnChannel.SelectSingleNode("PasswordPageTitle") Is Nothing Then
                txtPwdPageTitle.Text = ""
                txtUIDFieldName.Text = ""
                txtPwdFieldName.Text = ""
            ElseIf xmnChannel.SelectSingleNode("PasswordPageTitle").InnerText = "" Then
                txtPwdPageTitle.Text = ""
                txtUIDFieldName.Text = ""
                txtPwdFieldName.Text = ""
            Else
                txtPwdPageTitle.Text = xmnChannel.SelectSingleNode("PasswordPageTitle").InnerText
                txtUIDFieldName.Text = xmnChannel.SelectSingleNode("UIDFieldName").InnerText
                txtPwdFieldName.Text = xmnChannel.SelectSingleNode("PwdFieldName").InnerText
            End If

            'Switch on splash
            If CInt(xmnChannel.SelectSingleNode("ShowBalloons").InnerText) = 0 Then
                cbShowBalloons.Checked = False
            Else
                cbShowBalloons.Checked = True
            End If

            'Check if proxy should be used
            If CInt(xmnChannel.SelectSingleNode("UseProxy").InnerText) = 0 Then
                cbProxy.Checked = False
            Else
                cbProxy.Checked = True
            End If

            'Set the Suppress HTTP Headers button
            If xmnChannel.SelectSingleNode("SuppressHTTPHeaders") Is Nothing Then
                cbSuppressHTTPHeaders.Checked = False
            Else
                cbSuppressHTTPHeaders.Checked = True
            End If

            'Set state of DisableCompression checkbox
            If xmnChannel.SelectSingleNode("DisableCompression") Is Nothing Then
                cbDisableCompression.Checked = False
            Else
                cbDisableCompression.Checked = True
            End If

            'Set value of NewsflashOnly button
            If xmnChannel.SelectSingleNode("NewsflashOnly") Is Nothing Then
                cbNewsflashOnly.Checked = False
            Else
                cbNewsflashOnly.Checked = True
            End If

            'Set state of SuppressDownloadAlerts check box
            If xmnChannel.SelectSingleNode("SuppressDownloadAlerts") Is Nothing Then
                cbSuppressDownloadAlerts.Checked = False
            Else
                cbSuppressDownloadAlerts.Checked = True
            End If

            'Set state of DecodeURLs check box
            If xmnChannel.SelectSingleNode("DecodeURLs") Is Nothing Then
                cbDecodeURLs.Checked = False
            Else
                cbDecodeURLs.Checked = True
            End If

            'Display flash phrases
            blnFirstLine = True
            txtFlash.Text = ""
            For Each xmnFlashPhrase In xmnChannel.SelectNodes("FlashPhrase")
                ' blnFirstLine marks the first phrase so the phrases are joined with CRLF and no
                ' leading blank line.
                If blnFirstLine Then
                    txtFlash.Text = xmnFlashPhrase.InnerText
                    blnFirstLine = False
                Else
                    txtFlash.Text &= ControlChars.CrLf & xmnFlashPhrase.InnerText
                End If
            Next

            'Display advert matching strings
            blnFirstLine = True
            txtAdvert.Text = ""
            For Each xmnAdverts In xmnChannel.SelectNodes("AdvertMatch")
                If blnFirstLine Then
                    txtAdvert.Text = xmnAdverts.InnerText
                    blnFirstLine = False
                Else
                    txtAdvert.Text &= ControlChars.CrLf & xmnAdverts.InnerText
                End If
            Next

            'Does channel have a separate download directory
            If Not xmnChannel.SelectSingleNode("Directory") Is Nothing Then
                txtChannelDirectory.Text = xmnChannel.SelectSingleNode("Directory").InnerText
            Else
                txtChannelDirectory.Text = "Use directory from 'General settings'"
            End If

            xmnChannel = Nothing

        End If

    End Sub

    ''' <summary>
    ''' Only an absolute http or https address is opened. Any other text is turned into an
    ''' exception, so bad and unusable links both reach the same error message.
    ''' </summary>
    Private Sub capLink_LinkClicked(ByVal sender As System.Object, ByVal e As System.Windows.Forms.LinkLabelLinkClickedEventArgs) Handles capLink.LinkClicked
        Try
            Dim linkUri As Uri = Nothing
            If Uri.TryCreate(capLink.Text, UriKind.Absolute, linkUri) AndAlso _
               (linkUri.Scheme = Uri.UriSchemeHttp OrElse linkUri.Scheme = Uri.UriSchemeHttps) Then
                Process.Start(linkUri.AbsoluteUri)
            Else
                Throw New ArgumentException("The link is not a web address.")
            End If
        Catch ex As Exception
            MessageBox.Show("The Aggregator is unable to open that web page.  There is a problem with the link." & ControlChars.CrLf & "Problem is: " & ex.Message, "Problem opening web page", MessageBoxButtons.OK, MessageBoxIcon.Error)
        End Try
    End Sub

    ''' <summary>
    ''' Saving the edited channel values is left entirely to UpdateChannelSettings.
    ''' </summary>
    Private Sub btnUpdate_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnUpdate.Click
        UpdateChannelSettings()
    End Sub

End Class
