Imports System.Xml

Partial Public Class Main
    Inherits System.Windows.Forms.Form

    ' This is the XML Document used to store the data read from the file.
    Private xmlDocument As XmlDocument
    ' The following variables are used to keep track of the current state of the program.
    ' These variables are also used by validation, and so are in the Main class.
    Private blnChannelScreenDirty As Boolean = False
    ''' <summary>
    ''' Starts False, like the channel screen flag above, so a newly created form has no pending
    ''' edits recorded for the item panel.
    ''' </summary>
    Private blnItemScreenDirty As Boolean = False
    ''' <summary>
    ''' This is kept apart from blnChannelScreenDirty, and both start False.
    ''' </summary>
    Private blnChannelDirty As Boolean = False

    ' This variable remains true duing the time that the data for the channel is being loaded.
    ' This is used to ignore events that are fired while the data is being loaded.
    Private blnLoadingChannelData As Boolean = False

    ' The name of the file currently being edited.
    Private strCurrentFileName As String = ""

    ' This code used to select the previous node if the user cancels a selection.

    ' In the standard TreeView the currently selected node is highlighted, even if
    ' the form loses focus. However it is possible for the user to click directly on
    ' a tree node and yet not cause the node to be selected, for example:

    '   If the user clicks on the expand/collapse widget (the small plus/minus sign), then
    '   the node will not be selected.

    '   If the user clicks on a tree node and drags it somewhere else, then the original
    '   node will not select (unlike in other file manipulation tools such as Explorer).

    ' This creates a problem for menu entries, such as "New Item". It is natural
    '   to let the new item be a sibling of the currently highlighted node. However
    '   the rule above does not always ensure that the currently highlighted node
    '   is the currently selected node, hence not always the desired sibling. So
    '   we need code to make the highlighted node into the selected node.

    ' N.B. There is a related problem in that the right-mouse down event does not
    '   depend on whether the thing being right-clicked is actually part of the
    '   current selection.

    ' When the tree is clicked on the ndClickedTreeViewNode is set, the appropriate
    '   node is selected, but if this has not been reselected, the nd_PreviousClickedTreeViewNode
    '   is selected when the form gets focus.
    Private ndClickedTreeViewNode, ndPreviousClickedTreeViewNode As TreeNode
    ''' <summary>
    ''' Starts False, so nothing is being reselected when the form first opens.
    ''' </summary>
    Private blnReselectingAPreviousItem As Boolean = False

    ' Keeps track of how long a message has been showing on the screen for
    ' FadeOutStatusBar.
    Private iFadeCount As Integer = 0

    ''' <summary>
    ''' Windows Forms needs a single-threaded apartment. The open and save file dialogs and the
    ''' clipboard fail on an MTA thread, so this attribute must stay on the entry point.
    ''' </summary>
    <STAThread()> _
    Public Shared Sub Main()
        ' This runs the message loop on this thread and only returns when the main form closes,
        ' which then ends the program.
        Application.Run(New Main())
    End Sub

    ''' <summary>
    ''' Creating the form loads no feed: xmlDocument stays Nothing and strCurrentFileName stays
    ''' empty until other code sets them.
    ''' </summary>
    Public Sub New()
        ' The base Form must exist before InitializeComponent creates the controls and adds them
        ' to it. Handlers are attached as each field is assigned, so property values set later in
        ' InitializeComponent can already raise events such as TextChanged.
        MyBase.New()

        'This call is required by the Windows Form Designer.
        InitializeComponent()

        'Add any initialization after the InitializeComponent() call
    End Sub

    'Form overrides dispose to clean up the component list.
    Protected Overloads Overrides Sub Dispose(ByVal disposing As Boolean)
        ' Managed components are only released on an explicit Dispose. When this runs from the
        ' finalizer they may already have been finalized and must not be touched.
        If disposing Then
            ' components stays Nothing if the designer created no components for it, and the check
            ' avoids a NullReferenceException in that case.
            If Not (components Is Nothing) Then
                ' The Timer was constructed with this container, so disposing the container also
                ' disposes the Timer.
                components.Dispose()
            End If
        End If
        ' The base class is called on both paths so the window handle and the child controls are
        ' always released.
        MyBase.Dispose(disposing)
    End Sub

    'Required by the Windows Form Designer
    Private components As System.ComponentModel.IContainer

#Region " Windows Form Designer generated code "


    ''' <summary>
    ''' Because these fields are declared WithEvents, assigning a control to one attaches every
    ''' Handles clause that names it, and assigning a different control detaches the old one.
    ''' Renaming a field breaks each handler that refers to it.
    ''' </summary>
    Friend WithEvents mnuOpen As System.Windows.Forms.MenuItem
    ''' <summary>
    ''' Third entry of the Help menu, after Contents and Index, with no shortcut key.
    ''' </summary>
    Friend WithEvents mnuSearch As System.Windows.Forms.MenuItem
    Friend WithEvents txtImgTitle As System.Windows.Forms.TextBox
    Friend WithEvents txtItemTitle As System.Windows.Forms.TextBox
    Friend WithEvents txtImgLink As System.Windows.Forms.TextBox
    Friend WithEvents Label15 As System.Windows.Forms.Label
    ''' <summary>
    ''' Starts disabled, like every text box and button on the channel panel, and sits to the right
    ''' of the version group.
    ''' </summary>
    Friend WithEvents btnValidate As System.Windows.Forms.Button
    Friend WithEvents txtItemLink As System.Windows.Forms.TextBox
    ''' <summary>
    ''' Starts disabled and sits beside txtChUpdated, the same layout as btnItemNow beside
    ''' txtItemUpdated.
    ''' </summary>
    Friend WithEvents btnChNow As System.Windows.Forms.Button
    Friend WithEvents btnImgLinkTest As System.Windows.Forms.Button
    ''' <summary>
    ''' Captioned Preview rather than Test, unlike the other buttons placed beside link boxes.
    ''' </summary>
    Friend WithEvents btnImgURLTest As System.Windows.Forms.Button
    ''' <summary>
    ''' rb91, rb92 and rb20 share this group box, so checking one clears the other two; rb20 starts
    ''' checked. These radio buttons are not disabled at start, unlike the rest of the channel
    ''' inputs.
    ''' </summary>
    Friend WithEvents grpVersion As System.Windows.Forms.GroupBox
    Friend WithEvents btnItemTest As System.Windows.Forms.Button
    Friend WithEvents txtItemDescription As System.Windows.Forms.TextBox
    ''' <summary>
    ''' HideSelection is False, so the selected node stays highlighted while focus is in the tab
    ''' pages. The tree is docked left and is 200 pixels wide.
    ''' </summary>
    Friend WithEvents treeView As System.Windows.Forms.TreeView
    Friend WithEvents rb91 As System.Windows.Forms.RadioButton
    Friend WithEvents rb92 As System.Windows.Forms.RadioButton
    Friend WithEvents rb20 As System.Windows.Forms.RadioButton
    Friend WithEvents Label16 As System.Windows.Forms.Label
    Friend WithEvents txtChUpdated As System.Windows.Forms.TextBox
    Friend WithEvents txtItemGUID As System.Windows.Forms.TextBox
    Friend WithEvents txtChCopyright As System.Windows.Forms.TextBox
    Friend WithEvents txtImgHeight As System.Windows.Forms.TextBox
    Friend WithEvents txtImgWidth As System.Windows.Forms.TextBox
    Friend WithEvents txtImgURL As System.Windows.Forms.TextBox
    Friend WithEvents grpImage As System.Windows.Forms.GroupBox
    Friend WithEvents Label17 As System.Windows.Forms.Label
    Friend WithEvents btnItemNow As System.Windows.Forms.Button
    Friend WithEvents txtItemUpdated As System.Windows.Forms.TextBox
    Friend WithEvents Label18 As System.Windows.Forms.Label
    ''' <summary>
    ''' DropDownList style allows only the listed entries. Entry 0 is "No language selected", and
    ''' every other entry ends in a code after ": ", for example "English (United Kingdom): en-gb".
    ''' </summary>
    Friend WithEvents cbChLanguage As System.Windows.Forms.ComboBox
    Friend WithEvents txtChDescription As System.Windows.Forms.TextBox
    ''' <summary>
    ''' Interval is 100 ms, so ten ticks take about one second. Enabled is never set here, so the
    ''' timer stays stopped until other code starts it.
    ''' </summary>
    Friend WithEvents Timer As System.Windows.Forms.Timer
    Friend WithEvents btnTestChLink As System.Windows.Forms.Button
    ''' <summary>
    ''' A Text of "-" makes this a separator, and MenuItem3 does the same after the numbered
    ''' entries.
    ''' </summary>
    Friend WithEvents MenuItem2 As System.Windows.Forms.MenuItem
    ''' <summary>
    ''' mnuFile1 to mnuFile5 fill indexes 5 to 9 of the File menu and start hidden. Their texts
    ''' "&amp;1" to "&amp;5" make each digit the access key.
    ''' </summary>
    Friend WithEvents mnuFile1 As System.Windows.Forms.MenuItem
    Friend WithEvents mnuFile2 As System.Windows.Forms.MenuItem
    Friend WithEvents mnuFile3 As System.Windows.Forms.MenuItem
    Friend WithEvents mnuFile4 As System.Windows.Forms.MenuItem
    Friend WithEvents mnuFile5 As System.Windows.Forms.MenuItem
    Friend WithEvents MenuItem3 As System.Windows.Forms.MenuItem
    Friend WithEvents mnuAbout As System.Windows.Forms.MenuItem
    Friend WithEvents btnItemShowDescription As System.Windows.Forms.Button
    Friend WithEvents btnChShowDescription As System.Windows.Forms.Button
    ''' <summary>
    ''' Holds fixed guidance text and takes no input.
    ''' </summary>
    Friend WithEvents labChHelp As System.Windows.Forms.Label
    Friend WithEvents labItemHelp As System.Windows.Forms.Label
    ''' <summary>
    ''' AllowDrop is set here, as on txtImgURL, txtImgLink and txtItemLink, so drag events are
    ''' raised over these boxes.
    ''' </summary>
    Friend WithEvents txtChLink As System.Windows.Forms.TextBox
    Friend WithEvents mnuContents As System.Windows.Forms.MenuItem
    Friend WithEvents mnuIndex As System.Windows.Forms.MenuItem
    Friend WithEvents mnuGettingStarted As System.Windows.Forms.MenuItem
    Friend WithEvents MenuItem9 As System.Windows.Forms.MenuItem
    Friend WithEvents Label9 As System.Windows.Forms.Label
    Friend WithEvents Label7 As System.Windows.Forms.Label
    Friend WithEvents Label6 As System.Windows.Forms.Label
    Friend WithEvents Label1 As System.Windows.Forms.Label
    Friend WithEvents Label10 As System.Windows.Forms.Label
    ''' <summary>
    ''' The form adds TabControl, then Splitter, then treeView. Docking runs from the last added
    ''' control, so the tree takes the left edge first, the splitter follows it, and the tab control
    ''' fills what is left. Changing the Add order changes this layout.
    ''' </summary>
    Friend WithEvents TabControl As System.Windows.Forms.TabControl
    Friend WithEvents Label2 As System.Windows.Forms.Label
    ''' <summary>
    ''' No help file or namespace is set on it here.
    ''' </summary>
    Friend WithEvents HelpProvider As System.Windows.Forms.HelpProvider
    Friend WithEvents txtChTitle As System.Windows.Forms.TextBox
    Friend WithEvents Label3 As System.Windows.Forms.Label
    Friend WithEvents Label4 As System.Windows.Forms.Label
    Friend WithEvents Label5 As System.Windows.Forms.Label
    ''' <summary>
    ''' Holds the File, Items and Help menus in that order, and InitializeComponent assigns it to
    ''' the form's Menu property.
    ''' </summary>
    Friend WithEvents MainMenu As System.Windows.Forms.MainMenu
    ''' <summary>
    ''' Starts disabled with every other item input.
    ''' </summary>
    Friend WithEvents btnUpdate As System.Windows.Forms.Button
    Friend WithEvents Label11 As System.Windows.Forms.Label
    Friend WithEvents Label12 As System.Windows.Forms.Label
    Friend WithEvents Label8 As System.Windows.Forms.Label
    ''' <summary>
    ''' No Dock is set, so the Splitter's default left docking places it at x 200, against the
    ''' 200-pixel-wide tree, which it resizes.
    ''' </summary>
    Friend WithEvents Splitter As System.Windows.Forms.Splitter
    ''' <summary>
    ''' It has no shortcut, unlike New (Ctrl+N), Open (Ctrl+O) and Save (Ctrl+S).
    ''' </summary>
    Friend WithEvents mnuSaveAs As System.Windows.Forms.MenuItem
    Friend WithEvents Label13 As System.Windows.Forms.Label
    ''' <summary>
    ''' DefaultExt "rss" makes a name typed without an extension, such as "news", save as
    ''' "news.rss". Its filter matches the one on OpenFileDialog.
    ''' </summary>
    Friend WithEvents SaveFileDialog As System.Windows.Forms.SaveFileDialog
    Friend WithEvents MenuItem1 As System.Windows.Forms.MenuItem
    ''' <summary>
    ''' The item and channel panels are VbPowerPack controls, so the form cannot be created unless
    ''' that assembly can be loaded.
    ''' </summary>
    Friend WithEvents pnlItem As VbPowerPack.BlendPanel
    ''' <summary>
    ''' The first filter entry shows both *.rss and *.xml files, and the second shows all files.
    ''' </summary>
    Friend WithEvents OpenFileDialog As System.Windows.Forms.OpenFileDialog
    Friend WithEvents MnuNew As System.Windows.Forms.MenuItem
    Friend WithEvents MnuSave As System.Windows.Forms.MenuItem
    Friend WithEvents MenuItem5 As System.Windows.Forms.MenuItem
    ''' <summary>
    ''' MnuAddBeg and MnuAddEnd are the only two entries of the Items menu.
    ''' </summary>
    Friend WithEvents MnuAddBeg As System.Windows.Forms.MenuItem
    Friend WithEvents MnuAddEnd As System.Windows.Forms.MenuItem
    ''' <summary>
    ''' The last File entry, placed after the second separator, with no shortcut.
    ''' </summary>
    Friend WithEvents MnuExit As System.Windows.Forms.MenuItem
    ''' <summary>
    ''' Page 0 of the tab control, shown first because SelectedIndex starts at 0.
    ''' </summary>
    Friend WithEvents tabChannel As System.Windows.Forms.TabPage
    Friend WithEvents Label14 As System.Windows.Forms.Label
    Friend WithEvents tabItem As System.Windows.Forms.TabPage
    ''' <summary>
    ''' It fills tabChannel with a LightSteelBlue background. Its labels and group boxes use a
    ''' Transparent BackColor so the panel shows through them.
    ''' </summary>
    Friend WithEvents pnlChannel As VbPowerPack.BlendPanel

    'NOTE: The following procedure is required by the Windows Form Designer
    'It can be modified using the Windows Form Designer.
    'Do not modify it using the code editor.
    <System.Diagnostics.DebuggerStepThrough()> Private Sub InitializeComponent()
        Me.components = New System.ComponentModel.Container
        Me.MainMenu = New System.Windows.Forms.MainMenu
        Me.MenuItem1 = New System.Windows.Forms.MenuItem
        Me.MnuNew = New System.Windows.Forms.MenuItem
        Me.mnuOpen = New System.Windows.Forms.MenuItem
        Me.MnuSave = New System.Windows.Forms.MenuItem
        Me.mnuSaveAs = New System.Windows.Forms.MenuItem
        Me.MenuItem2 = New System.Windows.Forms.MenuItem
        Me.mnuFile1 = New System.Windows.Forms.MenuItem
        Me.mnuFile2 = New System.Windows.Forms.MenuItem
        Me.mnuFile3 = New System.Windows.Forms.MenuItem
        Me.mnuFile4 = New System.Windows.Forms.MenuItem
        Me.mnuFile5 = New System.Windows.Forms.MenuItem
        Me.MenuItem3 = New System.Windows.Forms.MenuItem
        Me.MnuExit = New System.Windows.Forms.MenuItem
        Me.MenuItem5 = New System.Windows.Forms.MenuItem
        Me.MnuAddBeg = New System.Windows.Forms.MenuItem
        Me.MnuAddEnd = New System.Windows.Forms.MenuItem
        Me.MenuItem9 = New System.Windows.Forms.MenuItem
        Me.mnuContents = New System.Windows.Forms.MenuItem
        Me.mnuIndex = New System.Windows.Forms.MenuItem
        Me.mnuSearch = New System.Windows.Forms.MenuItem
        Me.mnuGettingStarted = New System.Windows.Forms.MenuItem
        Me.mnuAbout = New System.Windows.Forms.MenuItem
        Me.treeView = New System.Windows.Forms.TreeView
        Me.Splitter = New System.Windows.Forms.Splitter
        Me.TabControl = New System.Windows.Forms.TabControl
        Me.tabChannel = New System.Windows.Forms.TabPage
        Me.pnlChannel = New VbPowerPack.BlendPanel
        Me.tabItem = New System.Windows.Forms.TabPage
        Me.pnlItem = New VbPowerPack.BlendPanel
        Me.Label1 = New System.Windows.Forms.Label
        Me.txtChTitle = New System.Windows.Forms.TextBox
        Me.Label2 = New System.Windows.Forms.Label
        Me.txtChLink = New System.Windows.Forms.TextBox
        Me.btnTestChLink = New System.Windows.Forms.Button
        Me.Label3 = New System.Windows.Forms.Label
        Me.txtChDescription = New System.Windows.Forms.TextBox
        Me.btnChShowDescription = New System.Windows.Forms.Button
        Me.Label4 = New System.Windows.Forms.Label
        Me.cbChLanguage = New System.Windows.Forms.ComboBox
        Me.Label5 = New System.Windows.Forms.Label
        Me.txtChCopyright = New System.Windows.Forms.TextBox
        Me.Label6 = New System.Windows.Forms.Label
        Me.txtChUpdated = New System.Windows.Forms.TextBox
        Me.btnChNow = New System.Windows.Forms.Button
        Me.grpImage = New System.Windows.Forms.GroupBox
        Me.Label7 = New System.Windows.Forms.Label
        Me.txtImgURL = New System.Windows.Forms.TextBox
        Me.btnImgURLTest = New System.Windows.Forms.Button
        Me.Label8 = New System.Windows.Forms.Label
        Me.txtImgTitle = New System.Windows.Forms.TextBox
        Me.Label9 = New System.Windows.Forms.Label
        Me.txtImgLink = New System.Windows.Forms.TextBox
        Me.btnImgLinkTest = New System.Windows.Forms.Button
        Me.Label10 = New System.Windows.Forms.Label
        Me.txtImgWidth = New System.Windows.Forms.TextBox
        Me.Label17 = New System.Windows.Forms.Label
        Me.Label11 = New System.Windows.Forms.Label
        Me.txtImgHeight = New System.Windows.Forms.TextBox
        Me.Label18 = New System.Windows.Forms.Label
        Me.grpVersion = New System.Windows.Forms.GroupBox
        Me.rb91 = New System.Windows.Forms.RadioButton
        Me.rb92 = New System.Windows.Forms.RadioButton
        Me.rb20 = New System.Windows.Forms.RadioButton
        Me.btnValidate = New System.Windows.Forms.Button
        Me.labChHelp = New System.Windows.Forms.Label
        Me.Label12 = New System.Windows.Forms.Label
        Me.txtItemTitle = New System.Windows.Forms.TextBox
        Me.Label13 = New System.Windows.Forms.Label
        Me.txtItemLink = New System.Windows.Forms.TextBox
        Me.btnItemTest = New System.Windows.Forms.Button
        Me.Label14 = New System.Windows.Forms.Label
        Me.txtItemDescription = New System.Windows.Forms.TextBox
        Me.btnItemShowDescription = New System.Windows.Forms.Button
        Me.Label15 = New System.Windows.Forms.Label
        Me.txtItemGUID = New System.Windows.Forms.TextBox
        Me.Label16 = New System.Windows.Forms.Label
        Me.txtItemUpdated = New System.Windows.Forms.TextBox
        Me.btnItemNow = New System.Windows.Forms.Button
        Me.btnUpdate = New System.Windows.Forms.Button
        Me.labItemHelp = New System.Windows.Forms.Label
        Me.Timer = New System.Windows.Forms.Timer(Me.components)
        Me.OpenFileDialog = New System.Windows.Forms.OpenFileDialog
        Me.SaveFileDialog = New System.Windows.Forms.SaveFileDialog
        Me.HelpProvider = New System.Windows.Forms.HelpProvider
        Me.TabControl.SuspendLayout()
        Me.tabChannel.SuspendLayout()
        Me.pnlChannel.SuspendLayout()
        Me.grpImage.SuspendLayout()
        Me.grpVersion.SuspendLayout()
        Me.tabItem.SuspendLayout()
        Me.pnlItem.SuspendLayout()
        Me.SuspendLayout()
        '
        'MainMenu
        '
        Me.MainMenu.MenuItems.AddRange(New System.Windows.Forms.MenuItem() {Me.MenuItem1, Me.MenuItem5, Me.MenuItem9})
        '
        'MenuItem1
        '
        Me.MenuItem1.Index = 0
        Me.MenuItem1.MenuItems.AddRange(New System.Windows.Forms.MenuItem() {Me.MnuNew, Me.mnuOpen, Me.MnuSave, Me.mnuSaveAs, Me.MenuItem2, Me.mnuFile1, Me.mnuFile2, Me.mnuFile3, Me.mnuFile4, Me.mnuFile5, Me.MenuItem3, Me.MnuExit})
        Me.MenuItem1.Text = "&File"
        '
        'MnuNew
        '
        Me.MnuNew.Index = 0
        Me.MnuNew.Shortcut = System.Windows.Forms.Shortcut.CtrlN
        Me.MnuNew.Text = "&New"
        '
        'mnuOpen
        '
        Me.mnuOpen.Index = 1
        Me.mnuOpen.Shortcut = System.Windows.Forms.Shortcut.CtrlO
        Me.mnuOpen.Text = "&Open..."
        '
        'MnuSave
        '
        Me.MnuSave.Index = 2
        Me.MnuSave.Shortcut = System.Windows.Forms.Shortcut.CtrlS
        Me.MnuSave.Text = "&Save"
        '
        'mnuSaveAs
        '
        Me.mnuSaveAs.Index = 3
        Me.mnuSaveAs.Text = "Save &As..."
        '
        'MenuItem2
        '
        Me.MenuItem2.Index = 4
        Me.MenuItem2.Text = "-"
        '
        'mnuFile1
        '
        Me.mnuFile1.Index = 5
        Me.mnuFile1.Text = "&1"
        Me.mnuFile1.Visible = False
        '
        'mnuFile2
        '
        Me.mnuFile2.Index = 6
        Me.mnuFile2.Text = "&2"
        Me.mnuFile2.Visible = False
        '
        'mnuFile3
        '
        Me.mnuFile3.Index = 7
        Me.mnuFile3.Text = "&3"
        Me.mnuFile3.Visible = False
        '
        'mnuFile4
        '
        Me.mnuFile4.Index = 8
        Me.mnuFile4.Text = "&4"
        Me.mnuFile4.Visible = False
        '
        'mnuFile5
        '
        Me.mnuFile5.Index = 9
        Me.mnuFile5.Text = "&5"
        Me.mnuFile5.Visible = False
        '
        'MenuItem3
        '
        Me.MenuItem3.Index = 10
        Me.MenuItem3.Text = "-"
        '
        'MnuExit
        '
        Me.MnuExit.Index = 11
        Me.MnuExit.Text = "E&xit"
        '
        'MenuItem5
        '
        Me.MenuItem5.Index = 1
        Me.MenuItem5.MenuItems.AddRange(New System.Windows.Forms.MenuItem() {Me.MnuAddBeg, Me.MnuAddEnd})
        Me.MenuItem5.Text = "&Items"
        '
        'MnuAddBeg
        '
        Me.MnuAddBeg.Index = 0
        Me.MnuAddBeg.Text = "Add item at &beginning"
        '
        'MnuAddEnd
        '
        Me.MnuAddEnd.Index = 1
        Me.MnuAddEnd.Text = "Add item at &end"
        '
        'MenuItem9
        '
        Me.MenuItem9.Index = 2
        Me.MenuItem9.MenuItems.AddRange(New System.Windows.Forms.MenuItem() {Me.mnuContents, Me.mnuIndex, Me.mnuSearch, Me.mnuGettingStarted, Me.mnuAbout})
        Me.MenuItem9.Text = "&Help"
        '
        'mnuContents
        '
        Me.mnuContents.Index = 0
        Me.mnuContents.Text = "&Contents"
        '
        'mnuIndex
        '
        Me.mnuIndex.Index = 1
        Me.mnuIndex.Text = "&Index"
        '
        'mnuSearch
        '
        Me.mnuSearch.Index = 2
        Me.mnuSearch.Text = "&Search"
        '
        'mnuGettingStarted
        '
        Me.mnuGettingStarted.Index = 3
        Me.mnuGettingStarted.Text = "&Getting Started"
        '
        'mnuAbout
        '
        Me.mnuAbout.Index = 4
        Me.mnuAbout.Text = "&About"
        '
        'treeView
        '
        Me.treeView.Dock = System.Windows.Forms.DockStyle.Left
        Me.treeView.HideSelection = False
        Me.treeView.Location = New System.Drawing.Point(0, 0)
        Me.treeView.Name = "treeView"
        Me.treeView.Size = New System.Drawing.Size(200, 505)
        Me.treeView.TabIndex = 0
        '
        'Splitter
        '
        Me.Splitter.Location = New System.Drawing.Point(200, 0)
        Me.Splitter.Name = "Splitter"
        Me.Splitter.Size = New System.Drawing.Size(4, 505)
        Me.Splitter.TabIndex = 1
        Me.Splitter.TabStop = False
        '
        'TabControl
        '
        Me.TabControl.Controls.Add(Me.tabChannel)
        Me.TabControl.Controls.Add(Me.tabItem)
        Me.TabControl.Dock = System.Windows.Forms.DockStyle.Fill
        Me.TabControl.Location = New System.Drawing.Point(204, 0)
        Me.TabControl.Name = "TabControl"
        Me.TabControl.SelectedIndex = 0
        Me.TabControl.Size = New System.Drawing.Size(536, 505)
        Me.TabControl.TabIndex = 2
        '
        'tabChannel
        '
        Me.tabChannel.Controls.Add(Me.pnlChannel)
        Me.tabChannel.Location = New System.Drawing.Point(4, 22)
        Me.tabChannel.Name = "tabChannel"
        Me.tabChannel.Size = New System.Drawing.Size(528, 479)
        Me.tabChannel.TabIndex = 0
        Me.tabChannel.Text = "Channel"
        '
        'pnlChannel
        '
        Me.pnlChannel.BackColor = System.Drawing.Color.LightSteelBlue
        Me.pnlChannel.Controls.Add(Me.Label1)
        Me.pnlChannel.Controls.Add(Me.txtChTitle)
        Me.pnlChannel.Controls.Add(Me.Label2)
        Me.pnlChannel.Controls.Add(Me.txtChLink)
        Me.pnlChannel.Controls.Add(Me.btnTestChLink)
        Me.pnlChannel.Controls.Add(Me.Label3)
        Me.pnlChannel.Controls.Add(Me.txtChDescription)
        Me.pnlChannel.Controls.Add(Me.btnChShowDescription)
        Me.pnlChannel.Controls.Add(Me.Label4)
        Me.pnlChannel.Controls.Add(Me.cbChLanguage)
        Me.pnlChannel.Controls.Add(Me.Label5)
        Me.pnlChannel.Controls.Add(Me.txtChCopyright)
        Me.pnlChannel.Controls.Add(Me.Label6)
        Me.pnlChannel.Controls.Add(Me.txtChUpdated)
        Me.pnlChannel.Controls.Add(Me.btnChNow)
        Me.pnlChannel.Controls.Add(Me.grpImage)
        Me.pnlChannel.Controls.Add(Me.grpVersion)
        Me.pnlChannel.Controls.Add(Me.btnValidate)
        Me.pnlChannel.Controls.Add(Me.labChHelp)
        Me.pnlChannel.Dock = System.Windows.Forms.DockStyle.Fill
        Me.pnlChannel.Location = New System.Drawing.Point(0, 0)
        Me.pnlChannel.Name = "pnlChannel"
        Me.pnlChannel.Size = New System.Drawing.Size(528, 479)
        Me.pnlChannel.TabIndex = 0
        '
        'Label1
        '
        Me.Label1.BackColor = System.Drawing.Color.Transparent
        Me.Label1.Location = New System.Drawing.Point(8, 14)
        Me.Label1.Name = "Label1"
        Me.Label1.Size = New System.Drawing.Size(88, 16)
        Me.Label1.TabIndex = 0
        Me.Label1.Text = "Title"
        '
        'txtChTitle
        '
        Me.txtChTitle.Enabled = False
        Me.txtChTitle.Location = New System.Drawing.Point(104, 12)
        Me.txtChTitle.Name = "txtChTitle"
        Me.txtChTitle.Size = New System.Drawing.Size(336, 20)
        Me.txtChTitle.TabIndex = 1
        '
        'Label2
        '
        Me.Label2.BackColor = System.Drawing.Color.Transparent
        Me.Label2.Location = New System.Drawing.Point(8, 42)
        Me.Label2.Name = "Label2"
        Me.Label2.Size = New System.Drawing.Size(88, 16)
        Me.Label2.TabIndex = 2
        Me.Label2.Text = "Link"
        '
        'txtChLink
        '
        Me.txtChLink.AllowDrop = True
        Me.txtChLink.Enabled = False
        Me.txtChLink.Location = New System.Drawing.Point(104, 40)
        Me.txtChLink.Name = "txtChLink"
        Me.txtChLink.Size = New System.Drawing.Size(336, 20)
        Me.txtChLink.TabIndex = 3
        '
        'btnTestChLink
        '
        Me.btnTestChLink.Enabled = False
        Me.btnTestChLink.Location = New System.Drawing.Point(448, 39)
        Me.btnTestChLink.Name = "btnTestChLink"
        Me.btnTestChLink.Size = New System.Drawing.Size(64, 23)
        Me.btnTestChLink.TabIndex = 4
        Me.btnTestChLink.Text = "Test"
        '
        'Label3
        '
        Me.Label3.BackColor = System.Drawing.Color.Transparent
        Me.Label3.Location = New System.Drawing.Point(8, 70)
        Me.Label3.Name = "Label3"
        Me.Label3.Size = New System.Drawing.Size(88, 16)
        Me.Label3.TabIndex = 5
        Me.Label3.Text = "Description"
        '
        'txtChDescription
        '
        Me.txtChDescription.Enabled = False
        Me.txtChDescription.Location = New System.Drawing.Point(104, 68)
        Me.txtChDescription.Multiline = True
        Me.txtChDescription.Name = "txtChDescription"
        Me.txtChDescription.ScrollBars = System.Windows.Forms.ScrollBars.Vertical
        Me.txtChDescription.Size = New System.Drawing.Size(336, 64)
        Me.txtChDescription.TabIndex = 6
        '
        'btnChShowDescription
        '
        Me.btnChShowDescription.Enabled = False
        Me.btnChShowDescription.Location = New System.Drawing.Point(448, 67)
        Me.btnChShowDescription.Name = "btnChShowDescription"
        Me.btnChShowDescription.Size = New System.Drawing.Size(64, 23)
        Me.btnChShowDescription.TabIndex = 7
        Me.btnChShowDescription.Text = "Show"
        '
        'Label4
        '
        Me.Label4.BackColor = System.Drawing.Color.Transparent
        Me.Label4.Location = New System.Drawing.Point(8, 142)
        Me.Label4.Name = "Label4"
        Me.Label4.Size = New System.Drawing.Size(88, 16)
        Me.Label4.TabIndex = 8
        Me.Label4.Text = "Language"
        '
        'cbChLanguage
        '
        Me.cbChLanguage.DropDownStyle = System.Windows.Forms.ComboBoxStyle.DropDownList
        Me.cbChLanguage.Enabled = False
        Me.cbChLanguage.Items.AddRange(New Object() {"No language selected", "Afrikaans: af", "Albanian: sq", "Basque: eu", "Belarusian: be", "Bulgarian: bg", "Catalan: ca", "Chinese (Simplified): zh-cn", "Chinese (Traditional): zh-tw", "Croatian: hr", "Czech: cs", "Danish: da", "Dutch: nl", "Dutch (Belgium): nl-be", "Dutch (Netherlands): nl-nl", "English: en", "English (Australia): en-au", "English (Canada): en-ca", "English (Ireland): en-ie", "English (New Zealand): en-nz", "English (South Africa): en-za", "English (United Kingdom): en-gb", "English (United States): en-us", "Estonian: et", "Finnish: fi", "French: fr", "French (Belgium): fr-be", "French (Canada): fr-ca", "French (France): fr-fr", "French (Switzerland): fr-ch", "Galician: gl", "German: de", "German (Austria): de-at", "German (Germany): de-de", "German (Switzerland): de-ch", "Greek: el", "Hungarian: hu", "Icelandic: is", "Irish: ga", "Italian: it", "Japanese: ja", "Korean: ko", "Macedonian: mk", "Norwegian: no", "Polish: pl", "Portuguese: pt", "Portuguese (Brazil): pt-br", "Portuguese (Portugal): pt-pt", "Romanian: ro", "Russian: ru", "Serbian: sr", "Slovak: sk", "Slovenian: sl", "Spanish: es", "Spanish (Mexico): es-mx", "Spanish (Spain): es-es", "Swedish: sv", "Turkish: tr", "Ukrainian: uk"})
        Me.cbChLanguage.Location = New System.Drawing.Point(104, 140)
        Me.cbChLanguage.Name = "cbChLanguage"
        Me.cbChLanguage.Size = New System.Drawing.Size(216, 21)
        Me.cbChLanguage.TabIndex = 9
        '
        'Label5
        '
        Me.Label5.BackColor = System.Drawing.Color.Transparent
        Me.Label5.Location = New System.Drawing.Point(8, 170)
        Me.Label5.Name = "Label5"
        Me.Label5.Size = New System.Drawing.Size(88, 16)
        Me.Label5.TabIndex = 10
        Me.Label5.Text = "Copyright"
        '
        'txtChCopyright
        '
        Me.txtChCopyright.Enabled = False
        Me.txtChCopyright.Location = New System.Drawing.Point(104, 168)
        Me.txtChCopyright.Name = "txtChCopyright"
        Me.txtChCopyright.Size = New System.Drawing.Size(336, 20)
        Me.txtChCopyright.TabIndex = 11
        '
        'Label6
        '
        Me.Label6.BackColor = System.Drawing.Color.Transparent
        Me.Label6.Location = New System.Drawing.Point(8, 198)
        Me.Label6.Name = "Label6"
        Me.Label6.Size = New System.Drawing.Size(88, 16)
        Me.Label6.TabIndex = 12
        Me.Label6.Text = "Updated"
        '
        'txtChUpdated
        '
        Me.txtChUpdated.Enabled = False
        Me.txtChUpdated.Location = New System.Drawing.Point(104, 196)
        Me.txtChUpdated.Name = "txtChUpdated"
        Me.txtChUpdated.Size = New System.Drawing.Size(216, 20)
        Me.txtChUpdated.TabIndex = 13
        '
        'btnChNow
        '
        Me.btnChNow.Enabled = False
        Me.btnChNow.Location = New System.Drawing.Point(328, 195)
        Me.btnChNow.Name = "btnChNow"
        Me.btnChNow.Size = New System.Drawing.Size(48, 23)
        Me.btnChNow.TabIndex = 14
        Me.btnChNow.Text = "Now"
        '
        'grpImage
        '
        Me.grpImage.BackColor = System.Drawing.Color.Transparent
        Me.grpImage.Controls.Add(Me.Label7)
        Me.grpImage.Controls.Add(Me.txtImgURL)
        Me.grpImage.Controls.Add(Me.btnImgURLTest)
        Me.grpImage.Controls.Add(Me.Label8)
        Me.grpImage.Controls.Add(Me.txtImgTitle)
        Me.grpImage.Controls.Add(Me.Label9)
        Me.grpImage.Controls.Add(Me.txtImgLink)
        Me.grpImage.Controls.Add(Me.btnImgLinkTest)
        Me.grpImage.Controls.Add(Me.Label10)
        Me.grpImage.Controls.Add(Me.txtImgWidth)
        Me.grpImage.Controls.Add(Me.Label17)
        Me.grpImage.Controls.Add(Me.Label11)
        Me.grpImage.Controls.Add(Me.txtImgHeight)
        Me.grpImage.Controls.Add(Me.Label18)
        Me.grpImage.Location = New System.Drawing.Point(8, 228)
        Me.grpImage.Name = "grpImage"
        Me.grpImage.Size = New System.Drawing.Size(504, 136)
        Me.grpImage.TabIndex = 15
        Me.grpImage.TabStop = False
        Me.grpImage.Text = "Image"
        '
        'Label7
        '
        Me.Label7.BackColor = System.Drawing.Color.Transparent
        Me.Label7.Location = New System.Drawing.Point(8, 22)
        Me.Label7.Name = "Label7"
        Me.Label7.Size = New System.Drawing.Size(88, 16)
        Me.Label7.TabIndex = 0
        Me.Label7.Text = "URL"
        '
        'txtImgURL
        '
        Me.txtImgURL.AllowDrop = True
        Me.txtImgURL.Enabled = False
        Me.txtImgURL.Location = New System.Drawing.Point(96, 20)
        Me.txtImgURL.Name = "txtImgURL"
        Me.txtImgURL.Size = New System.Drawing.Size(328, 20)
        Me.txtImgURL.TabIndex = 1
        '
        'btnImgURLTest
        '
        Me.btnImgURLTest.Enabled = False
        Me.btnImgURLTest.Location = New System.Drawing.Point(432, 19)
        Me.btnImgURLTest.Name = "btnImgURLTest"
        Me.btnImgURLTest.Size = New System.Drawing.Size(64, 23)
        Me.btnImgURLTest.TabIndex = 2
        Me.btnImgURLTest.Text = "Preview"
        '
        'Label8
        '
        Me.Label8.BackColor = System.Drawing.Color.Transparent
        Me.Label8.Location = New System.Drawing.Point(8, 50)
        Me.Label8.Name = "Label8"
        Me.Label8.Size = New System.Drawing.Size(88, 16)
        Me.Label8.TabIndex = 3
        Me.Label8.Text = "Title"
        '
        'txtImgTitle
        '
        Me.txtImgTitle.Enabled = False
        Me.txtImgTitle.Location = New System.Drawing.Point(96, 48)
        Me.txtImgTitle.Name = "txtImgTitle"
        Me.txtImgTitle.Size = New System.Drawing.Size(328, 20)
        Me.txtImgTitle.TabIndex = 4
        '
        'Label9
        '
        Me.Label9.BackColor = System.Drawing.Color.Transparent
        Me.Label9.Location = New System.Drawing.Point(8, 78)
        Me.Label9.Name = "Label9"
        Me.Label9.Size = New System.Drawing.Size(88, 16)
        Me.Label9.TabIndex = 5
        Me.Label9.Text = "Link"
        '
        'txtImgLink
        '
        Me.txtImgLink.AllowDrop = True
        Me.txtImgLink.Enabled = False
        Me.txtImgLink.Location = New System.Drawing.Point(96, 76)
        Me.txtImgLink.Name = "txtImgLink"
        Me.txtImgLink.Size = New System.Drawing.Size(328, 20)
        Me.txtImgLink.TabIndex = 6
        '
        'btnImgLinkTest
        '
        Me.btnImgLinkTest.Enabled = False
        Me.btnImgLinkTest.Location = New System.Drawing.Point(432, 75)
        Me.btnImgLinkTest.Name = "btnImgLinkTest"
        Me.btnImgLinkTest.Size = New System.Drawing.Size(64, 23)
        Me.btnImgLinkTest.TabIndex = 7
        Me.btnImgLinkTest.Text = "Test"
        '
        'Label10
        '
        Me.Label10.BackColor = System.Drawing.Color.Transparent
        Me.Label10.Location = New System.Drawing.Point(8, 106)
        Me.Label10.Name = "Label10"
        Me.Label10.Size = New System.Drawing.Size(88, 16)
        Me.Label10.TabIndex = 8
        Me.Label10.Text = "Width"
        '
        'txtImgWidth
        '
        Me.txtImgWidth.Enabled = False
        Me.txtImgWidth.Location = New System.Drawing.Point(96, 104)
        Me.txtImgWidth.Name = "txtImgWidth"
        Me.txtImgWidth.Size = New System.Drawing.Size(48, 20)
        Me.txtImgWidth.TabIndex = 9
        '
        'Label17
        '
        Me.Label17.BackColor = System.Drawing.Color.Transparent
        Me.Label17.Location = New System.Drawing.Point(148, 106)
        Me.Label17.Name = "Label17"
        Me.Label17.Size = New System.Drawing.Size(48, 16)
        Me.Label17.TabIndex = 10
        Me.Label17.Text = "pixels"
        '
        'Label11
        '
        Me.Label11.BackColor = System.Drawing.Color.Transparent
        Me.Label11.Location = New System.Drawing.Point(216, 106)
        Me.Label11.Name = "Label11"
        Me.Label11.Size = New System.Drawing.Size(56, 16)
        Me.Label11.TabIndex = 11
        Me.Label11.Text = "Height"
        '
        'txtImgHeight
        '
        Me.txtImgHeight.Enabled = False
        Me.txtImgHeight.Location = New System.Drawing.Point(280, 104)
        Me.txtImgHeight.Name = "txtImgHeight"
        Me.txtImgHeight.Size = New System.Drawing.Size(48, 20)
        Me.txtImgHeight.TabIndex = 12
        '
        'Label18
        '
        Me.Label18.BackColor = System.Drawing.Color.Transparent
        Me.Label18.Location = New System.Drawing.Point(332, 106)
        Me.Label18.Name = "Label18"
        Me.Label18.Size = New System.Drawing.Size(48, 16)
        Me.Label18.TabIndex = 13
        Me.Label18.Text = "pixels"
        '
        'grpVersion
        '
        Me.grpVersion.BackColor = System.Drawing.Color.Transparent
        Me.grpVersion.Controls.Add(Me.rb91)
        Me.grpVersion.Controls.Add(Me.rb92)
        Me.grpVersion.Controls.Add(Me.rb20)
        Me.grpVersion.Location = New System.Drawing.Point(8, 372)
        Me.grpVersion.Name = "grpVersion"
        Me.grpVersion.Size = New System.Drawing.Size(216, 48)
        Me.grpVersion.TabIndex = 16
        Me.grpVersion.TabStop = False
        Me.grpVersion.Text = "Version"
        '
        'rb91
        '
        Me.rb91.BackColor = System.Drawing.Color.Transparent
        Me.rb91.Location = New System.Drawing.Point(8, 20)
        Me.rb91.Name = "rb91"
        Me.rb91.Size = New System.Drawing.Size(60, 20)
        Me.rb91.TabIndex = 0
        Me.rb91.Text = "0.91"
        '
        'rb92
        '
        Me.rb92.BackColor = System.Drawing.Color.Transparent
        Me.rb92.Location = New System.Drawing.Point(72, 20)
        Me.rb92.Name = "rb92"
        Me.rb92.Size = New System.Drawing.Size(60, 20)
        Me.rb92.TabIndex = 1
        Me.rb92.Text = "0.92"
        '
        'rb20
        '
        Me.rb20.BackColor = System.Drawing.Color.Transparent
        Me.rb20.Checked = True
        Me.rb20.Location = New System.Drawing.Point(136, 20)
        Me.rb20.Name = "rb20"
        Me.rb20.Size = New System.Drawing.Size(60, 20)
        Me.rb20.TabIndex = 2
        Me.rb20.TabStop = True
        Me.rb20.Text = "2.0"
        '
        'btnValidate
        '
        Me.btnValidate.Enabled = False
        Me.btnValidate.Location = New System.Drawing.Point(240, 388)
        Me.btnValidate.Name = "btnValidate"
        Me.btnValidate.Size = New System.Drawing.Size(80, 23)
        Me.btnValidate.TabIndex = 17
        Me.btnValidate.Text = "Validate"
        '
        'labChHelp
        '
        Me.labChHelp.BackColor = System.Drawing.Color.Transparent
        Me.labChHelp.Location = New System.Drawing.Point(8, 432)
        Me.labChHelp.Name = "labChHelp"
        Me.labChHelp.Size = New System.Drawing.Size(504, 32)
        Me.labChHelp.TabIndex = 18
        Me.labChHelp.Text = "Fill in the channel details, choose the version and press Validate.  Add items from the Items menu or by right-clicking the item list."
        '
        'tabItem
        '
        Me.tabItem.Controls.Add(Me.pnlItem)
        Me.tabItem.Location = New System.Drawing.Point(4, 22)
        Me.tabItem.Name = "tabItem"
        Me.tabItem.Size = New System.Drawing.Size(528, 479)
        Me.tabItem.TabIndex = 1
        Me.tabItem.Text = "Item"
        '
        'pnlItem
        '
        Me.pnlItem.BackColor = System.Drawing.Color.LightSteelBlue
        Me.pnlItem.Controls.Add(Me.Label12)
        Me.pnlItem.Controls.Add(Me.txtItemTitle)
        Me.pnlItem.Controls.Add(Me.Label13)
        Me.pnlItem.Controls.Add(Me.txtItemLink)
        Me.pnlItem.Controls.Add(Me.btnItemTest)
        Me.pnlItem.Controls.Add(Me.Label14)
        Me.pnlItem.Controls.Add(Me.txtItemDescription)
        Me.pnlItem.Controls.Add(Me.btnItemShowDescription)
        Me.pnlItem.Controls.Add(Me.Label15)
        Me.pnlItem.Controls.Add(Me.txtItemGUID)
        Me.pnlItem.Controls.Add(Me.Label16)
        Me.pnlItem.Controls.Add(Me.txtItemUpdated)
        Me.pnlItem.Controls.Add(Me.btnItemNow)
        Me.pnlItem.Controls.Add(Me.btnUpdate)
        Me.pnlItem.Controls.Add(Me.labItemHelp)
        Me.pnlItem.Dock = System.Windows.Forms.DockStyle.Fill
        Me.pnlItem.Location = New System.Drawing.Point(0, 0)
        Me.pnlItem.Name = "pnlItem"
        Me.pnlItem.Size = New System.Drawing.Size(528, 479)
        Me.pnlItem.TabIndex = 0
        '
        'Label12
        '
        Me.Label12.BackColor = System.Drawing.Color.Transparent
        Me.Label12.Location = New System.Drawing.Point(8, 14)
        Me.Label12.Name = "Label12"
        Me.Label12.Size = New System.Drawing.Size(88, 16)
        Me.Label12.TabIndex = 0
        Me.Label12.Text = "Title"
        '
        'txtItemTitle
        '
        Me.txtItemTitle.Enabled = False
        Me.txtItemTitle.Location = New System.Drawing.Point(104, 12)
        Me.txtItemTitle.Name = "txtItemTitle"
        Me.txtItemTitle.Size = New System.Drawing.Size(336, 20)
        Me.txtItemTitle.TabIndex = 1
        '
        'Label13
        '
        Me.Label13.BackColor = System.Drawing.Color.Transparent
        Me.Label13.Location = New System.Drawing.Point(8, 42)
        Me.Label13.Name = "Label13"
        Me.Label13.Size = New System.Drawing.Size(88, 16)
        Me.Label13.TabIndex = 2
        Me.Label13.Text = "Link"
        '
        'txtItemLink
        '
        Me.txtItemLink.AllowDrop = True
        Me.txtItemLink.Enabled = False
        Me.txtItemLink.Location = New System.Drawing.Point(104, 40)
        Me.txtItemLink.Name = "txtItemLink"
        Me.txtItemLink.Size = New System.Drawing.Size(336, 20)
        Me.txtItemLink.TabIndex = 3
        '
        'btnItemTest
        '
        Me.btnItemTest.Enabled = False
        Me.btnItemTest.Location = New System.Drawing.Point(448, 39)
        Me.btnItemTest.Name = "btnItemTest"
        Me.btnItemTest.Size = New System.Drawing.Size(64, 23)
        Me.btnItemTest.TabIndex = 4
        Me.btnItemTest.Text = "Test"
        '
        'Label14
        '
        Me.Label14.BackColor = System.Drawing.Color.Transparent
        Me.Label14.Location = New System.Drawing.Point(8, 70)
        Me.Label14.Name = "Label14"
        Me.Label14.Size = New System.Drawing.Size(88, 16)
        Me.Label14.TabIndex = 5
        Me.Label14.Text = "Description"
        '
        'txtItemDescription
        '
        Me.txtItemDescription.Enabled = False
        Me.txtItemDescription.Location = New System.Drawing.Point(104, 68)
        Me.txtItemDescription.Multiline = True
        Me.txtItemDescription.Name = "txtItemDescription"
        Me.txtItemDescription.ScrollBars = System.Windows.Forms.ScrollBars.Vertical
        Me.txtItemDescription.Size = New System.Drawing.Size(336, 160)
        Me.txtItemDescription.TabIndex = 6
        '
        'btnItemShowDescription
        '
        Me.btnItemShowDescription.Enabled = False
        Me.btnItemShowDescription.Location = New System.Drawing.Point(448, 67)
        Me.btnItemShowDescription.Name = "btnItemShowDescription"
        Me.btnItemShowDescription.Size = New System.Drawing.Size(64, 23)
        Me.btnItemShowDescription.TabIndex = 7
        Me.btnItemShowDescription.Text = "Show"
        '
        'Label15
        '
        Me.Label15.BackColor = System.Drawing.Color.Transparent
        Me.Label15.Location = New System.Drawing.Point(8, 242)
        Me.Label15.Name = "Label15"
        Me.Label15.Size = New System.Drawing.Size(88, 16)
        Me.Label15.TabIndex = 8
        Me.Label15.Text = "GUID"
        '
        'txtItemGUID
        '
        Me.txtItemGUID.Enabled = False
        Me.txtItemGUID.Location = New System.Drawing.Point(104, 240)
        Me.txtItemGUID.Name = "txtItemGUID"
        Me.txtItemGUID.Size = New System.Drawing.Size(336, 20)
        Me.txtItemGUID.TabIndex = 9
        '
        'Label16
        '
        Me.Label16.BackColor = System.Drawing.Color.Transparent
        Me.Label16.Location = New System.Drawing.Point(8, 270)
        Me.Label16.Name = "Label16"
        Me.Label16.Size = New System.Drawing.Size(88, 16)
        Me.Label16.TabIndex = 10
        Me.Label16.Text = "Updated"
        '
        'txtItemUpdated
        '
        Me.txtItemUpdated.Enabled = False
        Me.txtItemUpdated.Location = New System.Drawing.Point(104, 268)
        Me.txtItemUpdated.Name = "txtItemUpdated"
        Me.txtItemUpdated.Size = New System.Drawing.Size(216, 20)
        Me.txtItemUpdated.TabIndex = 11
        '
        'btnItemNow
        '
        Me.btnItemNow.Enabled = False
        Me.btnItemNow.Location = New System.Drawing.Point(328, 267)
        Me.btnItemNow.Name = "btnItemNow"
        Me.btnItemNow.Size = New System.Drawing.Size(48, 23)
        Me.btnItemNow.TabIndex = 12
        Me.btnItemNow.Text = "Now"
        '
        'btnUpdate
        '
        Me.btnUpdate.Enabled = False
        Me.btnUpdate.Location = New System.Drawing.Point(104, 304)
        Me.btnUpdate.Name = "btnUpdate"
        Me.btnUpdate.Size = New System.Drawing.Size(80, 23)
        Me.btnUpdate.TabIndex = 13
        Me.btnUpdate.Text = "Update"
        '
        'labItemHelp
        '
        Me.labItemHelp.BackColor = System.Drawing.Color.Transparent
        Me.labItemHelp.Location = New System.Drawing.Point(8, 344)
        Me.labItemHelp.Name = "labItemHelp"
        Me.labItemHelp.Size = New System.Drawing.Size(504, 32)
        Me.labItemHelp.TabIndex = 14
        Me.labItemHelp.Text = "Edit the item and press Update.  Right-click the item list to open, add or remove items."
        '
        'Timer
        '
        Me.Timer.Interval = 100
        '
        'OpenFileDialog
        '
        Me.OpenFileDialog.Filter = "RSS files (*.rss;*.xml)|*.rss;*.xml|All files (*.*)|*.*"
        '
        'SaveFileDialog
        '
        Me.SaveFileDialog.DefaultExt = "rss"
        Me.SaveFileDialog.Filter = "RSS files (*.rss;*.xml)|*.rss;*.xml|All files (*.*)|*.*"
        '
        'Main
        '
        Me.AutoScaleBaseSize = New System.Drawing.Size(5, 13)
        Me.ClientSize = New System.Drawing.Size(740, 505)
        Me.Controls.Add(Me.TabControl)
        Me.Controls.Add(Me.Splitter)
        Me.Controls.Add(Me.treeView)
        Me.Menu = Me.MainMenu
        Me.Name = "Main"
        Me.Text = "RSS Channel Builder"
        Me.TabControl.ResumeLayout(False)
        Me.tabChannel.ResumeLayout(False)
        Me.pnlChannel.ResumeLayout(False)
        Me.grpImage.ResumeLayout(False)
        Me.grpVersion.ResumeLayout(False)
        Me.tabItem.ResumeLayout(False)
        Me.pnlItem.ResumeLayout(False)
        Me.ResumeLayout(False)

    End Sub

#End Region

End Class
