' Handles the main window's embedded-browser controls, help and web-page menu items, the address
' box, a flashing toolbar button, the mouse back and forward buttons, and the weather location
' tree. The zoom buttons keep one check mark, either from their own clicks or by reading the
' browser's zoom when the dropdown opens. The flash timer counts flashStopWindow down and stops
' itself, or stops when mainShowing is cleared on disposal. The weather tree handlers share
' clickedWeatherTreeViewNode, which is set on MouseDown and then read by the click and menu
' handlers. Each handler maps the node's Index to the matching positional Weather/Location element
' in xmlSettings.
Imports System.IO
Imports System.Drawing.Printing
Imports System.Runtime.InteropServices

Partial Public Class frmMain

    Inherits System.Windows.Forms.Form

#Region " Windows Form Designer generated code "

#End Region

#Region " Web Browser Toolbar Handler "

    ''' <summary>
    ''' Sets zoom level 3 and then checks only this button. Because the check marks are set after
    ''' ExecWB, an exception from the call is swallowed and the marks stay as they were.
    ''' </summary>
    Private Sub tbSize3_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles tbSize3.Click
        Try
            Browser.ExecWB(SHDocVw.OLECMDID.OLECMDID_ZOOM, SHDocVw.OLECMDEXECOPT.OLECMDEXECOPT_DONTPROMPTUSER, 3, DBNull.Value)
            tbSize0.Checked = False
            tbSize1.Checked = False
            tbSize2.Checked = False
            tbSize3.Checked = True
            tbSize4.Checked = False
        Catch
        End Try
    End Sub

    ''' <summary>
    ''' Works the same way as tbSize3_Click but for level 4, so the five size buttons act as one
    ''' radio group.
    ''' </summary>
    Private Sub tbSize4_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles tbSize4.Click
        Try
            Browser.ExecWB(SHDocVw.OLECMDID.OLECMDID_ZOOM, SHDocVw.OLECMDEXECOPT.OLECMDEXECOPT_DONTPROMPTUSER, 4, DBNull.Value)
            tbSize0.Checked = False
            tbSize1.Checked = False
            tbSize2.Checked = False
            tbSize3.Checked = False
            tbSize4.Checked = True
        Catch
        End Try

    End Sub

    ''' <summary>
    ''' Syncs the check marks with the browser's actual zoom each time a toolbar dropdown opens, so
    ''' a zoom changed elsewhere is still shown correctly.
    ''' </summary>
    Private Sub ToolBar_ButtonDropDown(ByVal sender As Object, ByVal e As System.Windows.Forms.ToolBarButtonClickEventArgs) Handles ToolBar.ButtonDropDown
        Try
            Dim zoomLevel As Integer = 0
            ' Queries the current zoom: the input is empty and the level comes back through the
            ' last argument, which VB copies into zoomLevel after the call.
            Browser.ExecWB(SHDocVw.OLECMDID.OLECMDID_ZOOM, SHDocVw.OLECMDEXECOPT.OLECMDEXECOPT_DONTPROMPTUSER, DBNull.Value, zoomLevel)

            ' All marks are cleared first, so at most one button ends up checked. A level outside
            ' 0 to 4 leaves none checked.
            tbSize0.Checked = False
            tbSize1.Checked = False
            tbSize2.Checked = False
            tbSize3.Checked = False
            tbSize4.Checked = False

            Select Case (zoomLevel)
                Case 0
                    tbSize0.Checked = True
                Case 1
                    tbSize1.Checked = True
                Case 2
                    tbSize2.Checked = True
                Case 3
                    tbSize3.Checked = True
                Case 4
                    tbSize4.Checked = True
            End Select
        Catch
        End Try
    End Sub

#End Region

#Region " Menu handlers for those  "

    Private Sub mnuTFind_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles mnuTFind.Click
        ' useExternalBrowser chooses between the system's default URL handler and the embedded
        ' Browser. Only the external path catches and reports errors.
        If useExternalBrowser = True Then
            Try
                System.Diagnostics.Process.Start("http://www.feedreader.example/RSSA/FindFeeds.shtml")
            Catch ex As Exception
                MessageBox.Show("Problem opening the 'Find feeds' web page." & vbCrLf & _
                    "Problem is: " & ex.Message, "Web page problem", MessageBoxButtons.OK, _
                        MessageBoxIcon.Error)
            End Try
        Else
            Browser.Navigate("http://www.feedreader.example/RSSA/FindFeeds.shtml")
        End If
    End Sub

    Private Sub mnuHTutorials_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) _
                        Handles mnuHTutorials.Click
        ' Uses the same external-or-embedded choice as mnuTFind_Click, here for the
        ' getting-started page.
        If useExternalBrowser = True Then
            Try
                System.Diagnostics.Process.Start("http://www.feedreader.example/RSSA/GettingStarted.shtml")
            Catch ex As Exception
                MessageBox.Show("Problem opening the 'Getting started' web page." & vbCrLf & _
                    "Problem is: " & ex.Message, "Web page problem", MessageBoxButtons.OK, _
                        MessageBoxIcon.Error)
            End Try
        Else
            Browser.Navigate("http://www.feedreader.example/RSSA/GettingStarted.shtml")
        End If
    End Sub

    Private Sub mnuHWeb_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) _
                        Handles mnuHWeb.Click
        ' Uses the same external-or-embedded choice as mnuTFind_Click, here for the site's home
        ' page.
        If useExternalBrowser = True Then
            Try
                System.Diagnostics.Process.Start("http://www.feedreader.example/RSSA")
            Catch ex As Exception
                MessageBox.Show("Problem opening the Aggregator web page." & vbCrLf & _
                    "Problem is: " & ex.Message, "Web page problem", MessageBoxButtons.OK, _
                        MessageBoxIcon.Error)
            End Try
        Else
            Browser.Navigate("http://www.feedreader.example/RSSA")
        End If
    End Sub

    Private Sub mnuHAbout_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) _
                        Handles mnuHAbout.Click
        Dim myAbout As Form
        myAbout = New frmAbout
        myAbout.ShowDialog()
        ' A form shown with ShowDialog is not disposed when it closes, so it is disposed
        ' explicitly here.
        myAbout.Dispose()
    End Sub

    Private Sub mnuHHelp_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) _
                        Handles mnuHHelp.Click
        ' The help file is expected next to the executable, because the path is built from
        ' Application.StartupPath.
        Help.ShowHelp(Me, Path.Combine(Application.StartupPath, "RSSAggregator.chm"), _
                        HelpNavigator.TableOfContents)
    End Sub

    Private Sub mnuHIndex_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) _
                        Handles mnuHIndex.Click
        Help.ShowHelp(Me, Path.Combine(Application.StartupPath, "RSSAggregator.chm"), _
                        HelpNavigator.Index)
    End Sub

    Private Sub mnuSearch_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) _
                        Handles mnuSearch.Click
        ' HelpNavigator.Find with an empty parameter opens the help file's search tab with no
        ' search term filled in.
        Help.ShowHelp(Me, Path.Combine(Application.StartupPath, "RSSAggregator.chm"), _
                        HelpNavigator.Find, "")
    End Sub

    Private Sub frmMain_Disposed(ByVal sender As Object, ByVal e As System.EventArgs) _
                        Handles Me.Disposed
        ' Clearing mainShowing makes the next FlashWindowTimer tick disable the timer instead of
        ' touching the disposed toolbar.
        mainShowing = False
    End Sub

#End Region

#Region " Browser address "


    Private Sub txtAddress_KeyPress(ByVal sender As Object, ByVal e As System.Windows.Forms.KeyPressEventArgs) _
        Handles txtAddress.KeyPress
        ' Enter arrives as vbCr, and vbLf is accepted too. An empty box is ignored, but the key is
        ' still marked handled, so the text box does not process it further.
        If e.KeyChar = vbCr Or e.KeyChar = vbLf Then
            If txtAddress.Text <> "" Then
                Browser.Navigate(txtAddress.Text)
            End If
            e.Handled = True
        Else
            e.Handled = False
        End If
    End Sub

#End Region

#Region " Window flash timer "

    Private Sub FlashWindowTimer_Tick(ByVal sender As System.Object, ByVal e As System.EventArgs) _
                        Handles FlashWindowTimer.Tick
        'Stop flashing the main window!
        If mainShowing = False Then
            FlashWindowTimer.Enabled = False
            Exit Sub
        End If
        ' Alternates toolbar button 8 between images 8 and 7 based on the counter's parity. For
        ' example, starting at 3 gives images 7, 8, 7, 8 over four ticks, and the timer stops at
        ' -1. The last tick always runs with the counter at 0, so the button ends on image 8.
        If flashStopWindow Mod 2 = 0 Then
            ToolBar.Buttons(8).ImageIndex = 8
        Else
            ToolBar.Buttons(8).ImageIndex = 7
        End If
        flashStopWindow -= 1
        If flashStopWindow < 0 Then
            FlashWindowTimer.Enabled = False
        End If
    End Sub

#End Region

#Region " Back and forward mouse support "

    'Support to allow the mouse buttons to go back and forward


    Private Function MouseHookProc(ByVal nCode As Integer, ByVal wParam As Integer, ByVal lParam As IntPtr) As Integer
        ' WM_XBUTTONUP is the message id for a side mouse button being released. It is compared
        ' against wParam, which carries the message id for this hook.
        Dim WM_XBUTTONUP As Integer = &H20C
        ' A negative nCode must be passed on unprocessed.
        If nCode < 0 Then
            Return CallNextHookEx(hHook, nCode, wParam, lParam)
        End If

        If wParam = WM_XBUTTONUP Then
            ' GetAsyncKeyState decides which side button was involved. XBUTTON1 is tested first
            ' and goes back, and XBUTTON2 goes forward. Failures with no history to move through
            ' are ignored.
            If 0 <> GetAsyncKeyState(VK_XBUTTON1) Then
                Try
                    Browser.GoBack()
                Catch ex As Exception
                End Try
            ElseIf 0 <> GetAsyncKeyState(VK_XBUTTON2) Then
                Try
                    Browser.GoForward()
                Catch ex As Exception
                End Try
            End If
        End If

        ' Every event is passed to the next hook, so other hooks still receive it after
        ' navigation.
        Return CallNextHookEx(hHook, nCode, wParam, lParam)
    End Function


#End Region

#Region " Weather tab "

    Private Sub mnuTAddWeather_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) _
                            Handles mnuTAddWeather.Click
        addWeatherForm = New frmAddWeather
        addWeatherForm.ShowDialog()
        addWeatherForm.Dispose()
        ' The tree is rebuilt after the dialog closes so that a newly added location appears.
        RefreshWeatherTreeView(WeatherTreeView)
    End Sub

    Private Sub WeatherTreeView_MouseDown(ByVal sender As Object, ByVal e As System.Windows.Forms.MouseEventArgs) Handles WeatherTreeView.MouseDown
        ' A new context menu is built on every MouseDown, so by the time a right-click opens it,
        ' it already matches what lies under the pointer.
        Dim wtvNew(5) As MenuItem
        ' This is Nothing when the click lands on empty space. MouseUp and every menu handler
        ' below read this field.
        clickedWeatherTreeViewNode = WeatherTreeView.GetNodeAt(e.X, e.Y)
        If clickedWeatherTreeViewNode Is Nothing Then
            ' ReDim without Preserve replaces the six-slot array with a two-slot one, leaving just
            ' the entries that make sense without a selected location.
            ReDim wtvNew(1)
            wtvNew(0) = New MenuItem("Add a new location", _
                    New EventHandler(AddressOf WeatherRightClickAdd))
            wtvNew(1) = New MenuItem("Help", _
                    New EventHandler(AddressOf WeatherRightClickHelp))
            WeatherTreeView.ContextMenu = New System.Windows.Forms.ContextMenu(wtvNew)
        Else
            wtvNew(0) = New MenuItem("Show", _
                    New EventHandler(AddressOf WeatherRightClickShow))
            ' DefaultItem shows Show in bold as the menu's main action.
            wtvNew(0).DefaultItem = True
            wtvNew(1) = New MenuItem("Options for this location", _
                    New EventHandler(AddressOf WeatherRightClickOptions))
            wtvNew(2) = New MenuItem("Delete this location", _
                    New EventHandler(AddressOf WeatherRightClickDelete))
            wtvNew(3) = New MenuItem("Add a new location", _
                    New EventHandler(AddressOf WeatherRightClickAdd))
            ' A caption of "-" makes this item a separator line.
            wtvNew(4) = New MenuItem("-")
            wtvNew(5) = New MenuItem("Help", _
                    New EventHandler(AddressOf WeatherRightClickHelp))
            WeatherTreeView.ContextMenu = New System.Windows.Forms.ContextMenu(wtvNew)

        End If
    End Sub

    Private Sub WeatherTreeView_MouseUp(ByVal sender As Object, ByVal e As System.Windows.Forms.MouseEventArgs) Handles WeatherTreeView.MouseUp
        'Added for a left click - it crashes if the user left clicks, but before the menu pops up,
        'moves off the tree node, and then clicks. Ususually happens in debug mode.
        If Not clickedWeatherTreeViewNode Is Nothing Then
            ' Any button other than the right one refreshes and shows the location. The node's
            ' Index is zero-based but XPath positions are one-based, so Index 0 selects
            ' "Weather/Location[1]". Format with "#0" writes the number as plain digits.
            If Not e.Button = System.Windows.Forms.MouseButtons.Right Then
                UpdateWeather(xmlSettings.DocumentElement.SelectSingleNode("Weather/Location" & _
                            "[" & Format(clickedWeatherTreeViewNode.Index + 1, "#0") & "]"))
                ShowWeather(xmlSettings.DocumentElement.SelectSingleNode("Weather/Location" & _
                            "[" & Format(clickedWeatherTreeViewNode.Index + 1, "#0") & "]"))
            End If
        End If
    End Sub

    Private Sub WeatherRightClickShow(ByVal sender As Object, ByVal e As System.EventArgs)
        ' Settings are saved only when UpdateWeather returns True. The left-click path in MouseUp
        ' calls UpdateWeather without saving.
        If UpdateWeather(xmlSettings.DocumentElement.SelectSingleNode("Weather/Location" & _
                    "[" & Format(clickedWeatherTreeViewNode.Index + 1, "#0") & "]")) = True Then
            'Update existing
            SaveSettings()
        End If
        ShowWeather(xmlSettings.DocumentElement.SelectSingleNode("Weather/Location" & _
                    "[" & Format(clickedWeatherTreeViewNode.Index + 1, "#0") & "]"))
    End Sub

    Private Sub WeatherRightClickAdd(ByVal sender As Object, ByVal e As System.EventArgs)
        addWeatherForm = New frmAddWeather
        addWeatherForm.ShowDialog()
        addWeatherForm.Dispose()
        RefreshWeatherTreeView(WeatherTreeView)
    End Sub

    Private Sub WeatherRightClickDelete(ByVal sender As Object, ByVal e As System.EventArgs)
        ' Removes the matching Location element from the in-memory settings and rebuilds the tree.
        ' SaveSettings is not called here.
        If MessageBox.Show("Are you sure you want to delete this location?", _
                        "Are you sure?", MessageBoxButtons.YesNo, MessageBoxIcon.Question) = DialogResult.Yes Then
            xmlSettings.DocumentElement.SelectSingleNode("Weather").RemoveChild( _
                            xmlSettings.DocumentElement.SelectSingleNode("Weather/Location" & _
                            "[" & Format(clickedWeatherTreeViewNode.Index + 1, "#0") & "]"))
            RefreshWeatherTreeView(WeatherTreeView)
        End If
    End Sub

    Private Sub WeatherRightClickOptions(ByVal sender As Object, ByVal e As System.EventArgs)
        weatherOptionsForm = New frmWeatherOptions
        ' The one-based location number is stored in a shared field before ShowDialog, so it
        ' already holds the right position while the options dialog is open.
        weatherOptionsLocationNumber = clickedWeatherTreeViewNode.Index + 1
        weatherOptionsForm.ShowDialog()
        weatherOptionsForm.Dispose()
    End Sub

    Private Sub WeatherRightClickHelp(ByVal sender As Object, ByVal e As System.EventArgs)
        ' Opens the WeatherTree.htm topic directly inside the help file rather than its contents
        ' page.
        Help.ShowHelp(Me, Path.Combine(Application.StartupPath, "RSSAggregator.chm"), "WeatherTree.htm")
    End Sub

#End Region

End Class
