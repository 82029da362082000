Option Explicit On

Imports System.Runtime.InteropServices

''' <summary>
''' Slide-in alert window. Each alert is a flash item, a weather update, a channel summary or a
''' download, taken from Alert nodes in xmlSettings. The buttons act on xmlAlertItem and
''' xmlAlertChannel and then move on to the next alert.
''' </summary>
Public Class frmNewsFlash

    ''' <summary>
    ''' Win32 calls used so the alert can appear and stay on top without taking focus from the
    ''' window the user is working in.
    ''' </summary>
    Private Declare Function ShowWindow Lib "User32" (ByVal hWnd As IntPtr, ByVal nCmdShow As Integer) As Boolean
    Private Declare Function SetWindowPos Lib "User32" (ByVal hwnd As IntPtr, ByVal hWndInsertAfter As Integer, ByVal x As Integer, ByVal y As Integer, ByVal cx As Integer, ByVal cy As Integer, ByVal wFlags As Integer) As Integer
    ''' <summary>
    ''' Places the window above all non-topmost windows.
    ''' </summary>
    Private Const HWND_TOPMOST As Integer = -1
    ''' <summary>
    ''' Keep the current size and position when changing the z-order.
    ''' </summary>
    Private Const SWP_NOSIZE As Integer = &H1
    Private Const SWP_NOMOVE As Integer = &H2
    ''' <summary>
    ''' Shows the window at its current size and position without activating it.
    ''' </summary>
    Private Const SHOW_OPENNOACTIVATE As Integer = 4

    ''' <summary>
    ''' The nodes the buttons act on. For a weather alert, xmlAlertItem is a Location node and
    ''' xmlAlertChannel keeps whatever the previous alert left there. alertIsFlash is True only
    ''' while a flash item is shown.
    ''' </summary>
    Private xmlAlertChannel As Xml.XmlNode, xmlAlertItem As Xml.XmlNode, alertIsFlash As Boolean
    Private flashItems(0) As String
    Private numberOfFlashItems As Integer = 0
    ''' <summary>
    ''' destinationTop and destinationLeft are the resting position, and ticks2Go counts the
    ''' remaining animation steps.
    ''' </summary>
    Private destinationTop As Integer, destinationLeft As Integer, ticks2Go As Integer
    Private firstAlert As Boolean = True
    Private activateMainAfterReveal As Boolean = False
    Private Const initialAlertWindowSize As Integer = 272

    ''' <summary>
    ''' Stays 0 until SetDisplaySettings switches to a tool-window border, then holds the height
    ''' that border added. It is used as the border allowance in the width and line-count
    ''' calculations.
    ''' </summary>
    Private firstAlertUnderVista As Boolean = True
    Private vistaBorderWidth As Object = 0

    ''' <summary>
    ''' Bound from the C runtime so the floating-point control word can be reset before the font
    ''' work in SetDisplaySettings.
    ''' </summary>
    Public Declare Function _controlfp Lib "msvcrt.dll" (ByVal IN_New As Integer, ByVal IN_Mask As Integer) As Integer
    Const _MCW_EW As Integer = &H8001F
    Const _EM_INVALID As Integer = &H10

    Public Sub New()
        MyBase.New()

        'This call is required by the Windows Form Designer.
        InitializeComponent()

    End Sub

    ''' <summary>
    ''' Prepares the window on the first call and shows the next alert on later calls. alertShowing
    ''' stays True only while an alert is found. When none is left, the window hides and
    ''' alertShowing is cleared.
    ''' </summary>
    Public Sub ShowAlert()
        'On the first call only prepare the alert window, afterwards show the next alert
        If firstAlert Then
            ' The window is parked fully above and left of the screen, so briefly showing it to
            ' make it topmost stays invisible. It is then hidden until an alert arrives.
            Me.Left = Screen.GetBounds(Me).Left - Me.Width
            Me.Top = Screen.GetBounds(Me).Top - Me.Height
            ShowWindow(Me.Handle, SHOW_OPENNOACTIVATE)
            SetWindowPos(Me.Handle, HWND_TOPMOST, 0, 0, 0, 0, SWP_NOMOVE Or SWP_NOSIZE)
            Me.Hide()
            Me.ShowInTaskbar = False
            firstAlert = False
        Else
            alertShowing = True
            HelpProvider.HelpNamespace = System.IO.Path.Combine(Application.StartupPath, "RSSAggregator.chm")
            If GetNextAlert(False) Then
                ShowWindow(Me.Handle, SHOW_OPENNOACTIVATE)
                ' 50 steps at the 10 ms timer interval, so the slide takes at least half a second.
                ticks2Go = 50
                activateMainAfterReveal = False
                dspTimer.Enabled = True
            Else
                alertShowing = False
                Me.Hide()
            End If
        End If
    End Sub

    Private Sub btnSnooze_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnSnooze.Click
        ShowSnooze()
    End Sub

    ''' <summary>
    ''' On OK an Alert marker is put back where GetNextAlert looks for it. For weather, flash and
    ''' download alerts it goes on the item, and for summaries on the channel. An existing marker is
    ''' kept rather than duplicated. Cancel leaves the alert on screen.
    ''' </summary>
    Public Sub ShowSnooze()
        'Snooze this item or its associated channel
        Dim result As DialogResult, xmlAlert As Xml.XmlNode

        ' The result is read before Dispose, so the dialog can be released straight away.
        With New frmSnoozeUntil
            result = .ShowDialog()
            .Dispose()
        End With

        If result = DialogResult.OK Then
            If xmlAlertItem.Name = "Location" OrElse alertIsFlash OrElse xmlAlertItem.SelectSingleNode("Enclosure") IsNot Nothing Then
                If xmlAlertItem.SelectSingleNode("Alert") Is Nothing Then
                    xmlAlert = xmlSettings.CreateElement("Alert")
                    xmlAlertItem.AppendChild(xmlAlert)
                End If
            Else
                If xmlAlertChannel.SelectSingleNode("Alert") Is Nothing Then
                    xmlAlert = xmlSettings.CreateElement("Alert")
                    xmlAlertChannel.AppendChild(xmlAlert)
                End If
            End If
            alertShowing = False
            Me.Hide()
        End If
    End Sub

    Private Sub btnNotNow_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnNotNow.Click
        ' The current alert's markers were removed when it was shown, so skipping drops it. The
        ' next alert comes without sound.
        If GetNextAlert(True) Then
            Me.Visible = True
            ticks2Go = 50
            activateMainAfterReveal = False
            dspTimer.Enabled = True
        Else
            alertShowing = False
            Me.Hide()
        End If
    End Sub

    Private Sub capItemTitle_Resize(ByVal sender As Object, ByVal e As System.EventArgs) Handles capItemTitle.Resize
        ' The window widens with the caption but never drops below the designed 272 pixels. A
        ' 300-pixel caption gives 300 - 251 + 272 = 321.
        If (capItemTitle.Width - 251 + initialAlertWindowSize) > initialAlertWindowSize Then
            Me.Width = capItemTitle.Width - 251 + initialAlertWindowSize
        Else
            Me.Width = initialAlertWindowSize
        End If
        Me.Height = capItemTitle.Height - 16 + 64
    End Sub

    ''' <summary>
    ''' Picks the next alert in a fixed priority: flash items, then weather, then one channel
    ''' summary, then downloads. The chosen alert's Alert nodes are removed, so each alert shows
    ''' once. Download alerts on channels with SuppressDownloadAlerts are removed without showing.
    ''' Returns False when nothing is left. SuppressAlertSound is True when called from a button.
    ''' </summary>
    Private Function GetNextAlert(ByVal SuppressAlertSound As Boolean) As Boolean
        Dim xmlChan As Xml.XmlNode, xmlItem As Xml.XmlNode, xmlLocation As Xml.XmlNode
        Dim numberOfNodes, counter As Integer, lineHeight As Integer, newWidth As Integer
        Dim newHeight As Integer, i As Integer, itemInSet As Boolean

        'Start by hiding the last alert window
        Me.Hide()

        'Set appropriate buttons
        btnIgnore.Enabled = True
        ' These are reset every time because download alerts relabel the buttons and weather
        ' alerts disable them. The click handlers branch on the captions.
        btnTrack.Enabled = True
        btnShow.Text = "Show"
        btnTrack.Text = "Track"
        btnIgnore.Text = "Ignore"

        'Update xmlAlert with next item that needs to be alerted
        For Each xmlChan In xmlSettings.DocumentElement.SelectSingleNode("Channels").ChildNodes
            'First see if there is a flash item to deal with...
            For Each xmlItem In xmlChan.SelectSingleNode("Items").ChildNodes
                ' A flash alert is an item-level Alert on an item without an Enclosure. Items with
                ' one are handled in the download pass.
                If xmlItem.SelectSingleNode("Alert") IsNot Nothing Then
                    If xmlItem.SelectSingleNode("Enclosure") Is Nothing Then
                        'This is a flash alert item
                        xmlAlertChannel = xmlChan
                        xmlAlertItem = xmlItem
                        alertIsFlash = True

                        'Configure look of alert
                        capItemTitle.AutoSize = True
                        SetDisplaySettings("FlashAlert")

                        'Set caption of alert window
                        capItemTitle.Text = GetTitle(xmlAlertItem)

                        'Adjust the size of the window to a new item if needed
                        AdjustAlertSize()

                        'Set tooltip if descriptive text is available
                        Dim newTip As String
                        newTip = xmlAlertItem.SelectSingleNode("Description").InnerText
                        newTip = PlainText(newTip)
                        newTip = WrapText(newTip, 80, 5)
                        If newTip <> "" Then
                            ToolTip.SetToolTip(Me.capItemTitle, "From channel: " & xmlAlertChannel.Attributes("Title").Value.Replace("&", "&&&") & vbCrLf & newTip.Replace("&", "&&&"))
                            ToolTip.SetToolTip(Me, "From channel: " & xmlAlertChannel.Attributes("Title").Value.Replace("&", "&&&") & vbCrLf & newTip.Replace("&", "&&&"))
                        Else
                            ToolTip.SetToolTip(Me.capItemTitle, "From channel: " & xmlAlertChannel.Attributes("Title").Value.Replace("&", "&&&"))
                            ToolTip.SetToolTip(Me, "From channel: " & xmlAlertChannel.Attributes("Title").Value.Replace("&", "&&&"))
                        End If

                        'Remove all flash alert nodes for this item
                        Do Until xmlAlertItem.SelectSingleNode("Alert") Is Nothing
                            ' All markers are removed, so duplicates do not bring the same item
                            ' back.
                            xmlAlertItem.RemoveChild(xmlAlertItem.SelectSingleNode("Alert"))
                        Loop

                        'Remember this item so that summary alerts skip it
                        ReDim Preserve flashItems(numberOfFlashItems)
                        flashItems(numberOfFlashItems) = xmlChan.Attributes("Title").Value & "/@/" & xmlItem.SelectSingleNode("Title").InnerText
                        numberOfFlashItems += 1

                        ' Must follow AdjustAlertSize, because the start and end positions are
                        ' computed from the final Width and Height.
                        SetDisplayStartAndEnd()

                        'Make sound if the alert sound is allowed
                        If Not SuppressAlertSound Then
                            ' "1" plays the system beep and "2" plays the configured sound file.
                            ' Any other value stays silent.
                            If xmlSettings.DocumentElement.SelectSingleNode("BeepOnAlert").InnerText = "1" Then
                                Beep()
                            ElseIf xmlSettings.DocumentElement.SelectSingleNode("BeepOnAlert").InnerText = "2" Then
                                AlertBeep(xmlSettings.DocumentElement.SelectSingleNode("SoundFile").InnerText)
                            End If
                        End If

                        Return True
                    End If
                End If
            Next
        Next

        'Then see if there's a weather item to deal with...
        For Each xmlLocation In xmlSettings.DocumentElement.SelectSingleNode("Weather").ChildNodes
            If xmlLocation.SelectSingleNode("Alert") IsNot Nothing Then
                'Disable track/ignore buttons for weather alerts
                btnIgnore.Enabled = False
                btnTrack.Enabled = False

                'There's a weather update to be alerted
                xmlAlertItem = xmlLocation
                alertIsFlash = False

                'Configure look of alert
                capItemTitle.AutoSize = True
                SetDisplaySettings("NormalAlert")

                'Set caption of alert window
                capItemTitle.Text = Replace("Weather update for " & xmlLocation.SelectSingleNode("loc/dnam").InnerText, "&", "&&")

                'Adjust the size of the window to a new item if needed
                AdjustAlertSize()

                'Set a generic tooltip
                ToolTip.SetToolTip(Me.capItemTitle, "Weather update")
                ToolTip.SetToolTip(Me, "Weather update")

                'Remove all alert nodes for this weather location node
                Do Until xmlAlertItem.SelectSingleNode("Alert") Is Nothing
                    xmlAlertItem.RemoveChild(xmlAlertItem.SelectSingleNode("Alert"))
                Loop

                SetDisplayStartAndEnd()

                'Make sound if the alert sound is allowed
                If Not SuppressAlertSound Then
                    If xmlSettings.DocumentElement.SelectSingleNode("BeepOnAlert").InnerText = "1" Then
                        Beep()
                    ElseIf xmlSettings.DocumentElement.SelectSingleNode("BeepOnAlert").InnerText = "2" Then
                        AlertBeep(xmlSettings.DocumentElement.SelectSingleNode("SoundFile").InnerText)
                    End If
                End If

                Return True
            End If
        Next

        'Configure look of summary alert
        capItemTitle.AutoSize = True
        SetDisplaySettings("NormalAlert")

        'Find out how high one line of item title is so we can work out how many different alert items can be displayed
        lineHeight = capItemTitle.Height
        Dim workingScreen As System.Drawing.Rectangle
        workingScreen = Screen.GetWorkingArea(Me)
        'Allow for the alert margins and the size of the window border when working out how many items fit on the screen
        numberOfNodes = CInt(Fix((workingScreen.Height - 14 + 16 - 64 - vistaBorderWidth - (alertMargin * 2)) / (lineHeight - 3.5)) - 1)
        capItemTitle.AutoSize = False

        'Update xmlAlert with next list of items that needs to be alerted
        For Each xmlChan In xmlSettings.DocumentElement.SelectSingleNode("Channels").ChildNodes
            ' A summary alert is a channel-level Alert. It lists the channel's New or Change items
            ' that have no Enclosure and were not already flashed.
            If xmlChan.SelectSingleNode("Alert") IsNot Nothing Then
                'There is a channel with items to be alerted
                counter = 0
                For Each xmlItem In xmlChan.SelectSingleNode("Items").ChildNodes
                    If xmlItem.SelectSingleNode("Status").InnerText = "New" OrElse xmlItem.SelectSingleNode("Status").InnerText = "Change" Then
                        If xmlItem.SelectSingleNode("Enclosure") Is Nothing Then
                            'Check to see if this item has been dealt with as part of a flash alert for this channel
                            itemInSet = False
                            For i = 0 To numberOfFlashItems - 1
                                If flashItems(i) = xmlChan.Attributes("Title").Value & "/@/" & xmlItem.SelectSingleNode("Title").InnerText Then
                                    'Item is in the set
                                    itemInSet = True
                                    Exit For
                                End If
                            Next i
                            If Not itemInSet Then
                                counter += 1
                                If counter = 1 Then
                                    'If it's the first item that needs alerting in this channel...
                                    capItemTitle.Text = GetTitle(xmlItem)
                                    xmlAlertItem = xmlItem
                                ElseIf counter = numberOfNodes Then
                                    'If we've reached the limit on a single summary alert...
                                    capItemTitle.Text = capItemTitle.Text & vbCrLf & "More..."
                                    ' Jumps past the remaining items straight to the marker
                                    ' cleanup, so a truncated summary still removes the channel's
                                    ' Alert nodes.
                                    GoTo FlagItemDone
                                Else
                                    capItemTitle.Text += vbCrLf & GetTitle(xmlItem)
                                End If
                            End If
                        End If
                    End If
                Next xmlItem

                'Remove all summary alert nodes for this channel node
FlagItemDone:
                ' This runs even when counter is 0. A channel whose new items were all flashed
                ' already, are downloads, or are not New or Change loses its summary marker
                ' without showing anything, and the scan moves on to the next channel.
                Do Until xmlChan.SelectSingleNode("Alert") Is Nothing
                    xmlChan.RemoveChild(xmlChan.SelectSingleNode("Alert"))
                Loop

                If counter > 0 Then
                    'There's an item in the channel to be alerted
                    'Adjust the size of the window to a new item if needed
                    capItemTitle.AutoSize = True
                    ' Capture the natural width, then turn AutoSize off so the explicit Height set
                    ' below is kept.
                    newWidth = capItemTitle.Width
                    capItemTitle.AutoSize = False
                    capItemTitle.Width = newWidth

                    ' With a single item, xmlAlertItem is that item and the buttons act on it
                    ' alone. With several, the line breaks in the caption tell the handlers to act
                    ' on the whole channel.
                    If counter = 1 Then
                        'Set tooltip for summary window if the one and only item has descriptive text available
                        Dim newTip As String
                        newTip = xmlAlertItem.SelectSingleNode("Description").InnerText
                        newTip = PlainText(newTip)
                        newTip = WrapText(newTip, 80, 5)
                        If newTip <> "" Then
                            ToolTip.SetToolTip(Me.capItemTitle, "From channel: " & xmlChan.Attributes("Title").Value.Replace("&", "&&&") & vbCrLf & newTip.Replace("&", "&&&"))
                            ToolTip.SetToolTip(Me, "From channel: " & xmlChan.Attributes("Title").Value.Replace("&", "&&&") & vbCrLf & newTip.Replace("&", "&&&"))
                        Else
                            ToolTip.SetToolTip(Me.capItemTitle, "From channel: " & xmlChan.Attributes("Title").Value.Replace("&", "&&&"))
                            ToolTip.SetToolTip(Me, "From channel: " & xmlChan.Attributes("Title").Value.Replace("&", "&&&"))
                        End If
                    Else
                        'Set generic tooltip for summary window
                        ToolTip.SetToolTip(Me.capItemTitle, "From channel: " & xmlChan.Attributes("Title").Value.Replace("&", "&&&"))
                        ToolTip.SetToolTip(Me, "From channel: " & xmlChan.Attributes("Title").Value.Replace("&", "&&&"))
                    End If

                    'Make the window high enough
                    newHeight = CInt(lineHeight * counter - counter * 3.5 + 14)
                    capItemTitle.Height = newHeight
                    'and from there, adjust the width, xposition, yposition and height of the whole alert window
                    AdjustAlertSize()

                    xmlAlertChannel = xmlChan
                    alertIsFlash = False

                    'For a summary alert, set how it's going to animate
                    SetDisplayStartAndEnd()

                    'Make sound if the alert sound is allowed
                    If Not SuppressAlertSound Then
                        If xmlSettings.DocumentElement.SelectSingleNode("BeepOnAlert").InnerText = "1" Then
                            Beep()
                        ElseIf xmlSettings.DocumentElement.SelectSingleNode("BeepOnAlert").InnerText = "2" Then
                            AlertBeep(xmlSettings.DocumentElement.SelectSingleNode("SoundFile").InnerText)
                        End If
                    End If

                    Return True
                End If
            End If
        Next xmlChan

        'Then see if there's a download to deal with...
        For Each xmlChan In xmlSettings.DocumentElement.SelectSingleNode("Channels").ChildNodes
            For Each xmlItem In xmlChan.SelectSingleNode("Items").ChildNodes
                ' A download alert is an item-level Alert on an item with an Enclosure.
                If xmlItem.SelectSingleNode("Alert") IsNot Nothing Then
                    If xmlItem.SelectSingleNode("Enclosure") IsNot Nothing Then
                        If xmlChan.SelectSingleNode("SuppressDownloadAlerts") Is Nothing Then
                            'This is a download alert item, or a problem report
                            xmlAlertChannel = xmlChan
                            xmlAlertItem = xmlItem
                            alertIsFlash = False

                            'Configure look of alert
                            capItemTitle.AutoSize = True
                            SetDisplaySettings("DownloadAlert")

                            'Set caption of alert window
                            Dim newTitle As String
                            newTitle = xmlItem.SelectSingleNode("Enclosure").Attributes("URL").Value
                            'Shorten the title if it contains a path or the name of a web page
                            For i = Len(newTitle) - 2 To 0 Step -1
                                If newTitle.Substring(i, 1) = "/" Or newTitle.Substring(i, 1) = "\" Then
                                    newTitle = newTitle.Substring(i + 1)
                                    Exit For
                                End If
                            Next
                            newTitle = " (" & newTitle & ")"
                            ' There are three download states. No Download node means not yet
                            ' fetched (Queue). A Download node without Problem means fetched
                            ' (Open, Move, Copy). A Problem node means the download failed
                            ' (Retry).
                            If xmlItem.SelectSingleNode("Download") Is Nothing Then
                                capItemTitle.Text = GetTitle(xmlAlertItem) & newTitle.Replace("&", "&&")
                                btnTrack.Text = "Queue"
                            ElseIf xmlItem.SelectSingleNode("Download").SelectSingleNode("Problem") Is Nothing Then
                                capItemTitle.Text = GetTitle(xmlAlertItem) & newTitle.Replace("&", "&&")
                                btnShow.Text = "Open"
                                btnTrack.Text = "Move"
                                btnIgnore.Text = "Copy"
                            Else
                                'There's a problem
                                capItemTitle.Text = "Problem with: " & GetTitle(xmlAlertItem) & newTitle.Replace("&", "&&")
                                btnTrack.Text = "Retry"
                                btnTrack.Enabled = True
                                btnIgnore.Enabled = True
                            End If

                            'Set tooltip if descriptive text is available
                            Dim newTip As String
                            newTip = xmlAlertItem.SelectSingleNode("Description").InnerText
                            newTip = PlainText(newTip)
                            newTip = WrapText(newTip, 80, 5)
                            If newTip <> "" Then
                                ToolTip.SetToolTip(Me.capItemTitle, "From channel: " & xmlAlertChannel.Attributes("Title").Value.Replace("&", "&&&") & vbCrLf & newTip.Replace("&", "&&&"))
                                ToolTip.SetToolTip(Me, "From channel: " & xmlAlertChannel.Attributes("Title").Value.Replace("&", "&&&") & vbCrLf & newTip.Replace("&", "&&&"))
                            Else
                                ToolTip.SetToolTip(Me.capItemTitle, "From channel: " & xmlAlertChannel.Attributes("Title").Value.Replace("&", "&&&"))
                                ToolTip.SetToolTip(Me, "From channel: " & xmlAlertChannel.Attributes("Title").Value.Replace("&", "&&&"))
                            End If

                            'Set up the button options
                            btnNotNow.Text = "Not now"

                            'Adjust the size of the window to a new item if needed
                            AdjustAlertSize()

                            SetDisplayStartAndEnd()

                            'Remove all alert nodes for this item node
                            Do Until xmlAlertItem.SelectSingleNode("Alert") Is Nothing
                                xmlAlertItem.RemoveChild(xmlAlertItem.SelectSingleNode("Alert"))
                            Loop

                            'Make sound if the alert sound is allowed
                            If Not SuppressAlertSound Then
                                If xmlSettings.DocumentElement.SelectSingleNode("BeepOnAlert").InnerText = "1" Then
                                    Beep()
                                ElseIf xmlSettings.DocumentElement.SelectSingleNode("BeepOnAlert").InnerText = "2" Then
                                    AlertBeep(xmlSettings.DocumentElement.SelectSingleNode("SoundFile").InnerText)
                                End If
                            End If

                            Return True
                        Else
                            'The channel suppresses download alerts, so remove all the alerts for this download
                            Do Until xmlItem.SelectSingleNode("Alert") Is Nothing
                                xmlItem.RemoveChild(xmlItem.SelectSingleNode("Alert"))
                            Loop
                        End If
                    End If
                End If
            Next
        Next xmlChan

        Return False
    End Function

    ''' <summary>
    ''' Only ever enlarges the window. Height grows by however far the caption bottom, plus a bottom
    ''' margin equal to its top, reaches past the buttons' top. A caption at Top 8 with Height 40
    ''' against buttons at 32 gives 40 + 16 - 32 = 24 extra pixels, and the bottom-anchored buttons
    ''' move down with it. Shrinking happens in capItemTitle_Resize, which resets Width and Height
    ''' whenever the caption changes size.
    ''' </summary>
    Public Sub AdjustAlertSize()
        Dim extraHeight As Integer
        extraHeight = capItemTitle.Height + capItemTitle.Top * 2 - btnIgnore.Top
        If extraHeight > 0 Then
            Me.Height = Me.Height + extraHeight
        End If
        ' The buttons are anchored right, so a narrow window pushes Snooze leftwards. This keeps
        ' its left edge at least as far in as the caption's top margin.
        If btnSnooze.Left < capItemTitle.Top Then
            Me.Width = Me.Width + (capItemTitle.Top - btnSnooze.Left)
        End If
        ' The width must hold the caption with equal left and right margins, plus any tool-window
        ' border measured in SetDisplaySettings.
        If Me.Width - vistaBorderWidth < capItemTitle.Left * 2 + capItemTitle.Width Then
            Me.Width = CInt(capItemTitle.Left * 2 + capItemTitle.Width + vistaBorderWidth)
        End If
    End Sub

    ''' <summary>
    ''' Reads Font, FontBold, FontItalic, FontSize, WindowColour, TextColour and Opacity under the
    ''' DisplayType node. Only the Opacity read is guarded, so the other nodes must exist and the
    ''' converted ones must be numeric.
    ''' </summary>
    Public Sub SetDisplaySettings(ByVal DisplayType As String)
        'Sets the form properties for a given DisplayType

        'Reset the floating point control word, which avoids a System.ArithmeticException in very rare instances
        FixFPU()

        'Build font for caption
        Dim theFontFamily As New System.Drawing.FontFamily(xmlSettings.DocumentElement.SelectSingleNode(DisplayType).SelectSingleNode("Font").InnerText)
        Dim theFontStyle As Integer
        If xmlSettings.DocumentElement.SelectSingleNode(DisplayType).SelectSingleNode("FontBold").InnerText = "1" Then
            ' Bold and Italic are separate flag bits, so adding them is the same as combining them
            ' with Or.
            theFontStyle += FontStyle.Bold
        End If
        If xmlSettings.DocumentElement.SelectSingleNode(DisplayType).SelectSingleNode("FontItalic").InnerText = "1" Then
            theFontStyle += FontStyle.Italic
        End If
        ' Val gives 0 for text that isn't a number, and the Font constructor throws for a size of
        ' 0.
        Dim theFont As New System.Drawing.Font(theFontFamily, CSng(Val(xmlSettings.DocumentElement.SelectSingleNode(DisplayType).SelectSingleNode("FontSize").InnerText)), CType(theFontStyle, FontStyle), System.Drawing.GraphicsUnit.Point)
        capItemTitle.Font = theFont

        ' The settings hold the colour without an alpha byte, and adding &HFF000000 (the Integer
        ' -16777216) makes it fully opaque. For example 16777215 + &HFF000000 = -1, which FromArgb
        ' reads as opaque white. Values of &H1000000 or more would carry into the alpha byte.
        Me.BackColor = System.Drawing.Color.FromArgb(CType(xmlSettings.DocumentElement.SelectSingleNode(DisplayType).SelectSingleNode("WindowColour").InnerText, Integer) + &HFF000000)
        Me.ForeColor = System.Drawing.Color.FromArgb(CType(xmlSettings.DocumentElement.SelectSingleNode(DisplayType).SelectSingleNode("TextColour").InnerText, Integer) + &HFF000000)

        capItemTitle.BackColor = Me.BackColor
        capItemTitle.ForeColor = Me.ForeColor
        btnIgnore.ForeColor = Me.ForeColor
        btnNotNow.ForeColor = Me.ForeColor
        btnShow.ForeColor = Me.ForeColor
        btnTrack.ForeColor = Me.ForeColor
        Try
            ' The setting is a percentage, e.g. 85 becomes 0.85. If it can't be read the previous
            ' opacity stays, or the window is made fully opaque when no opacity was set yet.
            Me.Opacity = CType(xmlSettings.DocumentElement.SelectSingleNode(DisplayType).SelectSingleNode("Opacity").InnerText, Integer) / 100
        Catch eX As Exception
            'Lousy settings file...
            If Me.Opacity = 0 Then
                Me.Opacity = 1
            End If
        End Try

        'If this is the first alert and the OS is Vista or above, then switch to a tool window border,
        'but only once
        If firstAlertUnderVista AndAlso Environment.OSVersion.Version.Major >= 6 Then
            If Not disableVista3D Then
                'Set the border
                Me.Text = ""
                Dim originalHeight As Long
                originalHeight = Me.Height
                FormBorderStyle = Windows.Forms.FormBorderStyle.SizableToolWindow
                ' The growth in Height after the border change is taken as the border's size. For
                ' example, 64 before and 90 after gives 26.
                vistaBorderWidth = Me.Height - originalHeight
                'The window border replaces the Panels, so make the Panels invisible
                Panel1.Visible = False
                Panel2.Visible = False
                Panel3.Visible = False
                Panel4.Visible = False
                Panel5.Visible = False
                Panel6.Visible = False
                Panel7.Visible = False
                Panel8.Visible = False
            End If

            'Set button fonts so alert looks better under Vista
            Try
                Dim myFont As Font = New Font _
               ("Segoe UI", btnIgnore.Font.Size, btnIgnore.Font.Style)
                btnIgnore.Font = myFont
                btnNotNow.Font = myFont
                btnShow.Font = myFont
                btnSnooze.Font = myFont
                btnTrack.Font = myFont
            Catch ex As Exception
                'Keep the existing fonts if this font can't be set
            End Try

            ' Cleared even when disableVista3D is set, so the check is not repeated.
            firstAlertUnderVista = False
        End If
    End Sub

    ''' <summary>
    ''' AlertPosition 1 is top left, 2 top right, 3 bottom left, and anything else bottom right. A
    ''' non-numeric value makes CInt throw. The window starts just outside the screen bounds and
    ''' comes to rest inside the working area, alertMargin from its edges, which keeps it clear of
    ''' the taskbar. This uses the current Width and Height, so call it after sizing.
    ''' </summary>
    Public Sub SetDisplayStartAndEnd()
        'Sets the location and start point of the form based on the alert position in the settings file

        Select Case CInt(xmlSettings.DocumentElement.SelectSingleNode("AlertPosition").InnerText)

            Case 1
                'Top left corner of the screen
                destinationLeft = Screen.GetWorkingArea(Me).Left + alertMargin
                Me.Left = Screen.GetBounds(Me).Left - Me.Width
                destinationTop = Screen.GetWorkingArea(Me).Top + alertMargin
                Me.Top = Screen.GetBounds(Me).Top - Me.Height

            Case 2
                'Top right corner of the screen
                destinationLeft = Screen.GetWorkingArea(Me).Left + Screen.GetWorkingArea(Me).Width - Me.Width - alertMargin
                Me.Left = Screen.GetBounds(Me).Left + Screen.GetWorkingArea(Me).Width
                destinationTop = Screen.GetWorkingArea(Me).Top + alertMargin
                Me.Top = Screen.GetBounds(Me).Top - Me.Height

            Case 3
                'Bottom left corner of the screen
                destinationLeft = Screen.GetWorkingArea(Me).Left + alertMargin
                Me.Left = Screen.GetBounds(Me).Left - Me.Width
                destinationTop = Screen.GetWorkingArea(Me).Top + Screen.GetWorkingArea(Me).Height - Me.Height - alertMargin
                Me.Top = Screen.GetBounds(Me).Top + Screen.GetWorkingArea(Me).Height

            Case Else
                'Bottom right corner of the screen
                destinationLeft = Screen.GetWorkingArea(Me).Left + Screen.GetWorkingArea(Me).Width - Me.Width - alertMargin
                Me.Left = Screen.GetBounds(Me).Left + Screen.GetWorkingArea(Me).Width
                destinationTop = Screen.GetWorkingArea(Me).Top + Screen.GetWorkingArea(Me).Height - Me.Height - alertMargin
                Me.Top = Screen.GetBounds(Me).Top + Screen.GetWorkingArea(Me).Height

        End Select
    End Sub

    ''' <summary>
    ''' The mode comes from the caption GetNextAlert gave the button: Queue, Retry, Move, otherwise
    ''' Track. Renaming those captions changes what the button does.
    ''' </summary>
    Private Sub btnTrack_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnTrack.Click
        Dim xmlItem As Xml.XmlNode, xmlAlert As Xml.XmlNode
        If btnTrack.Text = "Queue" Then
            'Initialise a forced download for the associated item
            If xmlAlertItem.SelectSingleNode("Force") Is Nothing Then
                xmlAlert = xmlSettings.CreateElement("Force")
                xmlAlertItem.AppendChild(xmlAlert)
            End If
        ElseIf btnTrack.Text = "Retry" Then
            'Initialise a forced re-download for the associated item
            If xmlAlertItem.SelectSingleNode("Download") IsNot Nothing Then
                ' Removing the Download record and adding Force puts the item back as not
                ' downloaded with a download requested. Setting Status to Track keeps it out of
                ' New and Change.
                xmlAlertItem.RemoveChild(xmlAlertItem.SelectSingleNode("Download"))
            End If
            If xmlAlertItem.SelectSingleNode("Force") Is Nothing Then
                xmlAlert = xmlSettings.CreateElement("Force")
                xmlAlertItem.AppendChild(xmlAlert)
            End If
            If xmlAlertItem.SelectSingleNode("Status").InnerText <> "Track" Then
                xmlAlertItem.SelectSingleNode("Status").InnerText = "Track"
            End If
        ElseIf btnTrack.Text = "Move" Then
            'Move the file from where it's been downloaded to where the user would like to put it
            If xmlAlertItem.SelectSingleNode("Download/FullFileName") IsNot Nothing Then
                If System.IO.File.Exists(xmlAlertItem.SelectSingleNode("Download/FullFileName").InnerText) Then
                    Dim oldFileInfo As System.IO.FileInfo = New System.IO.FileInfo(xmlAlertItem.SelectSingleNode("Download/FullFileName").InnerText)
                    With dlgSaveFile
                        'Sets the default file extension (this replaces a filter mask)
                        If oldFileInfo.Extension <> "" Then
                            .DefaultExt = oldFileInfo.Extension
                            .AddExtension = True
                        End If
                        .InitialDirectory = oldFileInfo.DirectoryName
                        .FileName = oldFileInfo.Name
                        .Title = "Move downloaded file"
                        ' The comparison ignores case because Windows paths do. Without it,
                        ' choosing the same file in a different case would reach the Delete below
                        ' and remove the only copy.
                        If .ShowDialog = DialogResult.OK _
                          AndAlso .FileName.ToLower <> oldFileInfo.FullName.ToLower Then
                            Try
                                Dim NewFileInfo As System.IO.FileInfo = New System.IO.FileInfo(.FileName)
                                ' File.Move throws if the target exists, so an existing target is
                                ' deleted first. The save dialog is where the user confirms
                                ' replacing it.
                                If NewFileInfo.Exists Then
                                    NewFileInfo.Delete()
                                End If
                                System.IO.File.Move(oldFileInfo.FullName, NewFileInfo.FullName)
                                ' The settings are updated only after the move succeeded, so a
                                ' failed move leaves the recorded path pointing at the original
                                ' file.
                                xmlAlertItem.SelectSingleNode("Download/FullFileName").InnerText = NewFileInfo.FullName
                                xmlAlertItem.SelectSingleNode("Download/FileName").InnerText = NewFileInfo.Name
                            Catch ex As Exception
                                MessageBox.Show("Unable to move the file." & vbCrLf _
                                               & "Problem is: " & ex.Message, "Unable to move", _
                                               MessageBoxButtons.OK, MessageBoxIcon.Error)
                            End Try
                        End If
                    End With
                Else
                    MessageBox.Show("The file is no longer available for moving", "Can't move", _
                                   MessageBoxButtons.OK, MessageBoxIcon.Error)
                End If
            Else
                'No file is available for moving
                MessageBox.Show("The file is no longer available for moving", "Can't move", _
                               MessageBoxButtons.OK, MessageBoxIcon.Error)
            End If
        ElseIf alertIsFlash Or InStr(capItemTitle.Text, vbCrLf) = 0 Then
            'Sets this items to status of "Track" from "New" or "Change", meaning "leave as is", makes alerts go away or not appear at all
            If xmlAlertItem.SelectSingleNode("Status").InnerText <> "Track" Then
                xmlAlertItem.SelectSingleNode("Status").InnerText = "Track"
            End If

            'Remove alert notifier from channel if item is the last item that needs alerting
            If xmlAlertChannel.SelectSingleNode("New") IsNot Nothing Then
                Dim itemFound As Boolean = False
                For Each xmlItem In xmlAlertChannel.SelectSingleNode("Items").ChildNodes
                    If xmlItem.SelectSingleNode("Status").InnerText = "New" OrElse xmlItem.SelectSingleNode("Status").InnerText = "Change" Then
                        itemFound = True
                        Exit For
                    End If
                Next
                If Not itemFound Then
                    'No other unalerted items in this list
                    xmlAlertChannel.RemoveChild(xmlAlertChannel.SelectSingleNode("New"))
                    initForm.SetTrayIcon()
                End If
            End If
        Else
            'Change all items in channel back to "Track"
            For Each xmlItem In xmlAlertChannel.SelectSingleNode("Items").ChildNodes
                ' A missing Status is created as Track so the read below cannot fail, and such
                ' items stay as Track.
                If xmlItem.SelectSingleNode("Status") Is Nothing Then
                    xmlAlert = xmlSettings.CreateElement("Status")
                    xmlAlert.InnerText = "Track"
                    xmlItem.AppendChild(xmlAlert)
                End If
                If xmlItem.SelectSingleNode("Status").InnerText = "New" OrElse xmlItem.SelectSingleNode("Status").InnerText = "Change" Then
                    xmlItem.SelectSingleNode("Status").InnerText = "Track"
                End If
            Next xmlItem

            'Remove alert notifier from channel
            If xmlAlertChannel.SelectSingleNode("New") IsNot Nothing Then
                xmlAlertChannel.RemoveChild(xmlAlertChannel.SelectSingleNode("New"))
                initForm.SetTrayIcon()
            End If
        End If

        'Update main window if needed
        If mainShowing Then
            If mainForm.MainTab.SelectedIndex = 0 Then
                RefreshTreeView(mainForm.TreeView, True)
            ElseIf mainForm.MainTab.SelectedIndex = 1 Then
                RefreshCatTreeView(mainForm.CatTreeView, True)
            End If
        End If

        'Get next new item for alerting
        If GetNextAlert(True) Then
            Me.Visible = True
            ticks2Go = 50
            ' The main window is not activated after this slide, so focus stays where it is.
            activateMainAfterReveal = False
            dspTimer.Enabled = True
        Else
            alertShowing = False
            Me.Hide()
        End If
    End Sub

    Private Sub btnIgnore_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnIgnore.Click
        Dim xmlItem As Xml.XmlNode, xmlAlert As Xml.XmlNode

        ' Weather alerts skip straight to the next alert.
        If xmlAlertItem.Name <> "Location" Then
            If btnIgnore.Text = "Copy" Then
                'Copy a file to a given location
                If xmlAlertItem.SelectSingleNode("Download/FullFileName") IsNot Nothing Then
                    If System.IO.File.Exists(xmlAlertItem.SelectSingleNode("Download/FullFileName").InnerText) Then
                        'The file is still there
                        'Ask the user where he'd like to put his copy of the file
                        If dlgFolderBrowser.ShowDialog = DialogResult.OK Then
                            Dim FolderName As String
                            FolderName = dlgFolderBrowser.SelectedPath
                            'Do the copy (overwrite if necessary)
                            Try
                                ' The copy keeps the recorded file name and overwrites a file of
                                ' that name in the chosen folder.
                                System.IO.File.Copy(xmlAlertItem.SelectSingleNode("Download/FullFileName").InnerText, System.IO.Path.Combine(FolderName, xmlAlertItem.SelectSingleNode("Download/FileName").InnerText), True)
                            Catch ex As Exception
                                MessageBox.Show("Unable to copy the file." & vbCrLf _
                                               & "Problem is: " & ex.Message, "Unable to copy", _
                                               MessageBoxButtons.OK, MessageBoxIcon.Error)
                            End Try
                        End If
                    Else
                        'No file is available for copying
                        MessageBox.Show("The file is no longer available for copying", "Can't copy", _
                                       MessageBoxButtons.OK, MessageBoxIcon.Error)
                    End If
                Else
                    'No file is available for copying
                    MessageBox.Show("The file is no longer available for copying", "Can't copy", _
                                   MessageBoxButtons.OK, MessageBoxIcon.Error)
                End If
            Else
                If alertIsFlash Or InStr(capItemTitle.Text, vbCrLf) = 0 Then
                    'Sets this item to status of "Ignore" from "New" or "Change", meaning ignores further updates or even ignores it from the word go, and
                    'doesn't show it unless it is download item (in which case it could show "Ignore" in red to get rid of the download after been downloaded)
                    If xmlAlertItem.SelectSingleNode("Status").InnerText <> "Ignore" Then
                        xmlAlertItem.SelectSingleNode("Status").InnerText = "Ignore"
                    End If

                    'Remove alert notifier from channel if item is the last item that needs alerting
                    If xmlAlertChannel.SelectSingleNode("New") IsNot Nothing Then
                        Dim itemFound As Boolean = False
                        For Each xmlItem In xmlAlertChannel.SelectSingleNode("Items").ChildNodes
                            If xmlItem.SelectSingleNode("Status").InnerText = "New" OrElse xmlItem.SelectSingleNode("Status").InnerText = "Change" Then
                                itemFound = True
                                Exit For
                            End If
                        Next

                        If Not itemFound Then
                            'No other unalerted items in this list
                            xmlAlertChannel.RemoveChild(xmlAlertChannel.SelectSingleNode("New"))
                            initForm.SetTrayIcon()
                        End If
                    End If

                    'Mark the download of a download item as dropped
                    If xmlAlertItem.SelectSingleNode("Enclosure") IsNot Nothing Then
                        'If the Download node is missing, add that node
                        If xmlAlertItem.SelectSingleNode("Download") Is Nothing Then
                            xmlAlert = xmlSettings.CreateElement("Download")
                            xmlAlertItem.AppendChild(xmlAlert)
                        End If
                        'If the Drop node is missing, add that node
                        If xmlAlertItem.SelectSingleNode("Download").SelectSingleNode("Drop") Is Nothing Then
                            xmlAlert = xmlSettings.CreateElement("Drop")
                            xmlAlertItem.SelectSingleNode("Download").AppendChild(xmlAlert)
                        End If
                        'And if the Problem node is there then remove it
                        If xmlAlertItem.SelectSingleNode("Download").SelectSingleNode("Problem") IsNot Nothing Then
                            xmlAlertItem.SelectSingleNode("Download").RemoveChild(xmlAlertItem.SelectSingleNode("Download").SelectSingleNode("Problem"))
                        End If
                    End If
                Else
                    'Change all new or changed items in channel to "Ignore"
                    For Each xmlItem In xmlAlertChannel.SelectSingleNode("Items").ChildNodes
                        ' As in btnTrack_Click, a missing Status becomes Track, so those items are
                        ' not turned into Ignore.
                        If xmlItem.SelectSingleNode("Status") Is Nothing Then
                            xmlAlert = xmlSettings.CreateElement("Status")
                            xmlAlert.InnerText = "Track"
                            xmlItem.AppendChild(xmlAlert)
                        End If
                        If xmlItem.SelectSingleNode("Status").InnerText = "New" OrElse xmlItem.SelectSingleNode("Status").InnerText = "Change" Then
                            xmlItem.SelectSingleNode("Status").InnerText = "Ignore"
                        End If
                    Next xmlItem

                    'Remove alert notifier from channel
                    If xmlAlertChannel.SelectSingleNode("New") IsNot Nothing Then
                        xmlAlertChannel.RemoveChild(xmlAlertChannel.SelectSingleNode("New"))
                        initForm.SetTrayIcon()
                    End If
                End If

                'Update main window if needed
                If mainShowing Then
                    If mainForm.MainTab.SelectedIndex = 0 Then
                        RefreshTreeView(mainForm.TreeView, True)
                    ElseIf mainForm.MainTab.SelectedIndex = 1 Then
                        RefreshCatTreeView(mainForm.CatTreeView, True)
                    End If
                End If
            End If
        End If

        'Get next new item for alerting
        If GetNextAlert(True) Then
            Me.Visible = True
            ticks2Go = 50
            activateMainAfterReveal = False
            dspTimer.Enabled = True
        Else
            alertShowing = False
            Me.Hide()
        End If
    End Sub

    Private Sub btnShow_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnShow.Click
        Dim treeRootNodes As Windows.Forms.TreeNodeCollection

        'If item is a download, open it if it's been downloaded
        If btnShow.Text = "Open" Then
            If xmlAlertItem.SelectSingleNode("Download/FullFileName") IsNot Nothing Then
                If System.IO.File.Exists(xmlAlertItem.SelectSingleNode("Download/FullFileName").InnerText) Then
                    RunEnclosure(xmlAlertItem.SelectSingleNode("Download/FullFileName").InnerText)
                Else
                    'No file is available for opening
                    MessageBox.Show("The file is no longer available for opening", "Can't open", _
                                   MessageBoxButtons.OK, MessageBoxIcon.Error)
                End If
            Else
                'No file is available for opening
                MessageBox.Show("The file is no longer available for opening", "Can't open", _
                               MessageBoxButtons.OK, MessageBoxIcon.Error)
            End If
        Else
            If xmlAlertItem.Name = "Location" Then
                'Make main window visible with an open tab showing the appropriate weather data
                'No need to refresh tree view as it can't change

                'Now make sure the main app is showing
                If mainShowing Then
                    mainForm.Visible = True
                Else
                    mainForm = New frmMain
                    mainShowing = True
                    mainForm.Show()
                End If

                'Show the weather report and ensure that the weather tab is showing
                mainForm.ShowWeather(xmlAlertItem)
                ' The weather tab is expected at index 2.
                mainForm.MainTab.SelectedTab = mainForm.MainTab.TabPages(2)
                If Not useExternalBrowser Then
                    mainForm.Activate()
                    mainForm.Browser.Focus()
                End If
            Else
                'Make main window visible with appropriate channel highlighted
                If mainShowing Then
                    'Update tree view if needed
                    If mainForm.MainTab.SelectedIndex = 0 Then
                        RefreshTreeView(mainForm.TreeView, False)
                    ElseIf mainForm.MainTab.SelectedIndex = 1 Then
                        RefreshCatTreeView(mainForm.CatTreeView, False)
                    End If

                    mainForm.Visible = True
                Else
                    mainForm = New frmMain
                    mainShowing = True
                    mainForm.Show()
                End If
                If OnTheNet() Then
                    'Reveal link in active window if there's a link and if the alert is for a whole item
                    If alertIsFlash OrElse InStr(capItemTitle.Text, vbCrLf) = 0 Then
                        If xmlAlertItem.SelectSingleNode("Link") IsNot Nothing Then
                            If xmlAlertItem.SelectSingleNode("Link").InnerText <> "" Then
                                If useExternalBrowser Then
                                    Try
                                        Dim linkUri As New Uri(xmlAlertItem.SelectSingleNode("Link").InnerText)
                                        ' Process.Start passes the string to the shell, which
                                        ' would open any registered scheme or local program. Only
                                        ' http and https links are launched, and anything else
                                        ' goes to the error message below.
                                        If linkUri.Scheme <> Uri.UriSchemeHttp AndAlso linkUri.Scheme <> Uri.UriSchemeHttps Then
                                            Throw New UriFormatException("The link is not a web address.")
                                        End If
                                        System.Diagnostics.Process.Start(linkUri.AbsoluteUri)
                                    Catch ex As Exception
                                        MessageBox.Show("Problem opening the link given by the feed provider." & vbCrLf _
                                                       & "Problem is: " & ex.Message, "Link problem", _
                                                       MessageBoxButtons.OK, MessageBoxIcon.Error)
                                    End Try
                                Else
                                    mainForm.Browser.Navigate(xmlAlertItem.SelectSingleNode("Link").InnerText)
                                    mainForm.Activate()
                                    mainForm.Browser.Focus()
                                End If
                                ' Skips ShowChannel so the page just opened is not replaced.
                                GoTo HyperLinkFound
                            End If
                        End If
                    End If
                End If

                'Otherwise show channel with expanded descendant nodes
                mainForm.ShowChannel(xmlAlertChannel, False)
HyperLinkFound:

                '... expand appropriate parent tree node
                'The default action is to do nothing but expand the appropriate channel item in the treeview, which is done here
                Dim NodeFound As Boolean = False
                'Determine which treeview is useful...
                If mainForm.MainTab.SelectedIndex = 0 Then
                    treeRootNodes = mainForm.TreeView.Nodes
                ElseIf mainForm.MainTab.SelectedIndex = 1 Then
                    treeRootNodes = mainForm.CatTreeView.Nodes
                Else
                    ' Neither tree tab is selected, so the last tree tab used is brought back
                    ' before searching it.
                    mainForm.MainTab.SelectedIndex = lastTreeViewUsed
                    If lastTreeViewUsed = 0 Then
                        treeRootNodes = mainForm.TreeView.Nodes
                    Else
                        treeRootNodes = mainForm.CatTreeView.Nodes
                    End If
                End If
                ' Matches the channel by its plain, trimmed title at the top level or one level
                ' down, and expands the first match.
                For Each cTreeNode As TreeNode In treeRootNodes
                    If cTreeNode.Text = PlainText(Trim(xmlAlertChannel.Attributes("Title").Value)) Then
                        ' Found the item that we want to expand
                        cTreeNode.Expand()
                        NodeFound = True
                    Else
                        For Each cSubTreeNode As TreeNode In cTreeNode.Nodes
                            If cSubTreeNode.Text = PlainText(Trim(xmlAlertChannel.Attributes("Title").Value)) Then
                                ' Found the item that we want to expand
                                cTreeNode.Expand()
                                cSubTreeNode.Expand()
                                NodeFound = True
                                Exit For
                            End If
                        Next
                    End If
                    If NodeFound Then
                        Exit For
                    End If
                Next

                If Not useExternalBrowser Then
                    mainForm.Activate()
                    mainForm.Browser.Focus()
                End If
            End If
        End If

        'Get next new item for alerting
        If GetNextAlert(True) Then
            Me.Visible = True
            ticks2Go = 50
            ' Set so the main window is activated once the next alert has finished sliding in.
            activateMainAfterReveal = True
            dspTimer.Enabled = True
        Else
            alertShowing = False
            Me.Hide()
        End If
    End Sub

    Private Sub dspTimer_Tick(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles dspTimer.Tick
        ' The timer is off while a step runs and is turned back on only when more steps remain. So
        ' ticks never overlap, and the timer stops itself after the last step.
        dspTimer.Enabled = False
        ticks2Go -= 1
        If ticks2Go = 0 Then
            Me.Top = destinationTop
            Me.Left = destinationLeft
            Me.Refresh()
            If Not useExternalBrowser And activateMainAfterReveal And mainShowing Then
                mainForm.Activate()
            End If
        Else
            ' Each tick moves 1/(ticks2Go + 1) of the remaining distance, which gives equal steps.
            ' For 500 pixels over 50 ticks the first step is 500/50 = 10, then 490/49 = 10, and so
            ' on. CInt rounding can leave a few pixels, which the final tick removes by snapping
            ' to the destination.
            Me.Top = Me.Top + CInt((destinationTop - Me.Top) / (ticks2Go + 1))
            Me.Left = Me.Left + CInt((destinationLeft - Me.Left) / (ticks2Go + 1))
            dspTimer.Enabled = True
        End If
    End Sub

    ''' <summary>
    ''' _controlfp changes only the bits named in its second argument. Here that is &amp;H10, and
    ''' the first argument also has &amp;H10 set. So the call masks the invalid-operation
    ''' floating-point exception and leaves the rest of the control word as it was.
    ''' </summary>
    Private Sub FixFPU()
        _controlfp(_MCW_EW, _EM_INVALID)
    End Sub

    Private Sub frmNewsFlash_Load(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles MyBase.Load

    End Sub

End Class
