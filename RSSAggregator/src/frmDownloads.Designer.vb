<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> Partial Class frmDownloads
    Inherits System.Windows.Forms.Form

    Public Sub New()
        MyBase.New()

        'This call is required by the Windows Form Designer.
        InitializeComponent()

    End Sub

    'Form overrides dispose to clean up the component list.
    <System.Diagnostics.DebuggerNonUserCode()> _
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

    Friend WithEvents capFileName As System.Windows.Forms.Label
    Friend WithEvents capDirectory As System.Windows.Forms.Label
    Friend WithEvents capProgress As System.Windows.Forms.Label
    Friend WithEvents capTimeToComplete As System.Windows.Forms.Label
    Friend WithEvents btnCancel As System.Windows.Forms.Button
    Friend WithEvents btnQueue As System.Windows.Forms.Button
    Friend WithEvents btnDrop As System.Windows.Forms.Button
    Friend WithEvents btnReload As System.Windows.Forms.Button
    Friend WithEvents btnOpen As System.Windows.Forms.Button
    Friend WithEvents btnCopy As System.Windows.Forms.Button
    Friend WithEvents btnMove As System.Windows.Forms.Button
    Friend WithEvents btnHide As System.Windows.Forms.Button
    Friend WithEvents btnHelp As System.Windows.Forms.Button
    Friend WithEvents btnRefresh As System.Windows.Forms.Button
    Friend WithEvents progressBar As System.Windows.Forms.ProgressBar
    Friend WithEvents listDLs As System.Windows.Forms.ListView
    Friend WithEvents ImageList As System.Windows.Forms.ImageList
    Friend WithEvents lvItem As System.Windows.Forms.ColumnHeader
    Friend WithEvents lvStatus As System.Windows.Forms.ColumnHeader
    Friend WithEvents capChannel As System.Windows.Forms.Label
    Friend WithEvents capItem As System.Windows.Forms.Label
    Friend WithEvents HelpProvider As System.Windows.Forms.HelpProvider
    Friend WithEvents labWhatsShowing As System.Windows.Forms.Label
    Friend WithEvents cbHideDownloaded As System.Windows.Forms.CheckBox
    Friend WithEvents cbHideNotAvailable As System.Windows.Forms.CheckBox
    Friend WithEvents cbHideDropped As System.Windows.Forms.CheckBox
    Friend WithEvents dlgSaveFile As System.Windows.Forms.SaveFileDialog
    Friend WithEvents dlgFolderBrowser As System.Windows.Forms.FolderBrowserDialog
    Friend WithEvents btnResetProblems As System.Windows.Forms.Button
    Friend WithEvents labCurrentDownload As System.Windows.Forms.Label

    'NOTE: The following procedure is required by the Windows Form Designer
    'It can be modified using the Windows Form Designer.  
    'Do not modify it using the code editor.
    <System.Diagnostics.DebuggerStepThrough()> Private Sub InitializeComponent()
        Me.components = New System.ComponentModel.Container
        Dim resources As System.Resources.ResourceManager = New System.Resources.ResourceManager(GetType(frmDownloads))
        Me.labCurrentDownload = New System.Windows.Forms.Label
        Me.capFileName = New System.Windows.Forms.Label
        Me.capDirectory = New System.Windows.Forms.Label
        Me.capProgress = New System.Windows.Forms.Label
        Me.progressBar = New System.Windows.Forms.ProgressBar
        Me.capTimeToComplete = New System.Windows.Forms.Label
        Me.labWhatsShowing = New System.Windows.Forms.Label
        Me.btnCancel = New System.Windows.Forms.Button
        Me.btnQueue = New System.Windows.Forms.Button
        Me.btnDrop = New System.Windows.Forms.Button
        Me.btnReload = New System.Windows.Forms.Button
        Me.btnOpen = New System.Windows.Forms.Button
        Me.btnCopy = New System.Windows.Forms.Button
        Me.btnMove = New System.Windows.Forms.Button
        Me.btnHide = New System.Windows.Forms.Button
        Me.btnHelp = New System.Windows.Forms.Button
        Me.btnRefresh = New System.Windows.Forms.Button
        Me.listDLs = New System.Windows.Forms.ListView
        Me.lvItem = New System.Windows.Forms.ColumnHeader
        Me.lvStatus = New System.Windows.Forms.ColumnHeader
        Me.ImageList = New System.Windows.Forms.ImageList(Me.components)
        Me.capChannel = New System.Windows.Forms.Label
        Me.capItem = New System.Windows.Forms.Label
        Me.HelpProvider = New System.Windows.Forms.HelpProvider
        Me.cbHideDownloaded = New System.Windows.Forms.CheckBox
        Me.cbHideNotAvailable = New System.Windows.Forms.CheckBox
        Me.cbHideDropped = New System.Windows.Forms.CheckBox
        Me.dlgSaveFile = New System.Windows.Forms.SaveFileDialog
        Me.dlgFolderBrowser = New System.Windows.Forms.FolderBrowserDialog
        Me.btnResetProblems = New System.Windows.Forms.Button
        Me.SuspendLayout()
        '
        'labCurrentDownload
        '
        Me.labCurrentDownload.Font = New System.Drawing.Font("Microsoft Sans Serif", 9.0!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.labCurrentDownload.ForeColor = System.Drawing.Color.FromArgb(CType(CType(49, Byte), Integer), CType(CType(106, Byte), Integer), CType(CType(197, Byte), Integer))
        Me.labCurrentDownload.Location = New System.Drawing.Point(8, 8)
        Me.labCurrentDownload.Name = "labCurrentDownload"
        Me.labCurrentDownload.Size = New System.Drawing.Size(152, 23)
        Me.labCurrentDownload.TabIndex = 0
        Me.labCurrentDownload.Text = "Current download:"
        '
        'capFileName
        '
        Me.capFileName.Anchor = CType(((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Left) _
                    Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.capFileName.Location = New System.Drawing.Point(16, 32)
        Me.capFileName.Name = "capFileName"
        Me.capFileName.Size = New System.Drawing.Size(448, 16)
        Me.capFileName.TabIndex = 3
        Me.capFileName.Visible = False
        '
        'capDirectory
        '
        Me.capDirectory.Anchor = CType(((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Left) _
                    Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.capDirectory.Location = New System.Drawing.Point(16, 48)
        Me.capDirectory.Name = "capDirectory"
        Me.capDirectory.Size = New System.Drawing.Size(448, 16)
        Me.capDirectory.TabIndex = 4
        Me.capDirectory.Visible = False
        '
        'capProgress
        '
        Me.capProgress.Anchor = CType(((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Left) _
                    Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.capProgress.Location = New System.Drawing.Point(16, 64)
        Me.capProgress.Name = "capProgress"
        Me.capProgress.Size = New System.Drawing.Size(448, 16)
        Me.capProgress.TabIndex = 5
        Me.capProgress.Visible = False
        '
        'progressBar
        '
        Me.progressBar.Anchor = CType(((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Left) _
                    Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.progressBar.Location = New System.Drawing.Point(16, 80)
        Me.progressBar.Name = "progressBar"
        Me.progressBar.Size = New System.Drawing.Size(456, 23)
        Me.progressBar.TabIndex = 6
        Me.progressBar.Visible = False
        '
        'capTimeToComplete
        '
        Me.capTimeToComplete.Anchor = CType(((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Left) _
                    Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.capTimeToComplete.Location = New System.Drawing.Point(16, 104)
        Me.capTimeToComplete.Name = "capTimeToComplete"
        Me.capTimeToComplete.Size = New System.Drawing.Size(448, 16)
        Me.capTimeToComplete.TabIndex = 7
        Me.capTimeToComplete.Visible = False
        '
        'labWhatsShowing
        '
        Me.labWhatsShowing.Font = New System.Drawing.Font("Microsoft Sans Serif", 9.0!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.labWhatsShowing.ForeColor = System.Drawing.Color.FromArgb(CType(CType(49, Byte), Integer), CType(CType(106, Byte), Integer), CType(CType(197, Byte), Integer))
        Me.labWhatsShowing.Location = New System.Drawing.Point(8, 152)
        Me.labWhatsShowing.Name = "labWhatsShowing"
        Me.labWhatsShowing.Size = New System.Drawing.Size(88, 23)
        Me.labWhatsShowing.TabIndex = 9
        Me.labWhatsShowing.Text = "Downloads:"
        '
        'btnCancel
        '
        Me.btnCancel.Anchor = CType((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.btnCancel.DialogResult = System.Windows.Forms.DialogResult.Cancel
        Me.btnCancel.FlatStyle = System.Windows.Forms.FlatStyle.System
        Me.btnCancel.Location = New System.Drawing.Point(296, 120)
        Me.btnCancel.Name = "btnCancel"
        Me.btnCancel.Size = New System.Drawing.Size(176, 23)
        Me.btnCancel.TabIndex = 8
        Me.btnCancel.Text = "Cancel this download"
        Me.btnCancel.Visible = False
        '
        'btnQueue
        '
        Me.btnQueue.Anchor = CType((System.Windows.Forms.AnchorStyles.Bottom Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.btnQueue.Enabled = False
        Me.btnQueue.FlatStyle = System.Windows.Forms.FlatStyle.System
        Me.btnQueue.Location = New System.Drawing.Point(88, 329)
        Me.btnQueue.Name = "btnQueue"
        Me.btnQueue.Size = New System.Drawing.Size(64, 23)
        Me.btnQueue.TabIndex = 15
        Me.btnQueue.Text = "Queue"
        '
        'btnDrop
        '
        Me.btnDrop.Anchor = CType((System.Windows.Forms.AnchorStyles.Bottom Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.btnDrop.Enabled = False
        Me.btnDrop.FlatStyle = System.Windows.Forms.FlatStyle.System
        Me.btnDrop.Location = New System.Drawing.Point(152, 329)
        Me.btnDrop.Name = "btnDrop"
        Me.btnDrop.Size = New System.Drawing.Size(64, 23)
        Me.btnDrop.TabIndex = 16
        Me.btnDrop.Text = "Drop"
        '
        'btnReload
        '
        Me.btnReload.Anchor = CType((System.Windows.Forms.AnchorStyles.Bottom Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.btnReload.Enabled = False
        Me.btnReload.FlatStyle = System.Windows.Forms.FlatStyle.System
        Me.btnReload.Location = New System.Drawing.Point(216, 329)
        Me.btnReload.Name = "btnReload"
        Me.btnReload.Size = New System.Drawing.Size(64, 23)
        Me.btnReload.TabIndex = 17
        Me.btnReload.Text = "Reload"
        '
        'btnOpen
        '
        Me.btnOpen.Anchor = CType((System.Windows.Forms.AnchorStyles.Bottom Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.btnOpen.Enabled = False
        Me.btnOpen.FlatStyle = System.Windows.Forms.FlatStyle.System
        Me.btnOpen.Location = New System.Drawing.Point(280, 329)
        Me.btnOpen.Name = "btnOpen"
        Me.btnOpen.Size = New System.Drawing.Size(64, 23)
        Me.btnOpen.TabIndex = 18
        Me.btnOpen.Text = "Open"
        '
        'btnCopy
        '
        Me.btnCopy.Anchor = CType((System.Windows.Forms.AnchorStyles.Bottom Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.btnCopy.Enabled = False
        Me.btnCopy.FlatStyle = System.Windows.Forms.FlatStyle.System
        Me.btnCopy.Location = New System.Drawing.Point(344, 329)
        Me.btnCopy.Name = "btnCopy"
        Me.btnCopy.Size = New System.Drawing.Size(64, 23)
        Me.btnCopy.TabIndex = 19
        Me.btnCopy.Text = "Copy"
        '
        'btnMove
        '
        Me.btnMove.Anchor = CType((System.Windows.Forms.AnchorStyles.Bottom Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.btnMove.Enabled = False
        Me.btnMove.FlatStyle = System.Windows.Forms.FlatStyle.System
        Me.btnMove.Location = New System.Drawing.Point(408, 329)
        Me.btnMove.Name = "btnMove"
        Me.btnMove.Size = New System.Drawing.Size(64, 23)
        Me.btnMove.TabIndex = 20
        Me.btnMove.Text = "Move"
        '
        'btnHide
        '
        Me.btnHide.Anchor = CType((System.Windows.Forms.AnchorStyles.Bottom Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.btnHide.DialogResult = System.Windows.Forms.DialogResult.Cancel
        Me.btnHide.FlatStyle = System.Windows.Forms.FlatStyle.System
        Me.btnHide.Location = New System.Drawing.Point(328, 359)
        Me.btnHide.Name = "btnHide"
        Me.btnHide.Size = New System.Drawing.Size(144, 23)
        Me.btnHide.TabIndex = 23
        Me.btnHide.Text = "Hide this screen"
        '
        'btnHelp
        '
        Me.btnHelp.Anchor = CType((System.Windows.Forms.AnchorStyles.Bottom Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.btnHelp.FlatStyle = System.Windows.Forms.FlatStyle.System
        Me.btnHelp.Location = New System.Drawing.Point(88, 359)
        Me.btnHelp.Name = "btnHelp"
        Me.btnHelp.Size = New System.Drawing.Size(64, 23)
        Me.btnHelp.TabIndex = 21
        Me.btnHelp.Text = "Help"
        '
        'btnRefresh
        '
        Me.btnRefresh.Anchor = CType((System.Windows.Forms.AnchorStyles.Bottom Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.btnRefresh.FlatStyle = System.Windows.Forms.FlatStyle.System
        Me.btnRefresh.Location = New System.Drawing.Point(168, 359)
        Me.btnRefresh.Name = "btnRefresh"
        Me.btnRefresh.Size = New System.Drawing.Size(144, 23)
        Me.btnRefresh.TabIndex = 22
        Me.btnRefresh.Text = "Refresh this screen"
        '
        'listDLs
        '
        Me.listDLs.Anchor = CType((((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Bottom) _
                    Or System.Windows.Forms.AnchorStyles.Left) _
                    Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.listDLs.BorderStyle = System.Windows.Forms.BorderStyle.FixedSingle
        Me.listDLs.Columns.AddRange(New System.Windows.Forms.ColumnHeader() {Me.lvItem, Me.lvStatus})
        Me.listDLs.FullRowSelect = True
        Me.listDLs.GridLines = True
        Me.listDLs.HeaderStyle = System.Windows.Forms.ColumnHeaderStyle.Nonclickable
        Me.listDLs.HideSelection = False
        Me.listDLs.LabelWrap = False
        Me.listDLs.Location = New System.Drawing.Point(8, 176)
        Me.listDLs.MultiSelect = False
        Me.listDLs.Name = "listDLs"
        Me.listDLs.Size = New System.Drawing.Size(464, 152)
        Me.listDLs.SmallImageList = Me.ImageList
        Me.listDLs.TabIndex = 13
        Me.listDLs.View = System.Windows.Forms.View.Details
        '
        'lvItem
        '
        Me.lvItem.Text = "Item"
        Me.lvItem.Width = 200
        '
        'lvStatus
        '
        Me.lvStatus.Text = "Status"
        Me.lvStatus.Width = 179
        '
        'ImageList
        '
        Me.ImageList.ImageSize = New System.Drawing.Size(26, 10)
        Me.ImageList.ImageStream = CType(resources.GetObject("ImageList.ImageStream"), System.Windows.Forms.ImageListStreamer)
        Me.ImageList.TransparentColor = System.Drawing.Color.Transparent
        '
        'capChannel
        '
        Me.capChannel.Location = New System.Drawing.Point(176, 8)
        Me.capChannel.Name = "capChannel"
        Me.capChannel.Size = New System.Drawing.Size(48, 16)
        Me.capChannel.TabIndex = 1
        Me.capChannel.Visible = False
        '
        'capItem
        '
        Me.capItem.Location = New System.Drawing.Point(240, 8)
        Me.capItem.Name = "capItem"
        Me.capItem.Size = New System.Drawing.Size(48, 16)
        Me.capItem.TabIndex = 2
        Me.capItem.Visible = False
        '
        'HelpProvider
        '
        Me.HelpProvider.HelpNamespace = "RSSAggregator.chm"
        '
        'cbHideDownloaded
        '
        Me.cbHideDownloaded.Anchor = CType((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.cbHideDownloaded.FlatStyle = System.Windows.Forms.FlatStyle.System
        Me.cbHideDownloaded.Location = New System.Drawing.Point(104, 152)
        Me.cbHideDownloaded.Name = "cbHideDownloaded"
        Me.cbHideDownloaded.Size = New System.Drawing.Size(120, 24)
        Me.cbHideDownloaded.TabIndex = 10
        Me.cbHideDownloaded.Text = "Hide if downloaded"
        '
        'cbHideNotAvailable
        '
        Me.cbHideNotAvailable.Anchor = CType((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.cbHideNotAvailable.FlatStyle = System.Windows.Forms.FlatStyle.System
        Me.cbHideNotAvailable.Location = New System.Drawing.Point(232, 152)
        Me.cbHideNotAvailable.Name = "cbHideNotAvailable"
        Me.cbHideNotAvailable.Size = New System.Drawing.Size(128, 24)
        Me.cbHideNotAvailable.TabIndex = 11
        Me.cbHideNotAvailable.Text = "Hide if not available"
        '
        'cbHideDropped
        '
        Me.cbHideDropped.Anchor = CType((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.cbHideDropped.FlatStyle = System.Windows.Forms.FlatStyle.System
        Me.cbHideDropped.Location = New System.Drawing.Point(368, 152)
        Me.cbHideDropped.Name = "cbHideDropped"
        Me.cbHideDropped.TabIndex = 12
        Me.cbHideDropped.Text = "Hide if dropped"
        '
        'dlgSaveFile
        '
        Me.dlgSaveFile.AddExtension = False
        Me.dlgSaveFile.Filter = "All files|*.*"
        Me.dlgSaveFile.Title = "Move downloaded file"
        '
        'dlgFolderBrowser
        '
        Me.dlgFolderBrowser.Description = "Select the directory to copy to..."
        '
        'btnResetProblems
        '
        Me.btnResetProblems.Anchor = CType((System.Windows.Forms.AnchorStyles.Bottom Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.btnResetProblems.FlatStyle = System.Windows.Forms.FlatStyle.System
        Me.btnResetProblems.Location = New System.Drawing.Point(8, 329)
        Me.btnResetProblems.Name = "btnResetProblems"
        Me.btnResetProblems.Size = New System.Drawing.Size(72, 55)
        Me.btnResetProblems.TabIndex = 14
        Me.btnResetProblems.Text = "Requeue all problem downloads"
        Me.btnResetProblems.Visible = False
        '
        'frmDownloads
        '
        Me.AcceptButton = Me.btnRefresh
        Me.AutoScaleBaseSize = New System.Drawing.Size(5, 13)
        Me.BackColor = System.Drawing.Color.FromArgb(CType(CType(216, Byte), Integer), CType(CType(228, Byte), Integer), CType(CType(248, Byte), Integer))
        Me.CancelButton = Me.btnHide
        Me.ClientSize = New System.Drawing.Size(480, 389)
        Me.Controls.Add(Me.btnResetProblems)
        Me.Controls.Add(Me.cbHideDropped)
        Me.Controls.Add(Me.cbHideNotAvailable)
        Me.Controls.Add(Me.cbHideDownloaded)
        Me.Controls.Add(Me.capItem)
        Me.Controls.Add(Me.capChannel)
        Me.Controls.Add(Me.listDLs)
        Me.Controls.Add(Me.btnRefresh)
        Me.Controls.Add(Me.btnHelp)
        Me.Controls.Add(Me.btnHide)
        Me.Controls.Add(Me.btnMove)
        Me.Controls.Add(Me.btnCopy)
        Me.Controls.Add(Me.btnOpen)
        Me.Controls.Add(Me.btnReload)
        Me.Controls.Add(Me.btnDrop)
        Me.Controls.Add(Me.btnQueue)
        Me.Controls.Add(Me.btnCancel)
        Me.Controls.Add(Me.labWhatsShowing)
        Me.Controls.Add(Me.capTimeToComplete)
        Me.Controls.Add(Me.progressBar)
        Me.Controls.Add(Me.capProgress)
        Me.Controls.Add(Me.capDirectory)
        Me.Controls.Add(Me.capFileName)
        Me.Controls.Add(Me.labCurrentDownload)
        Me.HelpProvider.SetHelpKeyword(Me, "Downloads.htm")
        Me.HelpProvider.SetHelpNavigator(Me, System.Windows.Forms.HelpNavigator.Topic)
        Me.Icon = CType(resources.GetObject("$this.Icon"), System.Drawing.Icon)
        Me.MinimumSize = New System.Drawing.Size(496, 424)
        Me.Name = "frmDownloads"
        Me.HelpProvider.SetShowHelp(Me, True)
        Me.SizeGripStyle = System.Windows.Forms.SizeGripStyle.Show
        Me.Text = "RSS Aggregator Download Summary"
        Me.ResumeLayout(False)

    End Sub

End Class
