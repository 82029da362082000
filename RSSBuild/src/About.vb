Public Class About

    Public Sub New()
        MyBase.New()

        'This call is required by the Windows Form Designer.
        InitializeComponent()

        'Add any initialization after the InitializeComponent() call

    End Sub

    Private Sub btnOK_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles btnOK.Click
        Me.Close()

    End Sub

    Private Sub capWELTENOR_LinkClicked(ByVal sender As Object, ByVal e As System.Windows.Forms.LinkLabelLinkClickedEventArgs) Handles capWELTENOR.LinkClicked
        Process.Start("http://www.QuadeVik.example")
    End Sub

    Private Sub About_Load(ByVal sender As Object, ByVal e As System.EventArgs) Handles MyBase.Load
        capRSSAVersion.Text = "RSS Channel Builder version " & versionNumber
        ' Relocate About so that it appears just inside top right of main form
        Me.Top = MainForm.Top
        ' Aligns the right edges of both forms. E.g. a main form at Left 100 with Width 600 and an
        ' About Width of 240 gives Left 460.
        Me.Left = MainForm.Left + MainForm.Width - Me.Width
    End Sub
End Class
