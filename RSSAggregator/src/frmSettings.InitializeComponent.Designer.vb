Partial Public Class frmSettings
    Inherits System.Windows.Forms.Form

    'NOTE: The following procedure is required by the Windows Form Designer
    'It can be modified using the Windows Form Designer.  
    'Do not modify it using the code editor.
    <System.Diagnostics.DebuggerStepThrough()> _
    Private Sub InitializeComponent()
        Me.components = New System.ComponentModel.Container()
        Dim resources As System.Resources.ResourceManager = New System.Resources.ResourceManager(GetType(frmSettings))
        Me.TabControl = New System.Windows.Forms.TabControl()
        Me.General = New System.Windows.Forms.TabPage()
        Me.pnlGeneral = New System.Windows.Forms.Panel()
        Me.cbDisableDoubleRunningCheck = New System.Windows.Forms.CheckBox()
        Me.cbDisableScriptCheck = New System.Windows.Forms.CheckBox()
        Me.cbAutoStart = New System.Windows.Forms.CheckBox()
        Me.cbMinimise = New System.Windows.Forms.CheckBox()
        Me.Label12 = New System.Windows.Forms.Label()
        Me.nupdInactivityInterval = New System.Windows.Forms.NumericUpDown()
        Me.Label11 = New System.Windows.Forms.Label()
        Me.GroupBox8 = New System.Windows.Forms.GroupBox()
        Me.cbTimeLimit2 = New System.Windows.Forms.ComboBox()
        Me.capTimeLimit2 = New System.Windows.Forms.Label()
        Me.cbTimeLimit1 = New System.Windows.Forms.ComboBox()
        Me.capTimeLimit1 = New System.Windows.Forms.Label()
        Me.btnBitTorrent = New System.Windows.Forms.Button()
        Me.txtBitTorrent = New System.Windows.Forms.TextBox()
        Me.capBitTorrent = New System.Windows.Forms.Label()
        Me.txtDownloadDir = New System.Windows.Forms.TextBox()
        Me.btnDirBrowse = New System.Windows.Forms.Button()
        Me.capDownloadDir = New System.Windows.Forms.Label()
        Me.capImmediateLimit = New System.Windows.Forms.Label()
        Me.nupdImmediateLimit = New System.Windows.Forms.NumericUpDown()
        Me.rbDownloadManual = New System.Windows.Forms.RadioButton()
        Me.rbDownloadAll = New System.Windows.Forms.RadioButton()
        Me.rbDownloadNone = New System.Windows.Forms.RadioButton()
        Me.btnHelp = New System.Windows.Forms.Button()
        Me.cbRandomise = New System.Windows.Forms.CheckBox()
        Me.btnSaveExit4 = New System.Windows.Forms.Button()
        Me.btnCancel4 = New System.Windows.Forms.Button()
        Me.GroupBox5 = New System.Windows.Forms.GroupBox()
        Me.txtEncryptionPassword2 = New System.Windows.Forms.TextBox()
        Me.txtEncryptionPassword = New System.Windows.Forms.TextBox()
        Me.capEncryptionPassword = New System.Windows.Forms.Label()
        Me.rbExternalEncryption = New System.Windows.Forms.RadioButton()
        Me.rbInternalEncryption = New System.Windows.Forms.RadioButton()
        Me.rbNoEncryption = New System.Windows.Forms.RadioButton()
        Me.cbUseExternalBrowser = New System.Windows.Forms.CheckBox()
        Me.GroupBox3 = New System.Windows.Forms.GroupBox()
        Me.btnMainFontCol = New System.Windows.Forms.Button()
        Me.btnMainFont = New System.Windows.Forms.Button()
        Me.pnlMainFontCol = New System.Windows.Forms.Panel()
        Me.cbAutoTrack = New System.Windows.Forms.CheckBox()
        Me.cbAutoIgnore = New System.Windows.Forms.CheckBox()
        Me.Alert = New System.Windows.Forms.TabPage()
        Me.pnlAlert = New System.Windows.Forms.Panel()
        Me.cbDisableNormalAlerts = New System.Windows.Forms.CheckBox()
        Me.cbAlertDisable = New System.Windows.Forms.CheckBox()
        Me.gbDownloadSettings = New System.Windows.Forms.GroupBox()
        Me.btnDownloadTest = New System.Windows.Forms.Button()
        Me.btnDownloadFont = New System.Windows.Forms.Button()
        Me.btnDownloadFontCol = New System.Windows.Forms.Button()
        Me.btnDownloadWinCol = New System.Windows.Forms.Button()
        Me.Label10 = New System.Windows.Forms.Label()
        Me.nupdDownloadOpacity = New System.Windows.Forms.NumericUpDown()
        Me.pnlDownloadFontCol = New System.Windows.Forms.Panel()
        Me.pnlDownloadWinCol = New System.Windows.Forms.Panel()
        Me.gbAlertSound = New System.Windows.Forms.GroupBox()
        Me.capSoundFile = New System.Windows.Forms.LinkLabel()
        Me.btnSelectSound = New System.Windows.Forms.Button()
        Me.rbSelect = New System.Windows.Forms.RadioButton()
        Me.rbBeep = New System.Windows.Forms.RadioButton()
        Me.rbNoSound = New System.Windows.Forms.RadioButton()
        Me.btnHelp2 = New System.Windows.Forms.Button()
        Me.gbShowAt = New System.Windows.Forms.GroupBox()
        Me.rbBottomRight = New System.Windows.Forms.RadioButton()
        Me.rbBottomLeft = New System.Windows.Forms.RadioButton()
        Me.rbTopRight = New System.Windows.Forms.RadioButton()
        Me.rbTopLeft = New System.Windows.Forms.RadioButton()
        Me.btnCancel2 = New System.Windows.Forms.Button()
        Me.btnSaveExit2 = New System.Windows.Forms.Button()
        Me.gbNewsflashSettings = New System.Windows.Forms.GroupBox()
        Me.btnFlashTest = New System.Windows.Forms.Button()
        Me.btnFlashFont = New System.Windows.Forms.Button()
        Me.btnFlashFontCol = New System.Windows.Forms.Button()
        Me.btnFlashWinCol = New System.Windows.Forms.Button()
        Me.Label8 = New System.Windows.Forms.Label()
        Me.nupdFlashOpacity = New System.Windows.Forms.NumericUpDown()
        Me.pnlFlashFontCol = New System.Windows.Forms.Panel()
        Me.pnlFlashWinCol = New System.Windows.Forms.Panel()
        Me.gbAlertBox = New System.Windows.Forms.GroupBox()
        Me.btnNormTest = New System.Windows.Forms.Button()
        Me.btnNormFont = New System.Windows.Forms.Button()
        Me.btnNormFontCol = New System.Windows.Forms.Button()
        Me.btnNormWinCol = New System.Windows.Forms.Button()
        Me.capNormOpacity = New System.Windows.Forms.Label()
        Me.nupdNormOpacity = New System.Windows.Forms.NumericUpDown()
        Me.pnlNormFontCol = New System.Windows.Forms.Panel()
        Me.pnlNormWinCol = New System.Windows.Forms.Panel()
        Me.Channels = New System.Windows.Forms.TabPage()
        Me.Splitter = New System.Windows.Forms.Splitter()
        Me.pnlChannels = New System.Windows.Forms.Panel()
        Me.cbSuppressDownloadAlerts = New System.Windows.Forms.CheckBox()
        Me.cbDecodeURLs = New System.Windows.Forms.CheckBox()
        Me.txtChannelDirectory = New System.Windows.Forms.TextBox()
        Me.btnChannelDirBrowse = New System.Windows.Forms.Button()
        Me.Label14 = New System.Windows.Forms.Label()
        Me.cbNewsflashOnly = New System.Windows.Forms.CheckBox()
        Me.tabChannelSettings = New System.Windows.Forms.TabControl()
        Me.tpNewsflash = New System.Windows.Forms.TabPage()
        Me.txtFlash = New System.Windows.Forms.TextBox()
        Me.capFlash = New System.Windows.Forms.Label()
        Me.tpAdRemove = New System.Windows.Forms.TabPage()
        Me.txtAdvert = New System.Windows.Forms.TextBox()
        Me.Label13 = New System.Windows.Forms.Label()
        Me.dupdUnits = New System.Windows.Forms.DomainUpDown()
        Me.capRequesterMinimum = New System.Windows.Forms.Label()
        Me.txtRequestedIntervalMinutes = New System.Windows.Forms.TextBox()
        Me.cbDisableCompression = New System.Windows.Forms.CheckBox()
        Me.cbSuppressHTTPHeaders = New System.Windows.Forms.CheckBox()
        Me.txtPwdFieldName = New System.Windows.Forms.TextBox()
        Me.txtUIDFieldName = New System.Windows.Forms.TextBox()
        Me.Label9 = New System.Windows.Forms.Label()
        Me.Label7 = New System.Windows.Forms.Label()
        Me.txtPwdPageTitle = New System.Windows.Forms.TextBox()
        Me.Label6 = New System.Windows.Forms.Label()
        Me.Label1 = New System.Windows.Forms.Label()
        Me.btnHelp3 = New System.Windows.Forms.Button()
        Me.cbProxy = New System.Windows.Forms.CheckBox()
        Me.btnCancel = New System.Windows.Forms.Button()
        Me.btnSaveExit = New System.Windows.Forms.Button()
        Me.btnUpdate = New System.Windows.Forms.Button()
        Me.capLink = New System.Windows.Forms.LinkLabel()
        Me.txtPassword = New System.Windows.Forms.TextBox()
        Me.Label5 = New System.Windows.Forms.Label()
        Me.txtUserId = New System.Windows.Forms.TextBox()
        Me.Label4 = New System.Windows.Forms.Label()
        Me.cbShowBalloons = New System.Windows.Forms.CheckBox()
        Me.nudFrequency = New System.Windows.Forms.NumericUpDown()
        Me.Label3 = New System.Windows.Forms.Label()
        Me.txtRSSSource = New System.Windows.Forms.TextBox()
        Me.Label2 = New System.Windows.Forms.Label()
        Me.capTitle = New System.Windows.Forms.Label()
        Me.ChannelList = New System.Windows.Forms.ListBox()
        Me.ChannelSequence = New System.Windows.Forms.TabPage()
        Me.btnHelp4 = New System.Windows.Forms.Button()
        Me.ChannelList2 = New System.Windows.Forms.ListBox()
        Me.btnDone = New System.Windows.Forms.Button()
        Me.btnMoveDown = New System.Windows.Forms.Button()
        Me.btnMoveUp = New System.Windows.Forms.Button()
        Me.ProxyServer = New System.Windows.Forms.TabPage()
        Me.pnlProxy = New System.Windows.Forms.Panel()
        Me.pnlSequence = New System.Windows.Forms.Panel()
        Me.btnHelp5 = New System.Windows.Forms.Button()
        Me.btnCancel3 = New System.Windows.Forms.Button()
        Me.btnSaveExit3 = New System.Windows.Forms.Button()
        Me.txtProxyPort = New System.Windows.Forms.TextBox()
        Me.txtProxyAddress = New System.Windows.Forms.TextBox()
        Me.grpProxyAuth = New System.Windows.Forms.GroupBox()
        Me.rbUseProvided = New System.Windows.Forms.RadioButton()
        Me.rbWindowsAuth = New System.Windows.Forms.RadioButton()
        Me.rbNoAuth = New System.Windows.Forms.RadioButton()
        Me.txtProxyPassword = New System.Windows.Forms.TextBox()
        Me.txtProxyUserId = New System.Windows.Forms.TextBox()
        Me.capProxyPassword = New System.Windows.Forms.Label()
        Me.capProxyUserId = New System.Windows.Forms.Label()
        Me.cbByPassProxy = New System.Windows.Forms.CheckBox()
        Me.capProxyPort = New System.Windows.Forms.Label()
        Me.capProxyAddress = New System.Windows.Forms.Label()
        Me.grpProxyUsage = New System.Windows.Forms.GroupBox()
        Me.rbUseSettings = New System.Windows.Forms.RadioButton()
        Me.rbNoProxy = New System.Windows.Forms.RadioButton()
        Me.rbUseIE = New System.Windows.Forms.RadioButton()
        Me.FontDialog = New System.Windows.Forms.FontDialog()
        Me.ColorDialog = New System.Windows.Forms.ColorDialog()
        Me.ToolTip = New System.Windows.Forms.ToolTip(Me.components)
        Me.HelpProvider = New System.Windows.Forms.HelpProvider()
        Me.OpenFileDialog = New System.Windows.Forms.OpenFileDialog()
        Me.dlgDownloadDir = New System.Windows.Forms.FolderBrowserDialog()
        Me.capMargin1 = New System.Windows.Forms.Label()
        Me.nupdAlertMargin = New System.Windows.Forms.NumericUpDown()
        Me.capMargin2 = New System.Windows.Forms.Label()
        Me.cbVistaEffect = New System.Windows.Forms.CheckBox()
        Me.TabControl.SuspendLayout()
        Me.General.SuspendLayout()
        Me.pnlGeneral.SuspendLayout()
        CType(Me.nupdInactivityInterval, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.GroupBox8.SuspendLayout()
        CType(Me.nupdImmediateLimit, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.GroupBox5.SuspendLayout()
        Me.GroupBox3.SuspendLayout()
        Me.Alert.SuspendLayout()
        Me.pnlAlert.SuspendLayout()
        Me.gbDownloadSettings.SuspendLayout()
        CType(Me.nupdDownloadOpacity, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.gbAlertSound.SuspendLayout()
        Me.gbShowAt.SuspendLayout()
        Me.gbNewsflashSettings.SuspendLayout()
        CType(Me.nupdFlashOpacity, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.gbAlertBox.SuspendLayout()
        CType(Me.nupdNormOpacity, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.Channels.SuspendLayout()
        Me.pnlChannels.SuspendLayout()
        Me.tabChannelSettings.SuspendLayout()
        Me.tpNewsflash.SuspendLayout()
        Me.tpAdRemove.SuspendLayout()
        CType(Me.nudFrequency, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.ChannelSequence.SuspendLayout()
        Me.ProxyServer.SuspendLayout()
        Me.pnlProxy.SuspendLayout()
        Me.grpProxyAuth.SuspendLayout()
        Me.grpProxyUsage.SuspendLayout()
        CType(Me.nupdAlertMargin, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.SuspendLayout()
        '
        'TabControl
        '
        Me.TabControl.Anchor = CType((((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Bottom) _
                    Or System.Windows.Forms.AnchorStyles.Left) _
                    Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.TabControl.Controls.Add(Me.General)
        Me.TabControl.Controls.Add(Me.Alert)
        Me.TabControl.Controls.Add(Me.Channels)
        Me.TabControl.Controls.Add(Me.ChannelSequence)
        Me.TabControl.Controls.Add(Me.ProxyServer)
        Me.TabControl.HotTrack = True
        Me.TabControl.Location = New System.Drawing.Point(0, 0)
        Me.TabControl.Name = "TabControl"
        Me.TabControl.SelectedIndex = 0
        Me.TabControl.Size = New System.Drawing.Size(648, 530)
        Me.TabControl.TabIndex = 0
        '
        'General
        '
        Me.General.Controls.Add(Me.pnlGeneral)
        Me.General.Location = New System.Drawing.Point(4, 22)
        Me.General.Name = "General"
        Me.General.Size = New System.Drawing.Size(640, 504)
        Me.General.TabIndex = 4
        Me.General.Text = "General settings"
        '
        'pnlGeneral
        '
        Me.pnlGeneral.BackColor = System.Drawing.Color.FromArgb(CType(CType(216, Byte), Integer), CType(CType(228, Byte), Integer), CType(CType(248, Byte), Integer))
        Me.pnlGeneral.Controls.Add(Me.cbDisableDoubleRunningCheck)
        Me.pnlGeneral.Controls.Add(Me.cbDisableScriptCheck)
        Me.pnlGeneral.Controls.Add(Me.cbAutoStart)
        Me.pnlGeneral.Controls.Add(Me.cbMinimise)
        Me.pnlGeneral.Controls.Add(Me.Label12)
        Me.pnlGeneral.Controls.Add(Me.nupdInactivityInterval)
        Me.pnlGeneral.Controls.Add(Me.Label11)
        Me.pnlGeneral.Controls.Add(Me.GroupBox8)
        Me.pnlGeneral.Controls.Add(Me.btnHelp)
        Me.pnlGeneral.Controls.Add(Me.cbRandomise)
        Me.pnlGeneral.Controls.Add(Me.btnSaveExit4)
        Me.pnlGeneral.Controls.Add(Me.btnCancel4)
        Me.pnlGeneral.Controls.Add(Me.GroupBox5)
        Me.pnlGeneral.Controls.Add(Me.cbUseExternalBrowser)
        Me.pnlGeneral.Controls.Add(Me.GroupBox3)
        Me.pnlGeneral.Controls.Add(Me.cbAutoTrack)
        Me.pnlGeneral.Controls.Add(Me.cbAutoIgnore)
        Me.pnlGeneral.Dock = System.Windows.Forms.DockStyle.Fill
        Me.pnlGeneral.Location = New System.Drawing.Point(0, 0)
        Me.pnlGeneral.Name = "pnlGeneral"
        Me.pnlGeneral.Size = New System.Drawing.Size(640, 504)
        Me.pnlGeneral.TabIndex = 0
        '
        'cbDisableDoubleRunningCheck
        '
        Me.cbDisableDoubleRunningCheck.FlatStyle = System.Windows.Forms.FlatStyle.System
        Me.cbDisableDoubleRunningCheck.Location = New System.Drawing.Point(432, 320)
        Me.cbDisableDoubleRunningCheck.Name = "cbDisableDoubleRunningCheck"
        Me.cbDisableDoubleRunningCheck.Size = New System.Drawing.Size(200, 16)
        Me.cbDisableDoubleRunningCheck.TabIndex = 12
        Me.cbDisableDoubleRunningCheck.Text = "Disable check for double running"
        '
        'cbDisableScriptCheck
        '
        Me.cbDisableScriptCheck.FlatStyle = System.Windows.Forms.FlatStyle.System
        Me.cbDisableScriptCheck.Location = New System.Drawing.Point(432, 272)
        Me.cbDisableScriptCheck.Name = "cbDisableScriptCheck"
        Me.cbDisableScriptCheck.Size = New System.Drawing.Size(184, 16)
        Me.cbDisableScriptCheck.TabIndex = 10
        Me.cbDisableScriptCheck.Text = "Disable malicious HTML checking"
        '
        'cbAutoStart
        '
        Me.cbAutoStart.FlatStyle = System.Windows.Forms.FlatStyle.System
        Me.cbAutoStart.Location = New System.Drawing.Point(432, 296)
        Me.cbAutoStart.Name = "cbAutoStart"
        Me.cbAutoStart.Size = New System.Drawing.Size(200, 16)
        Me.cbAutoStart.TabIndex = 11
        Me.cbAutoStart.Text = "Start the Aggregator automatically"
        '
        'cbMinimise
        '
        Me.cbMinimise.FlatStyle = System.Windows.Forms.FlatStyle.System
        Me.cbMinimise.Location = New System.Drawing.Point(16, 320)
        Me.cbMinimise.Name = "cbMinimise"
        Me.cbMinimise.Size = New System.Drawing.Size(192, 16)
        Me.cbMinimise.TabIndex = 9
        Me.cbMinimise.Text = "Allow the main window to minimise"
        '
        'Label12
        '
        Me.Label12.Location = New System.Drawing.Point(200, 200)
        Me.Label12.Name = "Label12"
        Me.Label12.Size = New System.Drawing.Size(280, 16)
        Me.Label12.TabIndex = 4
        Me.Label12.Text = "minutes of no keyboard or mouse activity (0=No limit)"
        '
        'nupdInactivityInterval
        '
        Me.nupdInactivityInterval.BorderStyle = System.Windows.Forms.BorderStyle.FixedSingle
        Me.nupdInactivityInterval.Location = New System.Drawing.Point(144, 200)
        Me.nupdInactivityInterval.Maximum = New Decimal(New Integer() {120, 0, 0, 0})
        Me.nupdInactivityInterval.Name = "nupdInactivityInterval"
        Me.nupdInactivityInterval.Size = New System.Drawing.Size(48, 20)
        Me.nupdInactivityInterval.TabIndex = 3
        Me.nupdInactivityInterval.TextAlign = System.Windows.Forms.HorizontalAlignment.Center
        '
        'Label11
        '
        Me.Label11.Location = New System.Drawing.Point(16, 200)
        Me.Label11.Name = "Label11"
        Me.Label11.Size = New System.Drawing.Size(128, 16)
        Me.Label11.TabIndex = 2
        Me.Label11.Text = "Stop reading feeds after"
        '
        'GroupBox8
        '
        Me.GroupBox8.Anchor = CType(((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Left) _
                    Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.GroupBox8.Controls.Add(Me.cbTimeLimit2)
        Me.GroupBox8.Controls.Add(Me.capTimeLimit2)
        Me.GroupBox8.Controls.Add(Me.cbTimeLimit1)
        Me.GroupBox8.Controls.Add(Me.capTimeLimit1)
        Me.GroupBox8.Controls.Add(Me.btnBitTorrent)
        Me.GroupBox8.Controls.Add(Me.txtBitTorrent)
        Me.GroupBox8.Controls.Add(Me.capBitTorrent)
        Me.GroupBox8.Controls.Add(Me.txtDownloadDir)
        Me.GroupBox8.Controls.Add(Me.btnDirBrowse)
        Me.GroupBox8.Controls.Add(Me.capDownloadDir)
        Me.GroupBox8.Controls.Add(Me.capImmediateLimit)
        Me.GroupBox8.Controls.Add(Me.nupdImmediateLimit)
        Me.GroupBox8.Controls.Add(Me.rbDownloadManual)
        Me.GroupBox8.Controls.Add(Me.rbDownloadAll)
        Me.GroupBox8.Controls.Add(Me.rbDownloadNone)
        Me.GroupBox8.Location = New System.Drawing.Point(16, 344)
        Me.GroupBox8.Name = "GroupBox8"
        Me.GroupBox8.Size = New System.Drawing.Size(512, 160)
        Me.GroupBox8.TabIndex = 13
        Me.GroupBox8.TabStop = False
        Me.GroupBox8.Text = "Enclosure (Podcast) downloads"
        '
        'cbTimeLimit2
        '
        Me.cbTimeLimit2.Items.AddRange(New Object() {"No time limit", "00:00", "00:30", "01:00", "01:30", "02:00", "02:30", "03:00", "03:30", "04:00", "04:30", "05:00", "05:30", "06:00", "06:30", "07:00", "07:30", "08:00", "08:30", "09:00", "09:30", "10:00", "10:30", "11:00", "11:30", "12:00", "12:30", "13:00", "13:30", "14:00", "14:30", "15:00", "15:30", "16:00", "16:30", "17:00", "17:30", "18:00", "18:30", "19:00", "19:30", "20:00", "20:30", "21:00", "21:30", "22:00", "22:30", "23:00", "23:30"})
        Me.cbTimeLimit2.Location = New System.Drawing.Point(344, 64)
        Me.cbTimeLimit2.Name = "cbTimeLimit2"
        Me.cbTimeLimit2.Size = New System.Drawing.Size(96, 21)
        Me.cbTimeLimit2.TabIndex = 8
        Me.cbTimeLimit2.Text = "No time limit"
        '
        'capTimeLimit2
        '
        Me.capTimeLimit2.Location = New System.Drawing.Point(304, 64)
        Me.capTimeLimit2.Name = "capTimeLimit2"
        Me.capTimeLimit2.Size = New System.Drawing.Size(24, 16)
        Me.capTimeLimit2.TabIndex = 7
        Me.capTimeLimit2.Text = "and"
        '
        'cbTimeLimit1
        '
        Me.cbTimeLimit1.Items.AddRange(New Object() {"No time limit", "00:00", "00:30", "01:00", "01:30", "02:00", "02:30", "03:00", "03:30", "04:00", "04:30", "05:00", "05:30", "06:00", "06:30", "07:00", "07:30", "08:00", "08:30", "09:00", "09:30", "10:00", "10:30", "11:00", "11:30", "12:00", "12:30", "13:00", "13:30", "14:00", "14:30", "15:00", "15:30", "16:00", "16:30", "17:00", "17:30", "18:00", "18:30", "19:00", "19:30", "20:00", "20:30", "21:00", "21:30", "22:00", "22:30", "23:00", "23:30"})
        Me.cbTimeLimit1.Location = New System.Drawing.Point(200, 64)
        Me.cbTimeLimit1.Name = "cbTimeLimit1"
        Me.cbTimeLimit1.Size = New System.Drawing.Size(96, 21)
        Me.cbTimeLimit1.TabIndex = 6
        Me.cbTimeLimit1.Text = "No time limit"
        '
        'capTimeLimit1
        '
        Me.capTimeLimit1.Location = New System.Drawing.Point(8, 64)
        Me.capTimeLimit1.Name = "capTimeLimit1"
        Me.capTimeLimit1.Size = New System.Drawing.Size(184, 16)
        Me.capTimeLimit1.TabIndex = 5
        Me.capTimeLimit1.Text = "Start auto downloads only between:"
        '
        'btnBitTorrent
        '
        Me.btnBitTorrent.Anchor = CType((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.btnBitTorrent.FlatStyle = System.Windows.Forms.FlatStyle.System
        Me.btnBitTorrent.Location = New System.Drawing.Point(448, 128)
        Me.btnBitTorrent.Name = "btnBitTorrent"
        Me.btnBitTorrent.Size = New System.Drawing.Size(56, 24)
        Me.btnBitTorrent.TabIndex = 14
        Me.btnBitTorrent.Text = "Browse"
        '
        'txtBitTorrent
        '
        Me.txtBitTorrent.Anchor = CType(((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Left) _
                    Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.txtBitTorrent.BorderStyle = System.Windows.Forms.BorderStyle.FixedSingle
        Me.txtBitTorrent.Location = New System.Drawing.Point(136, 128)
        Me.txtBitTorrent.Name = "txtBitTorrent"
        Me.txtBitTorrent.Size = New System.Drawing.Size(304, 20)
        Me.txtBitTorrent.TabIndex = 13
        Me.txtBitTorrent.Text = ""
        '
        'capBitTorrent
        '
        Me.capBitTorrent.Location = New System.Drawing.Point(8, 128)
        Me.capBitTorrent.Name = "capBitTorrent"
        Me.capBitTorrent.Size = New System.Drawing.Size(112, 16)
        Me.capBitTorrent.TabIndex = 12
        Me.capBitTorrent.Text = "BitTorrent command:"
        '
        'txtDownloadDir
        '
        Me.txtDownloadDir.Anchor = CType(((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Left) _
                    Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.txtDownloadDir.BorderStyle = System.Windows.Forms.BorderStyle.FixedSingle
        Me.txtDownloadDir.Location = New System.Drawing.Point(136, 96)
        Me.txtDownloadDir.Name = "txtDownloadDir"
        Me.txtDownloadDir.Size = New System.Drawing.Size(304, 20)
        Me.txtDownloadDir.TabIndex = 10
        Me.txtDownloadDir.Text = ""
        '
        'btnDirBrowse
        '
        Me.btnDirBrowse.Anchor = CType((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.btnDirBrowse.FlatStyle = System.Windows.Forms.FlatStyle.System
        Me.btnDirBrowse.Location = New System.Drawing.Point(448, 96)
        Me.btnDirBrowse.Name = "btnDirBrowse"
        Me.btnDirBrowse.Size = New System.Drawing.Size(48, 24)
        Me.btnDirBrowse.TabIndex = 11
        Me.btnDirBrowse.Text = "Browse"
        '
        'capDownloadDir
        '
        Me.capDownloadDir.Location = New System.Drawing.Point(8, 96)
        Me.capDownloadDir.Name = "capDownloadDir"
        Me.capDownloadDir.Size = New System.Drawing.Size(120, 16)
        Me.capDownloadDir.TabIndex = 9
        Me.capDownloadDir.Text = "Download to directory:"
        '
        'capImmediateLimit
        '
        Me.capImmediateLimit.Location = New System.Drawing.Point(376, 40)
        Me.capImmediateLimit.Name = "capImmediateLimit"
        Me.capImmediateLimit.Size = New System.Drawing.Size(48, 16)
        Me.capImmediateLimit.TabIndex = 4
        Me.capImmediateLimit.Text = "K Bytes"
        '
        'nupdImmediateLimit
        '
        Me.nupdImmediateLimit.BorderStyle = System.Windows.Forms.BorderStyle.FixedSingle
        Me.nupdImmediateLimit.Location = New System.Drawing.Point(280, 40)
        Me.nupdImmediateLimit.Maximum = New Decimal(New Integer() {100000, 0, 0, 0})
        Me.nupdImmediateLimit.Name = "nupdImmediateLimit"
        Me.nupdImmediateLimit.Size = New System.Drawing.Size(88, 20)
        Me.nupdImmediateLimit.TabIndex = 3
        Me.nupdImmediateLimit.TextAlign = System.Windows.Forms.HorizontalAlignment.Center
        Me.nupdImmediateLimit.ThousandsSeparator = True
        '
        'rbDownloadManual
        '
        Me.rbDownloadManual.Checked = True
        Me.rbDownloadManual.FlatStyle = System.Windows.Forms.FlatStyle.System
        Me.rbDownloadManual.Location = New System.Drawing.Point(264, 16)
        Me.rbDownloadManual.Name = "rbDownloadManual"
        Me.rbDownloadManual.Size = New System.Drawing.Size(168, 24)
        Me.rbDownloadManual.TabIndex = 2
        Me.rbDownloadManual.TabStop = True
        Me.rbDownloadManual.Text = "Auto download if less than..."
        '
        'rbDownloadAll
        '
        Me.rbDownloadAll.FlatStyle = System.Windows.Forms.FlatStyle.System
        Me.rbDownloadAll.Location = New System.Drawing.Point(72, 16)
        Me.rbDownloadAll.Name = "rbDownloadAll"
        Me.rbDownloadAll.Size = New System.Drawing.Size(184, 24)
        Me.rbDownloadAll.TabIndex = 1
        Me.rbDownloadAll.Text = "Download all regardless of size"
        '
        'rbDownloadNone
        '
        Me.rbDownloadNone.FlatStyle = System.Windows.Forms.FlatStyle.System
        Me.rbDownloadNone.Location = New System.Drawing.Point(8, 16)
        Me.rbDownloadNone.Name = "rbDownloadNone"
        Me.rbDownloadNone.Size = New System.Drawing.Size(56, 24)
        Me.rbDownloadNone.TabIndex = 0
        Me.rbDownloadNone.Text = "Ignore"
        '
        'btnHelp
        '
        Me.btnHelp.Anchor = CType((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.btnHelp.FlatStyle = System.Windows.Forms.FlatStyle.System
        Me.btnHelp.Location = New System.Drawing.Point(536, 456)
        Me.btnHelp.Name = "btnHelp"
        Me.btnHelp.Size = New System.Drawing.Size(96, 40)
        Me.btnHelp.TabIndex = 16
        Me.btnHelp.Text = "Help"
        '
        'cbRandomise
        '
        Me.cbRandomise.FlatStyle = System.Windows.Forms.FlatStyle.System
        Me.cbRandomise.Location = New System.Drawing.Point(16, 296)
        Me.cbRandomise.Name = "cbRandomise"
        Me.cbRandomise.Size = New System.Drawing.Size(272, 16)
        Me.cbRandomise.TabIndex = 8
        Me.cbRandomise.Text = "Randomise time intervals between channel updates"
        '
        'btnSaveExit4
        '
        Me.btnSaveExit4.Anchor = CType((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.btnSaveExit4.FlatStyle = System.Windows.Forms.FlatStyle.System
        Me.btnSaveExit4.Location = New System.Drawing.Point(536, 400)
        Me.btnSaveExit4.Name = "btnSaveExit4"
        Me.btnSaveExit4.Size = New System.Drawing.Size(96, 40)
        Me.btnSaveExit4.TabIndex = 15
        Me.btnSaveExit4.Text = "Save and exit"
        '
        'btnCancel4
        '
        Me.btnCancel4.Anchor = CType((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.btnCancel4.CausesValidation = False
        Me.btnCancel4.FlatStyle = System.Windows.Forms.FlatStyle.System
        Me.btnCancel4.Location = New System.Drawing.Point(536, 344)
        Me.btnCancel4.Name = "btnCancel4"
        Me.btnCancel4.Size = New System.Drawing.Size(96, 40)
        Me.btnCancel4.TabIndex = 14
        Me.btnCancel4.Text = "Cancel"
        '
        'GroupBox5
        '
        Me.GroupBox5.Anchor = CType(((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Left) _
                    Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.GroupBox5.BackColor = System.Drawing.Color.FromArgb(CType(CType(216, Byte), Integer), CType(CType(228, Byte), Integer), CType(CType(248, Byte), Integer))
        Me.GroupBox5.Controls.Add(Me.txtEncryptionPassword2)
        Me.GroupBox5.Controls.Add(Me.txtEncryptionPassword)
        Me.GroupBox5.Controls.Add(Me.capEncryptionPassword)
        Me.GroupBox5.Controls.Add(Me.rbExternalEncryption)
        Me.GroupBox5.Controls.Add(Me.rbInternalEncryption)
        Me.GroupBox5.Controls.Add(Me.rbNoEncryption)
        Me.GroupBox5.Location = New System.Drawing.Point(16, 88)
        Me.GroupBox5.Name = "GroupBox5"
        Me.GroupBox5.Size = New System.Drawing.Size(512, 104)
        Me.GroupBox5.TabIndex = 1
        Me.GroupBox5.TabStop = False
        Me.GroupBox5.Text = "Password encryption"
        '
        'txtEncryptionPassword2
        '
        Me.txtEncryptionPassword2.Anchor = CType(((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Left) _
                    Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.txtEncryptionPassword2.BorderStyle = System.Windows.Forms.BorderStyle.FixedSingle
        Me.txtEncryptionPassword2.Location = New System.Drawing.Point(288, 64)
        Me.txtEncryptionPassword2.Name = "txtEncryptionPassword2"
        Me.txtEncryptionPassword2.PasswordChar = Global.Microsoft.VisualBasic.ChrW(42)
        Me.txtEncryptionPassword2.Size = New System.Drawing.Size(208, 20)
        Me.txtEncryptionPassword2.TabIndex = 5
        Me.txtEncryptionPassword2.Text = ""
        '
        'txtEncryptionPassword
        '
        Me.txtEncryptionPassword.Anchor = CType(((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Left) _
                    Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.txtEncryptionPassword.BorderStyle = System.Windows.Forms.BorderStyle.FixedSingle
        Me.txtEncryptionPassword.Location = New System.Drawing.Point(288, 40)
        Me.txtEncryptionPassword.Name = "txtEncryptionPassword"
        Me.txtEncryptionPassword.PasswordChar = Global.Microsoft.VisualBasic.ChrW(42)
        Me.txtEncryptionPassword.Size = New System.Drawing.Size(208, 20)
        Me.txtEncryptionPassword.TabIndex = 4
        Me.txtEncryptionPassword.Text = ""
        '
        'capEncryptionPassword
        '
        Me.capEncryptionPassword.Location = New System.Drawing.Point(288, 24)
        Me.capEncryptionPassword.Name = "capEncryptionPassword"
        Me.capEncryptionPassword.Size = New System.Drawing.Size(128, 16)
        Me.capEncryptionPassword.TabIndex = 3
        Me.capEncryptionPassword.Text = "Password (enter twice):"
        '
        'rbExternalEncryption
        '
        Me.rbExternalEncryption.FlatStyle = System.Windows.Forms.FlatStyle.System
        Me.rbExternalEncryption.Location = New System.Drawing.Point(24, 72)
        Me.rbExternalEncryption.Name = "rbExternalEncryption"
        Me.rbExternalEncryption.Size = New System.Drawing.Size(208, 16)
        Me.rbExternalEncryption.TabIndex = 2
        Me.rbExternalEncryption.Text = "Use a password you supply"
        '
        'rbInternalEncryption
        '
        Me.rbInternalEncryption.FlatStyle = System.Windows.Forms.FlatStyle.System
        Me.rbInternalEncryption.Location = New System.Drawing.Point(24, 48)
        Me.rbInternalEncryption.Name = "rbInternalEncryption"
        Me.rbInternalEncryption.Size = New System.Drawing.Size(232, 16)
        Me.rbInternalEncryption.TabIndex = 1
        Me.rbInternalEncryption.Text = "Use an internal password for encryption"
        '
        'rbNoEncryption
        '
        Me.rbNoEncryption.FlatStyle = System.Windows.Forms.FlatStyle.System
        Me.rbNoEncryption.Location = New System.Drawing.Point(24, 24)
        Me.rbNoEncryption.Name = "rbNoEncryption"
        Me.rbNoEncryption.Size = New System.Drawing.Size(248, 16)
        Me.rbNoEncryption.TabIndex = 0
        Me.rbNoEncryption.Text = "No password encryption (not recommended)"
        '
        'cbUseExternalBrowser
        '
        Me.cbUseExternalBrowser.FlatStyle = System.Windows.Forms.FlatStyle.System
        Me.cbUseExternalBrowser.Location = New System.Drawing.Point(16, 224)
        Me.cbUseExternalBrowser.Name = "cbUseExternalBrowser"
        Me.cbUseExternalBrowser.Size = New System.Drawing.Size(392, 16)
        Me.cbUseExternalBrowser.TabIndex = 5
        Me.cbUseExternalBrowser.Text = "Use default browser instead of the internal (Internet Explorer) browser"
        '
        'GroupBox3
        '
        Me.GroupBox3.Controls.Add(Me.btnMainFontCol)
        Me.GroupBox3.Controls.Add(Me.btnMainFont)
        Me.GroupBox3.Controls.Add(Me.pnlMainFontCol)
        Me.GroupBox3.Location = New System.Drawing.Point(16, 8)
        Me.GroupBox3.Name = "GroupBox3"
        Me.GroupBox3.Size = New System.Drawing.Size(256, 72)
        Me.GroupBox3.TabIndex = 0
        Me.GroupBox3.TabStop = False
        Me.GroupBox3.Text = "Main window"
        '
        'btnMainFontCol
        '
        Me.btnMainFontCol.FlatStyle = System.Windows.Forms.FlatStyle.System
        Me.btnMainFontCol.Location = New System.Drawing.Point(24, 24)
        Me.btnMainFontCol.Name = "btnMainFontCol"
        Me.btnMainFontCol.Size = New System.Drawing.Size(88, 32)
        Me.btnMainFontCol.TabIndex = 1
        Me.btnMainFontCol.Text = "Font colour"
        '
        'btnMainFont
        '
        Me.btnMainFont.FlatStyle = System.Windows.Forms.FlatStyle.System
        Me.btnMainFont.Location = New System.Drawing.Point(136, 16)
        Me.btnMainFont.Name = "btnMainFont"
        Me.btnMainFont.Size = New System.Drawing.Size(104, 48)
        Me.btnMainFont.TabIndex = 2
        Me.btnMainFont.Text = "Font style"
        '
        'pnlMainFontCol
        '
        Me.pnlMainFontCol.Location = New System.Drawing.Point(16, 16)
        Me.pnlMainFontCol.Name = "pnlMainFontCol"
        Me.pnlMainFontCol.Size = New System.Drawing.Size(104, 48)
        Me.pnlMainFontCol.TabIndex = 0
        '
        'cbAutoTrack
        '
        Me.cbAutoTrack.FlatStyle = System.Windows.Forms.FlatStyle.System
        Me.cbAutoTrack.Location = New System.Drawing.Point(16, 248)
        Me.cbAutoTrack.Name = "cbAutoTrack"
        Me.cbAutoTrack.Size = New System.Drawing.Size(456, 16)
        Me.cbAutoTrack.TabIndex = 6
        Me.cbAutoTrack.Text = "Automatically register unread items for tracking when you view them in the aggreg" & _
                    "ator"
        '
        'cbAutoIgnore
        '
        Me.cbAutoIgnore.FlatStyle = System.Windows.Forms.FlatStyle.System
        Me.cbAutoIgnore.Location = New System.Drawing.Point(16, 272)
        Me.cbAutoIgnore.Name = "cbAutoIgnore"
        Me.cbAutoIgnore.Size = New System.Drawing.Size(400, 16)
        Me.cbAutoIgnore.TabIndex = 7
        Me.cbAutoIgnore.Text = "Automatically register unread items as ignored when you close the main window"
        '
        'Alert
        '
        Me.Alert.Controls.Add(Me.pnlAlert)
        Me.Alert.Location = New System.Drawing.Point(4, 22)
        Me.Alert.Name = "Alert"
        Me.Alert.Size = New System.Drawing.Size(640, 504)
        Me.Alert.TabIndex = 0
        Me.Alert.Text = "Alert settings"
        '
        'pnlAlert
        '
        Me.pnlAlert.BackColor = System.Drawing.Color.FromArgb(CType(CType(216, Byte), Integer), CType(CType(228, Byte), Integer), CType(CType(248, Byte), Integer))
        Me.pnlAlert.Controls.Add(Me.cbVistaEffect)
        Me.pnlAlert.Controls.Add(Me.capMargin2)
        Me.pnlAlert.Controls.Add(Me.nupdAlertMargin)
        Me.pnlAlert.Controls.Add(Me.capMargin1)
        Me.pnlAlert.Controls.Add(Me.cbDisableNormalAlerts)
        Me.pnlAlert.Controls.Add(Me.cbAlertDisable)
        Me.pnlAlert.Controls.Add(Me.gbDownloadSettings)
        Me.pnlAlert.Controls.Add(Me.gbAlertSound)
        Me.pnlAlert.Controls.Add(Me.btnHelp2)
        Me.pnlAlert.Controls.Add(Me.gbShowAt)
        Me.pnlAlert.Controls.Add(Me.btnCancel2)
        Me.pnlAlert.Controls.Add(Me.btnSaveExit2)
        Me.pnlAlert.Controls.Add(Me.gbNewsflashSettings)
        Me.pnlAlert.Controls.Add(Me.gbAlertBox)
        Me.pnlAlert.Dock = System.Windows.Forms.DockStyle.Fill
        Me.pnlAlert.Location = New System.Drawing.Point(0, 0)
        Me.pnlAlert.Name = "pnlAlert"
        Me.pnlAlert.Size = New System.Drawing.Size(640, 504)
        Me.pnlAlert.TabIndex = 0
        '
        'cbDisableNormalAlerts
        '
        Me.cbDisableNormalAlerts.Location = New System.Drawing.Point(152, 8)
        Me.cbDisableNormalAlerts.Name = "cbDisableNormalAlerts"
        Me.cbDisableNormalAlerts.Size = New System.Drawing.Size(136, 24)
        Me.cbDisableNormalAlerts.TabIndex = 1
        Me.cbDisableNormalAlerts.Text = "Disable normal alerts"
        '
        'cbAlertDisable
        '
        Me.cbAlertDisable.Location = New System.Drawing.Point(16, 8)
        Me.cbAlertDisable.Name = "cbAlertDisable"
        Me.cbAlertDisable.Size = New System.Drawing.Size(120, 24)
        Me.cbAlertDisable.TabIndex = 0
        Me.cbAlertDisable.Text = "Disable all alerts"
        '
        'gbDownloadSettings
        '
        Me.gbDownloadSettings.Controls.Add(Me.btnDownloadTest)
        Me.gbDownloadSettings.Controls.Add(Me.btnDownloadFont)
        Me.gbDownloadSettings.Controls.Add(Me.btnDownloadFontCol)
        Me.gbDownloadSettings.Controls.Add(Me.btnDownloadWinCol)
        Me.gbDownloadSettings.Controls.Add(Me.Label10)
        Me.gbDownloadSettings.Controls.Add(Me.nupdDownloadOpacity)
        Me.gbDownloadSettings.Controls.Add(Me.pnlDownloadFontCol)
        Me.gbDownloadSettings.Controls.Add(Me.pnlDownloadWinCol)
        Me.gbDownloadSettings.Location = New System.Drawing.Point(16, 232)
        Me.gbDownloadSettings.Name = "gbDownloadSettings"
        Me.gbDownloadSettings.Size = New System.Drawing.Size(544, 88)
        Me.gbDownloadSettings.TabIndex = 4
        Me.gbDownloadSettings.TabStop = False
        Me.gbDownloadSettings.Text = "Download alert box settings"
        '
        'btnDownloadTest
        '
        Me.btnDownloadTest.BackColor = System.Drawing.Color.FromArgb(CType(CType(216, Byte), Integer), CType(CType(228, Byte), Integer), CType(CType(248, Byte), Integer))
        Me.btnDownloadTest.FlatStyle = System.Windows.Forms.FlatStyle.System
        Me.btnDownloadTest.ForeColor = System.Drawing.SystemColors.ControlText
        Me.btnDownloadTest.Location = New System.Drawing.Point(424, 24)
        Me.btnDownloadTest.Name = "btnDownloadTest"
        Me.btnDownloadTest.Size = New System.Drawing.Size(104, 56)
        Me.btnDownloadTest.TabIndex = 7
        Me.btnDownloadTest.Text = "Test"
        Me.ToolTip.SetToolTip(Me.btnDownloadTest, "Click to test the download alert appearance")
        '
        'btnDownloadFont
        '
        Me.btnDownloadFont.BackColor = System.Drawing.Color.FromArgb(CType(CType(216, Byte), Integer), CType(CType(228, Byte), Integer), CType(CType(248, Byte), Integer))
        Me.btnDownloadFont.FlatStyle = System.Windows.Forms.FlatStyle.System
        Me.btnDownloadFont.ForeColor = System.Drawing.SystemColors.ControlText
        Me.btnDownloadFont.Location = New System.Drawing.Point(232, 24)
        Me.btnDownloadFont.Name = "btnDownloadFont"
        Me.btnDownloadFont.Size = New System.Drawing.Size(104, 56)
        Me.btnDownloadFont.TabIndex = 4
        Me.btnDownloadFont.Text = "Font Style"
        Me.ToolTip.SetToolTip(Me.btnDownloadFont, "Click to change the font style")
        '
        'btnDownloadFontCol
        '
        Me.btnDownloadFontCol.BackColor = System.Drawing.Color.FromArgb(CType(CType(216, Byte), Integer), CType(CType(228, Byte), Integer), CType(CType(248, Byte), Integer))
        Me.btnDownloadFontCol.FlatStyle = System.Windows.Forms.FlatStyle.System
        Me.btnDownloadFontCol.ForeColor = System.Drawing.SystemColors.ControlText
        Me.btnDownloadFontCol.Location = New System.Drawing.Point(128, 32)
        Me.btnDownloadFontCol.Name = "btnDownloadFontCol"
        Me.btnDownloadFontCol.Size = New System.Drawing.Size(88, 40)
        Me.btnDownloadFontCol.TabIndex = 3
        Me.btnDownloadFontCol.Text = "Font Colour"
        Me.ToolTip.SetToolTip(Me.btnDownloadFontCol, "Click to change the font color")
        '
        'btnDownloadWinCol
        '
        Me.btnDownloadWinCol.BackColor = System.Drawing.Color.FromArgb(CType(CType(216, Byte), Integer), CType(CType(228, Byte), Integer), CType(CType(248, Byte), Integer))
        Me.btnDownloadWinCol.FlatStyle = System.Windows.Forms.FlatStyle.System
        Me.btnDownloadWinCol.ForeColor = System.Drawing.SystemColors.ControlText
        Me.btnDownloadWinCol.Location = New System.Drawing.Point(16, 32)
        Me.btnDownloadWinCol.Name = "btnDownloadWinCol"
        Me.btnDownloadWinCol.Size = New System.Drawing.Size(88, 40)
        Me.btnDownloadWinCol.TabIndex = 1
        Me.btnDownloadWinCol.Text = "Window Colour"
        Me.ToolTip.SetToolTip(Me.btnDownloadWinCol, "Click to change the window color")
        '
        'Label10
        '
        Me.Label10.Location = New System.Drawing.Point(344, 24)
        Me.Label10.Name = "Label10"
        Me.Label10.Size = New System.Drawing.Size(48, 16)
        Me.Label10.TabIndex = 5
        Me.Label10.Text = "Opacity:"
        '
        'nupdDownloadOpacity
        '
        Me.nupdDownloadOpacity.BorderStyle = System.Windows.Forms.BorderStyle.FixedSingle
        Me.nupdDownloadOpacity.Location = New System.Drawing.Point(352, 48)
        Me.nupdDownloadOpacity.Minimum = New Decimal(New Integer() {10, 0, 0, 0})
        Me.nupdDownloadOpacity.Name = "nupdDownloadOpacity"
        Me.nupdDownloadOpacity.Size = New System.Drawing.Size(56, 20)
        Me.nupdDownloadOpacity.TabIndex = 6
        Me.nupdDownloadOpacity.TextAlign = System.Windows.Forms.HorizontalAlignment.Center
        Me.nupdDownloadOpacity.Value = New Decimal(New Integer() {10, 0, 0, 0})
        '
        'pnlDownloadFontCol
        '
        Me.pnlDownloadFontCol.Location = New System.Drawing.Point(120, 24)
        Me.pnlDownloadFontCol.Name = "pnlDownloadFontCol"
        Me.pnlDownloadFontCol.Size = New System.Drawing.Size(104, 56)
        Me.pnlDownloadFontCol.TabIndex = 2
        '
        'pnlDownloadWinCol
        '
        Me.pnlDownloadWinCol.Location = New System.Drawing.Point(8, 24)
        Me.pnlDownloadWinCol.Name = "pnlDownloadWinCol"
        Me.pnlDownloadWinCol.Size = New System.Drawing.Size(104, 56)
        Me.pnlDownloadWinCol.TabIndex = 0
        '
        'gbAlertSound
        '
        Me.gbAlertSound.Controls.Add(Me.capSoundFile)
        Me.gbAlertSound.Controls.Add(Me.btnSelectSound)
        Me.gbAlertSound.Controls.Add(Me.rbSelect)
        Me.gbAlertSound.Controls.Add(Me.rbBeep)
        Me.gbAlertSound.Controls.Add(Me.rbNoSound)
        Me.gbAlertSound.Location = New System.Drawing.Point(272, 328)
        Me.gbAlertSound.Name = "gbAlertSound"
        Me.gbAlertSound.Size = New System.Drawing.Size(288, 96)
        Me.gbAlertSound.TabIndex = 6
        Me.gbAlertSound.TabStop = False
        Me.gbAlertSound.Text = "Alert sound"
        '
        'capSoundFile
        '
        Me.capSoundFile.Location = New System.Drawing.Point(152, 16)
        Me.capSoundFile.Name = "capSoundFile"
        Me.capSoundFile.Size = New System.Drawing.Size(112, 32)
        Me.capSoundFile.TabIndex = 3
        '
        'btnSelectSound
        '
        Me.btnSelectSound.FlatStyle = System.Windows.Forms.FlatStyle.System
        Me.btnSelectSound.Location = New System.Drawing.Point(152, 56)
        Me.btnSelectSound.Name = "btnSelectSound"
        Me.btnSelectSound.Size = New System.Drawing.Size(120, 32)
        Me.btnSelectSound.TabIndex = 4
        Me.btnSelectSound.Text = "Select"
        '
        'rbSelect
        '
        Me.rbSelect.FlatStyle = System.Windows.Forms.FlatStyle.System
        Me.rbSelect.Location = New System.Drawing.Point(16, 64)
        Me.rbSelect.Name = "rbSelect"
        Me.rbSelect.Size = New System.Drawing.Size(112, 24)
        Me.rbSelect.TabIndex = 2
        Me.rbSelect.Text = "Select sound file"
        '
        'rbBeep
        '
        Me.rbBeep.FlatStyle = System.Windows.Forms.FlatStyle.System
        Me.rbBeep.Location = New System.Drawing.Point(16, 40)
        Me.rbBeep.Name = "rbBeep"
        Me.rbBeep.TabIndex = 1
        Me.rbBeep.Text = "System 'beep'"
        '
        'rbNoSound
        '
        Me.rbNoSound.FlatStyle = System.Windows.Forms.FlatStyle.System
        Me.rbNoSound.Location = New System.Drawing.Point(16, 16)
        Me.rbNoSound.Name = "rbNoSound"
        Me.rbNoSound.TabIndex = 0
        Me.rbNoSound.Text = "No alert sound"
        '
        'btnHelp2
        '
        Me.btnHelp2.FlatStyle = System.Windows.Forms.FlatStyle.System
        Me.btnHelp2.Location = New System.Drawing.Point(504, 456)
        Me.btnHelp2.Name = "btnHelp2"
        Me.btnHelp2.Size = New System.Drawing.Size(56, 32)
        Me.btnHelp2.TabIndex = 13
        Me.btnHelp2.Text = "Help"
        '
        'gbShowAt
        '
        Me.gbShowAt.Controls.Add(Me.rbBottomRight)
        Me.gbShowAt.Controls.Add(Me.rbBottomLeft)
        Me.gbShowAt.Controls.Add(Me.rbTopRight)
        Me.gbShowAt.Controls.Add(Me.rbTopLeft)
        Me.gbShowAt.Location = New System.Drawing.Point(16, 328)
        Me.gbShowAt.Name = "gbShowAt"
        Me.gbShowAt.Size = New System.Drawing.Size(232, 88)
        Me.gbShowAt.TabIndex = 5
        Me.gbShowAt.TabStop = False
        Me.gbShowAt.Text = "Show alerts at..."
        '
        'rbBottomRight
        '
        Me.rbBottomRight.Checked = True
        Me.rbBottomRight.FlatStyle = System.Windows.Forms.FlatStyle.System
        Me.rbBottomRight.Location = New System.Drawing.Point(120, 48)
        Me.rbBottomRight.Name = "rbBottomRight"
        Me.rbBottomRight.TabIndex = 3
        Me.rbBottomRight.TabStop = True
        Me.rbBottomRight.Text = "Bottom right"
        '
        'rbBottomLeft
        '
        Me.rbBottomLeft.FlatStyle = System.Windows.Forms.FlatStyle.System
        Me.rbBottomLeft.Location = New System.Drawing.Point(16, 48)
        Me.rbBottomLeft.Name = "rbBottomLeft"
        Me.rbBottomLeft.TabIndex = 1
        Me.rbBottomLeft.Text = "Bottom left"
        '
        'rbTopRight
        '
        Me.rbTopRight.FlatStyle = System.Windows.Forms.FlatStyle.System
        Me.rbTopRight.Location = New System.Drawing.Point(120, 24)
        Me.rbTopRight.Name = "rbTopRight"
        Me.rbTopRight.TabIndex = 2
        Me.rbTopRight.Text = "Top right"
        '
        'rbTopLeft
        '
        Me.rbTopLeft.FlatStyle = System.Windows.Forms.FlatStyle.System
        Me.rbTopLeft.Location = New System.Drawing.Point(16, 24)
        Me.rbTopLeft.Name = "rbTopLeft"
        Me.rbTopLeft.TabIndex = 0
        Me.rbTopLeft.Text = "Top left"
        '
        'btnCancel2
        '
        Me.btnCancel2.CausesValidation = False
        Me.btnCancel2.FlatStyle = System.Windows.Forms.FlatStyle.System
        Me.btnCancel2.Location = New System.Drawing.Point(312, 456)
        Me.btnCancel2.Name = "btnCancel2"
        Me.btnCancel2.Size = New System.Drawing.Size(56, 32)
        Me.btnCancel2.TabIndex = 11
        Me.btnCancel2.Text = "Cancel"
        '
        'btnSaveExit2
        '
        Me.btnSaveExit2.FlatStyle = System.Windows.Forms.FlatStyle.System
        Me.btnSaveExit2.Location = New System.Drawing.Point(384, 456)
        Me.btnSaveExit2.Name = "btnSaveExit2"
        Me.btnSaveExit2.Size = New System.Drawing.Size(104, 32)
        Me.btnSaveExit2.TabIndex = 12
        Me.btnSaveExit2.Text = "Save and exit"
        '
        'gbNewsflashSettings
        '
        Me.gbNewsflashSettings.Controls.Add(Me.btnFlashTest)
        Me.gbNewsflashSettings.Controls.Add(Me.btnFlashFont)
        Me.gbNewsflashSettings.Controls.Add(Me.btnFlashFontCol)
        Me.gbNewsflashSettings.Controls.Add(Me.btnFlashWinCol)
        Me.gbNewsflashSettings.Controls.Add(Me.Label8)
        Me.gbNewsflashSettings.Controls.Add(Me.nupdFlashOpacity)
        Me.gbNewsflashSettings.Controls.Add(Me.pnlFlashFontCol)
        Me.gbNewsflashSettings.Controls.Add(Me.pnlFlashWinCol)
        Me.gbNewsflashSettings.Location = New System.Drawing.Point(16, 136)
        Me.gbNewsflashSettings.Name = "gbNewsflashSettings"
        Me.gbNewsflashSettings.Size = New System.Drawing.Size(544, 88)
        Me.gbNewsflashSettings.TabIndex = 3
        Me.gbNewsflashSettings.TabStop = False
        Me.gbNewsflashSettings.Text = "Newsflash alert box settings"
        '
        'btnFlashTest
        '
        Me.btnFlashTest.BackColor = System.Drawing.Color.FromArgb(CType(CType(216, Byte), Integer), CType(CType(228, Byte), Integer), CType(CType(248, Byte), Integer))
        Me.btnFlashTest.FlatStyle = System.Windows.Forms.FlatStyle.System
        Me.btnFlashTest.ForeColor = System.Drawing.SystemColors.ControlText
        Me.btnFlashTest.Location = New System.Drawing.Point(424, 24)
        Me.btnFlashTest.Name = "btnFlashTest"
        Me.btnFlashTest.Size = New System.Drawing.Size(104, 56)
        Me.btnFlashTest.TabIndex = 7
        Me.btnFlashTest.Text = "Test"
        Me.ToolTip.SetToolTip(Me.btnFlashTest, "Click to test the newsflash alert appearance")
        '
        'btnFlashFont
        '
        Me.btnFlashFont.BackColor = System.Drawing.Color.FromArgb(CType(CType(216, Byte), Integer), CType(CType(228, Byte), Integer), CType(CType(248, Byte), Integer))
        Me.btnFlashFont.FlatStyle = System.Windows.Forms.FlatStyle.System
        Me.btnFlashFont.ForeColor = System.Drawing.SystemColors.ControlText
        Me.btnFlashFont.Location = New System.Drawing.Point(232, 24)
        Me.btnFlashFont.Name = "btnFlashFont"
        Me.btnFlashFont.Size = New System.Drawing.Size(104, 56)
        Me.btnFlashFont.TabIndex = 4
        Me.btnFlashFont.Text = "Font Style"
        Me.ToolTip.SetToolTip(Me.btnFlashFont, "Click to change the font style")
        '
        'btnFlashFontCol
        '
        Me.btnFlashFontCol.BackColor = System.Drawing.Color.FromArgb(CType(CType(216, Byte), Integer), CType(CType(228, Byte), Integer), CType(CType(248, Byte), Integer))
        Me.btnFlashFontCol.FlatStyle = System.Windows.Forms.FlatStyle.System
        Me.btnFlashFontCol.ForeColor = System.Drawing.SystemColors.ControlText
        Me.btnFlashFontCol.Location = New System.Drawing.Point(128, 32)
        Me.btnFlashFontCol.Name = "btnFlashFontCol"
        Me.btnFlashFontCol.Size = New System.Drawing.Size(88, 40)
        Me.btnFlashFontCol.TabIndex = 3
        Me.btnFlashFontCol.Text = "Font Colour"
        Me.ToolTip.SetToolTip(Me.btnFlashFontCol, "Click to change the font color")
        '
        'btnFlashWinCol
        '
        Me.btnFlashWinCol.BackColor = System.Drawing.Color.FromArgb(CType(CType(216, Byte), Integer), CType(CType(228, Byte), Integer), CType(CType(248, Byte), Integer))
        Me.btnFlashWinCol.FlatStyle = System.Windows.Forms.FlatStyle.System
        Me.btnFlashWinCol.ForeColor = System.Drawing.SystemColors.ControlText
        Me.btnFlashWinCol.Location = New System.Drawing.Point(16, 32)
        Me.btnFlashWinCol.Name = "btnFlashWinCol"
        Me.btnFlashWinCol.Size = New System.Drawing.Size(88, 40)
        Me.btnFlashWinCol.TabIndex = 1
        Me.btnFlashWinCol.Text = "Window Colour"
        Me.ToolTip.SetToolTip(Me.btnFlashWinCol, "Click to change the window color")
        '
        'Label8
        '
        Me.Label8.Location = New System.Drawing.Point(344, 24)
        Me.Label8.Name = "Label8"
        Me.Label8.Size = New System.Drawing.Size(48, 16)
        Me.Label8.TabIndex = 5
        Me.Label8.Text = "Opacity:"
        '
        'nupdFlashOpacity
        '
        Me.nupdFlashOpacity.BorderStyle = System.Windows.Forms.BorderStyle.FixedSingle
        Me.nupdFlashOpacity.Location = New System.Drawing.Point(352, 48)
        Me.nupdFlashOpacity.Minimum = New Decimal(New Integer() {10, 0, 0, 0})
        Me.nupdFlashOpacity.Name = "nupdFlashOpacity"
        Me.nupdFlashOpacity.Size = New System.Drawing.Size(56, 20)
        Me.nupdFlashOpacity.TabIndex = 6
        Me.nupdFlashOpacity.TextAlign = System.Windows.Forms.HorizontalAlignment.Center
        Me.nupdFlashOpacity.Value = New Decimal(New Integer() {10, 0, 0, 0})
        '
        'pnlFlashFontCol
        '
        Me.pnlFlashFontCol.Location = New System.Drawing.Point(120, 24)
        Me.pnlFlashFontCol.Name = "pnlFlashFontCol"
        Me.pnlFlashFontCol.Size = New System.Drawing.Size(104, 56)
        Me.pnlFlashFontCol.TabIndex = 2
        '
        'pnlFlashWinCol
        '
        Me.pnlFlashWinCol.Location = New System.Drawing.Point(8, 24)
        Me.pnlFlashWinCol.Name = "pnlFlashWinCol"
        Me.pnlFlashWinCol.Size = New System.Drawing.Size(104, 56)
        Me.pnlFlashWinCol.TabIndex = 0
        '
        'gbAlertBox
        '
        Me.gbAlertBox.Controls.Add(Me.btnNormTest)
        Me.gbAlertBox.Controls.Add(Me.btnNormFont)
        Me.gbAlertBox.Controls.Add(Me.btnNormFontCol)
        Me.gbAlertBox.Controls.Add(Me.btnNormWinCol)
        Me.gbAlertBox.Controls.Add(Me.capNormOpacity)
        Me.gbAlertBox.Controls.Add(Me.nupdNormOpacity)
        Me.gbAlertBox.Controls.Add(Me.pnlNormFontCol)
        Me.gbAlertBox.Controls.Add(Me.pnlNormWinCol)
        Me.gbAlertBox.Location = New System.Drawing.Point(16, 40)
        Me.gbAlertBox.Name = "gbAlertBox"
        Me.gbAlertBox.Size = New System.Drawing.Size(544, 91)
        Me.gbAlertBox.TabIndex = 2
        Me.gbAlertBox.TabStop = False
        Me.gbAlertBox.Text = "Normal alert box settings"
        '
        'btnNormTest
        '
        Me.btnNormTest.BackColor = System.Drawing.Color.FromArgb(CType(CType(216, Byte), Integer), CType(CType(228, Byte), Integer), CType(CType(248, Byte), Integer))
        Me.btnNormTest.FlatStyle = System.Windows.Forms.FlatStyle.System
        Me.btnNormTest.ForeColor = System.Drawing.SystemColors.ControlText
        Me.btnNormTest.Location = New System.Drawing.Point(424, 24)
        Me.btnNormTest.Name = "btnNormTest"
        Me.btnNormTest.Size = New System.Drawing.Size(104, 56)
        Me.btnNormTest.TabIndex = 7
        Me.btnNormTest.Text = "Test"
        Me.ToolTip.SetToolTip(Me.btnNormTest, "Click to test the normal alert appearance")
        '
        'btnNormFont
        '
        Me.btnNormFont.BackColor = System.Drawing.Color.FromArgb(CType(CType(216, Byte), Integer), CType(CType(228, Byte), Integer), CType(CType(248, Byte), Integer))
        Me.btnNormFont.FlatStyle = System.Windows.Forms.FlatStyle.System
        Me.btnNormFont.ForeColor = System.Drawing.SystemColors.ControlText
        Me.btnNormFont.Location = New System.Drawing.Point(232, 24)
        Me.btnNormFont.Name = "btnNormFont"
        Me.btnNormFont.Size = New System.Drawing.Size(104, 56)
        Me.btnNormFont.TabIndex = 4
        Me.btnNormFont.Text = "Font Style"
        Me.ToolTip.SetToolTip(Me.btnNormFont, "Click to change the font style")
        '
        'btnNormFontCol
        '
        Me.btnNormFontCol.BackColor = System.Drawing.Color.FromArgb(CType(CType(216, Byte), Integer), CType(CType(228, Byte), Integer), CType(CType(248, Byte), Integer))
        Me.btnNormFontCol.FlatStyle = System.Windows.Forms.FlatStyle.System
        Me.btnNormFontCol.ForeColor = System.Drawing.SystemColors.ControlText
        Me.btnNormFontCol.Location = New System.Drawing.Point(128, 32)
        Me.btnNormFontCol.Name = "btnNormFontCol"
        Me.btnNormFontCol.Size = New System.Drawing.Size(88, 40)
        Me.btnNormFontCol.TabIndex = 3
        Me.btnNormFontCol.Text = "Font Colour"
        Me.ToolTip.SetToolTip(Me.btnNormFontCol, "Click to change the font color")
        '
        'btnNormWinCol
        '
        Me.btnNormWinCol.BackColor = System.Drawing.Color.FromArgb(CType(CType(216, Byte), Integer), CType(CType(228, Byte), Integer), CType(CType(248, Byte), Integer))
        Me.btnNormWinCol.FlatStyle = System.Windows.Forms.FlatStyle.System
        Me.btnNormWinCol.ForeColor = System.Drawing.SystemColors.ControlText
        Me.btnNormWinCol.Location = New System.Drawing.Point(16, 32)
        Me.btnNormWinCol.Name = "btnNormWinCol"
        Me.btnNormWinCol.Size = New System.Drawing.Size(88, 40)
        Me.btnNormWinCol.TabIndex = 1
        Me.btnNormWinCol.Text = "Window Colour"
        Me.ToolTip.SetToolTip(Me.btnNormWinCol, "Click to change the window color")
        '
        'capNormOpacity
        '
        Me.capNormOpacity.Location = New System.Drawing.Point(344, 24)
        Me.capNormOpacity.Name = "capNormOpacity"
        Me.capNormOpacity.Size = New System.Drawing.Size(56, 16)
        Me.capNormOpacity.TabIndex = 5
        Me.capNormOpacity.Text = "Opacity:"
        '
        'nupdNormOpacity
        '
        Me.nupdNormOpacity.BorderStyle = System.Windows.Forms.BorderStyle.FixedSingle
        Me.nupdNormOpacity.Location = New System.Drawing.Point(352, 48)
        Me.nupdNormOpacity.Minimum = New Decimal(New Integer() {10, 0, 0, 0})
        Me.nupdNormOpacity.Name = "nupdNormOpacity"
        Me.nupdNormOpacity.Size = New System.Drawing.Size(56, 20)
        Me.nupdNormOpacity.TabIndex = 6
        Me.nupdNormOpacity.TextAlign = System.Windows.Forms.HorizontalAlignment.Center
        Me.nupdNormOpacity.Value = New Decimal(New Integer() {10, 0, 0, 0})
        '
        'pnlNormFontCol
        '
        Me.pnlNormFontCol.Location = New System.Drawing.Point(120, 24)
        Me.pnlNormFontCol.Name = "pnlNormFontCol"
        Me.pnlNormFontCol.Size = New System.Drawing.Size(104, 56)
        Me.pnlNormFontCol.TabIndex = 2
        '
        'pnlNormWinCol
        '
        Me.pnlNormWinCol.Location = New System.Drawing.Point(8, 24)
        Me.pnlNormWinCol.Name = "pnlNormWinCol"
        Me.pnlNormWinCol.Size = New System.Drawing.Size(104, 56)
        Me.pnlNormWinCol.TabIndex = 0
        '
        'Channels
        '
        Me.Channels.Controls.Add(Me.Splitter)
        Me.Channels.Controls.Add(Me.pnlChannels)
        Me.Channels.Controls.Add(Me.ChannelList)
        Me.Channels.Location = New System.Drawing.Point(4, 22)
        Me.Channels.Name = "Channels"
        Me.Channels.Size = New System.Drawing.Size(640, 504)
        Me.Channels.TabIndex = 1
        Me.Channels.Text = "Channel settings"
        '
        'Splitter
        '
        Me.Splitter.Location = New System.Drawing.Point(120, 0)
        Me.Splitter.Name = "Splitter"
        Me.Splitter.Size = New System.Drawing.Size(3, 504)
        Me.Splitter.TabIndex = 1
        Me.Splitter.TabStop = False
        '
        'pnlChannels
        '
        Me.pnlChannels.BackColor = System.Drawing.Color.FromArgb(CType(CType(216, Byte), Integer), CType(CType(228, Byte), Integer), CType(CType(248, Byte), Integer))
        Me.pnlChannels.Controls.Add(Me.cbSuppressDownloadAlerts)
        Me.pnlChannels.Controls.Add(Me.cbDecodeURLs)
        Me.pnlChannels.Controls.Add(Me.txtChannelDirectory)
        Me.pnlChannels.Controls.Add(Me.btnChannelDirBrowse)
        Me.pnlChannels.Controls.Add(Me.Label14)
        Me.pnlChannels.Controls.Add(Me.cbNewsflashOnly)
        Me.pnlChannels.Controls.Add(Me.tabChannelSettings)
        Me.pnlChannels.Controls.Add(Me.dupdUnits)
        Me.pnlChannels.Controls.Add(Me.capRequesterMinimum)
        Me.pnlChannels.Controls.Add(Me.txtRequestedIntervalMinutes)
        Me.pnlChannels.Controls.Add(Me.cbDisableCompression)
        Me.pnlChannels.Controls.Add(Me.cbSuppressHTTPHeaders)
        Me.pnlChannels.Controls.Add(Me.txtPwdFieldName)
        Me.pnlChannels.Controls.Add(Me.txtUIDFieldName)
        Me.pnlChannels.Controls.Add(Me.Label9)
        Me.pnlChannels.Controls.Add(Me.Label7)
        Me.pnlChannels.Controls.Add(Me.txtPwdPageTitle)
        Me.pnlChannels.Controls.Add(Me.Label6)
        Me.pnlChannels.Controls.Add(Me.Label1)
        Me.pnlChannels.Controls.Add(Me.btnHelp3)
        Me.pnlChannels.Controls.Add(Me.cbProxy)
        Me.pnlChannels.Controls.Add(Me.btnCancel)
        Me.pnlChannels.Controls.Add(Me.btnSaveExit)
        Me.pnlChannels.Controls.Add(Me.btnUpdate)
        Me.pnlChannels.Controls.Add(Me.capLink)
        Me.pnlChannels.Controls.Add(Me.txtPassword)
        Me.pnlChannels.Controls.Add(Me.Label5)
        Me.pnlChannels.Controls.Add(Me.txtUserId)
        Me.pnlChannels.Controls.Add(Me.Label4)
        Me.pnlChannels.Controls.Add(Me.cbShowBalloons)
        Me.pnlChannels.Controls.Add(Me.nudFrequency)
        Me.pnlChannels.Controls.Add(Me.Label3)
        Me.pnlChannels.Controls.Add(Me.txtRSSSource)
        Me.pnlChannels.Controls.Add(Me.Label2)
        Me.pnlChannels.Controls.Add(Me.capTitle)
        Me.pnlChannels.Dock = System.Windows.Forms.DockStyle.Fill
        Me.pnlChannels.Location = New System.Drawing.Point(120, 0)
        Me.pnlChannels.Name = "pnlChannels"
        Me.pnlChannels.Size = New System.Drawing.Size(520, 504)
        Me.pnlChannels.TabIndex = 2
        '
        'cbSuppressDownloadAlerts
        '
        Me.cbSuppressDownloadAlerts.FlatStyle = System.Windows.Forms.FlatStyle.System
        Me.cbSuppressDownloadAlerts.Location = New System.Drawing.Point(16, 264)
        Me.cbSuppressDownloadAlerts.Name = "cbSuppressDownloadAlerts"
        Me.cbSuppressDownloadAlerts.Size = New System.Drawing.Size(152, 24)
        Me.cbSuppressDownloadAlerts.TabIndex = 22
        Me.cbSuppressDownloadAlerts.Text = "Suppress download alerts"
        Me.ToolTip.SetToolTip(Me.cbSuppressDownloadAlerts, "Tick if you only want to see newsflash and download alerts")
        '
        'cbDecodeURLs
        '
        Me.cbDecodeURLs.FlatStyle = System.Windows.Forms.FlatStyle.System
        Me.cbDecodeURLs.Location = New System.Drawing.Point(416, 216)
        Me.cbDecodeURLs.Name = "cbDecodeURLs"
        Me.cbDecodeURLs.Size = New System.Drawing.Size(96, 24)
        Me.cbDecodeURLs.TabIndex = 26
        Me.cbDecodeURLs.Text = "Decode URLs"
        Me.ToolTip.SetToolTip(Me.cbDecodeURLs, "Normally not ticked (see help for exceptions)")
        '
        'txtChannelDirectory
        '
        Me.txtChannelDirectory.Anchor = CType(((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Left) _
                    Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.txtChannelDirectory.BorderStyle = System.Windows.Forms.BorderStyle.FixedSingle
        Me.txtChannelDirectory.Location = New System.Drawing.Point(144, 296)
        Me.txtChannelDirectory.Name = "txtChannelDirectory"
        Me.txtChannelDirectory.Size = New System.Drawing.Size(296, 20)
        Me.txtChannelDirectory.TabIndex = 27
        Me.txtChannelDirectory.Text = ""
        '
        'btnChannelDirBrowse
        '
        Me.btnChannelDirBrowse.Anchor = CType((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.btnChannelDirBrowse.FlatStyle = System.Windows.Forms.FlatStyle.System
        Me.btnChannelDirBrowse.Location = New System.Drawing.Point(448, 296)
        Me.btnChannelDirBrowse.Name = "btnChannelDirBrowse"
        Me.btnChannelDirBrowse.Size = New System.Drawing.Size(56, 24)
        Me.btnChannelDirBrowse.TabIndex = 28
        Me.btnChannelDirBrowse.Text = "Browse"
        '
        'Label14
        '
        Me.Label14.Location = New System.Drawing.Point(16, 296)
        Me.Label14.Name = "Label14"
        Me.Label14.Size = New System.Drawing.Size(120, 16)
        Me.Label14.TabIndex = 30
        Me.Label14.Text = "Download to directory:"
        '
        'cbNewsflashOnly
        '
        Me.cbNewsflashOnly.FlatStyle = System.Windows.Forms.FlatStyle.System
        Me.cbNewsflashOnly.Location = New System.Drawing.Point(16, 240)
        Me.cbNewsflashOnly.Name = "cbNewsflashOnly"
        Me.cbNewsflashOnly.Size = New System.Drawing.Size(128, 24)
        Me.cbNewsflashOnly.TabIndex = 21
        Me.cbNewsflashOnly.Text = "Suppress normal alerts"
        Me.ToolTip.SetToolTip(Me.cbNewsflashOnly, "Tick if you only want to see newsflash and download alerts")
        '
        'tabChannelSettings
        '
        Me.tabChannelSettings.Anchor = CType((((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Bottom) _
                    Or System.Windows.Forms.AnchorStyles.Left) _
                    Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.tabChannelSettings.Controls.Add(Me.tpNewsflash)
        Me.tabChannelSettings.Controls.Add(Me.tpAdRemove)
        Me.tabChannelSettings.Location = New System.Drawing.Point(16, 328)
        Me.tabChannelSettings.Name = "tabChannelSettings"
        Me.tabChannelSettings.SelectedIndex = 0
        Me.tabChannelSettings.Size = New System.Drawing.Size(488, 137)
        Me.tabChannelSettings.TabIndex = 29
        '
        'tpNewsflash
        '
        Me.tpNewsflash.BackColor = System.Drawing.Color.FromArgb(CType(CType(216, Byte), Integer), CType(CType(228, Byte), Integer), CType(CType(248, Byte), Integer))
        Me.tpNewsflash.Controls.Add(Me.txtFlash)
        Me.tpNewsflash.Controls.Add(Me.capFlash)
        Me.tpNewsflash.Location = New System.Drawing.Point(4, 22)
        Me.tpNewsflash.Name = "tpNewsflash"
        Me.tpNewsflash.Size = New System.Drawing.Size(480, 111)
        Me.tpNewsflash.TabIndex = 0
        Me.tpNewsflash.Text = "Newsflash alerts"
        '
        'txtFlash
        '
        Me.txtFlash.Anchor = CType((((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Bottom) _
                    Or System.Windows.Forms.AnchorStyles.Left) _
                    Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.txtFlash.BorderStyle = System.Windows.Forms.BorderStyle.FixedSingle
        Me.txtFlash.Location = New System.Drawing.Point(4, 32)
        Me.txtFlash.Multiline = True
        Me.txtFlash.Name = "txtFlash"
        Me.txtFlash.ScrollBars = System.Windows.Forms.ScrollBars.Vertical
        Me.txtFlash.Size = New System.Drawing.Size(472, 73)
        Me.txtFlash.TabIndex = 1
        Me.txtFlash.Text = ""
        Me.txtFlash.WordWrap = False
        '
        'capFlash
        '
        Me.capFlash.Location = New System.Drawing.Point(4, 6)
        Me.capFlash.Name = "capFlash"
        Me.capFlash.Size = New System.Drawing.Size(304, 32)
        Me.capFlash.TabIndex = 0
        Me.capFlash.Text = "Enter words or phrases that should trigger newsflash alerts.  Enter one word or p" & _
            "hrase per line or *All*..."
        '
        'tpAdRemove
        '
        Me.tpAdRemove.BackColor = System.Drawing.Color.FromArgb(CType(CType(216, Byte), Integer), CType(CType(228, Byte), Integer), CType(CType(248, Byte), Integer))
        Me.tpAdRemove.Controls.Add(Me.txtAdvert)
        Me.tpAdRemove.Controls.Add(Me.Label13)
        Me.tpAdRemove.Location = New System.Drawing.Point(4, 22)
        Me.tpAdRemove.Name = "tpAdRemove"
        Me.tpAdRemove.Size = New System.Drawing.Size(480, 110)
        Me.tpAdRemove.TabIndex = 1
        Me.tpAdRemove.Text = "Advert removal"
        '
        'txtAdvert
        '
        Me.txtAdvert.Anchor = CType((((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Bottom) _
                    Or System.Windows.Forms.AnchorStyles.Left) _
                    Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.txtAdvert.BorderStyle = System.Windows.Forms.BorderStyle.FixedSingle
        Me.txtAdvert.Location = New System.Drawing.Point(4, 19)
        Me.txtAdvert.Multiline = True
        Me.txtAdvert.Name = "txtAdvert"
        Me.txtAdvert.ScrollBars = System.Windows.Forms.ScrollBars.Vertical
        Me.txtAdvert.Size = New System.Drawing.Size(472, 85)
        Me.txtAdvert.TabIndex = 1
        Me.txtAdvert.Text = ""
        Me.txtAdvert.WordWrap = False
        '
        'Label13
        '
        Me.Label13.Location = New System.Drawing.Point(4, 6)
        Me.Label13.Name = "Label13"
        Me.Label13.Size = New System.Drawing.Size(368, 16)
        Me.Label13.TabIndex = 0
        Me.Label13.Text = "Specify text that should be removed from the feed (see Help for details)."
        '
        'dupdUnits
        '
        Me.dupdUnits.BackColor = System.Drawing.Color.White
        Me.dupdUnits.BorderStyle = System.Windows.Forms.BorderStyle.FixedSingle
        Me.dupdUnits.Items.Add("Minutes")
        Me.dupdUnits.Items.Add("Hours")
        Me.dupdUnits.Items.Add("Days")
        Me.dupdUnits.Items.Add("Weeks")
        Me.dupdUnits.Location = New System.Drawing.Point(152, 80)
        Me.dupdUnits.Name = "dupdUnits"
        Me.dupdUnits.ReadOnly = True
        Me.dupdUnits.Size = New System.Drawing.Size(64, 20)
        Me.dupdUnits.TabIndex = 6
        Me.dupdUnits.TextAlign = System.Windows.Forms.HorizontalAlignment.Center
        '
        'capRequesterMinimum
        '
        Me.capRequesterMinimum.Anchor = CType(((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Left) _
                    Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.capRequesterMinimum.Location = New System.Drawing.Point(224, 80)
        Me.capRequesterMinimum.Name = "capRequesterMinimum"
        Me.capRequesterMinimum.Size = New System.Drawing.Size(288, 16)
        Me.capRequesterMinimum.TabIndex = 7
        '
        'txtRequestedIntervalMinutes
        '
        Me.txtRequestedIntervalMinutes.BorderStyle = System.Windows.Forms.BorderStyle.FixedSingle
        Me.txtRequestedIntervalMinutes.Location = New System.Drawing.Point(408, 136)
        Me.txtRequestedIntervalMinutes.Name = "txtRequestedIntervalMinutes"
        Me.txtRequestedIntervalMinutes.Size = New System.Drawing.Size(32, 20)
        Me.txtRequestedIntervalMinutes.TabIndex = 13
        Me.txtRequestedIntervalMinutes.Text = ""
        Me.txtRequestedIntervalMinutes.Visible = False
        '
        'cbDisableCompression
        '
        Me.cbDisableCompression.FlatStyle = System.Windows.Forms.FlatStyle.System
        Me.cbDisableCompression.Location = New System.Drawing.Point(232, 264)
        Me.cbDisableCompression.Name = "cbDisableCompression"
        Me.cbDisableCompression.Size = New System.Drawing.Size(144, 24)
        Me.cbDisableCompression.TabIndex = 25
        Me.cbDisableCompression.Text = "Disable data compression"
        Me.ToolTip.SetToolTip(Me.cbDisableCompression, "Normally not ticked (see help for exceptions)")
        '
        'cbSuppressHTTPHeaders
        '
        Me.cbSuppressHTTPHeaders.FlatStyle = System.Windows.Forms.FlatStyle.System
        Me.cbSuppressHTTPHeaders.Location = New System.Drawing.Point(232, 216)
        Me.cbSuppressHTTPHeaders.Name = "cbSuppressHTTPHeaders"
        Me.cbSuppressHTTPHeaders.Size = New System.Drawing.Size(144, 24)
        Me.cbSuppressHTTPHeaders.TabIndex = 23
        Me.cbSuppressHTTPHeaders.Text = "Suppress HTTP headers"
        Me.ToolTip.SetToolTip(Me.cbSuppressHTTPHeaders, "Normally not ticked (see help for exceptions)")
        '
        'txtPwdFieldName
        '
        Me.txtPwdFieldName.BorderStyle = System.Windows.Forms.BorderStyle.FixedSingle
        Me.txtPwdFieldName.Location = New System.Drawing.Point(352, 184)
        Me.txtPwdFieldName.Name = "txtPwdFieldName"
        Me.txtPwdFieldName.Size = New System.Drawing.Size(96, 20)
        Me.txtPwdFieldName.TabIndex = 19
        Me.txtPwdFieldName.Text = ""
        '
        'txtUIDFieldName
        '
        Me.txtUIDFieldName.BorderStyle = System.Windows.Forms.BorderStyle.FixedSingle
        Me.txtUIDFieldName.Location = New System.Drawing.Point(176, 184)
        Me.txtUIDFieldName.Name = "txtUIDFieldName"
        Me.txtUIDFieldName.Size = New System.Drawing.Size(96, 20)
        Me.txtUIDFieldName.TabIndex = 17
        Me.txtUIDFieldName.Text = ""
        '
        'Label9
        '
        Me.Label9.Location = New System.Drawing.Point(280, 184)
        Me.Label9.Name = "Label9"
        Me.Label9.Size = New System.Drawing.Size(64, 16)
        Me.Label9.TabIndex = 18
        Me.Label9.Text = "Password:"
        Me.Label9.TextAlign = System.Drawing.ContentAlignment.MiddleRight
        '
        'Label7
        '
        Me.Label7.Location = New System.Drawing.Point(16, 184)
        Me.Label7.Name = "Label7"
        Me.Label7.Size = New System.Drawing.Size(152, 16)
        Me.Label7.TabIndex = 16
        Me.Label7.Text = "Field name for user id:"
        Me.Label7.TextAlign = System.Drawing.ContentAlignment.MiddleRight
        '
        'txtPwdPageTitle
        '
        Me.txtPwdPageTitle.BorderStyle = System.Windows.Forms.BorderStyle.FixedSingle
        Me.txtPwdPageTitle.Location = New System.Drawing.Point(176, 160)
        Me.txtPwdPageTitle.Name = "txtPwdPageTitle"
        Me.txtPwdPageTitle.Size = New System.Drawing.Size(272, 20)
        Me.txtPwdPageTitle.TabIndex = 15
        Me.txtPwdPageTitle.Text = ""
        '
        'Label6
        '
        Me.Label6.Location = New System.Drawing.Point(16, 160)
        Me.Label6.Name = "Label6"
        Me.Label6.Size = New System.Drawing.Size(160, 16)
        Me.Label6.TabIndex = 14
        Me.Label6.Text = "Identify password screen with:"
        '
        'Label1
        '
        Me.Label1.Font = New System.Drawing.Font("Microsoft Sans Serif", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.Label1.ForeColor = System.Drawing.Color.FromArgb(CType(CType(49, Byte), Integer), CType(CType(106, Byte), Integer), CType(CType(197, Byte), Integer))
        Me.Label1.Location = New System.Drawing.Point(16, 144)
        Me.Label1.Name = "Label1"
        Me.Label1.Size = New System.Drawing.Size(208, 16)
        Me.Label1.TabIndex = 12
        Me.Label1.Text = "For session-based access control:"
        '
        'btnHelp3
        '
        Me.btnHelp3.Anchor = CType((System.Windows.Forms.AnchorStyles.Bottom Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.btnHelp3.FlatStyle = System.Windows.Forms.FlatStyle.System
        Me.btnHelp3.Location = New System.Drawing.Point(448, 469)
        Me.btnHelp3.Name = "btnHelp3"
        Me.btnHelp3.Size = New System.Drawing.Size(56, 32)
        Me.btnHelp3.TabIndex = 33
        Me.btnHelp3.Text = "Help"
        '
        'cbProxy
        '
        Me.cbProxy.FlatStyle = System.Windows.Forms.FlatStyle.System
        Me.cbProxy.Location = New System.Drawing.Point(232, 240)
        Me.cbProxy.Name = "cbProxy"
        Me.cbProxy.Size = New System.Drawing.Size(152, 24)
        Me.cbProxy.TabIndex = 24
        Me.cbProxy.Text = "Proxy server not required"
        Me.ToolTip.SetToolTip(Me.cbProxy, "Tick only if you want to override proxy settings just for this channel")
        '
        'btnCancel
        '
        Me.btnCancel.Anchor = CType((System.Windows.Forms.AnchorStyles.Bottom Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.btnCancel.CausesValidation = False
        Me.btnCancel.FlatStyle = System.Windows.Forms.FlatStyle.System
        Me.btnCancel.Location = New System.Drawing.Point(240, 469)
        Me.btnCancel.Name = "btnCancel"
        Me.btnCancel.Size = New System.Drawing.Size(56, 32)
        Me.btnCancel.TabIndex = 31
        Me.btnCancel.Text = "Cancel"
        '
        'btnSaveExit
        '
        Me.btnSaveExit.Anchor = CType((System.Windows.Forms.AnchorStyles.Bottom Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.btnSaveExit.FlatStyle = System.Windows.Forms.FlatStyle.System
        Me.btnSaveExit.Location = New System.Drawing.Point(320, 469)
        Me.btnSaveExit.Name = "btnSaveExit"
        Me.btnSaveExit.Size = New System.Drawing.Size(104, 32)
        Me.btnSaveExit.TabIndex = 32
        Me.btnSaveExit.Text = "Save and exit"
        '
        'btnUpdate
        '
        Me.btnUpdate.Anchor = CType((System.Windows.Forms.AnchorStyles.Bottom Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.btnUpdate.FlatStyle = System.Windows.Forms.FlatStyle.System
        Me.btnUpdate.Location = New System.Drawing.Point(160, 469)
        Me.btnUpdate.Name = "btnUpdate"
        Me.btnUpdate.Size = New System.Drawing.Size(56, 32)
        Me.btnUpdate.TabIndex = 30
        Me.btnUpdate.Text = "Update"
        '
        'capLink
        '
        Me.capLink.Anchor = CType(((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Left) _
                    Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.capLink.Location = New System.Drawing.Point(88, 64)
        Me.capLink.Name = "capLink"
        Me.capLink.Size = New System.Drawing.Size(416, 16)
        Me.capLink.TabIndex = 3
        '
        'txtPassword
        '
        Me.txtPassword.BorderStyle = System.Windows.Forms.BorderStyle.FixedSingle
        Me.txtPassword.Location = New System.Drawing.Point(280, 112)
        Me.txtPassword.Name = "txtPassword"
        Me.txtPassword.PasswordChar = Global.Microsoft.VisualBasic.ChrW(42)
        Me.txtPassword.Size = New System.Drawing.Size(112, 20)
        Me.txtPassword.TabIndex = 11
        Me.txtPassword.Text = ""
        '
        'Label5
        '
        Me.Label5.Location = New System.Drawing.Point(216, 112)
        Me.Label5.Name = "Label5"
        Me.Label5.Size = New System.Drawing.Size(56, 23)
        Me.Label5.TabIndex = 10
        Me.Label5.Text = "Password:"
        '
        'txtUserId
        '
        Me.txtUserId.BorderStyle = System.Windows.Forms.BorderStyle.FixedSingle
        Me.txtUserId.Location = New System.Drawing.Point(88, 112)
        Me.txtUserId.Name = "txtUserId"
        Me.txtUserId.Size = New System.Drawing.Size(112, 20)
        Me.txtUserId.TabIndex = 9
        Me.txtUserId.Text = ""
        '
        'Label4
        '
        Me.Label4.Location = New System.Drawing.Point(32, 112)
        Me.Label4.Name = "Label4"
        Me.Label4.Size = New System.Drawing.Size(48, 23)
        Me.Label4.TabIndex = 8
        Me.Label4.Text = "User id:"
        Me.Label4.TextAlign = System.Drawing.ContentAlignment.TopRight
        '
        'cbShowBalloons
        '
        Me.cbShowBalloons.Checked = True
        Me.cbShowBalloons.CheckState = System.Windows.Forms.CheckState.Checked
        Me.cbShowBalloons.FlatStyle = System.Windows.Forms.FlatStyle.System
        Me.cbShowBalloons.Location = New System.Drawing.Point(16, 216)
        Me.cbShowBalloons.Name = "cbShowBalloons"
        Me.cbShowBalloons.Size = New System.Drawing.Size(208, 24)
        Me.cbShowBalloons.TabIndex = 20
        Me.cbShowBalloons.Text = "Raise alerts for new and changed items"
        Me.ToolTip.SetToolTip(Me.cbShowBalloons, "Tick if you want to be alerted to changes in this channel")
        '
        'nudFrequency
        '
        Me.nudFrequency.BorderStyle = System.Windows.Forms.BorderStyle.FixedSingle
        Me.nudFrequency.Location = New System.Drawing.Point(88, 80)
        Me.nudFrequency.Maximum = New Decimal(New Integer() {1440, 0, 0, 0})
        Me.nudFrequency.Name = "nudFrequency"
        Me.nudFrequency.Size = New System.Drawing.Size(56, 20)
        Me.nudFrequency.TabIndex = 5
        Me.nudFrequency.TextAlign = System.Windows.Forms.HorizontalAlignment.Center
        Me.nudFrequency.Value = New Decimal(New Integer() {1, 0, 0, 0})
        '
        'Label3
        '
        Me.Label3.Location = New System.Drawing.Point(0, 80)
        Me.Label3.Name = "Label3"
        Me.Label3.Size = New System.Drawing.Size(80, 23)
        Me.Label3.TabIndex = 4
        Me.Label3.Text = "Update every:"
        Me.Label3.TextAlign = System.Drawing.ContentAlignment.TopRight
        '
        'txtRSSSource
        '
        Me.txtRSSSource.AllowDrop = True
        Me.txtRSSSource.Anchor = CType(((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Left) _
                    Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.txtRSSSource.BorderStyle = System.Windows.Forms.BorderStyle.FixedSingle
        Me.txtRSSSource.Location = New System.Drawing.Point(88, 40)
        Me.txtRSSSource.Name = "txtRSSSource"
        Me.txtRSSSource.Size = New System.Drawing.Size(419, 20)
        Me.txtRSSSource.TabIndex = 2
        Me.txtRSSSource.Text = ""
        Me.ToolTip.SetToolTip(Me.txtRSSSource, "You can drag a web page link here to save typing")
        '
        'Label2
        '
        Me.Label2.Location = New System.Drawing.Point(8, 40)
        Me.Label2.Name = "Label2"
        Me.Label2.Size = New System.Drawing.Size(72, 23)
        Me.Label2.TabIndex = 1
        Me.Label2.Text = "RSS source:"
        Me.Label2.TextAlign = System.Drawing.ContentAlignment.TopRight
        '
        'capTitle
        '
        Me.capTitle.Anchor = CType(((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Left) _
                    Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.capTitle.Font = New System.Drawing.Font("Microsoft Sans Serif", 8.25!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.capTitle.ForeColor = System.Drawing.Color.FromArgb(CType(CType(49, Byte), Integer), CType(CType(106, Byte), Integer), CType(CType(197, Byte), Integer))
        Me.capTitle.Location = New System.Drawing.Point(16, 16)
        Me.capTitle.Name = "capTitle"
        Me.capTitle.Size = New System.Drawing.Size(491, 16)
        Me.capTitle.TabIndex = 0
        Me.capTitle.Text = "Title:"
        '
        'ChannelList
        '
        Me.ChannelList.BorderStyle = System.Windows.Forms.BorderStyle.FixedSingle
        Me.ChannelList.Dock = System.Windows.Forms.DockStyle.Left
        Me.ChannelList.Location = New System.Drawing.Point(0, 0)
        Me.ChannelList.Name = "ChannelList"
        Me.ChannelList.Size = New System.Drawing.Size(120, 504)
        Me.ChannelList.TabIndex = 0
        '
        'ChannelSequence
        '
        Me.ChannelSequence.BackColor = System.Drawing.Color.FromArgb(CType(CType(216, Byte), Integer), CType(CType(228, Byte), Integer), CType(CType(248, Byte), Integer))
        Me.ChannelSequence.Controls.Add(Me.pnlSequence)
        Me.pnlSequence.Controls.Add(Me.btnHelp4)
        Me.pnlSequence.Controls.Add(Me.ChannelList2)
        Me.pnlSequence.Controls.Add(Me.btnDone)
        Me.pnlSequence.Controls.Add(Me.btnMoveDown)
        Me.pnlSequence.Controls.Add(Me.btnMoveUp)
        Me.pnlSequence.Dock = System.Windows.Forms.DockStyle.Fill
        Me.pnlSequence.Size = New System.Drawing.Size(640, 504)
        Me.ChannelSequence.Location = New System.Drawing.Point(4, 22)
        Me.ChannelSequence.Name = "ChannelSequence"
        Me.ChannelSequence.Size = New System.Drawing.Size(640, 504)
        Me.ChannelSequence.TabIndex = 2
        Me.ChannelSequence.Text = "Channel sequence"
        '
        'btnHelp4
        '
        Me.btnHelp4.Anchor = CType((System.Windows.Forms.AnchorStyles.Bottom Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.btnHelp4.FlatStyle = System.Windows.Forms.FlatStyle.System
        Me.btnHelp4.Location = New System.Drawing.Point(536, 461)
        Me.btnHelp4.Name = "btnHelp4"
        Me.btnHelp4.Size = New System.Drawing.Size(96, 32)
        Me.btnHelp4.TabIndex = 4
        Me.btnHelp4.Text = "Help"
        '
        'ChannelList2
        '
        Me.ChannelList2.Anchor = CType((((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Bottom) _
                    Or System.Windows.Forms.AnchorStyles.Left) _
                    Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.ChannelList2.BorderStyle = System.Windows.Forms.BorderStyle.FixedSingle
        Me.ChannelList2.Location = New System.Drawing.Point(0, 0)
        Me.ChannelList2.Name = "ChannelList2"
        Me.ChannelList2.Size = New System.Drawing.Size(512, 484)
        Me.ChannelList2.TabIndex = 0
        '
        'btnDone
        '
        Me.btnDone.Anchor = CType((System.Windows.Forms.AnchorStyles.Bottom Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.btnDone.FlatStyle = System.Windows.Forms.FlatStyle.System
        Me.btnDone.Location = New System.Drawing.Point(536, 421)
        Me.btnDone.Name = "btnDone"
        Me.btnDone.Size = New System.Drawing.Size(96, 32)
        Me.btnDone.TabIndex = 3
        Me.btnDone.Text = "Done"
        '
        'btnMoveDown
        '
        Me.btnMoveDown.Anchor = CType((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.btnMoveDown.FlatStyle = System.Windows.Forms.FlatStyle.System
        Me.btnMoveDown.Location = New System.Drawing.Point(528, 64)
        Me.btnMoveDown.Name = "btnMoveDown"
        Me.btnMoveDown.Size = New System.Drawing.Size(96, 40)
        Me.btnMoveDown.TabIndex = 2
        Me.btnMoveDown.Text = "Move selected channel down"
        '
        'btnMoveUp
        '
        Me.btnMoveUp.Anchor = CType((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.btnMoveUp.FlatStyle = System.Windows.Forms.FlatStyle.System
        Me.btnMoveUp.Location = New System.Drawing.Point(528, 8)
        Me.btnMoveUp.Name = "btnMoveUp"
        Me.btnMoveUp.Size = New System.Drawing.Size(96, 40)
        Me.btnMoveUp.TabIndex = 1
        Me.btnMoveUp.Text = "Move selected channel up"
        '
        'ProxyServer
        '
        Me.ProxyServer.Controls.Add(Me.pnlProxy)
        Me.ProxyServer.Location = New System.Drawing.Point(4, 22)
        Me.ProxyServer.Name = "ProxyServer"
        Me.ProxyServer.Size = New System.Drawing.Size(640, 504)
        Me.ProxyServer.TabIndex = 3
        Me.ProxyServer.Text = "Proxy server"
        '
        'pnlProxy
        '
        Me.pnlProxy.BackColor = System.Drawing.Color.FromArgb(CType(CType(216, Byte), Integer), CType(CType(228, Byte), Integer), CType(CType(248, Byte), Integer))
        Me.pnlProxy.Controls.Add(Me.btnHelp5)
        Me.pnlProxy.Controls.Add(Me.btnCancel3)
        Me.pnlProxy.Controls.Add(Me.btnSaveExit3)
        Me.pnlProxy.Controls.Add(Me.txtProxyPort)
        Me.pnlProxy.Controls.Add(Me.txtProxyAddress)
        Me.pnlProxy.Controls.Add(Me.grpProxyAuth)
        Me.pnlProxy.Controls.Add(Me.cbByPassProxy)
        Me.pnlProxy.Controls.Add(Me.capProxyPort)
        Me.pnlProxy.Controls.Add(Me.capProxyAddress)
        Me.pnlProxy.Controls.Add(Me.grpProxyUsage)
        Me.pnlProxy.Dock = System.Windows.Forms.DockStyle.Fill
        Me.pnlProxy.Location = New System.Drawing.Point(0, 0)
        Me.pnlProxy.Name = "pnlProxy"
        Me.pnlProxy.Size = New System.Drawing.Size(640, 504)
        Me.pnlProxy.TabIndex = 0
        '
        'btnHelp5
        '
        Me.btnHelp5.FlatStyle = System.Windows.Forms.FlatStyle.System
        Me.btnHelp5.Location = New System.Drawing.Point(496, 304)
        Me.btnHelp5.Name = "btnHelp5"
        Me.btnHelp5.Size = New System.Drawing.Size(56, 32)
        Me.btnHelp5.TabIndex = 7
        Me.btnHelp5.Text = "Help"
        '
        'btnCancel3
        '
        Me.btnCancel3.CausesValidation = False
        Me.btnCancel3.FlatStyle = System.Windows.Forms.FlatStyle.System
        Me.btnCancel3.Location = New System.Drawing.Point(304, 304)
        Me.btnCancel3.Name = "btnCancel3"
        Me.btnCancel3.Size = New System.Drawing.Size(56, 32)
        Me.btnCancel3.TabIndex = 5
        Me.btnCancel3.Text = "Cancel"
        '
        'btnSaveExit3
        '
        Me.btnSaveExit3.FlatStyle = System.Windows.Forms.FlatStyle.System
        Me.btnSaveExit3.Location = New System.Drawing.Point(376, 304)
        Me.btnSaveExit3.Name = "btnSaveExit3"
        Me.btnSaveExit3.Size = New System.Drawing.Size(104, 32)
        Me.btnSaveExit3.TabIndex = 6
        Me.btnSaveExit3.Text = "Save and exit"
        '
        'txtProxyPort
        '
        Me.txtProxyPort.BorderStyle = System.Windows.Forms.BorderStyle.FixedSingle
        Me.txtProxyPort.Enabled = False
        Me.txtProxyPort.Location = New System.Drawing.Point(384, 48)
        Me.txtProxyPort.Name = "txtProxyPort"
        Me.txtProxyPort.Size = New System.Drawing.Size(168, 20)
        Me.txtProxyPort.TabIndex = 2
        Me.txtProxyPort.Text = ""
        '
        'txtProxyAddress
        '
        Me.txtProxyAddress.BorderStyle = System.Windows.Forms.BorderStyle.FixedSingle
        Me.txtProxyAddress.Enabled = False
        Me.txtProxyAddress.Location = New System.Drawing.Point(384, 24)
        Me.txtProxyAddress.Name = "txtProxyAddress"
        Me.txtProxyAddress.Size = New System.Drawing.Size(168, 20)
        Me.txtProxyAddress.TabIndex = 1
        Me.txtProxyAddress.Text = ""
        '
        'grpProxyAuth
        '
        Me.grpProxyAuth.Controls.Add(Me.rbUseProvided)
        Me.grpProxyAuth.Controls.Add(Me.rbWindowsAuth)
        Me.grpProxyAuth.Controls.Add(Me.rbNoAuth)
        Me.grpProxyAuth.Controls.Add(Me.txtProxyPassword)
        Me.grpProxyAuth.Controls.Add(Me.txtProxyUserId)
        Me.grpProxyAuth.Controls.Add(Me.capProxyPassword)
        Me.grpProxyAuth.Controls.Add(Me.capProxyUserId)
        Me.grpProxyAuth.Location = New System.Drawing.Point(304, 120)
        Me.grpProxyAuth.Name = "grpProxyAuth"
        Me.grpProxyAuth.Size = New System.Drawing.Size(248, 168)
        Me.grpProxyAuth.TabIndex = 4
        Me.grpProxyAuth.TabStop = False
        Me.grpProxyAuth.Text = "Proxy server authentication"
        '
        'rbUseProvided
        '
        Me.rbUseProvided.FlatStyle = System.Windows.Forms.FlatStyle.System
        Me.rbUseProvided.Location = New System.Drawing.Point(16, 72)
        Me.rbUseProvided.Name = "rbUseProvided"
        Me.rbUseProvided.Size = New System.Drawing.Size(208, 24)
        Me.rbUseProvided.TabIndex = 2
        Me.rbUseProvided.Text = "Use this id and password..."
        '
        'rbWindowsAuth
        '
        Me.rbWindowsAuth.FlatStyle = System.Windows.Forms.FlatStyle.System
        Me.rbWindowsAuth.Location = New System.Drawing.Point(16, 48)
        Me.rbWindowsAuth.Name = "rbWindowsAuth"
        Me.rbWindowsAuth.Size = New System.Drawing.Size(208, 24)
        Me.rbWindowsAuth.TabIndex = 1
        Me.rbWindowsAuth.Text = "Use Windows logon id and password"
        '
        'rbNoAuth
        '
        Me.rbNoAuth.Checked = True
        Me.rbNoAuth.FlatStyle = System.Windows.Forms.FlatStyle.System
        Me.rbNoAuth.Location = New System.Drawing.Point(16, 24)
        Me.rbNoAuth.Name = "rbNoAuth"
        Me.rbNoAuth.Size = New System.Drawing.Size(152, 24)
        Me.rbNoAuth.TabIndex = 0
        Me.rbNoAuth.TabStop = True
        Me.rbNoAuth.Text = "No authentication needed"
        '
        'txtProxyPassword
        '
        Me.txtProxyPassword.BorderStyle = System.Windows.Forms.BorderStyle.FixedSingle
        Me.txtProxyPassword.Location = New System.Drawing.Point(88, 136)
        Me.txtProxyPassword.Name = "txtProxyPassword"
        Me.txtProxyPassword.PasswordChar = Global.Microsoft.VisualBasic.ChrW(42)
        Me.txtProxyPassword.Size = New System.Drawing.Size(136, 20)
        Me.txtProxyPassword.TabIndex = 4
        Me.txtProxyPassword.Text = ""
        '
        'txtProxyUserId
        '
        Me.txtProxyUserId.BorderStyle = System.Windows.Forms.BorderStyle.FixedSingle
        Me.txtProxyUserId.Location = New System.Drawing.Point(88, 104)
        Me.txtProxyUserId.Name = "txtProxyUserId"
        Me.txtProxyUserId.Size = New System.Drawing.Size(136, 20)
        Me.txtProxyUserId.TabIndex = 3
        Me.txtProxyUserId.Text = ""
        '
        'capProxyPassword
        '
        Me.capProxyPassword.Location = New System.Drawing.Point(16, 128)
        Me.capProxyPassword.Name = "capProxyPassword"
        Me.capProxyPassword.Size = New System.Drawing.Size(64, 23)
        Me.capProxyPassword.TabIndex = 1
        Me.capProxyPassword.Text = "Password:"
        '
        'capProxyUserId
        '
        Me.capProxyUserId.Location = New System.Drawing.Point(16, 104)
        Me.capProxyUserId.Name = "capProxyUserId"
        Me.capProxyUserId.Size = New System.Drawing.Size(56, 23)
        Me.capProxyUserId.TabIndex = 0
        Me.capProxyUserId.Text = "User id:"
        '
        'cbByPassProxy
        '
        Me.cbByPassProxy.FlatStyle = System.Windows.Forms.FlatStyle.System
        Me.cbByPassProxy.Location = New System.Drawing.Point(304, 88)
        Me.cbByPassProxy.Name = "cbByPassProxy"
        Me.cbByPassProxy.Size = New System.Drawing.Size(248, 24)
        Me.cbByPassProxy.TabIndex = 3
        Me.cbByPassProxy.Text = "By-pass proxy server for local addresses"
        '
        'capProxyPort
        '
        Me.capProxyPort.Enabled = False
        Me.capProxyPort.Location = New System.Drawing.Point(304, 56)
        Me.capProxyPort.Name = "capProxyPort"
        Me.capProxyPort.Size = New System.Drawing.Size(64, 23)
        Me.capProxyPort.TabIndex = 2
        Me.capProxyPort.Text = "Proxy port:"
        '
        'capProxyAddress
        '
        Me.capProxyAddress.Enabled = False
        Me.capProxyAddress.Location = New System.Drawing.Point(304, 24)
        Me.capProxyAddress.Name = "capProxyAddress"
        Me.capProxyAddress.Size = New System.Drawing.Size(72, 23)
        Me.capProxyAddress.TabIndex = 1
        Me.capProxyAddress.Text = "Proxy server:"
        '
        'grpProxyUsage
        '
        Me.grpProxyUsage.Controls.Add(Me.rbUseSettings)
        Me.grpProxyUsage.Controls.Add(Me.rbNoProxy)
        Me.grpProxyUsage.Controls.Add(Me.rbUseIE)
        Me.grpProxyUsage.Location = New System.Drawing.Point(24, 16)
        Me.grpProxyUsage.Name = "grpProxyUsage"
        Me.grpProxyUsage.Size = New System.Drawing.Size(248, 96)
        Me.grpProxyUsage.TabIndex = 0
        Me.grpProxyUsage.TabStop = False
        Me.grpProxyUsage.Text = "Proxy server usage"
        '
        'rbUseSettings
        '
        Me.rbUseSettings.FlatStyle = System.Windows.Forms.FlatStyle.System
        Me.rbUseSettings.Location = New System.Drawing.Point(16, 64)
        Me.rbUseSettings.Name = "rbUseSettings"
        Me.rbUseSettings.Size = New System.Drawing.Size(200, 24)
        Me.rbUseSettings.TabIndex = 2
        Me.rbUseSettings.Text = "Use the settings on the right"
        '
        'rbNoProxy
        '
        Me.rbNoProxy.FlatStyle = System.Windows.Forms.FlatStyle.System
        Me.rbNoProxy.Location = New System.Drawing.Point(16, 40)
        Me.rbNoProxy.Name = "rbNoProxy"
        Me.rbNoProxy.Size = New System.Drawing.Size(160, 24)
        Me.rbNoProxy.TabIndex = 1
        Me.rbNoProxy.Text = "Do not use a proxy server"
        '
        'rbUseIE
        '
        Me.rbUseIE.Checked = True
        Me.rbUseIE.FlatStyle = System.Windows.Forms.FlatStyle.System
        Me.rbUseIE.Location = New System.Drawing.Point(16, 16)
        Me.rbUseIE.Name = "rbUseIE"
        Me.rbUseIE.Size = New System.Drawing.Size(192, 24)
        Me.rbUseIE.TabIndex = 0
        Me.rbUseIE.TabStop = True
        Me.rbUseIE.Text = "Use the Internet Explorer settings"
        '
        'HelpProvider
        '
        Me.HelpProvider.HelpNamespace = "RSSAggregator.chm"
        '
        'OpenFileDialog
        '
        Me.OpenFileDialog.ShowHelp = True
        '
        'dlgDownloadDir
        '
        Me.dlgDownloadDir.Description = "Select the directory to receive automatic downloads..."
        '
        'capMargin1
        '
        Me.capMargin1.Location = New System.Drawing.Point(16, 432)
        Me.capMargin1.Name = "capMargin1"
        Me.capMargin1.Size = New System.Drawing.Size(40, 16)
        Me.capMargin1.TabIndex = 7
        Me.capMargin1.Text = "Leave"
        '
        'nupdAlertMargin
        '
        Me.nupdAlertMargin.Location = New System.Drawing.Point(56, 432)
        Me.nupdAlertMargin.Maximum = New Decimal(New Integer() {99, 0, 0, 0})
        Me.nupdAlertMargin.Name = "nupdAlertMargin"
        Me.nupdAlertMargin.Size = New System.Drawing.Size(40, 20)
        Me.nupdAlertMargin.TabIndex = 8
        Me.nupdAlertMargin.TextAlign = System.Windows.Forms.HorizontalAlignment.Center
        '
        'capMargin2
        '
        Me.capMargin2.Location = New System.Drawing.Point(104, 432)
        Me.capMargin2.Name = "capMargin2"
        Me.capMargin2.Size = New System.Drawing.Size(160, 32)
        Me.capMargin2.TabIndex = 9
        Me.capMargin2.Text = "pixels between alerts and window edge"
        '
        'cbVistaEffect
        '
        Me.cbVistaEffect.Location = New System.Drawing.Point(16, 472)
        Me.cbVistaEffect.Name = "cbVistaEffect"
        Me.cbVistaEffect.Size = New System.Drawing.Size(152, 16)
        Me.cbVistaEffect.TabIndex = 10
        Me.cbVistaEffect.Text = "Use 3D effect in Vista"
        '
        'frmSettings
        '
        Me.AllowDrop = True
        Me.AutoScaleBaseSize = New System.Drawing.Size(5, 13)
        Me.BackColor = System.Drawing.Color.FromArgb(CType(CType(216, Byte), Integer), CType(CType(228, Byte), Integer), CType(CType(248, Byte), Integer))
        Me.ClientSize = New System.Drawing.Size(648, 542)
        Me.Controls.Add(Me.TabControl)
        Me.HelpProvider.SetHelpKeyword(Me, "GeneralSettings.htm")
        Me.HelpProvider.SetHelpNavigator(Me, System.Windows.Forms.HelpNavigator.Topic)
        Me.Icon = CType(resources.GetObject("$this.Icon"), System.Drawing.Icon)
        Me.MinimumSize = New System.Drawing.Size(656, 577)
        Me.Name = "frmSettings"
        Me.HelpProvider.SetShowHelp(Me, True)
        Me.ShowInTaskbar = False
        Me.SizeGripStyle = System.Windows.Forms.SizeGripStyle.Show
        Me.Text = "RSS Aggregator settings"
        Me.TabControl.ResumeLayout(False)
        Me.General.ResumeLayout(False)
        Me.pnlGeneral.ResumeLayout(False)
        CType(Me.nupdInactivityInterval, System.ComponentModel.ISupportInitialize).EndInit()
        Me.GroupBox8.ResumeLayout(False)
        CType(Me.nupdImmediateLimit, System.ComponentModel.ISupportInitialize).EndInit()
        Me.GroupBox5.ResumeLayout(False)
        Me.GroupBox3.ResumeLayout(False)
        Me.Alert.ResumeLayout(False)
        Me.pnlAlert.ResumeLayout(False)
        Me.gbDownloadSettings.ResumeLayout(False)
        CType(Me.nupdDownloadOpacity, System.ComponentModel.ISupportInitialize).EndInit()
        Me.gbAlertSound.ResumeLayout(False)
        Me.gbShowAt.ResumeLayout(False)
        Me.gbNewsflashSettings.ResumeLayout(False)
        CType(Me.nupdFlashOpacity, System.ComponentModel.ISupportInitialize).EndInit()
        Me.gbAlertBox.ResumeLayout(False)
        CType(Me.nupdNormOpacity, System.ComponentModel.ISupportInitialize).EndInit()
        Me.Channels.ResumeLayout(False)
        Me.pnlChannels.ResumeLayout(False)
        Me.tabChannelSettings.ResumeLayout(False)
        Me.tpNewsflash.ResumeLayout(False)
        Me.tpAdRemove.ResumeLayout(False)
        CType(Me.nudFrequency, System.ComponentModel.ISupportInitialize).EndInit()
        Me.ChannelSequence.ResumeLayout(False)
        Me.ProxyServer.ResumeLayout(False)
        Me.pnlProxy.ResumeLayout(False)
        Me.grpProxyAuth.ResumeLayout(False)
        Me.grpProxyUsage.ResumeLayout(False)
        CType(Me.nupdAlertMargin, System.ComponentModel.ISupportInitialize).EndInit()
        Me.ResumeLayout(False)

    End Sub
End Class
