Option Explicit On

''' <summary>
''' Alert preview: shows testText in the test* settings at the corner where frmNewsFlash puts
''' alerts. The caller sets Opacity and may show the same instance more than once, so the
''' settings are applied each time the window becomes visible.
''' </summary>
Public Class frmTestForm

    Public Sub New()
        MyBase.New()

        'This call is required by the Windows Form Designer.
        InitializeComponent()

    End Sub

    Private Sub frmTestForm_VisibleChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles MyBase.VisibleChanged
        If Not Me.Visible Then Exit Sub

        Dim theFontStyle As FontStyle = FontStyle.Regular
        If testFontBold Then theFontStyle = theFontStyle Or FontStyle.Bold
        If testFontItalic Then theFontStyle = theFontStyle Or FontStyle.Italic
        capTestText.Font = New Font(testFont, testFontSize, theFontStyle, GraphicsUnit.Point)
        capTestText.Text = testText

        ' Colours are held as "&H" strings without an alpha byte, as in the alert settings.
        Me.BackColor = Color.FromArgb(CType(testWindowColour, Integer) + &HFF000000)
        Me.ForeColor = Color.FromArgb(CType(testTextColour, Integer) + &HFF000000)
        btnOK.ForeColor = Me.ForeColor

        ' The 3D effect is the tool-window border that alerts get from Vista on; the text area
        ' keeps its size.
        Dim textArea As Size = Me.ClientSize
        If Environment.OSVersion.Version.Major >= 6 AndAlso Not testVista3DDisabled Then
            Me.FormBorderStyle = Windows.Forms.FormBorderStyle.SizableToolWindow
        Else
            Me.FormBorderStyle = Windows.Forms.FormBorderStyle.None
        End If
        Me.ClientSize = textArea

        Dim workingArea As Rectangle = Screen.GetWorkingArea(Me)
        Select Case testAlertPosition
            Case xPosition.TopLeft
                Me.Left = workingArea.Left + testAlertMargin
                Me.Top = workingArea.Top + testAlertMargin
            Case xPosition.TopRight
                Me.Left = workingArea.Right - Me.Width - testAlertMargin
                Me.Top = workingArea.Top + testAlertMargin
            Case xPosition.BottomLeft
                Me.Left = workingArea.Left + testAlertMargin
                Me.Top = workingArea.Bottom - Me.Height - testAlertMargin
            Case Else
                Me.Left = workingArea.Right - Me.Width - testAlertMargin
                Me.Top = workingArea.Bottom - Me.Height - testAlertMargin
        End Select
    End Sub

End Class
