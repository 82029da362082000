' Shows a dialog for picking or typing a channel category, and returns it to the caller through
' the shared exchangeCategory variable with a DialogResult of OK. On load it walks every channel
' in the shared xmlSettings document and lists each distinct category once, ignoring case.
' Channels with no or empty category appear as "Uncategorised". Loading also changes xmlSettings
' by adding an empty Category element to any channel that lacks one, even if the user later
' cancels.
Imports System.IO
Public Class frmRecategorise
    Inherits System.Windows.Forms.Form

#Region " Windows Form Designer generated code "

    Public Sub New()
        MyBase.New()

        'This call is required by the Windows Form Designer.
        InitializeComponent()

        'Add any initialization after the InitializeComponent() call

    End Sub

#End Region

    Private Sub frmRecategorise_Load(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles MyBase.Load
        Dim fntUI As System.Drawing.Font        'UI font
        Dim node As Xml.XmlNode
        Dim i As Integer
        Dim channelCategory As String

        'Use the UI font
        If System.Environment.OSVersion.Version.Major >= 6 Then 'Check if we're running on Windows Vista or higher -> Segoe UI
            ' A failure to create or apply the font is swallowed, so the controls keep their
            ' designer fonts.
            Try
                fntUI = New System.Drawing.Font("Segoe UI", 9)
                Me.comboCategory.Font = fntUI
                Me.labCategory.Font = fntUI
                Me.btnExit.Font = fntUI
                Me.btnHelp.Font = fntUI
                Me.btnUse.Font = fntUI
            Catch ex As Exception
            End Try
        End If

        ' Points the HelpProvider at the help file in the application folder, so F1 on this dialog
        ' opens it.
        Me.HelpProvider.HelpNamespace = Path.Combine(Application.StartupPath, "RSSAggregator.chm")

        'Populate the categories in the combobox
        Dim categories(0) As String

        i = 0
        ' Assumes the settings root has a Channels element; if it does not, this throws before the
        ' combobox is filled.
        For Each node In xmlSettings.DocumentElement.SelectSingleNode("Channels").ChildNodes
            ' Get the category as a variable
            If Not node.SelectSingleNode("Category") Is Nothing Then
                channelCategory = node.SelectSingleNode("Category").InnerText
                If channelCategory = "" Then channelCategory = "Uncategorised"
            Else
                ' A channel without a Category element gets an empty one, which later reads as
                ' "Uncategorised".
                channelCategory = "Uncategorised"
                ' Create the category element
                Dim elemCat As Xml.XmlElement = xmlSettings.CreateElement("Category")
                node.AppendChild(elemCat)
            End If

            Dim y As Integer
            ' Compares in upper case, so "News" and "NEWS" show up once, keeping the casing of the
            ' first channel seen.
            For y = 0 To comboCategory.Items.Count - 1
                If UCase(comboCategory.Items.Item(y)) = UCase(channelCategory) Then GoTo CategoryAlreadyListed
            Next
            comboCategory.Items.Add(channelCategory)
CategoryAlreadyListed:
        Next

    End Sub

    Private Sub btnExit_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnExit.Click
        'Exit without making a change to the category
        Me.DialogResult = DialogResult.Cancel
        Me.Close()
    End Sub

    Private Sub btnUse_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnUse.Click
        ' Text covers both a picked item and a typed new name; when it is empty the dialog stays
        ' open.
        If comboCategory.Text = "" Then
            MessageBox.Show("You have not selected a category or entered a new one.", "No category", MessageBoxButtons.OK, MessageBoxIcon.Error)
            comboCategory.Focus()
            Exit Sub
        Else
            ' The caller reads exchangeCategory after checking for DialogResult.OK.
            exchangeCategory = comboCategory.Text
            Me.DialogResult = DialogResult.OK
            Me.Close()
        End If
    End Sub

    Private Sub btnHelp_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnHelp.Click
        Help.ShowHelp(Me, Path.Combine(Application.StartupPath, "RSSAggregator.chm"), "Recategorise.htm")
    End Sub
End Class
