Partial Class frmAddChannel
    Inherits System.Windows.Forms.Form

    'Form overrides dispose to clean up the component list.
    Protected Overrides Sub Dispose(ByVal disposing As Boolean)
        If disposing AndAlso components IsNot Nothing Then
            components.Dispose()
        End If
        MyBase.Dispose(disposing)
    End Sub
    Friend WithEvents btnAdd As System.Windows.Forms.Button
    Friend WithEvents btnCancel As System.Windows.Forms.Button
    Friend WithEvents HelpProvider As System.Windows.Forms.HelpProvider
    Friend WithEvents btnHelp As System.Windows.Forms.Button
    Friend WithEvents comboRSSSource As System.Windows.Forms.ComboBox
    Friend WithEvents comboCategory As System.Windows.Forms.ComboBox
    Friend WithEvents labAddChannel As System.Windows.Forms.Label
    Friend WithEvents labAddCategory As System.Windows.Forms.Label

    'Required by the Windows Form Designer
    Private components As System.ComponentModel.IContainer

    'NOTE: The following procedure is required by the Windows Form Designer
    'It can be modified using the Windows Form Designer.  
    'Do not modify it using the code editor.
    <System.Diagnostics.DebuggerStepThrough()> _
    Private Sub InitializeComponent()
        Dim resources As System.Resources.ResourceManager = New System.Resources.ResourceManager(GetType(frmAddChannel))
        Me.labAddChannel = New System.Windows.Forms.Label
        Me.btnAdd = New System.Windows.Forms.Button
        Me.btnCancel = New System.Windows.Forms.Button
        Me.HelpProvider = New System.Windows.Forms.HelpProvider
        Me.btnHelp = New System.Windows.Forms.Button
        Me.comboRSSSource = New System.Windows.Forms.ComboBox
        Me.comboCategory = New System.Windows.Forms.ComboBox
        Me.labAddCategory = New System.Windows.Forms.Label
        Me.SuspendLayout()
        '
        'labAddChannel
        '
        Me.labAddChannel.Location = New System.Drawing.Point(24, 8)
        Me.labAddChannel.Name = "labAddChannel"
        Me.labAddChannel.Size = New System.Drawing.Size(440, 56)
        Me.labAddChannel.TabIndex = 0
        Me.labAddChannel.Text = "To add a new channel, enter the address of the feed page here or select one of th" & _
            "e drop down options.  You can alternatively drag: a web page link; a web icon fr" & _
            "om your browser; or a copy of the link from an Email or other document here:"
        '
        'btnAdd
        '
        Me.btnAdd.Anchor = (CType((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles))
        Me.btnAdd.FlatStyle = System.Windows.Forms.FlatStyle.System
        Me.btnAdd.Location = New System.Drawing.Point(160, 192)
        Me.btnAdd.Name = "btnAdd"
        Me.btnAdd.Size = New System.Drawing.Size(104, 32)
        Me.btnAdd.TabIndex = 4
        Me.btnAdd.Text = "Add this channel"
        '
        'btnCancel
        '
        Me.btnCancel.Anchor = (CType((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles))
        Me.btnCancel.BackColor = System.Drawing.Color.FromArgb(CType(CType(216, Byte), Integer), CType(CType(228, Byte), Integer), CType(CType(248, Byte), Integer))
        Me.btnCancel.DialogResult = System.Windows.Forms.DialogResult.Cancel
        Me.btnCancel.FlatStyle = System.Windows.Forms.FlatStyle.System
        Me.btnCancel.Location = New System.Drawing.Point(280, 192)
        Me.btnCancel.Name = "btnCancel"
        Me.btnCancel.Size = New System.Drawing.Size(80, 32)
        Me.btnCancel.TabIndex = 5
        Me.btnCancel.Text = "Cancel"
        '
        'HelpProvider
        '
        Me.HelpProvider.HelpNamespace = "RSSAggregator.chm"
        '
        'btnHelp
        '
        Me.btnHelp.Anchor = (CType((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles))
        Me.btnHelp.FlatStyle = System.Windows.Forms.FlatStyle.System
        Me.btnHelp.Location = New System.Drawing.Point(376, 192)
        Me.btnHelp.Name = "btnHelp"
        Me.btnHelp.Size = New System.Drawing.Size(80, 32)
        Me.btnHelp.TabIndex = 6
        Me.btnHelp.Text = "Help"
        '
        'comboRSSSource
        '
        Me.comboRSSSource.AllowDrop = True
        Me.comboRSSSource.Anchor = (CType(((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Left) _
                    Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles))
        Me.comboRSSSource.Location = New System.Drawing.Point(24, 72)
        Me.comboRSSSource.Name = "comboRSSSource"
        Me.comboRSSSource.Size = New System.Drawing.Size(432, 21)
        Me.comboRSSSource.TabIndex = 1
        '
        'comboCategory
        '
        Me.comboCategory.Anchor = (CType(((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Left) _
                    Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles))
        Me.comboCategory.Location = New System.Drawing.Point(24, 144)
        Me.comboCategory.Name = "comboCategory"
        Me.comboCategory.Size = New System.Drawing.Size(432, 21)
        Me.comboCategory.Sorted = True
        Me.comboCategory.TabIndex = 3
        '
        'labAddCategory
        '
        Me.labAddCategory.Location = New System.Drawing.Point(24, 120)
        Me.labAddCategory.Name = "labAddCategory"
        Me.labAddCategory.Size = New System.Drawing.Size(432, 16)
        Me.labAddCategory.TabIndex = 2
        Me.labAddCategory.Text = "Optionally, select a category to add this feed to, or enter a new category:"
        '
        'frmAddChannel
        '
        Me.AcceptButton = Me.btnAdd
        Me.AutoScaleBaseSize = New System.Drawing.Size(5, 13)
        Me.BackColor = System.Drawing.Color.FromArgb(CType(CType(216, Byte), Integer), CType(CType(228, Byte), Integer), CType(CType(248, Byte), Integer))
        Me.CancelButton = Me.btnCancel
        Me.ClientSize = New System.Drawing.Size(480, 234)
        Me.Controls.Add(Me.labAddCategory)
        Me.Controls.Add(Me.comboCategory)
        Me.Controls.Add(Me.comboRSSSource)
        Me.Controls.Add(Me.btnHelp)
        Me.Controls.Add(Me.btnCancel)
        Me.Controls.Add(Me.btnAdd)
        Me.Controls.Add(Me.labAddChannel)
        Me.HelpProvider.SetHelpKeyword(Me, "AddChannels.htm")
        Me.HelpProvider.SetHelpNavigator(Me, System.Windows.Forms.HelpNavigator.Topic)
        Me.Icon = CType(resources.GetObject("$this.Icon"), System.Drawing.Icon)
        Me.MinimumSize = New System.Drawing.Size(488, 192)
        Me.Name = "frmAddChannel"
        Me.HelpProvider.SetShowHelp(Me, True)
        Me.SizeGripStyle = System.Windows.Forms.SizeGripStyle.Show
        Me.Text = "Add a New Channel"
        Me.ResumeLayout(False)

    End Sub

End Class
