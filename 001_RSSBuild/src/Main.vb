Imports System.Xml

Partial Public Class Main
    Inherits System.Windows.Forms.Form

    ' This is the XML Document used to store the data read from the file.
    Private xmlDocument As XmlDocument
    ' The following variables are used to keep track of the current state of the program.
    ' These variables are also used by validation, and so are in the Main class.
    Private blnChannelScreenDirty As Boolean = False
    Private blnItemScreenDirty As Boolean = False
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
    Friend WithEvents mnuSearch As System.Windows.Forms.MenuItem
    Friend WithEvents txtImgTitle As System.Windows.Forms.TextBox
    Friend WithEvents txtItemTitle As System.Windows.Forms.TextBox
    Friend WithEvents txtImgLink As System.Windows.Forms.TextBox
    Friend WithEvents Label15 As System.Windows.Forms.Label
    Friend WithEvents btnValidate As System.Windows.Forms.Button
    Friend WithEvents txtItemLink As System.Windows.Forms.TextBox
    Friend WithEvents btnChNow As System.Windows.Forms.Button
    Friend WithEvents btnImgLinkTest As System.Windows.Forms.Button
    Friend WithEvents btnImgURLTest As System.Windows.Forms.Button
    Friend WithEvents grpVersion As System.Windows.Forms.GroupBox
    Friend WithEvents btnItemTest As System.Windows.Forms.Button
    Friend WithEvents txtItemDescription As System.Windows.Forms.TextBox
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
    Friend WithEvents cbChLanguage As System.Windows.Forms.ComboBox
    Friend WithEvents txtChDescription As System.Windows.Forms.TextBox
    Friend WithEvents Timer As System.Windows.Forms.Timer
    Friend WithEvents btnTestChLink As System.Windows.Forms.Button
    Friend WithEvents MenuItem2 As System.Windows.Forms.MenuItem
    Friend WithEvents mnuFile1 As System.Windows.Forms.MenuItem
    Friend WithEvents mnuFile2 As System.Windows.Forms.MenuItem
    Friend WithEvents mnuFile3 As System.Windows.Forms.MenuItem
    Friend WithEvents mnuFile4 As System.Windows.Forms.MenuItem
    Friend WithEvents mnuFile5 As System.Windows.Forms.MenuItem
    Friend WithEvents MenuItem3 As System.Windows.Forms.MenuItem
    Friend WithEvents mnuAbout As System.Windows.Forms.MenuItem
    Friend WithEvents btnItemShowDescription As System.Windows.Forms.Button
    Friend WithEvents btnChShowDescription As System.Windows.Forms.Button
    Friend WithEvents labChHelp As System.Windows.Forms.Label
    Friend WithEvents labItemHelp As System.Windows.Forms.Label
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
    Friend WithEvents TabControl As System.Windows.Forms.TabControl
    Friend WithEvents Label2 As System.Windows.Forms.Label
    Friend WithEvents HelpProvider As System.Windows.Forms.HelpProvider
    Friend WithEvents txtChTitle As System.Windows.Forms.TextBox
    Friend WithEvents Label3 As System.Windows.Forms.Label
    Friend WithEvents Label4 As System.Windows.Forms.Label
    Friend WithEvents Label5 As System.Windows.Forms.Label
    Friend WithEvents MainMenu As System.Windows.Forms.MainMenu
    Friend WithEvents btnUpdate As System.Windows.Forms.Button
    Friend WithEvents Label11 As System.Windows.Forms.Label
    Friend WithEvents Label12 As System.Windows.Forms.Label
    Friend WithEvents Label8 As System.Windows.Forms.Label
    Friend WithEvents Splitter As System.Windows.Forms.Splitter
    Friend WithEvents mnuSaveAs As System.Windows.Forms.MenuItem
    Friend WithEvents Label13 As System.Windows.Forms.Label
    Friend WithEvents SaveFileDialog As System.Windows.Forms.SaveFileDialog
    Friend WithEvents MenuItem1 As System.Windows.Forms.MenuItem
    ''' <summary>
    ''' The item and channel panels are VbPowerPack controls, so the form cannot be created unless
    ''' that assembly can be loaded.
    ''' </summary>
    Friend WithEvents pnlItem As VbPowerPack.BlendPanel
    Friend WithEvents OpenFileDialog As System.Windows.Forms.OpenFileDialog
    Friend WithEvents MnuNew As System.Windows.Forms.MenuItem
    Friend WithEvents MnuSave As System.Windows.Forms.MenuItem
    Friend WithEvents MenuItem5 As System.Windows.Forms.MenuItem
    Friend WithEvents MnuAddBeg As System.Windows.Forms.MenuItem
    Friend WithEvents MnuAddEnd As System.Windows.Forms.MenuItem
    Friend WithEvents MnuExit As System.Windows.Forms.MenuItem
    Friend WithEvents tabChannel As System.Windows.Forms.TabPage
    Friend WithEvents Label14 As System.Windows.Forms.Label
    Friend WithEvents tabItem As System.Windows.Forms.TabPage
    Friend WithEvents pnlChannel As VbPowerPack.BlendPanel

#End Region

End Class
