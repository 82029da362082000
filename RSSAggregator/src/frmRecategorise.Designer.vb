<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class frmRecategorise
    Inherits System.Windows.Forms.Form

    'Form overrides dispose to clean up the component list.
    <System.Diagnostics.DebuggerNonUserCode()> _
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
    Friend WithEvents comboCategory As System.Windows.Forms.ComboBox
    Friend WithEvents labCategory As System.Windows.Forms.Label
    Friend WithEvents btnUse As System.Windows.Forms.Button
    Friend WithEvents btnExit As System.Windows.Forms.Button
    Friend WithEvents btnHelp As System.Windows.Forms.Button
    Friend WithEvents HelpProvider As System.Windows.Forms.HelpProvider

    'NOTE: The following procedure is required by the Windows Form Designer
    'It can be modified using the Windows Form Designer.  
    'Do not modify it using the code editor.
    <System.Diagnostics.DebuggerStepThrough()> _
    Private Sub InitializeComponent()
        Dim resources As System.Resources.ResourceManager = New System.Resources.ResourceManager(GetType(frmRecategorise))
        Me.comboCategory = New System.Windows.Forms.ComboBox
        Me.labCategory = New System.Windows.Forms.Label
        Me.btnUse = New System.Windows.Forms.Button
        Me.btnExit = New System.Windows.Forms.Button
        Me.btnHelp = New System.Windows.Forms.Button
        Me.HelpProvider = New System.Windows.Forms.HelpProvider
        Me.SuspendLayout()
        '
        'comboCategory
        '
        Me.comboCategory.Anchor = CType(((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Left) _
                    Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.comboCategory.Location = New System.Drawing.Point(16, 40)
        Me.comboCategory.Name = "comboCategory"
        Me.comboCategory.Size = New System.Drawing.Size(408, 21)
        Me.comboCategory.Sorted = True
        Me.comboCategory.TabIndex = 0
        '
        'labCategory
        '
        Me.labCategory.Location = New System.Drawing.Point(16, 16)
        Me.labCategory.Name = "labCategory"
        Me.labCategory.Size = New System.Drawing.Size(400, 16)
        Me.labCategory.TabIndex = 4
        Me.labCategory.Text = "Either select an existing category or enter the name of a new category:"
        '
        'btnUse
        '
        Me.btnUse.Anchor = CType((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.btnUse.FlatStyle = System.Windows.Forms.FlatStyle.System
        Me.btnUse.Location = New System.Drawing.Point(24, 80)
        Me.btnUse.Name = "btnUse"
        Me.btnUse.Size = New System.Drawing.Size(168, 32)
        Me.btnUse.TabIndex = 1
        Me.btnUse.Text = "Use this category name"
        '
        'btnExit
        '
        Me.btnExit.Anchor = CType((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.btnExit.DialogResult = System.Windows.Forms.DialogResult.Cancel
        Me.btnExit.FlatStyle = System.Windows.Forms.FlatStyle.System
        Me.btnExit.Location = New System.Drawing.Point(200, 80)
        Me.btnExit.Name = "btnExit"
        Me.btnExit.Size = New System.Drawing.Size(136, 32)
        Me.btnExit.TabIndex = 2
        Me.btnExit.Text = "Exit without change"
        '
        'btnHelp
        '
        Me.btnHelp.Anchor = CType((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.btnHelp.FlatStyle = System.Windows.Forms.FlatStyle.System
        Me.HelpProvider.SetHelpKeyword(Me.btnHelp, "")
        Me.btnHelp.Location = New System.Drawing.Point(344, 80)
        Me.btnHelp.Name = "btnHelp"
        Me.HelpProvider.SetShowHelp(Me.btnHelp, True)
        Me.btnHelp.Size = New System.Drawing.Size(80, 32)
        Me.btnHelp.TabIndex = 3
        Me.btnHelp.Text = "Help"
        '
        'HelpProvider
        '
        Me.HelpProvider.HelpNamespace = "RSSAggregator.chm"
        '
        'frmRecategorise
        '
        Me.AcceptButton = Me.btnUse
        Me.AutoScaleBaseSize = New System.Drawing.Size(5, 13)
        Me.BackColor = System.Drawing.Color.FromArgb(CType(CType(216, Byte), Integer), CType(CType(228, Byte), Integer), CType(CType(248, Byte), Integer))
        Me.CancelButton = Me.btnExit
        Me.ClientSize = New System.Drawing.Size(448, 130)
        Me.Controls.Add(Me.btnHelp)
        Me.Controls.Add(Me.btnExit)
        Me.Controls.Add(Me.btnUse)
        Me.Controls.Add(Me.labCategory)
        Me.Controls.Add(Me.comboCategory)
        Me.HelpProvider.SetHelpKeyword(Me, "Recategorise.htm")
        Me.HelpProvider.SetHelpNavigator(Me, System.Windows.Forms.HelpNavigator.Topic)
        Me.Icon = CType(resources.GetObject("$this.Icon"), System.Drawing.Icon)
        Me.MinimumSize = New System.Drawing.Size(456, 160)
        Me.Name = "frmRecategorise"
        Me.HelpProvider.SetShowHelp(Me, True)
        Me.SizeGripStyle = System.Windows.Forms.SizeGripStyle.Show
        Me.Text = "Categorise a channel / Rename a category"
        Me.ResumeLayout(False)

    End Sub

End Class
