Partial Class Main

    Protected Overloads Overrides Sub Dispose(ByVal disposing As Boolean)
        If disposing Then
            If Not (components Is Nothing) Then
                components.Dispose()
            End If
        End If
        MyBase.Dispose(disposing)
    End Sub

    Private components As System.ComponentModel.IContainer

    <System.Diagnostics.DebuggerStepThrough()> Private Sub InitializeComponent()
        Dim resources As System.Resources.ResourceManager = New System.Resources.ResourceManager(GetType(Main))
        Me.btnExit = New System.Windows.Forms.Button()
        Me.txtFeedAddress = New System.Windows.Forms.TextBox()
        Me.Label2 = New System.Windows.Forms.Label()
        Me.linkAbout = New System.Windows.Forms.LinkLabel()
        Me.GroupBox1 = New System.Windows.Forms.GroupBox()
        Me.capScreenText = New System.Windows.Forms.Label()
        Me.GroupBox2 = New System.Windows.Forms.GroupBox()
        Me.btnAdd2Agg = New System.Windows.Forms.Button()
        Me.btnAggUpdate = New System.Windows.Forms.Button()
        Me.cbAggList = New System.Windows.Forms.ComboBox()
        Me.GroupBox3 = New System.Windows.Forms.GroupBox()
        Me.btnShowInNotepad = New System.Windows.Forms.Button()
        Me.btnShowInBrowser = New System.Windows.Forms.Button()
        Me.GroupBox1.SuspendLayout()
        Me.GroupBox2.SuspendLayout()
        Me.GroupBox3.SuspendLayout()
        Me.SuspendLayout()
        '
        'btnExit
        '
        Me.btnExit.Anchor = (System.Windows.Forms.AnchorStyles.Bottom Or System.Windows.Forms.AnchorStyles.Right)
        Me.btnExit.DialogResult = System.Windows.Forms.DialogResult.Cancel
        Me.btnExit.FlatStyle = System.Windows.Forms.FlatStyle.System
        Me.btnExit.Location = New System.Drawing.Point(344, 432)
        Me.btnExit.Name = "btnExit"
        Me.btnExit.Size = New System.Drawing.Size(96, 32)
        Me.btnExit.TabIndex = 6
        Me.btnExit.Text = "Exit"
        '
        'txtFeedAddress
        '
        Me.txtFeedAddress.Anchor = (System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Left Or System.Windows.Forms.AnchorStyles.Right)
        Me.txtFeedAddress.Location = New System.Drawing.Point(8, 32)
        Me.txtFeedAddress.Name = "txtFeedAddress"
        Me.txtFeedAddress.Size = New System.Drawing.Size(432, 20)
        Me.txtFeedAddress.TabIndex = 1
        Me.txtFeedAddress.Text = ""
        '
        'Label2
        '
        Me.Label2.Location = New System.Drawing.Point(8, 8)
        Me.Label2.Name = "Label2"
        Me.Label2.Size = New System.Drawing.Size(152, 16)
        Me.Label2.TabIndex = 0
        Me.Label2.Text = "Feed address:"
        '
        'linkAbout
        '
        Me.linkAbout.Anchor = (System.Windows.Forms.AnchorStyles.Bottom Or System.Windows.Forms.AnchorStyles.Right)
        Me.linkAbout.Location = New System.Drawing.Point(240, 440)
        Me.linkAbout.Name = "linkAbout"
        Me.linkAbout.Size = New System.Drawing.Size(88, 16)
        Me.linkAbout.TabIndex = 5
        Me.linkAbout.TabStop = True
        Me.linkAbout.Text = "About this utility"
        '
        'GroupBox1
        '
        Me.GroupBox1.Anchor = (System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Bottom Or System.Windows.Forms.AnchorStyles.Left Or System.Windows.Forms.AnchorStyles.Right)
        Me.GroupBox1.Controls.Add(Me.capScreenText)
        Me.GroupBox1.Location = New System.Drawing.Point(8, 64)
        Me.GroupBox1.Name = "GroupBox1"
        Me.GroupBox1.Size = New System.Drawing.Size(432, 184)
        Me.GroupBox1.TabIndex = 2
        Me.GroupBox1.TabStop = False
        '
        'capScreenText
        '
        Me.capScreenText.Anchor = (System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Bottom Or System.Windows.Forms.AnchorStyles.Left Or System.Windows.Forms.AnchorStyles.Right)
        Me.capScreenText.Location = New System.Drawing.Point(8, 16)
        Me.capScreenText.Name = "capScreenText"
        Me.capScreenText.Size = New System.Drawing.Size(416, 160)
        Me.capScreenText.TabIndex = 0
        '
        'GroupBox2
        '
        Me.GroupBox2.Anchor = (System.Windows.Forms.AnchorStyles.Bottom Or System.Windows.Forms.AnchorStyles.Left Or System.Windows.Forms.AnchorStyles.Right)
        Me.GroupBox2.Controls.Add(Me.btnAdd2Agg)
        Me.GroupBox2.Controls.Add(Me.btnAggUpdate)
        Me.GroupBox2.Controls.Add(Me.cbAggList)
        Me.GroupBox2.Location = New System.Drawing.Point(8, 256)
        Me.GroupBox2.Name = "GroupBox2"
        Me.GroupBox2.Size = New System.Drawing.Size(432, 96)
        Me.GroupBox2.TabIndex = 3
        Me.GroupBox2.TabStop = False
        Me.GroupBox2.Text = "Or"
        '
        'btnAdd2Agg
        '
        Me.btnAdd2Agg.Anchor = (System.Windows.Forms.AnchorStyles.Bottom Or System.Windows.Forms.AnchorStyles.Right)
        Me.btnAdd2Agg.FlatStyle = System.Windows.Forms.FlatStyle.System
        Me.btnAdd2Agg.Location = New System.Drawing.Point(240, 56)
        Me.btnAdd2Agg.Name = "btnAdd2Agg"
        Me.btnAdd2Agg.Size = New System.Drawing.Size(176, 32)
        Me.btnAdd2Agg.TabIndex = 2
        Me.btnAdd2Agg.Text = "Add feed to selected aggregator"
        '
        'btnAggUpdate
        '
        Me.btnAggUpdate.Anchor = (System.Windows.Forms.AnchorStyles.Bottom Or System.Windows.Forms.AnchorStyles.Right)
        Me.btnAggUpdate.FlatStyle = System.Windows.Forms.FlatStyle.System
        Me.btnAggUpdate.Location = New System.Drawing.Point(88, 56)
        Me.btnAggUpdate.Name = "btnAggUpdate"
        Me.btnAggUpdate.Size = New System.Drawing.Size(144, 32)
        Me.btnAggUpdate.TabIndex = 1
        Me.btnAggUpdate.Text = "Update list of aggregators"
        '
        'cbAggList
        '
        Me.cbAggList.Anchor = (System.Windows.Forms.AnchorStyles.Bottom Or System.Windows.Forms.AnchorStyles.Left Or System.Windows.Forms.AnchorStyles.Right)
        Me.cbAggList.Location = New System.Drawing.Point(8, 24)
        Me.cbAggList.Name = "cbAggList"
        Me.cbAggList.Size = New System.Drawing.Size(408, 21)
        Me.cbAggList.TabIndex = 0
        Me.cbAggList.Text = "Select an aggregator"
        '
        'GroupBox3
        '
        Me.GroupBox3.Anchor = (System.Windows.Forms.AnchorStyles.Bottom Or System.Windows.Forms.AnchorStyles.Left Or System.Windows.Forms.AnchorStyles.Right)
        Me.GroupBox3.Controls.Add(Me.btnShowInNotepad)
        Me.GroupBox3.Controls.Add(Me.btnShowInBrowser)
        Me.GroupBox3.Location = New System.Drawing.Point(8, 360)
        Me.GroupBox3.Name = "GroupBox3"
        Me.GroupBox3.Size = New System.Drawing.Size(432, 56)
        Me.GroupBox3.TabIndex = 4
        Me.GroupBox3.TabStop = False
        Me.GroupBox3.Text = "Or"
        '
        'btnShowInNotepad
        '
        Me.btnShowInNotepad.Anchor = (System.Windows.Forms.AnchorStyles.Bottom Or System.Windows.Forms.AnchorStyles.Right)
        Me.btnShowInNotepad.FlatStyle = System.Windows.Forms.FlatStyle.System
        Me.btnShowInNotepad.Location = New System.Drawing.Point(56, 16)
        Me.btnShowInNotepad.Name = "btnShowInNotepad"
        Me.btnShowInNotepad.Size = New System.Drawing.Size(144, 32)
        Me.btnShowInNotepad.TabIndex = 0
        Me.btnShowInNotepad.Text = "Show page in Notepad"
        '
        'btnShowInBrowser
        '
        Me.btnShowInBrowser.Anchor = (System.Windows.Forms.AnchorStyles.Bottom Or System.Windows.Forms.AnchorStyles.Right)
        Me.btnShowInBrowser.FlatStyle = System.Windows.Forms.FlatStyle.System
        Me.btnShowInBrowser.Location = New System.Drawing.Point(208, 16)
        Me.btnShowInBrowser.Name = "btnShowInBrowser"
        Me.btnShowInBrowser.Size = New System.Drawing.Size(208, 32)
        Me.btnShowInBrowser.TabIndex = 1
        Me.btnShowInBrowser.Text = "Show page in your internet browser"
        '
        'Main
        '
        Me.AutoScaleBaseSize = New System.Drawing.Size(5, 13)
        Me.BackColor = System.Drawing.Color.FromArgb(CType(216, Byte), CType(228, Byte), CType(248, Byte))
        Me.CancelButton = Me.btnExit
        Me.ClientSize = New System.Drawing.Size(448, 474)
        Me.Controls.Add(Me.GroupBox3)
        Me.Controls.Add(Me.GroupBox2)
        Me.Controls.Add(Me.GroupBox1)
        Me.Controls.Add(Me.linkAbout)
        Me.Controls.Add(Me.Label2)
        Me.Controls.Add(Me.txtFeedAddress)
        Me.Controls.Add(Me.btnExit)
        Me.Icon = CType(resources.GetObject("$this.Icon"), System.Drawing.Icon)
        Me.MinimumSize = New System.Drawing.Size(456, 504)
        Me.Name = "Main"
        Me.Text = "Subscribe to an RSS feed"
        Me.GroupBox1.ResumeLayout(False)
        Me.GroupBox2.ResumeLayout(False)
        Me.GroupBox3.ResumeLayout(False)
        Me.ResumeLayout(False)

    End Sub

    Friend WithEvents btnExit As System.Windows.Forms.Button
    Friend WithEvents txtFeedAddress As System.Windows.Forms.TextBox
    Friend WithEvents Label2 As System.Windows.Forms.Label
    Friend WithEvents linkAbout As System.Windows.Forms.LinkLabel
    Friend WithEvents GroupBox1 As System.Windows.Forms.GroupBox
    Friend WithEvents capScreenText As System.Windows.Forms.Label
    Friend WithEvents GroupBox2 As System.Windows.Forms.GroupBox
    Friend WithEvents btnAggUpdate As System.Windows.Forms.Button
    Friend WithEvents GroupBox3 As System.Windows.Forms.GroupBox
    Friend WithEvents btnShowInNotepad As System.Windows.Forms.Button
    Friend WithEvents btnShowInBrowser As System.Windows.Forms.Button
    Friend WithEvents cbAggList As System.Windows.Forms.ComboBox
    Friend WithEvents btnAdd2Agg As System.Windows.Forms.Button

End Class
