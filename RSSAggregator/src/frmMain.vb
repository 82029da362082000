' Declares the main window of a feed reader: the designer constructor and Dispose, and the menus,
' toolbar, tabbed tree views, embedded browser and status bar it is built from. It also keeps
' form-level state for navigation history, document frames and window flashing. It declares Win32
' and C runtime entry points for a mouse hook, for polling the mouse's extra buttons and for
' changing the floating-point exception mask. The three hook functions form a set:
' SetWindowsHookEx returns the handle kept in hHook, CallNextHookEx passes events on using that
' handle, and UnhookWindowsHookEx releases it.
Imports System.IO, System.Xml
Imports System.ComponentModel
Imports System.Runtime.InteropServices
Partial Public Class frmMain
    Inherits System.Windows.Forms.Form
#Region " Windows Form Designer generated code "

    Public Sub New()
        MyBase.New()

        'This call is required by the Windows Form Designer.
        InitializeComponent()

        'Add any initialization after the InitializeComponent() call

    End Sub

    'Form overrides dispose to clean up the component list.
    Protected Overloads Overrides Sub Dispose(ByVal disposing As Boolean)
        ' Managed components are released only when disposing is True, which means Dispose was
        ' called directly; on the finalizer path they may already be collected, so only the base
        ' class cleanup runs.
        If disposing Then
            If Not (components Is Nothing) Then
                components.Dispose()
            End If
        End If
        ' The base Dispose runs last, so the form's window and child controls are torn down after
        ' the component container has released its members.
        MyBase.Dispose(disposing)
    End Sub

    'Required by the Windows Form Designer
    Private components As System.ComponentModel.IContainer

    ''' <summary>
    ''' Every control below is declared WithEvents, so handlers elsewhere in the class can bind to
    ''' its events with Handles clauses.
    ''' </summary>
    Friend WithEvents MainMenu As System.Windows.Forms.MainMenu

    Friend WithEvents MenuItem6 As System.Windows.Forms.MenuItem
    Friend WithEvents MenuItem7 As System.Windows.Forms.MenuItem
    Friend WithEvents MenuItem16 As System.Windows.Forms.MenuItem
    Friend WithEvents mnuMenu As System.Windows.Forms.MenuItem
    Friend WithEvents mnuFExport As System.Windows.Forms.MenuItem
    Friend WithEvents mnuFImport As System.Windows.Forms.MenuItem
    Friend WithEvents mnuFClose As System.Windows.Forms.MenuItem
    Friend WithEvents mnuFExit As System.Windows.Forms.MenuItem
    Friend WithEvents mnuTools As System.Windows.Forms.MenuItem
    Friend WithEvents mnuTUpdateAll As System.Windows.Forms.MenuItem
    Friend WithEvents mnuTOptions As System.Windows.Forms.MenuItem
    Friend WithEvents mnuHelp As System.Windows.Forms.MenuItem
    Friend WithEvents mnuHHelp As System.Windows.Forms.MenuItem
    Friend WithEvents mnuHTutorials As System.Windows.Forms.MenuItem
    Friend WithEvents mnuHWeb As System.Windows.Forms.MenuItem
    Friend WithEvents mnuHAbout As System.Windows.Forms.MenuItem
    Friend WithEvents Splitter As System.Windows.Forms.Splitter
    Friend WithEvents MenuTAdd As System.Windows.Forms.MenuItem
    Friend WithEvents ToolTip As System.Windows.Forms.ToolTip
    Friend WithEvents ImageList As System.Windows.Forms.ImageList
    Friend WithEvents SaveFileDialog As System.Windows.Forms.SaveFileDialog
    Friend WithEvents OpenFileDialog As System.Windows.Forms.OpenFileDialog
    Friend WithEvents mnuView As System.Windows.Forms.MenuItem
    Friend WithEvents mnuVHideI As System.Windows.Forms.MenuItem
    Friend WithEvents mnuVHideT As System.Windows.Forms.MenuItem
    Friend WithEvents tbImageList As System.Windows.Forms.ImageList
    ''' <summary>
    ''' tbSizemnu is a context menu, and the five items tbSize0 to tbSize4 are declared beside it.
    ''' </summary>
    Friend WithEvents tbSizemnu As System.Windows.Forms.ContextMenu
    Friend WithEvents tbSize4 As System.Windows.Forms.MenuItem
    Friend WithEvents tbSize3 As System.Windows.Forms.MenuItem
    Friend WithEvents tbSize2 As System.Windows.Forms.MenuItem
    Friend WithEvents tbSize1 As System.Windows.Forms.MenuItem
    Friend WithEvents txtAddress As System.Windows.Forms.TextBox
    Friend WithEvents mnuVStop As System.Windows.Forms.MenuItem
    Friend WithEvents tbSize0 As System.Windows.Forms.MenuItem
    Friend WithEvents dlgFolderBrowser As System.Windows.Forms.FolderBrowserDialog
    Friend WithEvents HelpProvider As System.Windows.Forms.HelpProvider
    Friend WithEvents Sep2 As System.Windows.Forms.ToolBarButton
    Friend WithEvents tbBack As System.Windows.Forms.ToolBarButton
    Friend WithEvents Sep4 As System.Windows.Forms.ToolBarButton
    Friend WithEvents tbForward As System.Windows.Forms.ToolBarButton
    Friend WithEvents tbRefresh As System.Windows.Forms.ToolBarButton
    Friend WithEvents tbStop As System.Windows.Forms.ToolBarButton
    Friend WithEvents Sep10 As System.Windows.Forms.ToolBarButton
    Friend WithEvents tbSize As System.Windows.Forms.ToolBarButton
    Friend WithEvents Sep12 As System.Windows.Forms.ToolBarButton
    Friend WithEvents Sep13 As System.Windows.Forms.ToolBarButton
    Friend WithEvents tbGo As System.Windows.Forms.ToolBarButton
    Friend WithEvents Panel As System.Windows.Forms.Panel
    Friend WithEvents mnuTFind As System.Windows.Forms.MenuItem
    Friend WithEvents mnuHIndex As System.Windows.Forms.MenuItem
    Friend WithEvents mnuSearch As System.Windows.Forms.MenuItem
    Friend WithEvents tbExp As System.Windows.Forms.ToolBarButton
    Friend WithEvents tbNewWindow As System.Windows.Forms.ToolBarButton
    Friend WithEvents FlashWindowTimer As System.Windows.Forms.Timer
    Friend WithEvents MainTab As System.Windows.Forms.TabControl
    Friend WithEvents tabRSS As System.Windows.Forms.TabPage
    Friend WithEvents tabWeather As System.Windows.Forms.TabPage
    Friend WithEvents TreeView As System.Windows.Forms.TreeView
    Friend WithEvents mnuTAddWeather As System.Windows.Forms.MenuItem
    Friend WithEvents WeatherTreeView As System.Windows.Forms.TreeView
    Friend WithEvents mnuVDownloads As System.Windows.Forms.MenuItem
    Friend WithEvents mnuTDownloads As System.Windows.Forms.MenuItem
    Friend WithEvents Status As System.Windows.Forms.StatusBar
    Friend WithEvents DownloadStatus As System.Windows.Forms.StatusBarPanel
    Friend WithEvents StatusBar As System.Windows.Forms.StatusBarPanel
    Friend WithEvents DownloadWaiting As System.Windows.Forms.StatusBarPanel
    Friend WithEvents tbIEURL As System.Windows.Forms.ToolBarButton
    Friend WithEvents tabCat As System.Windows.Forms.TabPage
    Friend WithEvents CatTreeView As System.Windows.Forms.TreeView
    Friend WithEvents mnuVSnooze As System.Windows.Forms.MenuItem
    Friend WithEvents mnuVExpand As System.Windows.Forms.MenuItem
    Friend WithEvents mnuVCollapse As System.Windows.Forms.MenuItem
    Friend WithEvents pnlRSSAlert As System.Windows.Forms.Panel
    ''' <summary>
    ''' Browser is the ActiveX WebBrowser control reached through the AxSHDocVw interop wrapper, and
    ''' its events arrive through WithEvents like those of the native controls.
    ''' </summary>
    Friend WithEvents Browser As AxSHDocVw.AxWebBrowser
    Friend WithEvents picFeedIcon As System.Windows.Forms.PictureBox
    Friend WithEvents capAddFeed As System.Windows.Forms.Label
    Friend WithEvents ToolBar As System.Windows.Forms.ToolBar
#End Region
#Region " *** Declare the global variables and objects *** "
    ''' <summary>
    ''' These two fields start as Nothing, so any code that reads them must check for that first.
    ''' </summary>
    Dim clickedTreeViewNode As TreeNode
    Dim clickedWeatherTreeViewNode As TreeNode
    ''' <summary>
    ''' The URL and location fields start as empty strings rather than Nothing, so string methods
    ''' and comparisons on them don't throw before they are first assigned.
    ''' </summary>
    Dim pathOfCurrentNode As String = "" '  path of item for all nodes
    Dim expandedCollapsed As Boolean ' Expanded = true
    ''' <summary>
    ''' This field holds DateTime.MinValue until it is assigned.
    ''' </summary>
    Private timeSystemResumed As DateTime
    Dim lastURLRequested As String = ""
    Dim lastURLRequest As String = ""
    Dim lastBrowserLocation As String = ""
    Dim flashStopWindow As Integer = -1
    ''' <summary>
    ''' The array is Nothing until it is allocated, while the count starts at 0, so check
    ''' numberOfDocumentFrames before indexing DocumentFrames.
    ''' </summary>
    Dim DocumentFrames() As DocumentFrame
    Dim numberOfDocumentFrames As Integer = 0
    ''' <summary>
    ''' 7 is the Win32 WH_MOUSE id, which is passed as idHook to SetWindowsHookEx to install a mouse
    ''' hook.
    ''' </summary>
    Dim WH_MOUSE As Integer = 7
    ''' <summary>
    ''' A delegate handed to SetWindowsHookEx must stay referenced from a field like this until
    ''' UnhookWindowsHookEx is called, or the garbage collector may free it while Windows still
    ''' calls it.
    ''' </summary>
    Dim hookproc As CallBack
    ''' <summary>
    ''' In the C runtime, _MCW_EW covers all floating-point exception mask bits and _EM_INVALID is
    ''' the invalid-operation bit; _controlfp changes only the bits selected by its mask argument.
    ''' </summary>
    Private Const _MCW_EW As Integer = &H8001F
    Private Const _EM_INVALID As Integer = &H10
    ''' <summary>
    ''' Virtual-key codes of the mouse's back (X1) and forward (X2) buttons.
    ''' </summary>
    Private Const VK_XBUTTON1 As Integer = 5
    Private Const VK_XBUTTON2 As Integer = 6
#End Region

    ''' <summary>
    ''' The last argument is the id of the thread to hook, and a return of 0 means the hook was not
    ''' installed.
    ''' </summary>
    <DllImport("User32.dll", EntryPoint:="SetWindowsHookEx", CharSet:=CharSet.Auto, CallingConvention:=CallingConvention.StdCall)> _
    Public Shared Function SetWindowsHookEx(ByVal idHook As Integer, ByVal HookProc As CallBack, ByVal hInstance As IntPtr, ByVal wParam As Integer) As Integer
    End Function

    ''' <summary>
    ''' A hook procedure that gets a negative nCode must pass it on through this call without
    ''' handling it, and passing every event on keeps later hooks in the chain working.
    ''' </summary>
    <DllImport("User32.dll", EntryPoint:="CallNextHookEx", CharSet:=CharSet.Auto, CallingConvention:=CallingConvention.StdCall)> _
    Public Shared Function CallNextHookEx(ByVal idHook As Integer, ByVal nCode As Integer, ByVal wParam As Integer, ByVal lParam As IntPtr) As Integer
    End Function

    ''' <summary>
    ''' This returns False when the handle does not name an installed hook.
    ''' </summary>
    <DllImport("User32.dll", EntryPoint:="UnhookWindowsHookEx", CharSet:=CharSet.Auto, CallingConvention:=CallingConvention.StdCall)> _
    Public Shared Function UnhookWindowsHookEx(ByVal idHook As Integer) As Boolean
    End Function

    ''' <summary>
    ''' This returns the control word after the change, so a mask of 0 only reads the current word.
    ''' </summary>
    <DllImport("msvcrt.dll", EntryPoint:="_controlfp")> _
    Public Shared Function _controlfp(ByVal IN_New As Integer, ByVal IN_Mask As Integer) As Integer
    End Function

    ''' <summary>
    ''' The result's most significant bit is set while the key is held, so a negative Integer means
    ''' the back or forward button is down at the moment of the call.
    ''' </summary>
    Private Declare Function GetAsyncKeyState Lib "user32" (ByVal vKey As Integer) As Integer

    ''' <summary>
    ''' hHook is Shared, so one hook handle serves every instance of the form, and 0 means no hook
    ''' is installed.
    ''' </summary>
    Private Shared hHook As Integer = 0
End Class
