#Region " Imports "

Imports System.ComponentModel

#End Region

Partial Public Class frmSettings : Inherits Form

#Region " Windows Form Designer generated code "

    ''' <summary>
    ''' All the floating-point exception-mask bits of the control word. FixFPU passes it as the new
    ''' value, with _EM_INVALID as the mask, so only that bit is changed.
    ''' </summary>
    Private Const _MCW_EW As Integer = &H8001F
    ''' <summary>
    ''' This is the invalid-operation exception bit within that mask. When the bit is set, invalid
    ''' floating-point operations are masked and produce a NaN instead of raising an exception.
    ''' </summary>
    Private Const _EM_INVALID As Integer = &H10

    ''' <summary>
    ''' This is a P/Invoke into the C runtime. _controlfp sets the floating-point control word of
    ''' the calling thread only and returns the resulting word. A value changed here therefore
    ''' applies only to the thread that made the call.
    ''' </summary>
    <System.Runtime.InteropServices.DllImport("msvcrt.dll")> _
    Public Shared Function _controlfp(ByVal IN_New As Integer, ByVal IN_Mask As Integer) As Integer
    End Function

    ''' <summary>
    ''' Constructor for the settings dialog. The base constructor must run first, and
    ''' InitializeComponent must run before any control field is touched, because every Friend
    ''' WithEvents control below stays Nothing until then.
    ''' </summary>
    Public Sub New()
        MyBase.New()

        'This call is required by the Windows Form Designer.
        InitializeComponent()

        'Add any initialization after the InitializeComponent() call

    End Sub

    'Form overrides dispose to clean up the component list.
    Protected Overloads Overrides Sub Dispose(ByVal disposing As Boolean)
        ' Managed components are released only on an explicit Dispose, not when called from the
        ' finalizer.
        If disposing Then
            ' The components container is Nothing if the designer added no non-visual components,
            ' so it is guarded before disposing.
            If Not (components Is Nothing) Then
                components.Dispose()
            End If
        End If
        ' The base class is always called, whatever the value of disposing, so the form's own
        ' handles and child controls are released on both paths.
        MyBase.Dispose(disposing)
    End Sub

    ''' <summary>
    ''' This container holds non-visual designer components so that Dispose can release them
    ''' together.
    ''' </summary>
    Private components As System.ComponentModel.IContainer

    Friend WithEvents Channels As System.Windows.Forms.TabPage
    Friend WithEvents ChannelList As System.Windows.Forms.ListBox
    Friend WithEvents Label2 As System.Windows.Forms.Label

    Friend WithEvents cbByPassProxy As System.Windows.Forms.CheckBox
    Friend WithEvents txtProxyAddress As System.Windows.Forms.TextBox
    Friend WithEvents txtProxyPort As System.Windows.Forms.TextBox
    Friend WithEvents btnNormWinCol As System.Windows.Forms.Button
    Friend WithEvents txtProxyUserId As System.Windows.Forms.TextBox
    Friend WithEvents txtProxyPassword As System.Windows.Forms.TextBox
    Friend WithEvents btnCancel3 As System.Windows.Forms.Button
    Friend WithEvents btnNormFontCol As System.Windows.Forms.Button
    Friend WithEvents btnSaveExit3 As System.Windows.Forms.Button
    Friend WithEvents capProxyAddress As System.Windows.Forms.Label
    Friend WithEvents capProxyPort As System.Windows.Forms.Label
    Friend WithEvents grpProxyAuth As System.Windows.Forms.GroupBox
    Friend WithEvents rbTopLeft As System.Windows.Forms.RadioButton
    Friend WithEvents rbTopRight As System.Windows.Forms.RadioButton
    Friend WithEvents rbBottomLeft As System.Windows.Forms.RadioButton
    Friend WithEvents rbBottomRight As System.Windows.Forms.RadioButton
    Friend WithEvents capProxyPassword As System.Windows.Forms.Label
    Friend WithEvents capProxyUserId As System.Windows.Forms.Label
    Friend WithEvents pnlProxy As System.Windows.Forms.Panel
    Friend WithEvents grpProxyUsage As System.Windows.Forms.GroupBox
    Friend WithEvents rbNoAuth As System.Windows.Forms.RadioButton
    Friend WithEvents rbWindowsAuth As System.Windows.Forms.RadioButton
    Friend WithEvents nupdFlashOpacity As System.Windows.Forms.NumericUpDown
    Friend WithEvents Label8 As System.Windows.Forms.Label
    Friend WithEvents btnFlashWinCol As System.Windows.Forms.Button
    Friend WithEvents btnFlashFontCol As System.Windows.Forms.Button
    Friend WithEvents btnSaveExit2 As System.Windows.Forms.Button
    Friend WithEvents btnCancel2 As System.Windows.Forms.Button
    Friend WithEvents ChannelList2 As System.Windows.Forms.ListBox
    Friend WithEvents nupdNormOpacity As System.Windows.Forms.NumericUpDown
    Friend WithEvents btnMoveDown As System.Windows.Forms.Button
    Friend WithEvents rbUseSettings As System.Windows.Forms.RadioButton
    Friend WithEvents btnDone As System.Windows.Forms.Button
    Friend WithEvents txtPassword As System.Windows.Forms.TextBox
    Friend WithEvents btnMoveUp As System.Windows.Forms.Button
    Friend WithEvents btnSaveExit As System.Windows.Forms.Button
    Friend WithEvents btnNormFont As System.Windows.Forms.Button
    Friend WithEvents cbProxy As System.Windows.Forms.CheckBox
    Friend WithEvents ProxyServer As System.Windows.Forms.TabPage
    Friend WithEvents ChannelSequence As System.Windows.Forms.TabPage
    Friend WithEvents pnlChannels As System.Windows.Forms.Panel
    Friend WithEvents btnUpdate As System.Windows.Forms.Button
    Friend WithEvents ColorDialog As System.Windows.Forms.ColorDialog
    Friend WithEvents FontDialog As System.Windows.Forms.FontDialog
    Friend WithEvents capLink As System.Windows.Forms.LinkLabel
    Friend WithEvents btnNormTest As System.Windows.Forms.Button
    Friend WithEvents capTitle As System.Windows.Forms.Label
    Friend WithEvents Label5 As System.Windows.Forms.Label
    Friend WithEvents txtUserId As System.Windows.Forms.TextBox
    Friend WithEvents Label4 As System.Windows.Forms.Label
    Friend WithEvents cbShowBalloons As System.Windows.Forms.CheckBox
    Friend WithEvents nudFrequency As System.Windows.Forms.NumericUpDown
    Friend WithEvents Label3 As System.Windows.Forms.Label
    Friend WithEvents txtRSSSource As System.Windows.Forms.TextBox
    Friend WithEvents btnFlashFont As System.Windows.Forms.Button
    Friend WithEvents btnFlashTest As System.Windows.Forms.Button
    Friend WithEvents btnCancel As System.Windows.Forms.Button
    Friend WithEvents rbUseIE As System.Windows.Forms.RadioButton
    Friend WithEvents Splitter As System.Windows.Forms.Splitter
    Friend WithEvents rbNoProxy As System.Windows.Forms.RadioButton
    Friend WithEvents ToolTip As System.Windows.Forms.ToolTip

#End Region

    'Module variables
    Private sInitialRSSSourceValue As String

    ''' <summary>
    ''' Working copy of the main window font and colour, kept apart from the controls. The colour is
    ''' held as a string, and the size is a Single to match Font.Size.
    ''' </summary>
    Private sMainTextColour As String
    Private sMainFont As String
    Private sinMainFontSize As Single
    Private blnMainFontBold As Boolean
    Private blnMainFontItalic As Boolean

    ''' <summary>
    ''' Working copy for the normal alert popup. It has a window colour as well as a text colour,
    ''' unlike the main window group, which has no window colour.
    ''' </summary>
    Private sNormWindowColour As String
    Private sNormTextColour As String
    Private sNormFont As String
    Private sinNormFontSize As Single
    Private blnNormFontBold As Boolean
    Private blnNormFontItalic As Boolean

    ''' <summary>
    ''' Working copy for the download popup. It uses the same six-field layout as the alert and
    ''' newsflash groups.
    ''' </summary>
    Private sDownloadWindowColour As String
    Private sDownloadTextColour As String
    Private sDownloadFont As String
    Private sinDownloadFontSize As Single
    Private blnDownloadFontBold As Boolean
    Private blnDownloadFontItalic As Boolean

    ''' <summary>
    ''' Working copy for the newsflash popup. It uses the same layout as the alert and download
    ''' groups.
    ''' </summary>
    Private sFlashWindowColour As String
    Private sFlashTextColour As String
    Private sFlashFont As String
    Private sinFlashFontSize As Single
    Private blnFlashFontBold As Boolean
    Private blnFlashFontItalic As Boolean

    ''' <summary>
    ''' Held at form level, so a response kept here outlives the method that obtained it.
    ''' </summary>
    Private myHttpWebResponse As System.Net.HttpWebResponse

    ''' <summary>
    ''' Set by the save, done and cancel buttons as the form closes, so UpdateChannelSettings and
    ''' the tab updates then return at once. The form's Load sets it back to False.
    ''' </summary>
    Private blnFormClosing As Boolean = False

    ''' <summary>
    ''' The array holds no elements until it is assigned. Its usable length is tracked by
    ''' numberOfRefreshRates rather than by the array bounds.
    ''' </summary>
    Private refreshRates() As RefreshRate
    ''' <summary>
    ''' Count of filled refreshRates entries. At zero, no refresh rate has been recorded yet.
    ''' </summary>
    Private numberOfRefreshRates As Integer = 0
    ''' <summary>
    ''' Starts at the Integer default of 0 until it is set.
    ''' </summary>
    Private minimumRefreshInterval As Integer

End Class
