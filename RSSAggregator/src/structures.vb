' Plain data types used across the program: a callback delegate with a Windows hook-procedure
' signature, a frame record pairing a URL with its MSHTML window, point and mouse-hook records,
' the alert-corner enum, and a feed item record.
Imports System.Runtime.InteropServices
Imports mshtml

Public Delegate Function CallBack(ByVal nCode As Integer, _
    ByVal wParam As Integer, ByVal lParam As IntPtr) As Integer

Public Structure DocumentFrame
    Dim URL As String
    Dim Window As HTMLWindow2
End Structure

Public Structure Point
    Dim x As Integer
    Dim y As Integer
End Structure

''' <summary>
''' Fields are laid out sequentially in declaration order, the default for VB structures.
''' </summary>
Public Structure MouseHookStruct
    Dim pt As Point
    Dim hwnd As Integer
    Dim wHitTestCode As Integer
    Dim dwExtraInfo As Integer
End Structure

''' <summary>
''' The corner of the working area where alerts appear, as AlertPosition holds it.
''' </summary>
Public Enum xPosition
    TopLeft = 1
    TopRight = 2
    BottomLeft = 3
    BottomRight = 4
End Enum

Public Structure ChannelItem
    Dim GUID As String
    Dim Title As String
    Dim Description As String
    Dim Link As String
    Dim EnclosureURL As String
    ''' <summary>
    ''' Long holds sizes above Integer.MaxValue.
    ''' </summary>
    Dim EnclosureSize As Long
    Dim EnclosureType As String
    Dim Author As String
    Dim SourceText As String
    Dim SourceAddress As String
    Dim Comments As String
End Structure
