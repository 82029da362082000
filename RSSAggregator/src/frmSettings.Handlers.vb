' Handles the settings dialog. When a tab is selected, its part of the shared XML document
' xmlSettings is copied into the controls and into form fields that hold the font and colour
' choices. The matching Update function writes those controls and fields back into the same
' document. The Update functions run from each panel's Validating event and from the Save buttons,
' and they return False to keep the dialog open when input is wrong or encryption fails. Each
' button that closes the dialog first sets blnFormClosing, which makes any later Update call
' return True without writing. The Closed handler then calls SaveSettings.
Imports System.Xml
Imports System.IO

Partial Public Class frmSettings
    Inherits System.Windows.Forms.Form

    ''' <summary>
    ''' Writes the channel settings back before closing. When UpdateChannelSettings returns False,
    ''' the dialog stays open so the entry can be corrected.
    ''' </summary>
    Private Sub btnSaveExit_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnSaveExit.Click
        If UpdateChannelSettings() Then
            blnFormClosing = True
            Me.Close()
        End If
    End Sub

    ''' <summary>
    ''' Shared by the three Cancel buttons. Setting blnFormClosing before Close makes every Update
    ''' function return True at once, so any Update call made during the close writes nothing from
    ''' the current tab.
    ''' </summary>
    Private Sub btnCancel_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnCancel.Click, btnCancel3.Click, btnCancel4.Click
        blnFormClosing = True
        Me.Close()
    End Sub

    ''' <summary>
    ''' Fills the feed address from a drop, and text takes priority over files. For a file drop only
    ''' the first dropped path is examined. A .URL shortcut is read for its URL= line, a .LNK
    ''' program link is refused, and any other path is used as the address itself.
    ''' </summary>
    Private Sub txtRSSSource_DragDrop(ByVal sender As Object, ByVal e As System.Windows.Forms.DragEventArgs) Handles txtRSSSource.DragDrop
        If e.Data.GetDataPresent(DataFormats.StringFormat) Then
            Me.txtRSSSource.Text = e.Data.GetData(DataFormats.StringFormat).ToString
        ElseIf e.Data.GetDataPresent(DataFormats.FileDrop) Then
            Dim DropItems As Object = e.Data.GetData(DataFormats.FileDrop)
            ' FileDrop data is an array of paths, and late binding takes its first element.
            Dim DropItem As String = DropItems(0)
            Dim objStream As StreamReader
            Dim sLine As String
            Dim sURL As String
            ' UCase makes the extension test case-blind, so feed.url and FEED.URL both match.
            If UCase(Microsoft.VisualBasic.Right(DropItem, 4)) = ".URL" Then
                objStream = New StreamReader(CStr(e.Data.GetData(DataFormats.FileDrop)(0)))
                sLine = objStream.ReadLine
                sURL = ""
                While Not sLine Is Nothing
                    ' Len > 4 skips a bare URL= line with nothing after it. If that is the only
                    ' such line, sURL stays empty and the message below is shown.
                    If Len(sLine) > 4 AndAlso UCase(Microsoft.VisualBasic.Left(sLine, 4)) = "URL=" Then
                        sURL = Microsoft.VisualBasic.Mid(sLine, 5)
                    End If
                    sLine = objStream.ReadLine
                End While
                objStream.Close()
                If sURL <> "" Then
                    Me.txtRSSSource.Text = sURL
                Else
                    MessageBox.Show("That link does not appear to contain a URL.  Sorry.", "No URL found.", MessageBoxButtons.OK)
                End If
            ElseIf UCase(Microsoft.VisualBasic.Right(DropItem, 4)) = ".LNK" Then
                MessageBox.Show("You have dragged a link to a program.  The Aggregator cannot use it.", "Inappropriate drop", MessageBoxButtons.OK)
            Else
                Me.txtRSSSource.Text = DropItem
            End If
        End If
    End Sub

    ''' <summary>
    ''' Only text and file drops are accepted, with the Copy effect, so a drop is allowed only for
    ''' the two kinds that the DragDrop handler reads.
    ''' </summary>
    Private Sub txtRSSSource_DragEnter(ByVal sender As Object, ByVal e As System.Windows.Forms.DragEventArgs) Handles txtRSSSource.DragEnter
        If e.Data.GetDataPresent(DataFormats.StringFormat) Then
            e.Effect = DragDropEffects.Copy
        ElseIf e.Data.GetDataPresent(DataFormats.FileDrop) Then
            e.Effect = DragDropEffects.Copy
        Else
            e.Effect = DragDropEffects.None
        End If
    End Sub

    ''' <summary>
    ''' Cancelling when UpdateChannelSettings fails stops focus leaving the channel panel until the
    ''' entry is put right.
    ''' </summary>
    Private Sub pnlChannels_Validating(ByVal sender As Object, ByVal e As System.ComponentModel.CancelEventArgs) Handles pnlChannels.Validating
        If Not UpdateChannelSettings() Then e.Cancel = True
    End Sub

    Private Sub ChannelList_SelectedIndexChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles ChannelList.SelectedIndexChanged
        ShowChannelDetail()
    End Sub

    ''' <summary>
    ''' Loads the newly selected tab from xmlSettings: index 0 General, 1 Alert, 2 Channels, 3
    ''' channel order and 4 Proxy. Each branch also sets the help topic that btnHelp_Click opens.
    ''' Elements read without an Is Nothing test must exist in the file; only the tested ones are
    ''' optional.
    ''' </summary>
    Private Sub TabControl_SelectedIndexChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles TabControl.SelectedIndexChanged
        If TabControl.SelectedIndex = 0 Then
            With xmlSettings.DocumentElement

                FixFPU()

                ' Colours are stored as a number string with no alpha byte, and adding &HFF000000
                ' makes the sample opaque. For example, "&HFF0000" is 16711680; adding -16777216
                ' gives -65536, which is ARGB FF FF 00 00, opaque red.
                sMainTextColour = .SelectSingleNode("MainWindow/TextColour").InnerText
                pnlMainFontCol.BackColor = Color.FromArgb(CInt(sMainTextColour) + &HFF000000)

                sMainFont = .SelectSingleNode("MainWindow/Font").InnerText
                ' Val reads a dot as the decimal point in any locale, so a stored 10.5 comes back
                ' as 10.5.
                sinMainFontSize = Val(.SelectSingleNode("MainWindow/FontSize").InnerText)
                blnMainFontBold = .SelectSingleNode("MainWindow/FontBold").InnerText = "1"
                blnMainFontItalic = .SelectSingleNode("MainWindow/FontItalic").InnerText = "1"
                Dim famFont As New FontFamily(sMainFont)
                ' sty starts at Regular, which is 0. Bold is 1 and Italic is 2, so adding both
                ' gives 3, bold italic.
                Dim sty As FontStyle
                If blnMainFontBold Then sty = sty + FontStyle.Bold
                If blnMainFontItalic Then sty = sty + FontStyle.Italic
                Me.btnMainFont.Font = New Font(famFont, sinMainFontSize, sty, GraphicsUnit.Point)

                ' EncryptionOption 1 selects rbNoEncryption, 2 selects rbInternalEncryption, and
                ' any other value selects the user's own password. That password is written into
                ' both boxes so they match on save. Once 2 or 3 is stored, rbNoEncryption is
                ' disabled, so this dialog can't switch back to 1.
                If .SelectSingleNode("EncryptionOption").InnerText = "1" Then
                    rbNoEncryption.Checked = True
                    capEncryptionPassword.Enabled = False
                    txtEncryptionPassword.Enabled = False
                    txtEncryptionPassword2.Enabled = False
                ElseIf .SelectSingleNode("EncryptionOption").InnerText = "2" Then
                    rbNoEncryption.Enabled = False
                    rbInternalEncryption.Checked = True
                    capEncryptionPassword.Enabled = False
                    txtEncryptionPassword.Enabled = False
                    txtEncryptionPassword2.Enabled = False
                Else
                    rbNoEncryption.Enabled = False
                    rbExternalEncryption.Checked = True
                    capEncryptionPassword.Enabled = True
                    txtEncryptionPassword.Enabled = True
                    txtEncryptionPassword2.Enabled = True
                    txtEncryptionPassword.Text = .SelectSingleNode("EncryptionPassword").InnerText
                    txtEncryptionPassword2.Text = .SelectSingleNode("EncryptionPassword").InnerText
                End If

                ' The stored text must be a whole number within the up-down control's range.
                nupdInactivityInterval.Value = CLng(.SelectSingleNode("InactivityInterval").InnerText)

                If .SelectSingleNode("UseExternalBrowser").InnerText = "1" Then
                    cbUseExternalBrowser.Checked = True
                Else
                    cbUseExternalBrowser.Checked = False
                End If

                If .SelectSingleNode("AutoTrack").InnerText = "1" Then
                    cbAutoTrack.Checked = True
                Else
                    cbAutoTrack.Checked = False
                End If

                If .SelectSingleNode("AutoIgnore").InnerText = "1" Then
                    cbAutoIgnore.Checked = True
                Else
                    cbAutoIgnore.Checked = False
                End If

                If .SelectSingleNode("Randomise").InnerText = "1" Then
                    cbRandomise.Checked = True
                Else
                    cbRandomise.Checked = False
                End If

                ' These three flags count as on when their element exists, whatever its text;
                ' SetFlagNode writes them the same way.
                If .SelectSingleNode("Minimise") Is Nothing Then
                    cbMinimise.Checked = False
                Else
                    cbMinimise.Checked = True
                End If

                If .SelectSingleNode("DisableScriptCheck") Is Nothing Then
                    cbDisableScriptCheck.Checked = False
                Else
                    cbDisableScriptCheck.Checked = True
                End If

                If .SelectSingleNode("DisableDoubleRunningCheck") Is Nothing Then
                    cbDisableDoubleRunningCheck.Checked = False
                Else
                    cbDisableDoubleRunningCheck.Checked = True
                End If

                ' Auto start shows as ticked when the shortcut is in this user's Startup folder or
                ' in an all-users folder. The all-users path is made by putting All Users in place
                ' of the user name within this user's Startup path. That second test runs only
                ' when a user name is known.
                If File.Exists(Path.Combine(Environment.GetFolderPath(Environment.SpecialFolder.Startup), "WELTENOR RSS Aggregator.lnk")) OrElse _
                Environment.UserName <> "" AndAlso File.Exists(Path.Combine(Environment.GetFolderPath(Environment.SpecialFolder.Startup).Replace(Environment.UserName, "All Users"), "WELTENOR RSS Aggregator.lnk")) Then
                    cbAutoStart.Checked = True
                Else
                    cbAutoStart.Checked = False
                End If

                ' No DownloadControl element means enclosures are ignored. With the element
                ' present, a State of Auto selects download all, and any other or missing State
                ' selects manual.
                If .SelectSingleNode("DownloadControl") Is Nothing Then
                    rbDownloadNone.Checked = True
                Else
                    With .SelectSingleNode("DownloadControl")
                        If Not .SelectSingleNode("BitTorrentCommand") Is Nothing Then
                            txtBitTorrent.Text = .SelectSingleNode("BitTorrentCommand").InnerText
                        Else
                            txtBitTorrent.Text = ""
                        End If

                        If (Not .SelectSingleNode("State") Is Nothing) AndAlso (.SelectSingleNode("State").InnerText = "Auto") Then
                            rbDownloadNone.Checked = False
                            rbDownloadAll.Checked = True
                        Else
                            rbDownloadNone.Checked = False
                            rbDownloadManual.Checked = True
                        End If

                        If Not .SelectSingleNode("ImmediateLimit") Is Nothing Then
                            ' ImmediateLimit is held 1024 times larger than it is shown. For
                            ' example, 2097152 shows as 2048, while 1536 gives 1.5, which CLng
                            ' rounds to the even value 2.
                            nupdImmediateLimit.Value = CLng(CLng(.SelectSingleNode("ImmediateLimit").InnerText) / 1024)
                        Else
                            nupdImmediateLimit.Value = 0
                        End If

                        ' Both time limits are optional; when they are absent, the combo boxes
                        ' keep whatever text they already had.
                        If Not .SelectSingleNode("TimeLimitFrom") Is Nothing Then
                            cbTimeLimit1.Text = .SelectSingleNode("TimeLimitFrom").InnerText
                        End If

                        If Not .SelectSingleNode("TimeLimitTo") Is Nothing Then
                            cbTimeLimit2.Text = .SelectSingleNode("TimeLimitTo").InnerText
                        End If

                        If Not .SelectSingleNode("Directory") Is Nothing Then
                            txtDownloadDir.Text = .SelectSingleNode("Directory").InnerText
                        Else
                            txtDownloadDir.Text = ""
                        End If

                    End With
                End If
            End With
            HelpProvider.SetHelpKeyword(Me, "GeneralSettings.htm")
        ElseIf TabControl.SelectedIndex = 1 Then

            FixFPU()
            With xmlSettings.DocumentElement

                ' DisableAlerts and DisableNormalAlerts are presence flags, written back by
                ' SetFlagNode.
                If .SelectSingleNode("DisableAlerts") Is Nothing Then
                    cbAlertDisable.Checked = False
                Else
                    cbAlertDisable.Checked = True
                End If

                If .SelectSingleNode("DisableNormalAlerts") Is Nothing Then
                    cbDisableNormalAlerts.Checked = False
                Else
                    cbDisableNormalAlerts.Checked = True
                End If

                ' The three alert styles are read the same way. Colours become opaque panel
                ' colours, font details go into the form fields that the Test buttons and
                ' SaveStyle use, and opacity is a percentage.
                sNormWindowColour = .SelectSingleNode("NormalAlert/WindowColour").InnerText
                pnlNormWinCol.BackColor = Color.FromArgb(CInt(sNormWindowColour) + &HFF000000)
                sNormTextColour = .SelectSingleNode("NormalAlert/TextColour").InnerText
                pnlNormFontCol.BackColor = Color.FromArgb(CInt(sNormTextColour) + &HFF000000)
                sNormFont = .SelectSingleNode("NormalAlert/Font").InnerText
                sinNormFontSize = Val(.SelectSingleNode("NormalAlert/FontSize").InnerText)
                blnNormFontBold = .SelectSingleNode("NormalAlert/FontBold").InnerText = "1"
                blnNormFontItalic = .SelectSingleNode("NormalAlert/FontItalic").InnerText = "1"
                Dim famFont As New FontFamily(sNormFont)
                Dim sty As FontStyle
                If blnNormFontBold Then sty = sty + FontStyle.Bold
                If blnNormFontItalic Then sty = sty + FontStyle.Italic
                Me.btnNormFont.Font = New Font(famFont, sinNormFontSize, sty, GraphicsUnit.Point)
                nupdNormOpacity.Value = CInt(.SelectSingleNode("NormalAlert/Opacity").InnerText)

                sFlashWindowColour = .SelectSingleNode("FlashAlert/WindowColour").InnerText
                pnlFlashWinCol.BackColor = Color.FromArgb(CInt(sFlashWindowColour) + &HFF000000)
                sFlashTextColour = .SelectSingleNode("FlashAlert/TextColour").InnerText
                pnlFlashFontCol.BackColor = Color.FromArgb(CInt(sFlashTextColour) + &HFF000000)
                sFlashFont = .SelectSingleNode("FlashAlert/Font").InnerText
                sinFlashFontSize = Val(.SelectSingleNode("FlashAlert/FontSize").InnerText)
                blnFlashFontBold = .SelectSingleNode("FlashAlert/FontBold").InnerText = "1"
                blnFlashFontItalic = .SelectSingleNode("FlashAlert/FontItalic").InnerText = "1"
                famFont = New FontFamily(sFlashFont)
                ' sty must return to 0 before it is reused. Otherwise the previous style's bits
                ' carry over, and adding Bold (1) to a bold style would give 2, which is Italic.
                sty = 0
                If blnFlashFontBold Then sty = sty + FontStyle.Bold
                If blnFlashFontItalic Then sty = sty + FontStyle.Italic
                Me.btnFlashFont.Font = New Font(famFont, sinFlashFontSize, sty, GraphicsUnit.Point)
                nupdFlashOpacity.Value = CInt(.SelectSingleNode("FlashAlert/Opacity").InnerText)

                sDownloadWindowColour = .SelectSingleNode("DownloadAlert/WindowColour").InnerText
                pnlDownloadWinCol.BackColor = Color.FromArgb(CInt(sDownloadWindowColour) + &HFF000000)
                sDownloadTextColour = .SelectSingleNode("DownloadAlert/TextColour").InnerText
                pnlDownloadFontCol.BackColor = Color.FromArgb(CInt(sDownloadTextColour) + &HFF000000)
                sDownloadFont = .SelectSingleNode("DownloadAlert/Font").InnerText
                sinDownloadFontSize = Val(.SelectSingleNode("DownloadAlert/FontSize").InnerText)
                blnDownloadFontBold = .SelectSingleNode("DownloadAlert/FontBold").InnerText = "1"
                blnDownloadFontItalic = .SelectSingleNode("DownloadAlert/FontItalic").InnerText = "1"
                famFont = New FontFamily(sDownloadFont)
                sty = 0
                If blnDownloadFontBold Then sty = sty + FontStyle.Bold
                If blnDownloadFontItalic Then sty = sty + FontStyle.Italic
                Me.btnDownloadFont.Font = New Font(famFont, sinDownloadFontSize, sty, GraphicsUnit.Point)
                nupdDownloadOpacity.Value = CInt(.SelectSingleNode("DownloadAlert/Opacity").InnerText)

                ' Values 1 to 3 pick their buttons, and any other value, including 4, means bottom
                ' right, matching ChosenPosition.
                Dim sPosition As String = .SelectSingleNode("AlertPosition").InnerText
                If sPosition = "1" Then
                    rbTopLeft.Checked = True
                ElseIf sPosition = "2" Then
                    rbTopRight.Checked = True
                ElseIf sPosition = "3" Then
                    rbBottomLeft.Checked = True
                Else
                    rbBottomRight.Checked = True
                End If

                ' BeepOnAlert 0 is silent and 1 is a beep. Any other value means a sound file, and
                ' only in that case are the file caption and picker shown.
                Dim sBeep As String = .SelectSingleNode("BeepOnAlert").InnerText
                If sBeep = "0" Then
                    rbNoSound.Checked = True
                    capSoundFile.Visible = False
                    btnSelectSound.Visible = False
                ElseIf sBeep = "1" Then
                    rbBeep.Checked = True
                    capSoundFile.Visible = False
                    btnSelectSound.Visible = False
                Else
                    rbSelect.Checked = True
                    capSoundFile.Visible = True
                    btnSelectSound.Visible = True
                    If Not .SelectSingleNode("SoundFile") Is Nothing Then
                        capSoundFile.Text = .SelectSingleNode("SoundFile").InnerText
                    Else
                        capSoundFile.Text = ""
                    End If
                End If

                If Not .SelectSingleNode("AlertMargin") Is Nothing Then
                    nupdAlertMargin.Value = CLng(.SelectSingleNode("AlertMargin").InnerText)
                Else
                    nupdAlertMargin.Value = 0
                End If

                ' This flag is inverted: the 3D effect box is ticked when DisableVista3D is
                ' absent.
                If .SelectSingleNode("DisableVista3D") Is Nothing Then
                    cbVistaEffect.Checked = True
                Else
                    cbVistaEffect.Checked = False
                End If

            End With
            HelpProvider.SetHelpKeyword(Me, "AlertSettings.htm")
        ElseIf TabControl.SelectedIndex = 2 Then
            Dim xmlChannels As XmlNode
            Dim xmlChannel As XmlNode
            ' A missing Channels element ends the application rather than showing an empty list.
            xmlChannels = xmlSettings.DocumentElement.SelectSingleNode("Channels")
            If xmlChannels Is Nothing Then
                MessageBox.Show("Settings file appears corrupt.  Channels node is missing.  Cannot load settings.", "Settings problem", MessageBoxButtons.OK)
                Application.Exit()
                Exit Sub
            End If
            ChannelList.Items.Clear()
            ChannelList.BeginUpdate()
            ' Every child of Channels is listed by its Title attribute through PlainText, so list
            ' index i is child i, and the move buttons rely on that order. Setting SelectedIndex
            ' inside the loop selects the first entry once one exists; an empty Channels element
            ' leaves nothing selected.
            For Each xmlChannel In xmlChannels.ChildNodes
                ChannelList.Items.Add(PlainText(xmlChannel.Attributes("Title").Value))
                ChannelList.SelectedIndex = 0
            Next
            ChannelList.EndUpdate()
            ShowChannelDetail()
            HelpProvider.SetHelpKeyword(Me, "ChannelSettings.htm")
        ElseIf TabControl.SelectedIndex = 3 Then
            Dim xmlChannels As XmlNode
            Dim xmlChannel As XmlNode
            xmlChannels = xmlSettings.DocumentElement.SelectSingleNode("Channels")
            If xmlChannels Is Nothing Then
                MessageBox.Show("Settings file appears corrupt.  Channels node is missing.  Cannot load settings.", "Settings problem", MessageBoxButtons.OK)
                Application.Exit()
                Exit Sub
            End If
            ' Same fill as the Channels tab, but into the order list that the move buttons work
            ' on.
            ChannelList2.Items.Clear()
            ChannelList2.BeginUpdate()
            For Each xmlChannel In xmlChannels.ChildNodes
                ChannelList2.Items.Add(PlainText(xmlChannel.Attributes("Title").Value))
                ChannelList2.SelectedIndex = 0
            Next
            ChannelList2.EndUpdate()
            HelpProvider.SetHelpKeyword(Me, "ChannelSequence.htm")
        ElseIf TabControl.SelectedIndex = 4 Then
            Dim xmlProxy As XmlNode
            xmlProxy = xmlSettings.DocumentElement.SelectSingleNode("Proxy")
            ' Every proxy element read here must exist. ProxyId and ProxyPassword are read only
            ' for authentication 3, the provided credentials.
            txtProxyAddress.Text = xmlProxy.SelectSingleNode("Address").InnerText
            txtProxyPort.Text = xmlProxy.SelectSingleNode("Port").InnerText
            cbByPassProxy.Checked = xmlProxy.SelectSingleNode("ByPassLocal").InnerText = "1"
            Dim sUse As String = xmlProxy.SelectSingleNode("Use").InnerText
            ' Use 1 selects rbUseIE, 2 selects rbNoProxy, and any other value selects
            ' rbUseSettings; UpdateProxySettings writes the same codes.
            If sUse = "1" Then
                rbUseIE.Checked = True
            ElseIf sUse = "2" Then
                rbNoProxy.Checked = True
            Else
                rbUseSettings.Checked = True
            End If
            Dim sProxyAuth As String = xmlProxy.SelectSingleNode("ProxyAuthentication").InnerText
            If sProxyAuth = "1" Then
                rbNoAuth.Checked = True
            ElseIf sProxyAuth = "2" Then
                rbWindowsAuth.Checked = True
            Else
                rbUseProvided.Checked = True
                txtProxyUserId.Text = xmlProxy.SelectSingleNode("ProxyId").InnerText
                txtProxyPassword.Text = xmlProxy.SelectSingleNode("ProxyPassword").InnerText
            End If
            HelpProvider.SetHelpKeyword(Me, "ProxySettings.htm")
        End If
    End Sub

    Private Sub btnDone_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnDone.Click
        blnFormClosing = True
        Me.Close()
    End Sub

    ''' <summary>
    ''' Moves the selected channel one place up in xmlSettings, then rebuilds the order list from
    ''' the document. XPath positions start at 1, so list index i is Channel[i+1], and the node is
    ''' inserted before Channel[i]. For example, index 2 moves Channel[3] before Channel[2], and the
    ''' selection follows it to index 1. InsertBefore removes a node that is already in the tree
    ''' from its old place first.
    ''' </summary>
    Private Sub btnMoveUp_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnMoveUp.Click
        Dim xmlChannels As XmlNode
        Dim xmlChannel As XmlNode
        Dim xmlMovedChannel As XmlNode
        Dim iSelectedIndex As Integer
        ' The top entry has nowhere to move up to.
        If ChannelList2.SelectedIndex = 0 Then Exit Sub
        iSelectedIndex = ChannelList2.SelectedIndex
        ' These paths count only Channel elements, while the list counts every child of Channels,
        ' so the two agree only while every child is a Channel.
        xmlMovedChannel = xmlSettings.DocumentElement.SelectSingleNode("Channels/Channel[" & Format(ChannelList2.SelectedIndex + 1, "#0") & "]")
        xmlSettings.DocumentElement.SelectSingleNode("Channels").InsertBefore(xmlMovedChannel, xmlSettings.DocumentElement.SelectSingleNode("Channels/Channel[" & Format(ChannelList2.SelectedIndex, "#0") & "]"))
        xmlChannels = xmlSettings.DocumentElement.SelectSingleNode("Channels")
        ChannelList2.Items.Clear()
        ChannelList2.BeginUpdate()
        For Each xmlChannel In xmlChannels.ChildNodes
            ChannelList2.Items.Add(PlainText(xmlChannel.Attributes("Title").Value))
        Next
        ChannelList2.EndUpdate()
        ' Clear drops the selection, so it is restored by hand one place higher.
        ChannelList2.SelectedIndex = iSelectedIndex - 1
    End Sub

    ''' <summary>
    ''' Mirror of btnMoveUp_Click: Channel[i+1] is inserted after Channel[i+2]. For example, index 0
    ''' moves Channel[1] after Channel[2], and the selection moves to index 1.
    ''' </summary>
    Private Sub btnMoveDown_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnMoveDown.Click
        Dim xmlChannels As XmlNode
        Dim xmlChannel As XmlNode
        Dim xmlMovedChannel As XmlNode
        Dim iSelectedIndex As Integer
        ' The last entry has nowhere to move down to.
        If ChannelList2.SelectedIndex = ChannelList2.Items.Count - 1 Then Exit Sub
        iSelectedIndex = ChannelList2.SelectedIndex
        xmlMovedChannel = xmlSettings.DocumentElement.SelectSingleNode("Channels/Channel[" & Format(ChannelList2.SelectedIndex + 1, "#0") & "]")
        xmlSettings.DocumentElement.SelectSingleNode("Channels").InsertAfter(xmlMovedChannel, xmlSettings.DocumentElement.SelectSingleNode("Channels/Channel[" & Format(ChannelList2.SelectedIndex + 2, "#0") & "]"))
        xmlChannels = xmlSettings.DocumentElement.SelectSingleNode("Channels")
        ChannelList2.Items.Clear()
        ChannelList2.BeginUpdate()
        For Each xmlChannel In xmlChannels.ChildNodes
            ChannelList2.Items.Add(PlainText(xmlChannel.Attributes("Title").Value))
        Next
        ChannelList2.EndUpdate()
        ChannelList2.SelectedIndex = iSelectedIndex + 1
    End Sub

    Private Sub frmSettings_Closed(ByVal sender As Object, ByVal e As System.EventArgs) Handles Me.Closed
        ' Saving happens on Closed, so it runs on every close path, including the Cancel buttons.
        SaveSettings()
    End Sub

    ''' <summary>
    ''' The dialog starts from the stored value, which has no alpha byte. The choice is kept as
    ''' "&amp;H" plus the hex that RemoveAChannel returns, and the sample is shown opaque as in the
    ''' tab load.
    ''' </summary>
    Private Sub btnNormWinCol_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnNormWinCol.Click
        Dim dlgColour As New ColorDialog()
        dlgColour.AllowFullOpen = True
        dlgColour.ShowHelp = True
        dlgColour.Color = Color.FromArgb(CInt(sNormWindowColour))
        If dlgColour.ShowDialog = DialogResult.OK Then
            sNormWindowColour = "&H" & RemoveAChannel(Hex(dlgColour.Color.ToArgb))
            pnlNormWinCol.BackColor = Color.FromArgb(CInt(sNormWindowColour) + &HFF000000)
        End If
        dlgColour.Dispose()
    End Sub

    Private Sub btnDownloadWinCol_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnDownloadWinCol.Click
        Dim dlgColour As New ColorDialog()
        dlgColour.AllowFullOpen = True
        dlgColour.ShowHelp = True
        dlgColour.Color = Color.FromArgb(CInt(sDownloadWindowColour))
        If dlgColour.ShowDialog = DialogResult.OK Then
            sDownloadWindowColour = "&H" & RemoveAChannel(Hex(dlgColour.Color.ToArgb))
            pnlDownloadWinCol.BackColor = Color.FromArgb(CInt(sDownloadWindowColour) + &HFF000000)
        End If
        dlgColour.Dispose()
    End Sub

    ''' <summary>
    ''' Cancel on the remaining tab, which closes the same way as btnCancel_Click.
    ''' </summary>
    Private Sub btnCancel2_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnCancel2.Click
        blnFormClosing = True
        Me.Close()
    End Sub

    ''' <summary>
    ''' Each tab has its own Save button that calls that tab's Update function, and the dialog stays
    ''' open when that function returns False.
    ''' </summary>
    Private Sub btnSaveExit4_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnSaveExit4.Click
        If UpdateGeneralSettings() Then
            blnFormClosing = True
            Me.Close()
        End If
    End Sub

    Private Sub btnSaveExit2_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnSaveExit2.Click
        If UpdateAlertSettings() Then
            blnFormClosing = True
            Me.Close()
        End If
    End Sub

    Private Sub btnSaveExit3_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnSaveExit3.Click
        If UpdateProxySettings() Then
            blnFormClosing = True
            Me.Close()
        End If
    End Sub

    ''' <summary>
    ''' Leaving a tab panel writes its controls into xmlSettings through its Update function, and a
    ''' False result cancels the focus change.
    ''' </summary>
    Private Sub pnlGeneral_Validating(ByVal sender As Object, ByVal e As System.ComponentModel.CancelEventArgs) Handles pnlGeneral.Validating
        If Not UpdateGeneralSettings() Then e.Cancel = True
    End Sub

    Private Sub pnlAlert_Validating(ByVal sender As Object, ByVal e As System.ComponentModel.CancelEventArgs) Handles pnlAlert.Validating
        If Not UpdateAlertSettings() Then e.Cancel = True
    End Sub

    Private Sub pnlProxy_Validating(ByVal sender As Object, ByVal e As System.ComponentModel.CancelEventArgs) Handles pnlProxy.Validating
        If Not UpdateProxySettings() Then e.Cancel = True
    End Sub

    ''' <summary>
    ''' Writes the General tab back into xmlSettings, the mirror of its load code, and refreshes the
    ''' globals that frmNotify sets from it. FALSE keeps the dialog open for a correction.
    ''' </summary>
    Public Function UpdateGeneralSettings() As Boolean
        ' Once a close has started, nothing is written, and True lets the close go on.
        If blnFormClosing Then Return True
        Dim strResponse As String = ""
        Dim xmn As XmlNode = xmlSettings.DocumentElement
        ' With the user's own password, an empty password or two boxes that differ stop the update
        ' before anything is written.
        If rbExternalEncryption.Checked AndAlso (txtEncryptionPassword.Text = "" OrElse txtEncryptionPassword.Text <> txtEncryptionPassword2.Text) Then
            MessageBox.Show("Enter the same encryption password in both boxes.", _
                "Encryption password", MessageBoxButtons.OK, MessageBoxIcon.Error)
            txtEncryptionPassword.Focus()
            Return False
        End If

        ' The main window style is written first, without window colour or opacity.
        SaveStyle("MainWindow", sMainTextColour, sMainFont, sinMainFontSize, blnMainFontBold, blnMainFontItalic)

        If rbExternalEncryption.Checked Then
            ' frmPasswordEntry checks the password typed at start against this value.
            If Not Encrypt("Jordan Blake" & txtEncryptionPassword.Text, strResponse, txtEncryptionPassword.Text) Then
                MessageBox.Show("Problem encrypting the password.  Problem is: " & strResponse, _
                "Encryption problem", MessageBoxButtons.OK)
                Return False
            End If
            ' SettingNode adds these two elements when the file lacks them, but EncryptionOption
            ' must already exist.
            SettingNode(xmn, "EncryptedEncryptionPassword").InnerText = strResponse
            SettingNode(xmn, "EncryptionPassword").InnerText = txtEncryptionPassword.Text
            ' EncryptionOption is written before EncryptPasswords runs, because EncryptPasswords
            ' picks its key from this value.
            xmn.SelectSingleNode("EncryptionOption").InnerText = "3"
        ElseIf rbInternalEncryption.Checked Then
            xmn.SelectSingleNode("EncryptionOption").InnerText = "2"
        Else
            xmn.SelectSingleNode("EncryptionOption").InnerText = "1"
        End If
        ' When this fails, the style and encryption choice above are already in xmlSettings, but
        ' the settings below are not.
        If Not EncryptPasswords() Then Return False

        xmn.SelectSingleNode("InactivityInterval").InnerText = CStr(nupdInactivityInterval.Value)
        ' IIf returns an Object, and assigning it to InnerText turns it back into the string "1"
        ' or "0".
        xmn.SelectSingleNode("UseExternalBrowser").InnerText = IIf(cbUseExternalBrowser.Checked, "1", "0")
        xmn.SelectSingleNode("AutoTrack").InnerText = IIf(cbAutoTrack.Checked, "1", "0")
        xmn.SelectSingleNode("AutoIgnore").InnerText = IIf(cbAutoIgnore.Checked, "1", "0")
        xmn.SelectSingleNode("Randomise").InnerText = IIf(cbRandomise.Checked, "1", "0")
        SetFlagNode(xmn, "Minimise", cbMinimise.Checked)
        SetFlagNode(xmn, "DisableScriptCheck", cbDisableScriptCheck.Checked)
        SetFlagNode(xmn, "DisableDoubleRunningCheck", cbDisableDoubleRunningCheck.Checked)

        ' Unticking removes the user's Startup shortcut; the installer makes it.
        If Not cbAutoStart.Checked Then
            Try
                File.Delete(Path.Combine(Environment.GetFolderPath(Environment.SpecialFolder.Startup), "WELTENOR RSS Aggregator.lnk"))
            Catch ex As Exception
            End Try
        End If

        ' Ignoring enclosures removes DownloadControl with all its children, which is exactly what
        ' the load code takes as that choice.
        If rbDownloadNone.Checked Then
            SetFlagNode(xmn, "DownloadControl", False)
        Else
            Dim xmnDownload As XmlNode = SettingNode(xmn, "DownloadControl")
            SettingNode(xmnDownload, "BitTorrentCommand").InnerText = txtBitTorrent.Text
            SettingNode(xmnDownload, "State").InnerText = IIf(rbDownloadAll.Checked, "Auto", "Manual")
            ' The stored value is 1024 times the shown one, so 2048 is written as 2097152.
            SettingNode(xmnDownload, "ImmediateLimit").InnerText = CStr(nupdImmediateLimit.Value * 1024)
            ' WithinTimeLimit reads both ends of the window together.
            SetFlagNode(xmnDownload, "TimeLimitFrom", cbTimeLimit1.SelectedIndex > 0 AndAlso cbTimeLimit2.SelectedIndex > 0)
            SetFlagNode(xmnDownload, "TimeLimitTo", cbTimeLimit1.SelectedIndex > 0 AndAlso cbTimeLimit2.SelectedIndex > 0)
            ' Both elements were just added or removed together, so testing one of them is enough.
            If Not xmnDownload.SelectSingleNode("TimeLimitFrom") Is Nothing Then
                xmnDownload.SelectSingleNode("TimeLimitFrom").InnerText = cbTimeLimit1.Text
                xmnDownload.SelectSingleNode("TimeLimitTo").InnerText = cbTimeLimit2.Text
            End If
            SettingNode(xmnDownload, "Directory").InnerText = txtDownloadDir.Text
        End If

        ' These globals are set last, so they change only after every write above has succeeded.
        useExternalBrowser = cbUseExternalBrowser.Checked
        disableScriptCheck = cbDisableScriptCheck.Checked
        allowAutomaticDownloads = rbDownloadAll.Checked
        Return True
    End Function

    ''' <summary>
    ''' Writes the Alert settings tab back into xmlSettings, the mirror of its load code, and
    ''' refreshes the globals that frmNotify sets from it.
    ''' </summary>
    Public Function UpdateAlertSettings() As Boolean
        If blnFormClosing Then Return True
        Dim xmn As XmlNode = xmlSettings.DocumentElement
        ' Flag elements are added or removed to match the same presence test the Alert tab load
        ' uses.
        SetFlagNode(xmn, "DisableAlerts", cbAlertDisable.Checked)
        SetFlagNode(xmn, "DisableNormalAlerts", cbDisableNormalAlerts.Checked)
        SaveStyle("NormalAlert", sNormTextColour, sNormFont, sinNormFontSize, blnNormFontBold, blnNormFontItalic, sNormWindowColour, nupdNormOpacity.Value)
        SaveStyle("FlashAlert", sFlashTextColour, sFlashFont, sinFlashFontSize, blnFlashFontBold, blnFlashFontItalic, sFlashWindowColour, nupdFlashOpacity.Value)
        SaveStyle("DownloadAlert", sDownloadTextColour, sDownloadFont, sinDownloadFontSize, blnDownloadFontBold, blnDownloadFontItalic, sDownloadWindowColour, nupdDownloadOpacity.Value)
        xmn.SelectSingleNode("AlertPosition").InnerText = CStr(ChosenPosition())
        ' The nested IIf gives 0 for no sound, 1 for a beep and 2 otherwise; the load code treats
        ' any value other than 0 and 1 as a sound file.
        xmn.SelectSingleNode("BeepOnAlert").InnerText = IIf(rbNoSound.Checked, "0", IIf(rbBeep.Checked, "1", "2"))
        ' SoundFile is left in place when another sound option is chosen, so the path reappears if
        ' the file option is picked again.
        If rbSelect.Checked Then SettingNode(xmn, "SoundFile").InnerText = capSoundFile.Text
        SettingNode(xmn, "AlertMargin").InnerText = CStr(nupdAlertMargin.Value)
        ' This flag is stored inverted: the element exists when the 3D box is unticked.
        SetFlagNode(xmn, "DisableVista3D", Not cbVistaEffect.Checked)

        suppressAlerts = cbAlertDisable.Checked
        suppressNormalAlerts = cbDisableNormalAlerts.Checked
        alertMargin = nupdAlertMargin.Value
        disableVista3D = Not cbVistaEffect.Checked
        Return True
    End Function

    ''' <summary>
    ''' Writes the Proxy server tab back into xmlSettings, the mirror of its load code.
    ''' </summary>
    Public Function UpdateProxySettings() As Boolean
        If blnFormClosing Then Return True
        Dim xmlProxy As XmlNode = xmlSettings.DocumentElement.SelectSingleNode("Proxy")
        xmlProxy.SelectSingleNode("Address").InnerText = txtProxyAddress.Text
        xmlProxy.SelectSingleNode("Port").InnerText = txtProxyPort.Text
        xmlProxy.SelectSingleNode("ByPassLocal").InnerText = IIf(cbByPassProxy.Checked, "1", "0")
        ' The codes 1, 2 and 3 are the ones the Proxy tab load reads, and any selection other than
        ' the first two writes 3.
        xmlProxy.SelectSingleNode("Use").InnerText = IIf(rbUseIE.Checked, "1", IIf(rbNoProxy.Checked, "2", "3"))
        xmlProxy.SelectSingleNode("ProxyAuthentication").InnerText = IIf(rbNoAuth.Checked, "1", IIf(rbWindowsAuth.Checked, "2", "3"))
        ' Credentials are written only for provided authentication; other choices leave any
        ' earlier values in the file.
        If rbUseProvided.Checked Then
            SettingNode(xmlProxy, "ProxyId").InnerText = txtProxyUserId.Text
            SettingNode(xmlProxy, "ProxyPassword").InnerText = txtProxyPassword.Text
        End If
        ' Ends by refreshing the encrypted copies so that a changed proxy password gets one; the
        ' result decides whether Save closes the dialog.
        Return EncryptPasswords()
    End Function

    ''' <summary>
    ''' Keeps an encrypted copy beside each clear channel and proxy password, with the key that
    ''' EncryptionOption names, where frmNotify and frmPasswordEntry decrypt them at start.
    ''' </summary>
    Private Function EncryptPasswords() As Boolean
        Dim strResponse As String = ""
        ' This key is used for option 2, and option 3 replaces it with the user's password below.
        Dim strKey As String = "ENCRYPTION_KEY_PLACEHOLDER"
        With xmlSettings.DocumentElement
            ' Option 1 keeps the passwords in clear only, and no encrypted copies are made.
            If .SelectSingleNode("EncryptionOption").InnerText = "1" Then Return True
            If .SelectSingleNode("EncryptionOption").InnerText = "3" Then strKey = .SelectSingleNode("EncryptionPassword").InnerText
            ' The union selects every channel Password and the proxy ProxyPassword. Each one gets
            ' a sibling named Encrypted plus its own name, EncryptedPassword or
            ' EncryptedProxyPassword, rebuilt from the clear text on every run.
            For Each nodPassword As XmlNode In .SelectNodes("Channels/Channel/Password | Proxy/ProxyPassword")
                If Not Encrypt(nodPassword.InnerText, strResponse, strKey) Then
                    MessageBox.Show("Problem encrypting the password.  Problem is: " & strResponse, _
                    "Encryption problem", MessageBoxButtons.OK)
                    ' Stops at the first failure, and copies already made in this run stay
                    ' updated.
                    Return False
                End If
                SettingNode(nodPassword.ParentNode, "Encrypted" & nodPassword.Name).InnerText = strResponse
            Next
        End With
        Return True
    End Function

    ''' <summary>
    ''' Returns the named child, adding it first where it is missing.
    ''' </summary>
    Private Function SettingNode(ByVal xmlParent As XmlNode, ByVal sName As String) As XmlNode
        ' The new element is created by xmlSettings, so the parent must belong to that document.
        ' When there are duplicates, the first match is used.
        If xmlParent.SelectSingleNode(sName) Is Nothing Then xmlParent.AppendChild(xmlSettings.CreateElement(sName))
        Return xmlParent.SelectSingleNode(sName)
    End Function

    ''' <summary>
    ''' Flags that are on when their element is there, whatever its text, as the load code reads them.
    ''' </summary>
    Private Sub SetFlagNode(ByVal xmlParent As XmlNode, ByVal sName As String, ByVal blnOn As Boolean)
        ' Turning a flag on keeps an existing element and its text, while turning it off removes
        ' only the first match.
        If blnOn Then
            SettingNode(xmlParent, sName)
        ElseIf Not xmlParent.SelectSingleNode(sName) Is Nothing Then
            xmlParent.RemoveChild(xmlParent.SelectSingleNode(sName))
        End If
    End Sub

    ''' <summary>
    ''' Writes one font and colour group as the load code reads it. The main window has no window
    ''' colour or opacity.
    ''' </summary>
    Private Sub SaveStyle(ByVal sGroup As String, ByVal sTextColour As String, ByVal sFont As String, ByVal sinSize As Single, ByVal blnBold As Boolean, ByVal blnItalic As Boolean, Optional ByVal sWindowColour As String = "", Optional ByVal decOpacity As Decimal = 0)
        ' The group element and every child written here must already exist, because
        ' SelectSingleNode doesn't add them the way SettingNode would.
        With xmlSettings.DocumentElement.SelectSingleNode(sGroup)
            .SelectSingleNode("TextColour").InnerText = sTextColour
            .SelectSingleNode("Font").InnerText = sFont
            ' Str keeps the decimal point that Val reads back.
            .SelectSingleNode("FontSize").InnerText = Str(sinSize).Trim
            .SelectSingleNode("FontBold").InnerText = IIf(blnBold, "1", "0")
            .SelectSingleNode("FontItalic").InnerText = IIf(blnItalic, "1", "0")
            ' An empty window colour marks the main window group, which skips both elements.
            If sWindowColour <> "" Then
                .SelectSingleNode("WindowColour").InnerText = sWindowColour
                .SelectSingleNode("Opacity").InnerText = CStr(decOpacity)
            End If
        End With
    End Sub

    ''' <summary>
    ''' 1 top left, 2 top right, 3 bottom left and 4 bottom right, as AlertPosition holds it.
    ''' </summary>
    Private Function ChosenPosition() As Integer
        If rbTopLeft.Checked Then Return 1
        If rbTopRight.Checked Then Return 2
        If rbBottomLeft.Checked Then Return 3
        Return 4
    End Function

    ''' <summary>
    ''' The font buttons: the FontDialog starts at the font the tab shows on the button.
    ''' </summary>
    Private Sub PickFont(ByVal btnFont As Button, ByRef sFont As String, ByRef sinSize As Single, ByRef blnBold As Boolean, ByRef blnItalic As Boolean)
        ' The dialog opens at the button's font, which the tab load built from the same stored
        ' values.
        FontDialog.Font = btnFont.Font
        If FontDialog.ShowDialog() = DialogResult.OK Then
            sFont = FontDialog.Font.Name
            ' SizeInPoints keeps the saved size in points, the unit the load code passes to
            ' GraphicsUnit.Point.
            sinSize = FontDialog.Font.SizeInPoints
            blnBold = FontDialog.Font.Bold
            blnItalic = FontDialog.Font.Italic
            ' Only bold and italic are kept for the button, matching what is saved, so underline
            ' or strikeout chosen in the dialog is dropped.
            btnFont.Font = New Font(FontDialog.Font.FontFamily, sinSize, FontDialog.Font.Style And (FontStyle.Bold Or FontStyle.Italic), GraphicsUnit.Point)
        End If
    End Sub

    Private Sub btnMainFont_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnMainFont.Click
        PickFont(btnMainFont, sMainFont, sinMainFontSize, blnMainFontBold, blnMainFontItalic)
    End Sub

    Private Sub btnNormFont_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnNormFont.Click
        PickFont(btnNormFont, sNormFont, sinNormFontSize, blnNormFontBold, blnNormFontItalic)
    End Sub

    Private Sub btnFlashFont_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnFlashFont.Click
        PickFont(btnFlashFont, sFlashFont, sinFlashFontSize, blnFlashFontBold, blnFlashFontItalic)
    End Sub

    Private Sub btnDownloadFont_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnDownloadFont.Click
        PickFont(btnDownloadFont, sDownloadFont, sinDownloadFontSize, blnDownloadFontBold, blnDownloadFontItalic)
    End Sub

    ''' <summary>
    ''' The colour buttons, as btnNormWinCol_Click: the choice is kept as an "&amp;H" hex string and
    ''' shown on the sample panel.
    ''' </summary>
    Private Sub PickColour(ByRef sColour As String, ByVal pnlSample As Panel)
        Dim dlgColour As New ColorDialog()
        dlgColour.AllowFullOpen = True
        dlgColour.ShowHelp = True
        ' The dialog starts from the stored number, which has no alpha bits.
        dlgColour.Color = Color.FromArgb(CInt(sColour))
        If dlgColour.ShowDialog = DialogResult.OK Then
            sColour = "&H" & RemoveAChannel(Hex(dlgColour.Color.ToArgb))
            ' The sample uses the same +&HFF000000 step as the tab load, so the shown colour
            ' matches what a reload would show.
            pnlSample.BackColor = Color.FromArgb(CInt(sColour) + &HFF000000)
        End If
        dlgColour.Dispose()
    End Sub

    Private Sub btnMainFontCol_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnMainFontCol.Click
        PickColour(sMainTextColour, pnlMainFontCol)
    End Sub

    Private Sub btnNormFontCol_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnNormFontCol.Click
        PickColour(sNormTextColour, pnlNormFontCol)
    End Sub

    Private Sub btnFlashFontCol_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnFlashFontCol.Click
        PickColour(sFlashTextColour, pnlFlashFontCol)
    End Sub

    Private Sub btnFlashWinCol_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnFlashWinCol.Click
        PickColour(sFlashWindowColour, pnlFlashWinCol)
    End Sub

    Private Sub btnDownloadFontCol_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnDownloadFontCol.Click
        PickColour(sDownloadTextColour, pnlDownloadFontCol)
    End Sub

    ''' <summary>
    ''' The Test buttons preview one alert style through frmTestForm, as frmVistaUpgrade does, with
    ''' the tab's position, margin and 3D choice.
    ''' </summary>
    Private Sub ShowTest(ByVal sText As String, ByVal sWindowColour As String, ByVal sTextColour As String, ByVal sFont As String, ByVal sinSize As Single, ByVal blnBold As Boolean, ByVal blnItalic As Boolean, ByVal decOpacity As Decimal)
        ' A new test form is created on each call and disposed after its modal display. Every
        ' shared test field is set before ShowDialog blocks.
        testForm = New frmTestForm
        ' Values come from the Alert tab's controls and fields as they stand, not from
        ' xmlSettings, so unsaved changes are previewed.
        testVista3DDisabled = Not cbVistaEffect.Checked
        testAlertPosition = ChosenPosition()
        testAlertMargin = nupdAlertMargin.Value
        testFont = sFont
        testFontSize = sinSize
        ' The up-down control holds opacity as a percentage, so 85 gives 0.85.
        testForm.Opacity = decOpacity / 100
        testFontBold = blnBold
        testFontItalic = blnItalic
        testTextColour = sTextColour
        testWindowColour = sWindowColour
        testText = sText
        testForm.ShowDialog()
        testForm.Dispose()
    End Sub

    Private Sub btnNormTest_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnNormTest.Click
        ShowTest("This is how a 'normal' alert will appear", sNormWindowColour, sNormTextColour, sNormFont, sinNormFontSize, blnNormFontBold, blnNormFontItalic, nupdNormOpacity.Value)
    End Sub

    Private Sub btnFlashTest_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnFlashTest.Click
        ShowTest("This is how a newsflash will appear", sFlashWindowColour, sFlashTextColour, sFlashFont, sinFlashFontSize, blnFlashFontBold, blnFlashFontItalic, nupdFlashOpacity.Value)
    End Sub

    Private Sub btnDownloadTest_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnDownloadTest.Click
        ShowTest("This is how a download alert will appear", sDownloadWindowColour, sDownloadTextColour, sDownloadFont, sinDownloadFontSize, blnDownloadFontBold, blnDownloadFontItalic, nupdDownloadOpacity.Value)
    End Sub

    Private Sub btnHelp_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnHelp.Click, btnHelp2.Click, btnHelp3.Click, btnHelp4.Click, btnHelp5.Click
        ' Each tab sets its own topic as it loads.
        Help.ShowHelp(Me, Path.Combine(Application.StartupPath, "RSSAggregator.chm"), HelpProvider.GetHelpKeyword(Me))
    End Sub

    Private Sub btnDirBrowse_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles btnDirBrowse.Click
        ' The folder dialog opens at the current directory text, and Cancel leaves the text
        ' unchanged.
        dlgDownloadDir.SelectedPath = txtDownloadDir.Text
        If dlgDownloadDir.ShowDialog() = DialogResult.OK Then txtDownloadDir.Text = dlgDownloadDir.SelectedPath
    End Sub

    Private Sub btnSelectSound_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles btnSelectSound.Click
        ' Only .wav files are offered.
        OpenFileDialog.FileName = capSoundFile.Text
        OpenFileDialog.Filter = "Sound files (*.wav)|*.wav"
        If OpenFileDialog.ShowDialog() = DialogResult.OK Then capSoundFile.Text = OpenFileDialog.FileName
    End Sub

    Private Sub capSoundFile_LinkClicked(ByVal sender As System.Object, ByVal e As System.Windows.Forms.LinkLabelLinkClickedEventArgs) Handles capSoundFile.LinkClicked
        ' Clicking the file name hands the shown path to AlertBeep as a preview.
        AlertBeep(capSoundFile.Text)
    End Sub

    Private Sub rbExternalEncryption_CheckedChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles rbExternalEncryption.CheckedChanged
        ' Mirrors the enabling that the General tab load does for each EncryptionOption value.
        capEncryptionPassword.Enabled = rbExternalEncryption.Checked
        txtEncryptionPassword.Enabled = rbExternalEncryption.Checked
        txtEncryptionPassword2.Enabled = rbExternalEncryption.Checked
    End Sub

    Private Sub rbSelect_CheckedChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles rbSelect.CheckedChanged
        ' Same visibility rule as the Alert tab load: the caption and picker appear only when a
        ' sound file is chosen.
        capSoundFile.Visible = rbSelect.Checked
        btnSelectSound.Visible = rbSelect.Checked
    End Sub

    Private Sub rbDownloadNone_CheckedChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles rbDownloadNone.CheckedChanged
        ' Ignoring enclosures drops DownloadControl, so the settings it holds are closed.
        For Each ctlDownload As Control In GroupBox8.Controls
            If Not TypeOf ctlDownload Is RadioButton Then ctlDownload.Enabled = Not rbDownloadNone.Checked
        Next
    End Sub

    ''' <summary>
    ''' One handler serves both radio groups, so any change recomputes every dependent control from
    ''' the current state of all six buttons.
    ''' </summary>
    Private Sub rbProxy_CheckedChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles rbNoProxy.CheckedChanged, rbUseIE.CheckedChanged, rbUseSettings.CheckedChanged, rbNoAuth.CheckedChanged, rbWindowsAuth.CheckedChanged, rbUseProvided.CheckedChanged
        ' SetProxy reads the address, port, by-pass and authentication only for the settings on the
        ' right (Use 3), and the id and password only for the provided credentials (authentication 3).
        capProxyAddress.Enabled = rbUseSettings.Checked
        txtProxyAddress.Enabled = rbUseSettings.Checked
        capProxyPort.Enabled = rbUseSettings.Checked
        txtProxyPort.Enabled = rbUseSettings.Checked
        cbByPassProxy.Enabled = rbUseSettings.Checked
        grpProxyAuth.Enabled = rbUseSettings.Checked
        capProxyUserId.Enabled = rbUseProvided.Checked
        txtProxyUserId.Enabled = rbUseProvided.Checked
        capProxyPassword.Enabled = rbUseProvided.Checked
        txtProxyPassword.Enabled = rbUseProvided.Checked
    End Sub
End Class
