Option Strict Off
Option Explicit On 

Imports System
Imports System.Threading
Imports Microsoft.VisualBasic
Imports System.ComponentModel
Imports System.Drawing
Imports System.Windows.Forms
Imports System.IO
Imports System.Xml
Imports ICSharpCode.SharpZipLib.Zip

Partial Public Class frmMain
    Inherits System.Windows.Forms.Form

#Region " Windows Form Designer generated code "

    <System.Diagnostics.DebuggerStepThrough()> Private Sub InitializeComponent()
        Me.components = New System.ComponentModel.Container
        Dim resources As System.Resources.ResourceManager = New System.Resources.ResourceManager(GetType(frmMain))
        Me.MainMenu = New System.Windows.Forms.MainMenu
        Me.mnuMenu = New System.Windows.Forms.MenuItem
        Me.mnuFExport = New System.Windows.Forms.MenuItem
        Me.mnuFImport = New System.Windows.Forms.MenuItem
        Me.MenuItem7 = New System.Windows.Forms.MenuItem
        Me.mnuFClose = New System.Windows.Forms.MenuItem
        Me.MenuItem6 = New System.Windows.Forms.MenuItem
        Me.mnuFExit = New System.Windows.Forms.MenuItem
        Me.mnuView = New System.Windows.Forms.MenuItem
        Me.mnuVDownloads = New System.Windows.Forms.MenuItem
        Me.mnuVHideI = New System.Windows.Forms.MenuItem
        Me.mnuVHideT = New System.Windows.Forms.MenuItem
        Me.mnuVExpand = New System.Windows.Forms.MenuItem
        Me.mnuVCollapse = New System.Windows.Forms.MenuItem
        Me.mnuVStop = New System.Windows.Forms.MenuItem
        Me.mnuVSnooze = New System.Windows.Forms.MenuItem
        Me.mnuTools = New System.Windows.Forms.MenuItem
        Me.mnuTFind = New System.Windows.Forms.MenuItem
        Me.MenuTAdd = New System.Windows.Forms.MenuItem
        Me.mnuTUpdateAll = New System.Windows.Forms.MenuItem
        Me.mnuTAddWeather = New System.Windows.Forms.MenuItem
        Me.mnuTDownloads = New System.Windows.Forms.MenuItem
        Me.mnuTOptions = New System.Windows.Forms.MenuItem
        Me.mnuHelp = New System.Windows.Forms.MenuItem
        Me.mnuHHelp = New System.Windows.Forms.MenuItem
        Me.mnuHIndex = New System.Windows.Forms.MenuItem
        Me.mnuSearch = New System.Windows.Forms.MenuItem
        Me.mnuHTutorials = New System.Windows.Forms.MenuItem
        Me.mnuHWeb = New System.Windows.Forms.MenuItem
        Me.MenuItem16 = New System.Windows.Forms.MenuItem
        Me.mnuHAbout = New System.Windows.Forms.MenuItem
        Me.Status = New System.Windows.Forms.StatusBar
        Me.DownloadStatus = New System.Windows.Forms.StatusBarPanel
        Me.DownloadWaiting = New System.Windows.Forms.StatusBarPanel
        Me.StatusBar = New System.Windows.Forms.StatusBarPanel
        Me.ImageList = New System.Windows.Forms.ImageList(Me.components)
        Me.Splitter = New System.Windows.Forms.Splitter
        Me.ToolTip = New System.Windows.Forms.ToolTip(Me.components)
        Me.SaveFileDialog = New System.Windows.Forms.SaveFileDialog
        Me.OpenFileDialog = New System.Windows.Forms.OpenFileDialog
        Me.tbSizemnu = New System.Windows.Forms.ContextMenu
        Me.tbSize4 = New System.Windows.Forms.MenuItem
        Me.tbSize3 = New System.Windows.Forms.MenuItem
        Me.tbSize2 = New System.Windows.Forms.MenuItem
        Me.tbSize1 = New System.Windows.Forms.MenuItem
        Me.tbSize0 = New System.Windows.Forms.MenuItem
        Me.tbImageList = New System.Windows.Forms.ImageList(Me.components)
        Me.txtAddress = New System.Windows.Forms.TextBox
        Me.ToolBar = New System.Windows.Forms.ToolBar
        Me.Sep2 = New System.Windows.Forms.ToolBarButton
        Me.tbBack = New System.Windows.Forms.ToolBarButton
        Me.tbForward = New System.Windows.Forms.ToolBarButton
        Me.tbRefresh = New System.Windows.Forms.ToolBarButton
        Me.tbStop = New System.Windows.Forms.ToolBarButton
        Me.Sep4 = New System.Windows.Forms.ToolBarButton
        Me.tbExp = New System.Windows.Forms.ToolBarButton
        Me.tbIEURL = New System.Windows.Forms.ToolBarButton
        Me.tbNewWindow = New System.Windows.Forms.ToolBarButton
        Me.Sep10 = New System.Windows.Forms.ToolBarButton
        Me.tbSize = New System.Windows.Forms.ToolBarButton
        Me.Sep12 = New System.Windows.Forms.ToolBarButton
        Me.Sep13 = New System.Windows.Forms.ToolBarButton
        Me.tbGo = New System.Windows.Forms.ToolBarButton
        Me.Panel = New System.Windows.Forms.Panel
        Me.Browser = New AxSHDocVw.AxWebBrowser
        Me.pnlRSSAlert = New System.Windows.Forms.Panel
        Me.capAddFeed = New System.Windows.Forms.Label
        Me.picFeedIcon = New System.Windows.Forms.PictureBox
        Me.HelpProvider = New System.Windows.Forms.HelpProvider
        Me.FlashWindowTimer = New System.Windows.Forms.Timer(Me.components)
        Me.MainTab = New System.Windows.Forms.TabControl
        Me.tabRSS = New System.Windows.Forms.TabPage
        Me.TreeView = New System.Windows.Forms.TreeView
        Me.tabCat = New System.Windows.Forms.TabPage
        Me.CatTreeView = New System.Windows.Forms.TreeView
        Me.tabWeather = New System.Windows.Forms.TabPage
        Me.WeatherTreeView = New System.Windows.Forms.TreeView
        Me.dlgFolderBrowser = New System.Windows.Forms.FolderBrowserDialog
        CType(Me.DownloadStatus, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.DownloadWaiting, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.StatusBar, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.Panel.SuspendLayout()
        CType(Me.Browser, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.pnlRSSAlert.SuspendLayout()
        Me.MainTab.SuspendLayout()
        Me.tabRSS.SuspendLayout()
        Me.tabCat.SuspendLayout()
        Me.tabWeather.SuspendLayout()
        Me.SuspendLayout()
        '
        'MainMenu
        '
        Me.MainMenu.MenuItems.AddRange(New System.Windows.Forms.MenuItem() {Me.mnuMenu, Me.mnuView, Me.mnuTools, Me.mnuHelp})
        '
        'mnuMenu
        '
        Me.mnuMenu.Index = 0
        Me.mnuMenu.MenuItems.AddRange(New System.Windows.Forms.MenuItem() {Me.mnuFExport, Me.mnuFImport, Me.MenuItem7, Me.mnuFClose, Me.MenuItem6, Me.mnuFExit})
        Me.mnuMenu.Text = "&File"
        '
        'mnuFExport
        '
        Me.mnuFExport.Index = 0
        Me.mnuFExport.Text = "&Export channel list"
        '
        'mnuFImport
        '
        Me.mnuFImport.Index = 1
        Me.mnuFImport.Text = "&Import channel list"
        '
        'MenuItem7
        '
        Me.MenuItem7.Index = 2
        Me.MenuItem7.Text = "-"
        '
        'mnuFClose
        '
        Me.mnuFClose.Index = 3
        Me.mnuFClose.Text = "&Close this window"
        '
        'MenuItem6
        '
        Me.MenuItem6.Index = 4
        Me.MenuItem6.Text = "-"
        '
        'mnuFExit
        '
        Me.mnuFExit.Index = 5
        Me.mnuFExit.Text = "&Shut down the Aggregator"
        '
        'mnuView
        '
        Me.mnuView.Index = 1
        Me.mnuView.MenuItems.AddRange(New System.Windows.Forms.MenuItem() {Me.mnuVDownloads, Me.mnuVHideI, Me.mnuVHideT, Me.mnuVExpand, Me.mnuVCollapse, Me.mnuVStop, Me.mnuVSnooze})
        Me.mnuView.Text = "&View"
        '
        'mnuVDownloads
        '
        Me.mnuVDownloads.Index = 0
        Me.mnuVDownloads.Text = "Download summary"
        '
        'mnuVHideI
        '
        Me.mnuVHideI.Index = 1
        Me.mnuVHideI.Text = "Show ignored items"
        '
        'mnuVHideT
        '
        Me.mnuVHideT.Index = 2
        Me.mnuVHideT.Text = "Hide browser tool bar"
        '
        'mnuVExpand
        '
        Me.mnuVExpand.Index = 3
        Me.mnuVExpand.Text = "Expand all"
        '
        'mnuVCollapse
        '
        Me.mnuVCollapse.Index = 4
        Me.mnuVCollapse.Text = "Collapse all"
        '
        'mnuVStop
        '
        Me.mnuVStop.Index = 5
        Me.mnuVStop.Text = "Stop alerts for now"
        '
        'mnuVSnooze
        '
        Me.mnuVSnooze.Index = 6
        Me.mnuVSnooze.Text = "Snooze"
        '
        'mnuTools
        '
        Me.mnuTools.Index = 2
        Me.mnuTools.MenuItems.AddRange(New System.Windows.Forms.MenuItem() {Me.mnuTFind, Me.MenuTAdd, Me.mnuTUpdateAll, Me.mnuTAddWeather, Me.mnuTDownloads, Me.mnuTOptions})
        Me.mnuTools.Text = "&Tools"
        '
        'mnuTFind
        '
        Me.mnuTFind.Index = 0
        Me.mnuTFind.Text = "&Find a channel"
        '
        'MenuTAdd
        '
        Me.MenuTAdd.Index = 1
        Me.MenuTAdd.Text = "&Add a channel"
        '
        'mnuTUpdateAll
        '
        Me.mnuTUpdateAll.Index = 2
        Me.mnuTUpdateAll.Text = "&Update all channels now"
        '
        'mnuTAddWeather
        '
        Me.mnuTAddWeather.Index = 3
        Me.mnuTAddWeather.Text = "Add a &weather location"
        '
        'mnuTDownloads
        '
        Me.mnuTDownloads.Index = 4
        Me.mnuTDownloads.Text = "Allow all &downloads regardless of size"
        '
        'mnuTOptions
        '
        Me.mnuTOptions.Index = 5
        Me.mnuTOptions.Text = "&Options"
        '
        'mnuHelp
        '
        Me.mnuHelp.Index = 3
        Me.mnuHelp.MenuItems.AddRange(New System.Windows.Forms.MenuItem() {Me.mnuHHelp, Me.mnuHIndex, Me.mnuSearch, Me.mnuHTutorials, Me.mnuHWeb, Me.MenuItem16, Me.mnuHAbout})
        Me.mnuHelp.Text = "&Help"
        '
        'mnuHHelp
        '
        Me.mnuHHelp.Index = 0
        Me.mnuHHelp.Text = "&Contents"
        '
        'mnuHIndex
        '
        Me.mnuHIndex.Index = 1
        Me.mnuHIndex.Text = "&Index"
        '
        'mnuSearch
        '
        Me.mnuSearch.Index = 2
        Me.mnuSearch.Text = "&Search"
        '
        'mnuHTutorials
        '
        Me.mnuHTutorials.Index = 3
        Me.mnuHTutorials.Text = "&Getting started"
        '
        'mnuHWeb
        '
        Me.mnuHWeb.Index = 4
        Me.mnuHWeb.Text = "WELTENOR &RSS Aggregator Web site"
        '
        'MenuItem16
        '
        Me.MenuItem16.Index = 5
        Me.MenuItem16.Text = "-"
        '
        'mnuHAbout
        '
        Me.mnuHAbout.Index = 6
        Me.mnuHAbout.Text = "&About RSS Aggregator"
        '
        'Status
        '
        Me.Status.Location = New System.Drawing.Point(0, 452)
        Me.Status.Name = "Status"
        Me.Status.Panels.AddRange(New System.Windows.Forms.StatusBarPanel() {Me.DownloadStatus, Me.DownloadWaiting, Me.StatusBar})
        Me.Status.ShowPanels = True
        Me.Status.Size = New System.Drawing.Size(728, 22)
        Me.Status.TabIndex = 0
        '
        'DownloadStatus
        '
        Me.DownloadStatus.AutoSize = System.Windows.Forms.StatusBarPanelAutoSize.Contents
        Me.DownloadStatus.ToolTipText = "File name if a download is in progress"
        Me.DownloadStatus.Width = 10
        '
        'DownloadWaiting
        '
        Me.DownloadWaiting.AutoSize = System.Windows.Forms.StatusBarPanelAutoSize.Contents
        Me.DownloadWaiting.MinWidth = 0
        Me.DownloadWaiting.ToolTipText = "Indicates if there is a download waiting"
        Me.DownloadWaiting.Width = 10
        '
        'StatusBar
        '
        Me.StatusBar.AutoSize = System.Windows.Forms.StatusBarPanelAutoSize.Spring
        Me.StatusBar.Width = 692
        '
        'ImageList
        '
        Me.ImageList.ImageSize = New System.Drawing.Size(26, 10)
        Me.ImageList.ImageStream = CType(resources.GetObject("ImageList.ImageStream"), System.Windows.Forms.ImageListStreamer)
        Me.ImageList.TransparentColor = System.Drawing.Color.Silver
        '
        'Splitter
        '
        Me.Splitter.BackColor = System.Drawing.SystemColors.Control
        Me.Splitter.Location = New System.Drawing.Point(192, 0)
        Me.Splitter.Name = "Splitter"
        Me.Splitter.Size = New System.Drawing.Size(3, 452)
        Me.Splitter.TabIndex = 2
        Me.Splitter.TabStop = False
        '
        'ToolTip
        '
        Me.ToolTip.AutoPopDelay = 10000
        Me.ToolTip.InitialDelay = 300
        Me.ToolTip.ReshowDelay = 0
        '
        'SaveFileDialog
        '
        Me.SaveFileDialog.DefaultExt = "opml"
        Me.SaveFileDialog.Filter = "OPML files|*.opml|XML files|*.xml|All files|*.*"
        Me.SaveFileDialog.Title = "Save channels in OPML format"
        '
        'OpenFileDialog
        '
        Me.OpenFileDialog.DefaultExt = "opml"
        Me.OpenFileDialog.Filter = "OPML files|*.opml|XML files|*.xml|All files|*.*"
        Me.OpenFileDialog.ShowReadOnly = True
        Me.OpenFileDialog.Title = "Load channels from an OPML file"
        '
        'tbSizemnu
        '
        Me.tbSizemnu.MenuItems.AddRange(New System.Windows.Forms.MenuItem() {Me.tbSize4, Me.tbSize3, Me.tbSize2, Me.tbSize1, Me.tbSize0})
        '
        'tbSize4
        '
        Me.tbSize4.Index = 0
        Me.tbSize4.Text = "Largest"
        '
        'tbSize3
        '
        Me.tbSize3.Index = 1
        Me.tbSize3.Text = "Larger"
        '
        'tbSize2
        '
        Me.tbSize2.Index = 2
        Me.tbSize2.Text = "Medium"
        '
        'tbSize1
        '
        Me.tbSize1.Index = 3
        Me.tbSize1.Text = "Smaller"
        '
        'tbSize0
        '
        Me.tbSize0.Index = 4
        Me.tbSize0.Text = "Smallest"
        '
        'tbImageList
        '
        Me.tbImageList.ImageSize = New System.Drawing.Size(20, 20)
        Me.tbImageList.ImageStream = CType(resources.GetObject("tbImageList.ImageStream"), System.Windows.Forms.ImageListStreamer)
        Me.tbImageList.TransparentColor = System.Drawing.Color.White
        '
        'txtAddress
        '
        Me.txtAddress.Anchor = CType(((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Left) _
                    Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.txtAddress.Location = New System.Drawing.Point(296, 3)
        Me.txtAddress.Name = "txtAddress"
        Me.txtAddress.Size = New System.Drawing.Size(224, 20)
        Me.txtAddress.TabIndex = 5
        Me.txtAddress.Text = ""
        '
        'ToolBar
        '
        Me.ToolBar.AllowDrop = True
        Me.ToolBar.AutoSize = False
        Me.ToolBar.Buttons.AddRange(New System.Windows.Forms.ToolBarButton() {Me.Sep2, Me.tbBack, Me.tbForward, Me.tbRefresh, Me.tbStop, Me.Sep4, Me.tbExp, Me.tbIEURL, Me.tbNewWindow, Me.Sep10, Me.tbSize, Me.Sep12, Me.Sep13, Me.tbGo})
        Me.ToolBar.ButtonSize = New System.Drawing.Size(23, 22)
        Me.ToolBar.Divider = False
        Me.ToolBar.DropDownArrows = True
        Me.ToolBar.ImageList = Me.tbImageList
        Me.ToolBar.Location = New System.Drawing.Point(0, 0)
        Me.ToolBar.Name = "ToolBar"
        Me.ToolBar.ShowToolTips = True
        Me.ToolBar.Size = New System.Drawing.Size(533, 30)
        Me.ToolBar.TabIndex = 4
        '
        'Sep2
        '
        Me.Sep2.Style = System.Windows.Forms.ToolBarButtonStyle.Separator
        '
        'tbBack
        '
        Me.tbBack.ImageIndex = 0
        Me.tbBack.ToolTipText = "Back"
        '
        'tbForward
        '
        Me.tbForward.ImageIndex = 1
        Me.tbForward.ToolTipText = "Forward"
        '
        'tbRefresh
        '
        Me.tbRefresh.ImageIndex = 2
        Me.tbRefresh.ToolTipText = "Refresh"
        '
        'tbStop
        '
        Me.tbStop.ImageIndex = 3
        Me.tbStop.ToolTipText = "Stop"
        '
        'Sep4
        '
        Me.Sep4.Style = System.Windows.Forms.ToolBarButtonStyle.Separator
        '
        'tbExp
        '
        Me.tbExp.ImageIndex = 6
        Me.tbExp.ToolTipText = "Open in browser"
        '
        'tbIEURL
        '
        Me.tbIEURL.ImageIndex = 9
        Me.tbIEURL.ToolTipText = "Create a web link"
        '
        'tbNewWindow
        '
        Me.tbNewWindow.ImageIndex = 7
        Me.tbNewWindow.Style = System.Windows.Forms.ToolBarButtonStyle.ToggleButton
        Me.tbNewWindow.ToolTipText = "New window allowed"
        '
        'Sep10
        '
        Me.Sep10.Style = System.Windows.Forms.ToolBarButtonStyle.Separator
        '
        'tbSize
        '
        Me.tbSize.DropDownMenu = Me.tbSizemnu
        Me.tbSize.ImageIndex = 4
        Me.tbSize.Style = System.Windows.Forms.ToolBarButtonStyle.DropDownButton
        Me.tbSize.ToolTipText = "Text size"
        '
        'Sep12
        '
        Me.Sep12.Style = System.Windows.Forms.ToolBarButtonStyle.Separator
        '
        'Sep13
        '
        Me.Sep13.Style = System.Windows.Forms.ToolBarButtonStyle.Separator
        '
        'tbGo
        '
        Me.tbGo.ImageIndex = 5
        Me.tbGo.ToolTipText = "Go"
        '
        'Panel
        '
        Me.Panel.Controls.Add(Me.Browser)
        Me.Panel.Controls.Add(Me.pnlRSSAlert)
        Me.Panel.Controls.Add(Me.txtAddress)
        Me.Panel.Controls.Add(Me.ToolBar)
        Me.Panel.Dock = System.Windows.Forms.DockStyle.Fill
        Me.Panel.Location = New System.Drawing.Point(195, 0)
        Me.Panel.Name = "Panel"
        Me.Panel.Size = New System.Drawing.Size(533, 452)
        Me.Panel.TabIndex = 5
        '
        'Browser
        '
        Me.Browser.ContainingControl = Me
        Me.Browser.Dock = System.Windows.Forms.DockStyle.Fill
        Me.Browser.Enabled = True
        Me.Browser.Location = New System.Drawing.Point(0, 46)
        Me.Browser.OcxState = CType(resources.GetObject("Browser.OcxState"), System.Windows.Forms.AxHost.State)
        Me.Browser.Size = New System.Drawing.Size(533, 406)
        Me.Browser.TabIndex = 9
        '
        'pnlRSSAlert
        '
        Me.pnlRSSAlert.BackColor = System.Drawing.Color.FromArgb(CType(CType(255, Byte), Integer), CType(CType(128, Byte), Integer), CType(CType(0, Byte), Integer))
        Me.pnlRSSAlert.Controls.Add(Me.capAddFeed)
        Me.pnlRSSAlert.Controls.Add(Me.picFeedIcon)
        Me.pnlRSSAlert.Dock = System.Windows.Forms.DockStyle.Top
        Me.pnlRSSAlert.Location = New System.Drawing.Point(0, 30)
        Me.pnlRSSAlert.Name = "pnlRSSAlert"
        Me.pnlRSSAlert.Size = New System.Drawing.Size(533, 16)
        Me.pnlRSSAlert.TabIndex = 8
        Me.pnlRSSAlert.Visible = False
        '
        'capAddFeed
        '
        Me.capAddFeed.Anchor = CType(((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Left) _
                    Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.capAddFeed.BackColor = System.Drawing.Color.FromArgb(CType(CType(255, Byte), Integer), CType(CType(128, Byte), Integer), CType(CType(0, Byte), Integer))
        Me.capAddFeed.ForeColor = System.Drawing.Color.White
        Me.capAddFeed.Location = New System.Drawing.Point(16, 0)
        Me.capAddFeed.Name = "capAddFeed"
        Me.capAddFeed.Size = New System.Drawing.Size(517, 16)
        Me.capAddFeed.TabIndex = 8
        Me.capAddFeed.Text = "Add feed 'x' to the Aggregator"
        Me.capAddFeed.TextAlign = System.Drawing.ContentAlignment.MiddleCenter
        '
        'picFeedIcon
        '
        Me.picFeedIcon.Image = CType(resources.GetObject("picFeedIcon.Image"), System.Drawing.Image)
        Me.picFeedIcon.Location = New System.Drawing.Point(0, 0)
        Me.picFeedIcon.Name = "picFeedIcon"
        Me.picFeedIcon.Size = New System.Drawing.Size(16, 16)
        Me.picFeedIcon.TabIndex = 0
        Me.picFeedIcon.TabStop = False
        '
        'HelpProvider
        '
        Me.HelpProvider.HelpNamespace = "RSSAggregator.chm"
        '
        'FlashWindowTimer
        '
        Me.FlashWindowTimer.Interval = 300
        '
        'MainTab
        '
        Me.MainTab.Controls.Add(Me.tabRSS)
        Me.MainTab.Controls.Add(Me.tabCat)
        Me.MainTab.Controls.Add(Me.tabWeather)
        Me.MainTab.Dock = System.Windows.Forms.DockStyle.Left
        Me.MainTab.Location = New System.Drawing.Point(0, 0)
        Me.MainTab.Name = "MainTab"
        Me.MainTab.SelectedIndex = 0
        Me.MainTab.Size = New System.Drawing.Size(192, 452)
        Me.MainTab.TabIndex = 6
        '
        'tabRSS
        '
        Me.tabRSS.Controls.Add(Me.TreeView)
        Me.tabRSS.Location = New System.Drawing.Point(4, 22)
        Me.tabRSS.Name = "tabRSS"
        Me.tabRSS.Size = New System.Drawing.Size(184, 426)
        Me.tabRSS.TabIndex = 0
        Me.tabRSS.Text = "News"
        '
        'TreeView
        '
        Me.TreeView.Dock = System.Windows.Forms.DockStyle.Fill
        Me.TreeView.Font = New System.Drawing.Font("Microsoft Sans Serif", 9.75!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.TreeView.ImageIndex = 1
        Me.TreeView.ImageList = Me.ImageList
        Me.TreeView.ItemHeight = 18
        Me.TreeView.Location = New System.Drawing.Point(0, 0)
        Me.TreeView.Name = "TreeView"
        Me.TreeView.PathSeparator = "\@\"
        Me.TreeView.Size = New System.Drawing.Size(184, 426)
        Me.TreeView.TabIndex = 0
        '
        'tabCat
        '
        Me.tabCat.Controls.Add(Me.CatTreeView)
        Me.tabCat.Location = New System.Drawing.Point(4, 22)
        Me.tabCat.Name = "tabCat"
        Me.tabCat.Size = New System.Drawing.Size(184, 426)
        Me.tabCat.TabIndex = 2
        Me.tabCat.Text = "Categories"
        '
        'CatTreeView
        '
        Me.CatTreeView.Dock = System.Windows.Forms.DockStyle.Fill
        Me.CatTreeView.Font = New System.Drawing.Font("Microsoft Sans Serif", 9.75!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.CatTreeView.ImageIndex = 4
        Me.CatTreeView.ImageList = Me.ImageList
        Me.CatTreeView.ItemHeight = 18
        Me.CatTreeView.Location = New System.Drawing.Point(0, 0)
        Me.CatTreeView.Name = "CatTreeView"
        Me.CatTreeView.PathSeparator = "\@\"
        Me.CatTreeView.SelectedImageIndex = 4
        Me.CatTreeView.Size = New System.Drawing.Size(184, 426)
        Me.CatTreeView.TabIndex = 0
        '
        'tabWeather
        '
        Me.tabWeather.Controls.Add(Me.WeatherTreeView)
        Me.tabWeather.Location = New System.Drawing.Point(4, 22)
        Me.tabWeather.Name = "tabWeather"
        Me.tabWeather.Size = New System.Drawing.Size(184, 426)
        Me.tabWeather.TabIndex = 1
        Me.tabWeather.Text = "Weather"
        '
        'WeatherTreeView
        '
        Me.WeatherTreeView.Dock = System.Windows.Forms.DockStyle.Fill
        Me.WeatherTreeView.Font = New System.Drawing.Font("Microsoft Sans Serif", 9.75!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.WeatherTreeView.ImageIndex = -1
        Me.WeatherTreeView.Location = New System.Drawing.Point(0, 0)
        Me.WeatherTreeView.Name = "WeatherTreeView"
        Me.WeatherTreeView.SelectedImageIndex = -1
        Me.WeatherTreeView.ShowLines = False
        Me.WeatherTreeView.ShowPlusMinus = False
        Me.WeatherTreeView.ShowRootLines = False
        Me.WeatherTreeView.Size = New System.Drawing.Size(184, 426)
        Me.WeatherTreeView.TabIndex = 0
        '
        'dlgFolderBrowser
        '
        Me.dlgFolderBrowser.Description = "Select the directory to move/copy to..."
        '
        'frmMain
        '
        Me.AutoScaleBaseSize = New System.Drawing.Size(5, 13)
        Me.BackColor = System.Drawing.SystemColors.Control
        Me.ClientSize = New System.Drawing.Size(728, 474)
        Me.Controls.Add(Me.Panel)
        Me.Controls.Add(Me.Splitter)
        Me.Controls.Add(Me.MainTab)
        Me.Controls.Add(Me.Status)
        Me.HelpProvider.SetHelpKeyword(Me, "MainWindow.htm")
        Me.HelpProvider.SetHelpNavigator(Me, System.Windows.Forms.HelpNavigator.Topic)
        Me.Icon = CType(resources.GetObject("$this.Icon"), System.Drawing.Icon)
        Me.Menu = Me.MainMenu
        Me.MinimizeBox = False
        Me.MinimumSize = New System.Drawing.Size(736, 504)
        Me.Name = "frmMain"
        Me.HelpProvider.SetShowHelp(Me, True)
        Me.SizeGripStyle = System.Windows.Forms.SizeGripStyle.Show
        Me.Text = "RSS Aggregator"
        CType(Me.DownloadStatus, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.DownloadWaiting, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.StatusBar, System.ComponentModel.ISupportInitialize).EndInit()
        Me.Panel.ResumeLayout(False)
        CType(Me.Browser, System.ComponentModel.ISupportInitialize).EndInit()
        Me.pnlRSSAlert.ResumeLayout(False)
        Me.MainTab.ResumeLayout(False)
        Me.tabRSS.ResumeLayout(False)
        Me.tabCat.ResumeLayout(False)
        Me.tabWeather.ResumeLayout(False)
        Me.ResumeLayout(False)

    End Sub

#End Region

End Class
