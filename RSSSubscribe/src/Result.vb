''' <summary>
''' Shows the registrationResult text when the form loads, opens the About form modally from a link,
''' and closes on OK.
''' </summary>
Public Class Result

    Public Sub New()
        MyBase.New()

        'This call is required by the Windows Form Designer.
        InitializeComponent()
    End Sub

    Private Sub Result_Load(ByVal sender As Object, ByVal e As System.EventArgs) Handles MyBase.Load
        ' Read once at load, so later changes to registrationResult are not shown.
        capResult.Text = registrationResult
    End Sub

    Private Sub linkAbout_LinkClicked(ByVal sender As System.Object, ByVal e As System.Windows.Forms.LinkLabelLinkClickedEventArgs) Handles linkAbout.LinkClicked
        Dim aboutForm As New About

        aboutForm.ShowDialog()
        ' Closing a ShowDialog form only hides it, so it is disposed here.
        aboutForm.Dispose()
    End Sub

    Private Sub btnOK_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnOK.Click
        Me.Close()
    End Sub
End Class
