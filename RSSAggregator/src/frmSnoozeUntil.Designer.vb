Partial Class frmSnoozeUntil
    Inherits System.Windows.Forms.Form

    'Form overrides dispose to clean up the component list.
    Protected Overrides Sub Dispose(ByVal disposing As Boolean)
        If disposing Then
            If Not (components Is Nothing) Then
                components.Dispose()
            End If
        End If
        MyBase.Dispose(disposing)
    End Sub

    'Required by the Windows Form Designer
    Private components As System.ComponentModel.IContainer

    Friend WithEvents rb30Minutes As System.Windows.Forms.RadioButton
    Friend WithEvents rb60Minutes As System.Windows.Forms.RadioButton
    Friend WithEvents rb90Minutes As System.Windows.Forms.RadioButton
    Friend WithEvents rb2Hours As System.Windows.Forms.RadioButton
    Friend WithEvents rb3Hours As System.Windows.Forms.RadioButton
    Friend WithEvents rbToday As System.Windows.Forms.RadioButton
    Friend WithEvents nupdSnoozeMinutes As System.Windows.Forms.NumericUpDown
    Friend WithEvents btnSnooze As System.Windows.Forms.Button
    Friend WithEvents btnCancel As System.Windows.Forms.Button
    Friend WithEvents btnHelp As System.Windows.Forms.Button
    Friend WithEvents HelpProvider As System.Windows.Forms.HelpProvider
    Friend WithEvents labStatus As System.Windows.Forms.Label
    Friend WithEvents btnExit As System.Windows.Forms.Button
    Friend WithEvents grpSnoozeFor As System.Windows.Forms.GroupBox
    Friend WithEvents labSelect As System.Windows.Forms.Label

    <System.Diagnostics.DebuggerStepThrough()> _
    Private Sub InitializeComponent()
        Dim resources As System.Resources.ResourceManager = New System.Resources.ResourceManager(GetType(frmSnoozeUntil))
        Me.grpSnoozeFor = New System.Windows.Forms.GroupBox
        Me.rbToday = New System.Windows.Forms.RadioButton
        Me.rb3Hours = New System.Windows.Forms.RadioButton
        Me.rb2Hours = New System.Windows.Forms.RadioButton
        Me.rb90Minutes = New System.Windows.Forms.RadioButton
        Me.rb60Minutes = New System.Windows.Forms.RadioButton
        Me.rb30Minutes = New System.Windows.Forms.RadioButton
        Me.nupdSnoozeMinutes = New System.Windows.Forms.NumericUpDown
        Me.labSelect = New System.Windows.Forms.Label
        Me.btnSnooze = New System.Windows.Forms.Button
        Me.btnCancel = New System.Windows.Forms.Button
        Me.btnHelp = New System.Windows.Forms.Button
        Me.HelpProvider = New System.Windows.Forms.HelpProvider
        Me.labStatus = New System.Windows.Forms.Label
        Me.btnExit = New System.Windows.Forms.Button
        Me.grpSnoozeFor.SuspendLayout()
        CType(Me.nupdSnoozeMinutes, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.SuspendLayout()
        '
        'grpSnoozeFor
        '
        Me.grpSnoozeFor.Controls.Add(Me.rbToday)
        Me.grpSnoozeFor.Controls.Add(Me.rb3Hours)
        Me.grpSnoozeFor.Controls.Add(Me.rb2Hours)
        Me.grpSnoozeFor.Controls.Add(Me.rb90Minutes)
        Me.grpSnoozeFor.Controls.Add(Me.rb60Minutes)
        Me.grpSnoozeFor.Controls.Add(Me.rb30Minutes)
        Me.grpSnoozeFor.Location = New System.Drawing.Point(16, 40)
        Me.grpSnoozeFor.Name = "grpSnoozeFor"
        Me.grpSnoozeFor.Size = New System.Drawing.Size(160, 176)
        Me.grpSnoozeFor.TabIndex = 1
        Me.grpSnoozeFor.TabStop = False
        Me.grpSnoozeFor.Text = "Snooze for..."
        '
        'rbToday
        '
        Me.rbToday.Location = New System.Drawing.Point(16, 144)
        Me.rbToday.Name = "rbToday"
        Me.rbToday.Size = New System.Drawing.Size(128, 16)
        Me.rbToday.TabIndex = 5
        Me.rbToday.Text = "The rest of today"
        '
        'rb3Hours
        '
        Me.rb3Hours.Location = New System.Drawing.Point(16, 120)
        Me.rb3Hours.Name = "rb3Hours"
        Me.rb3Hours.Size = New System.Drawing.Size(96, 16)
        Me.rb3Hours.TabIndex = 4
        Me.rb3Hours.Text = "3 hours"
        '
        'rb2Hours
        '
        Me.rb2Hours.Location = New System.Drawing.Point(16, 96)
        Me.rb2Hours.Name = "rb2Hours"
        Me.rb2Hours.Size = New System.Drawing.Size(88, 16)
        Me.rb2Hours.TabIndex = 3
        Me.rb2Hours.Text = "2 hours"
        '
        'rb90Minutes
        '
        Me.rb90Minutes.Location = New System.Drawing.Point(16, 72)
        Me.rb90Minutes.Name = "rb90Minutes"
        Me.rb90Minutes.Size = New System.Drawing.Size(80, 16)
        Me.rb90Minutes.TabIndex = 2
        Me.rb90Minutes.Text = "90 minutes"
        '
        'rb60Minutes
        '
        Me.rb60Minutes.Location = New System.Drawing.Point(16, 48)
        Me.rb60Minutes.Name = "rb60Minutes"
        Me.rb60Minutes.Size = New System.Drawing.Size(88, 16)
        Me.rb60Minutes.TabIndex = 1
        Me.rb60Minutes.Text = "60 minutes"
        '
        'rb30Minutes
        '
        Me.rb30Minutes.Location = New System.Drawing.Point(16, 24)
        Me.rb30Minutes.Name = "rb30Minutes"
        Me.rb30Minutes.Size = New System.Drawing.Size(80, 16)
        Me.rb30Minutes.TabIndex = 0
        Me.rb30Minutes.Text = "30 minutes"
        '
        'nupdSnoozeMinutes
        '
        Me.nupdSnoozeMinutes.Location = New System.Drawing.Point(64, 264)
        Me.nupdSnoozeMinutes.Maximum = New Decimal(New Integer() {1440, 0, 0, 0})
        Me.nupdSnoozeMinutes.Minimum = New Decimal(New Integer() {1, 0, 0, 0})
        Me.nupdSnoozeMinutes.Name = "nupdSnoozeMinutes"
        Me.nupdSnoozeMinutes.Size = New System.Drawing.Size(112, 20)
        Me.nupdSnoozeMinutes.TabIndex = 3
        Me.nupdSnoozeMinutes.TextAlign = System.Windows.Forms.HorizontalAlignment.Center
        Me.nupdSnoozeMinutes.Value = New Decimal(New Integer() {60, 0, 0, 0})
        '
        'labSelect
        '
        Me.labSelect.Location = New System.Drawing.Point(16, 224)
        Me.labSelect.Name = "labSelect"
        Me.labSelect.Size = New System.Drawing.Size(152, 40)
        Me.labSelect.TabIndex = 2
        Me.labSelect.Text = "Or select a number of minutes to snooze..."
        '
        'btnSnooze
        '
        Me.btnSnooze.FlatStyle = System.Windows.Forms.FlatStyle.System
        Me.btnSnooze.Location = New System.Drawing.Point(16, 304)
        Me.btnSnooze.Name = "btnSnooze"
        Me.btnSnooze.Size = New System.Drawing.Size(160, 32)
        Me.btnSnooze.TabIndex = 4
        Me.btnSnooze.Text = "Snooze"
        '
        'btnCancel
        '
        Me.btnCancel.DialogResult = System.Windows.Forms.DialogResult.Cancel
        Me.btnCancel.FlatStyle = System.Windows.Forms.FlatStyle.System
        Me.btnCancel.Location = New System.Drawing.Point(16, 344)
        Me.btnCancel.Name = "btnCancel"
        Me.btnCancel.Size = New System.Drawing.Size(160, 32)
        Me.btnCancel.TabIndex = 5
        Me.btnCancel.Text = "Cancel snooze"
        '
        'btnHelp
        '
        Me.btnHelp.DialogResult = System.Windows.Forms.DialogResult.Cancel
        Me.btnHelp.FlatStyle = System.Windows.Forms.FlatStyle.System
        Me.HelpProvider.SetHelpKeyword(Me.btnHelp, "Snooze.htm")
        Me.HelpProvider.SetHelpNavigator(Me.btnHelp, System.Windows.Forms.HelpNavigator.Topic)
        Me.btnHelp.Location = New System.Drawing.Point(16, 424)
        Me.btnHelp.Name = "btnHelp"
        Me.HelpProvider.SetShowHelp(Me.btnHelp, True)
        Me.btnHelp.Size = New System.Drawing.Size(160, 32)
        Me.btnHelp.TabIndex = 7
        Me.btnHelp.Text = "Help"
        '
        'HelpProvider
        '
        Me.HelpProvider.HelpNamespace = "RSSAggregator.chm"
        '
        'labStatus
        '
        Me.labStatus.Font = New System.Drawing.Font("Microsoft Sans Serif", 8.25!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.labStatus.ForeColor = System.Drawing.Color.FromArgb(CType(CType(192, Byte), Integer), CType(CType(0, Byte), Integer), CType(CType(0, Byte), Integer))
        Me.labStatus.Location = New System.Drawing.Point(16, 8)
        Me.labStatus.Name = "labStatus"
        Me.labStatus.Size = New System.Drawing.Size(160, 24)
        Me.labStatus.TabIndex = 0
        '
        'btnExit
        '
        Me.btnExit.DialogResult = System.Windows.Forms.DialogResult.Cancel
        Me.btnExit.FlatStyle = System.Windows.Forms.FlatStyle.System
        Me.btnExit.Location = New System.Drawing.Point(16, 384)
        Me.btnExit.Name = "btnExit"
        Me.btnExit.Size = New System.Drawing.Size(160, 32)
        Me.btnExit.TabIndex = 6
        Me.btnExit.Text = "No change"
        '
        'frmSnoozeUntil
        '
        Me.AcceptButton = Me.btnSnooze
        Me.AutoScaleBaseSize = New System.Drawing.Size(5, 13)
        Me.BackColor = System.Drawing.Color.FromArgb(CType(CType(216, Byte), Integer), CType(CType(228, Byte), Integer), CType(CType(248, Byte), Integer))
        Me.CancelButton = Me.btnExit
        Me.ClientSize = New System.Drawing.Size(184, 460)
        Me.Controls.Add(Me.btnExit)
        Me.Controls.Add(Me.labStatus)
        Me.Controls.Add(Me.btnHelp)
        Me.Controls.Add(Me.btnCancel)
        Me.Controls.Add(Me.btnSnooze)
        Me.Controls.Add(Me.labSelect)
        Me.Controls.Add(Me.nupdSnoozeMinutes)
        Me.Controls.Add(Me.grpSnoozeFor)
        Me.HelpProvider.SetHelpKeyword(Me, "Snooze.htm")
        Me.HelpProvider.SetHelpNavigator(Me, System.Windows.Forms.HelpNavigator.Topic)
        Me.Icon = CType(resources.GetObject("$this.Icon"), System.Drawing.Icon)
        Me.MaximumSize = New System.Drawing.Size(200, 496)
        Me.MinimumSize = New System.Drawing.Size(200, 496)
        Me.Name = "frmSnoozeUntil"
        Me.HelpProvider.SetShowHelp(Me, True)
        Me.Text = "Snooze until..."
        Me.TopMost = True
        Me.grpSnoozeFor.ResumeLayout(False)
        CType(Me.nupdSnoozeMinutes, System.ComponentModel.ISupportInitialize).EndInit()
        Me.ResumeLayout(False)

    End Sub
End Class
