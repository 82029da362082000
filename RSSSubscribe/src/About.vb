''' <summary>
''' An about dialog that, on load, shows a version caption built from versionNumber. Each of its two
''' link labels opens a fixed web page through the shell, and OK closes the form.
''' </summary>
Public Class About
	Inherits Form

    Public Sub New()
        MyBase.New()
        InitializeComponent()
    End Sub

    Private Sub btnOK_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnOK.Click
        Close()
    End Sub

    Private Sub capWELTENOR_LinkClicked(ByVal sender As System.Object, ByVal e As System.Windows.Forms.LinkLabelLinkClickedEventArgs) Handles capWELTENOR.LinkClicked
        ' Process.Start with an address hands it to the system's default browser.
        System.Diagnostics.Process.Start("http://www.fabrikam-works.example")
    End Sub

    Private Sub About_Load(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles MyBase.Load
        capBuilderVersion.text = "RSS Feed Subscriber version " & versionNumber
    End Sub

    Private Sub capSubscriber_LinkClicked(ByVal sender As System.Object, ByVal e As System.Windows.Forms.LinkLabelLinkClickedEventArgs) Handles capSubscriber.LinkClicked
        System.Diagnostics.Process.Start("http://www.fabrikam-works.example/RSSA/Subscriber.shtml")
    End Sub
End Class
