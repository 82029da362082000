Partial Class frmPasswordEntry
    Inherits System.Windows.Forms.Form

    Public Sub New()
        MyBase.New()

        'This call is required by the Windows Form Designer.
        InitializeComponent()

    End Sub

    'Form overrides dispose to clean up the component list.
    Protected Overloads Overrides Sub Dispose(ByVal disposing As Boolean)
        If disposing Then
            If Not (components Is Nothing) Then
                components.Dispose()
            End If
        End If
        MyBase.Dispose(disposing)
    End Sub

    'Required by the Windows Form Designer
    Private components As System.ComponentModel.IContainer

    Friend WithEvents txtPassword As System.Windows.Forms.TextBox
    Friend WithEvents btnOK As System.Windows.Forms.Button
    Friend WithEvents btnRemove As System.Windows.Forms.Button
    Friend WithEvents btnCancel As System.Windows.Forms.Button
    Friend WithEvents HelpProvider As System.Windows.Forms.HelpProvider
    Friend WithEvents btnHelp As System.Windows.Forms.Button
    Friend WithEvents labPassword As System.Windows.Forms.Label
    Friend WithEvents labRemove As System.Windows.Forms.Label
    Friend WithEvents labCancel As System.Windows.Forms.Label
    'NOTE: The following procedure is required by the Windows Form Designer
    'It can be modified using the Windows Form Designer.  
    'Do not modify it using the code editor.
    <System.Diagnostics.DebuggerStepThrough()> Private Sub InitializeComponent()
        Dim resources As System.Resources.ResourceManager = New System.Resources.ResourceManager(GetType(frmPasswordEntry))
        Me.labPassword = New System.Windows.Forms.Label
        Me.txtPassword = New System.Windows.Forms.TextBox
        Me.btnOK = New System.Windows.Forms.Button
        Me.labRemove = New System.Windows.Forms.Label
        Me.btnRemove = New System.Windows.Forms.Button
        Me.labCancel = New System.Windows.Forms.Label
        Me.btnCancel = New System.Windows.Forms.Button
        Me.HelpProvider = New System.Windows.Forms.HelpProvider
        Me.btnHelp = New System.Windows.Forms.Button
        Me.SuspendLayout()
        '
        'labPassword
        '
        Me.labPassword.Location = New System.Drawing.Point(8, 8)
        Me.labPassword.Name = "labPassword"
        Me.labPassword.Size = New System.Drawing.Size(248, 32)
        Me.labPassword.TabIndex = 0
        Me.labPassword.Text = "Please enter the password you used to encrypt passwords held in the aggregator:"
        '
        'txtPassword
        '
        Me.txtPassword.BorderStyle = System.Windows.Forms.BorderStyle.FixedSingle
        Me.txtPassword.Location = New System.Drawing.Point(8, 48)
        Me.txtPassword.Name = "txtPassword"
        Me.txtPassword.PasswordChar = Global.Microsoft.VisualBasic.ChrW(42)
        Me.txtPassword.Size = New System.Drawing.Size(248, 20)
        Me.txtPassword.TabIndex = 1
        Me.txtPassword.Text = ""
        '
        'btnOK
        '
        Me.btnOK.FlatStyle = System.Windows.Forms.FlatStyle.Popup
        Me.btnOK.Location = New System.Drawing.Point(192, 80)
        Me.btnOK.Name = "btnOK"
        Me.btnOK.Size = New System.Drawing.Size(64, 32)
        Me.btnOK.TabIndex = 2
        Me.btnOK.Text = "OK"
        '
        'labRemove
        '
        Me.labRemove.Location = New System.Drawing.Point(16, 128)
        Me.labRemove.Name = "labRemove"
        Me.labRemove.Size = New System.Drawing.Size(240, 80)
        Me.labRemove.TabIndex = 3
        Me.labRemove.Text = "If you forget your password, we have no way to retrieve it (as you would expect f" & _
        "rom secure encryption).  Click here to proceed having removed all access details" & _
        " from the aggregator:"
        '
        'btnRemove
        '
        Me.btnRemove.FlatStyle = System.Windows.Forms.FlatStyle.Popup
        Me.btnRemove.Location = New System.Drawing.Point(112, 208)
        Me.btnRemove.Name = "btnRemove"
        Me.btnRemove.Size = New System.Drawing.Size(144, 40)
        Me.btnRemove.TabIndex = 4
        Me.btnRemove.Text = "Permanently remove all user ids and passwords"
        '
        'labCancel
        '
        Me.labCancel.Location = New System.Drawing.Point(16, 264)
        Me.labCancel.Name = "labCancel"
        Me.labCancel.Size = New System.Drawing.Size(240, 32)
        Me.labCancel.TabIndex = 5
        Me.labCancel.Text = "Alternatively, click here to close the aggregator down:"
        '
        'btnCancel
        '
        Me.btnCancel.FlatStyle = System.Windows.Forms.FlatStyle.Popup
        Me.btnCancel.Location = New System.Drawing.Point(176, 304)
        Me.btnCancel.Name = "btnCancel"
        Me.btnCancel.Size = New System.Drawing.Size(80, 32)
        Me.btnCancel.TabIndex = 6
        Me.btnCancel.Text = "Cancel"
        '
        'HelpProvider
        '
        Me.HelpProvider.HelpNamespace = "RSSAggregator.chm"
        '
        'btnHelp
        '
        Me.btnHelp.FlatStyle = System.Windows.Forms.FlatStyle.Popup
        Me.btnHelp.Location = New System.Drawing.Point(176, 344)
        Me.btnHelp.Name = "btnHelp"
        Me.btnHelp.Size = New System.Drawing.Size(80, 32)
        Me.btnHelp.TabIndex = 7
        Me.btnHelp.Text = "Help"
        '
        'frmPasswordEntry
        '
        Me.AcceptButton = Me.btnOK
        Me.AutoScaleBaseSize = New System.Drawing.Size(5, 13)
        Me.BackColor = System.Drawing.Color.FromArgb(CType(216, Byte), CType(228, Byte), CType(248, Byte))
        Me.ClientSize = New System.Drawing.Size(264, 388)
        Me.Controls.Add(Me.btnHelp)
        Me.Controls.Add(Me.btnCancel)
        Me.Controls.Add(Me.labCancel)
        Me.Controls.Add(Me.btnRemove)
        Me.Controls.Add(Me.labRemove)
        Me.Controls.Add(Me.btnOK)
        Me.Controls.Add(Me.txtPassword)
        Me.Controls.Add(Me.labPassword)
        Me.HelpProvider.SetHelpKeyword(Me, "PasswordEntry.htm")
        Me.HelpProvider.SetHelpNavigator(Me, System.Windows.Forms.HelpNavigator.Topic)
        Me.Icon = CType(resources.GetObject("$this.Icon"), System.Drawing.Icon)
        Me.MinimumSize = New System.Drawing.Size(280, 416)
        Me.Name = "frmPasswordEntry"
        Me.HelpProvider.SetShowHelp(Me, True)
        Me.Text = "RSS Aggregator"
        Me.ResumeLayout(False)

    End Sub

End Class
