' A dialog for starting, changing or ending a snooze of the tray application. Preset radio buttons
' fill the minute spin box. The Snooze button turns that count into an absolute time in
' snoozeUntil and switches the tray icon to its off state. Cancel resets snoozeUntil to the
' current time and restores the icon through initForm.SetTrayIcon. On load the form sets its font,
' moves to a screen corner chosen by the AlertPosition setting, and fills its controls from the
' current snoozeUntil.
Option Explicit On 
Imports System
Imports System.Windows.Forms
Imports System.Drawing
Imports System.Environment
Imports System.IO
Imports System.Runtime.InteropServices
Imports Microsoft.Win32

Partial Public Class frmSnoozeUntil
    Inherits System.Windows.Forms.Form

#Region " Windows Form Designer generated code "

    Public Sub New()
        MyBase.New()

        'This call is required by the Windows Form Designer.
        InitializeComponent()

    End Sub

#End Region

    Private Sub rb30Minutes_CheckedChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles rb30Minutes.CheckedChanged
        If rb30Minutes.Checked Then
            nupdSnoozeMinutes.Value = 30
        End If
    End Sub

    Private Sub rb60Minutes_CheckedChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles rb60Minutes.CheckedChanged
        If rb60Minutes.Checked Then
            nupdSnoozeMinutes.Value = 60
        End If
    End Sub

    Private Sub rb90Minutes_CheckedChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles rb90Minutes.CheckedChanged
        If rb90Minutes.Checked Then
            nupdSnoozeMinutes.Value = 90
        End If
    End Sub

    Private Sub rb2Hours_CheckedChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles rb2Hours.CheckedChanged
        If rb2Hours.Checked Then
            nupdSnoozeMinutes.Value = 120
        End If
    End Sub

    Private Sub rb3Hours_CheckedChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles rb3Hours.CheckedChanged
        If rb3Hours.Checked Then
            nupdSnoozeMinutes.Value = 180
        End If
    End Sub

    ''' <summary>
    ''' The spin box is filled with the minutes left until midnight, with a floor of 5. For example,
    ''' at 22:00 it gets 120.
    ''' </summary>
    Private Sub rbToday_CheckedChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles rbToday.CheckedChanged
        If rbToday.Checked Then
            'Check first that there is at least 5 minutes left in today
            Dim timeLeftToday As New TimeSpan
            timeLeftToday = Today.AddDays(1).Subtract(Now())
            If timeLeftToday.TotalMinutes > 5 Then
                ' TotalMinutes is fractional, so the box receives a non-whole minute count.
                nupdSnoozeMinutes.Value = Today.AddDays(1).Subtract(Now()).TotalMinutes
            Else
                nupdSnoozeMinutes.Value = 5
            End If
        End If
    End Sub

    Private Sub btnSnooze_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnSnooze.Click

        'Take the number of minutes in the spin box and work out the time that will be after
        'this number of minutes
        If rbToday.Checked Then
            ' "Today" ends at exactly midnight rather than at the rounded spin box value, so any
            ' manual edit of the box is ignored here.
            snoozeUntil = Today.AddDays(1)
        Else
            ' Other choices count from the moment of the click. For example, 90 minutes at 14:10
            ' gives 15:40.
            snoozeUntil = Now().AddMinutes(nupdSnoozeMinutes.Value)
        End If

        initForm.NotifyIcon.Icon = initForm.RSSOffIcon
        initForm.NotifyIcon.Text = "RSS Aggregator is snoozing"

        DialogResult = DialogResult.OK
        Me.Close()
    End Sub

    Private Sub btnCancel_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnCancel.Click
        ' With snoozeUntil no later than Now, the next load takes the "Not currently snoozing"
        ' branch. This returns OK, the same result as Snooze, so the caller cannot tell the two
        ' apart by DialogResult.
        snoozeUntil = Now()
        initForm.SetTrayIcon()
        DialogResult = DialogResult.OK
        Me.Close()
    End Sub

    Private Sub frmSnoozeUntil_Load(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles MyBase.Load
        Dim sysFont As Font
        ' Version 6 and later covers Vista onward. If the font cannot be created, the exception is
        ' swallowed and the designer fonts stay.
        If Environment.OSVersion.Version.Major >= 6 Then
            'Try Segoe UI, if Vista
            Try
                sysFont = New Font("Segoe UI", 9)
                labSelect.Font = sysFont
                labStatus.Font = sysFont
                btnCancel.Font = sysFont
                btnExit.Font = sysFont
                btnHelp.Font = sysFont
                btnSnooze.Font = sysFont
                nupdSnoozeMinutes.Font = sysFont
                grpSnoozeFor.Font = sysFont
                rb2Hours.Font = sysFont
                rb30Minutes.Font = sysFont
                rb3Hours.Font = sysFont
                rb60Minutes.Font = sysFont
                rb90Minutes.Font = sysFont
                rbToday.Font = sysFont
            Catch ex As Exception
            End Try
        End If
        ' CInt fails if the setting is missing or not numeric. Case Else handles bottom-right and
        ' any unrecognised value.
        Dim position As Integer = CInt(xmlSettings.DocumentElement.SelectSingleNode("AlertPosition").InnerText)
        Select Case position
            Case xPosition.TopLeft
                Me.Left = Screen.GetWorkingArea(Me).Left + 20
                Me.Top = Screen.GetWorkingArea(Me).Top + 20
            Case xPosition.TopRight
                ' A 20-pixel margin from the edges. For example, with a working area at left 0,
                ' 1920 wide, and a 300-wide form, Left is 1600.
                Me.Left = Screen.GetWorkingArea(Me).Left + Screen.GetWorkingArea(Me).Width - Me.Width - 20
                Me.Top = Screen.GetWorkingArea(Me).Top + 20
            Case xPosition.BottomLeft
                Me.Left = Screen.GetWorkingArea(Me).Left + 20
                Me.Top = Screen.GetWorkingArea(Me).Top + Screen.GetWorkingArea(Me).Height - Me.Height - 20
            Case Else
                Me.Left = Screen.GetWorkingArea(Me).Left + Screen.GetWorkingArea(Me).Width - Me.Width - 20
                Me.Top = Screen.GetWorkingArea(Me).Top + Screen.GetWorkingArea(Me).Height - Me.Height - 20
        End Select
        ' While a snooze is active, the box shows the remaining minutes, with a floor of 5.
        If snoozeUntil > Now() Then
            labStatus.Text = "Snoozing until:" & vbCrLf & "    " & Format(snoozeUntil, "HH:mm")
            Dim snoozeTimeLeft As System.TimeSpan = snoozeUntil.Subtract(Now())
            If snoozeTimeLeft.TotalMinutes > 5 Then
                nupdSnoozeMinutes.Value = snoozeUntil.Subtract(Now()).TotalMinutes
            Else
                nupdSnoozeMinutes.Value = 5
            End If
        Else
            labStatus.Text = "Not currently snoozing"
            btnCancel.Enabled = False
            ' Checking this button also runs its handler, which sets 60. The next line sets 60
            ' again.
            rb60Minutes.Checked = True
            nupdSnoozeMinutes.Value = 60
        End If

    End Sub

    Private Sub btnHelp_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnHelp.Click
        Help.ShowHelp(Me, System.IO.Path.Combine(Application.StartupPath, "RSSAggregator.chm"), "Snooze.htm")
    End Sub

    ''' <summary>
    ''' Exit leaves snoozeUntil and the tray icon unchanged and reports Cancel.
    ''' </summary>
    Public Sub btnExit_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnExit.Click
        DialogResult = DialogResult.Cancel
        Me.Close()
    End Sub

End Class
