' Stand-in for Notepad.exe, the Windows host program that RSSSubscribe starts to show a feed page
' ("Show page in Notepad", and after a feed it cannot read). Notepad is not to be had here: this
' plain window only shows the text of the file named on its command line, read-only.
Module Notepad

    <STAThread()> _
    Public Sub Main(ByVal args() As String)
        Dim fileName As String = String.Join(" ", args).Trim(""""c, " "c)
        Dim page As New Form
        Dim text As New TextBox
        text.Multiline = True
        text.ReadOnly = True
        text.ScrollBars = ScrollBars.Both
        text.Dock = DockStyle.Fill
        text.Text = File.ReadAllText(fileName)
        page.Text = Path.GetFileName(fileName) & " - Notepad"
        page.ClientSize = New Size(600, 400)
        page.Controls.Add(text)
        Application.Run(page)
    End Sub

End Module
