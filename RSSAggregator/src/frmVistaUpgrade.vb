' Lets the user choose whether to switch the alert styles to a fixed Vista profile, previewing it
' first if they wish. The preview and apply buttons both use the shared settings document
' xmlSettings, and the preview also sets the shared test* values before each modal show of a test
' form. Leaving and applying both close the form with OK, and exiting closes it with Cancel, so
' the dialog result alone does not tell the caller whether the settings were rewritten.
#Region "Option Statements"

Option Explicit On
Option Strict On
Option Compare Binary

#End Region

Public Class frmVistaUpgrade

#Region "frmVistaUpgrade - btnLeave_Click"

    ''' <summary>
    ''' After a Yes, this closes with OK without touching xmlSettings. Answering No leaves the form
    ''' open.
    ''' </summary>
    Private Sub btnLeave_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnLeave.Click

        If MessageBox.Show("This will preserve the existing alert styles." & ControlChars.NewLine & ControlChars.NewLine & _
                           "Are you sure this is what you want?", _
                           "Are you sure?", MessageBoxButtons.YesNo, MessageBoxIcon.Question, _
                           MessageBoxDefaultButton.Button1) = DialogResult.Yes Then

            Me.DialogResult = Windows.Forms.DialogResult.OK
            Me.Close()

        End If

    End Sub

#End Region

#Region "frmVistaUpgrade - btnExit_Click"

    ''' <summary>
    ''' Closes at once with Cancel, with no confirmation and no change to settings.
    ''' </summary>
    Private Sub btnExit_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnExit.Click

        Me.DialogResult = Windows.Forms.DialogResult.Cancel
        Me.Close()

    End Sub

#End Region

#Region "frmVistaUpgrade - btnShow_Click"

    ''' <summary>
    ''' Reuses one test form for three modal previews in a fixed order: normal, newsflash, then
    ''' download. A form closed after ShowDialog is hidden rather than disposed, so the same
    ''' instance can be shown again until the Dispose at the end.
    ''' </summary>
    Private Sub btnShow_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnShow.Click

        testForm = New frmTestForm

        testVista3DDisabled = False
        testAlertPosition = CInt(xmlSettings.DocumentElement.SelectSingleNode("AlertPosition").InnerText)
        ' OrElse skips the CInt when the node is missing. A stored margin below 20 is raised to
        ' 20, so 12 becomes 20 and 30 stays 30.
        If xmlSettings.DocumentElement.SelectSingleNode("AlertMargin") Is Nothing OrElse _
           CInt(xmlSettings.DocumentElement.SelectSingleNode("AlertMargin").InnerText) < 20 Then
            testAlertMargin = 20
        Else
            testAlertMargin = CInt(xmlSettings.DocumentElement.SelectSingleNode("AlertMargin").InnerText)
        End If
        testFont = "Segoe UI"
        testFontSize = 11.0!
        ' The form takes opacity as a fraction (0.85), while btnApply stores the same level as the
        ' percentage "85".
        testForm.Opacity = 0.85
        testFontBold = False
        testFontItalic = False
        testTextColour = "&HFFFF80"
        testWindowColour = "&H3B3B3B"
        testText = "This is how a 'normal' alert will appear"
        testForm.ShowDialog()

        ' Only the values that differ are reset here, so the font, size, position and margin carry
        ' over from the first preview.
        testForm.Opacity = 0.75
        testFontBold = True
        testFontItalic = True
        testTextColour = "&HFFFFFF"
        testWindowColour = "&HFF0000"
        testText = "This is how a newsflash will appear"
        testForm.ShowDialog()

        testForm.Opacity = 0.75
        testFontBold = False
        testFontItalic = False
        testTextColour = "&H0000A0"
        testWindowColour = "&HC0C0C0"
        testText = "This is how a download alert will appear"
        testForm.ShowDialog()

        testForm.Dispose()

    End Sub

#End Region

#Region "frmVistaUpgrade - btnApply_Click"

    Private Sub btnApply_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnApply.Click

        Dim xmlNewNode As Xml.XmlNode

        If MessageBox.Show("This will change the alert styles to the Vista profile." & ControlChars.NewLine & ControlChars.NewLine & _
                           "Are you sure this is what you want?", _
                           "Are you sure?", MessageBoxButtons.YesNo, _
                           MessageBoxIcon.Question, MessageBoxDefaultButton.Button1) = DialogResult.Yes Then

            ' Every value is written as a string: colours as "&H" hex text, bold and italic as "1"
            ' or "0", and opacity as a percentage. The main window gets size 10, while all three
            ' alert types get size 11.
            With xmlSettings.DocumentElement

                .SelectSingleNode("MainWindow/Font").InnerText = "Segoe UI"
                .SelectSingleNode("MainWindow/FontSize").InnerText = "10"
                .SelectSingleNode("MainWindow/FontBold").InnerText = "0"
                .SelectSingleNode("MainWindow/FontItalic").InnerText = "0"

                .SelectSingleNode("NormalAlert/WindowColour").InnerText = "&H3B3B3B"
                .SelectSingleNode("NormalAlert/TextColour").InnerText = "&HFFFF80"
                .SelectSingleNode("NormalAlert/Font").InnerText = "Segoe UI"
                .SelectSingleNode("NormalAlert/FontSize").InnerText = "11"
                .SelectSingleNode("NormalAlert/FontBold").InnerText = "0"
                .SelectSingleNode("NormalAlert/FontItalic").InnerText = "0"
                .SelectSingleNode("NormalAlert/Opacity").InnerText = "85"

                .SelectSingleNode("FlashAlert/WindowColour").InnerText = "&HFF0000"
                .SelectSingleNode("FlashAlert/TextColour").InnerText = "&HFFFFFF"
                .SelectSingleNode("FlashAlert/Font").InnerText = "Segoe UI"
                .SelectSingleNode("FlashAlert/FontSize").InnerText = "11"
                .SelectSingleNode("FlashAlert/FontBold").InnerText = "1"
                .SelectSingleNode("FlashAlert/FontItalic").InnerText = "1"
                .SelectSingleNode("FlashAlert/Opacity").InnerText = "75"

                .SelectSingleNode("DownloadAlert/WindowColour").InnerText = "&HC0C0C0"
                .SelectSingleNode("DownloadAlert/TextColour").InnerText = "&H0000A0"
                .SelectSingleNode("DownloadAlert/Font").InnerText = "Segoe UI"
                .SelectSingleNode("DownloadAlert/FontSize").InnerText = "11"
                .SelectSingleNode("DownloadAlert/FontBold").InnerText = "0"
                .SelectSingleNode("DownloadAlert/FontItalic").InnerText = "0"
                .SelectSingleNode("DownloadAlert/Opacity").InnerText = "75"

                ' The element is created when it is absent so that the SelectSingleNode on the
                ' next statement cannot return Nothing. The margin is then set to 25, which is
                ' above the preview floor of 20.
                If .SelectSingleNode("AlertMargin") Is Nothing Then
                    xmlNewNode = xmlSettings.CreateElement("AlertMargin")
                    .AppendChild(xmlNewNode)
                End If

                .SelectSingleNode("AlertMargin").InnerText = "25"

                ' The DisableVista3D element is removed entirely rather than cleared, which
                ' matches the preview's testVista3DDisabled = False.
                If .SelectSingleNode("DisableVista3D") IsNot Nothing Then
                    .RemoveChild(.SelectSingleNode("DisableVista3D"))
                End If

            End With

            ' Only the in-memory xmlSettings has changed at this point, because this method does
            ' not write it to disk.
            MessageBox.Show("Your settings have been updated.", "All done", MessageBoxButtons.OK, MessageBoxIcon.Information)
            Me.DialogResult = Windows.Forms.DialogResult.OK
            Me.Close()

        End If

    End Sub

#End Region

End Class
