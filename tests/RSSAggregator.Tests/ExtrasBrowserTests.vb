Imports RSSAggregator

<Collection("Aggregator")>
Public Class ExtrasBrowserTests
    Implements IDisposable

    Private ReadOnly server As New FeedServer

    Public Sub Dispose() Implements IDisposable.Dispose
        Aggregator.Stop()
        server.Dispose()
        Environment.SetEnvironmentVariable("XDG_DESKTOP_DIR", Nothing)
    End Sub

    ''' <summary>Clicks the toolbar button that shows the image, as the toolbar's click does.</summary>
    Private Sub Click(ByVal imageIndex As Integer)
        ' Buttons are picked by image index, not by position, and First throws if no button has
        ' that index.
        Dim button As ToolBarButton = mainForm.ToolBar.Buttons.Cast(Of ToolBarButton)().First(Function(b) b.ImageIndex = imageIndex)
        ' OnButtonClick is protected, so reflection is used to raise the same ButtonClick event a
        ' mouse click would.
        GetType(ToolBar).GetMethod("OnButtonClick", Reflection.BindingFlags.NonPublic Or Reflection.BindingFlags.Instance).Invoke(mainForm.ToolBar, {New ToolBarButtonClickEventArgs(button)})
    End Sub

    Private Sub Shows(ByVal page As String)
        ' Waits up to 20 seconds until the browser's address and the loaded document's path both
        ' match. For example, "sub/page.html" needs the pathname "/sub/page.html", so a document
        ' still left from the previous page does not count.
        Assert.True(Aggregator.PumpUntil(Function() mainForm.Browser.LocationURL = server.Root & page AndAlso mainForm.Browser.Document IsNot Nothing AndAlso mainForm.Browser.Document.location.pathname = "/" & page))
        ' One more pass of the message queue lets events from the finished navigation run before
        ' the caller asserts.
        Application.DoEvents()
    End Sub

    <Fact>
    Public Sub TheToolbarGoesBackAndForthZoomsBlocksWindowsSavesALinkAndOffersThePagesFeed()
        ' "../feed.xml" resolves against ".../sub/page.html" to server.Root & "feed.xml", the
        ' address the add-feed dialog is expected to offer. The title's colon is expected to be
        ' missing from the shortcut's file name.
        server.Files("sub/page.html") = "<html><head><title>A page: with feeds</title><link rel=""alternate"" type=""application/rss+xml"" title=""Rel feed"" href=""../feed.xml"">" & _
            "</head><body><a href=""other.html"">Other</a></body></html>"
        server.Files("sub/other.html") = "<html><head><title>Other</title></head><body>Other page</body></html>"
        Dim desktop As String = Aggregator.Start()
        Environment.SetEnvironmentVariable("XDG_DESKTOP_DIR", desktop)
        ' The tray menu's first item opens the main window, which the rest of the test uses.
        initForm.NotifyIcon.ContextMenu.MenuItems(0).PerformClick()

        mainForm.txtAddress.Text = server.Root & "sub/page.html"
        Click(5)
        Shows("sub/page.html")
        Assert.True(mainForm.pnlRSSAlert.Visible)
        Assert.Equal("Click to add feed 'Rel feed' to the Aggregator", mainForm.capAddFeed.Text)
        Dim offered As String = ""
        ' The add-channel dialog is modal, so only timer ticks inside its loop can read the
        ' offered address and then cancel.
        Aggregator.WhileAnswering(Sub(shown)
                                      If TypeOf shown Is frmAddChannel AndAlso shown.Visible Then
                                          offered = CType(shown, frmAddChannel).comboRSSSource.Text
                                          CType(shown, frmAddChannel).btnCancel.PerformClick()
                                      End If
                                  End Sub,
                                  Sub() GetType(Control).GetMethod("OnClick", Reflection.BindingFlags.NonPublic Or Reflection.BindingFlags.Instance).Invoke(mainForm.capAddFeed, {EventArgs.Empty}))
        Assert.Equal(server.Root & "feed.xml", offered)

        ' After button 9 is clicked, a shortcut for the current page is expected on the desktop,
        ' with the page address as both BASEURL and URL.
        Click(9)
        Assert.Equal({"[Default]", "BASEURL=" & server.Root & "sub/page.html", "[InternetShortcut]", "URL=" & server.Root & "sub/page.html"},
                     File.ReadAllLines(Path.Combine(desktop, "A page with feeds.url")))

        mainForm.txtAddress.Text = server.Root & "sub/other.html"
        Click(5)
        Shows("sub/other.html")
        Click(0)
        Shows("sub/page.html")
        Click(1)
        Shows("sub/other.html")

        ' After button 4 is clicked, the zoom is read back from the browser itself: it must be 3,
        ' and tbSize3 must be checked.
        Click(4)
        Dim zoom As Object = Nothing
        mainForm.Browser.ExecWB(SHDocVw.OLECMDID.OLECMDID_ZOOM, SHDocVw.OLECMDEXECOPT.OLECMDEXECOPT_DONTPROMPTUSER, DBNull.Value, zoom)
        Assert.Equal(3, zoom)
        Assert.True(mainForm.tbSize3.Checked)

        ' After button 7 is clicked, StopNewWindow must be in the settings and the button in
        ' position 8 must show image 8. Clicking that button must remove the setting again.
        Click(7)
        Assert.NotNull(xmlSettings.DocumentElement.SelectSingleNode("StopNewWindow"))
        Assert.Equal(8, mainForm.ToolBar.Buttons(8).ImageIndex)
        Click(8)
        Assert.Null(xmlSettings.DocumentElement.SelectSingleNode("StopNewWindow"))
    End Sub
End Class
