' Finds RSS and Atom feeds on the page shown in the embedded browser and handles several browser
' events. LookForLinkTags first tests whether the page is itself a raw feed, and otherwise scans
' the page's elements for LINK tags with feed MIME types, stopping at BODY. In both cases it skips
' URLs already listed under Channels/Channel/xmlURL in xmlSettings. Its results go into
' feedsInPage and numberOfFeedsInPage, which decide whether pnlRSSAlert is shown. The navigation
' handlers keep lastURLRequested current, and NewWindow2 blocks new windows when the StopNewWindow
' setting exists.
Imports System.Xml
Imports System.Threading
Imports System.Drawing.Drawing2D
Imports System.Runtime.InteropServices
Imports ICSharpCode.SharpZipLib.Zip
Imports System.Web


Partial Public Class frmMain
    Inherits System.Windows.Forms.Form

    Public Sub LookForLinkTags()
        ' The count is reset first so results from the previous page never reach the banner logic
        ' below.
        numberOfFeedsInPage = 0


        Try
            ' A page whose first element's text contains neither "<rss" nor "<feed" is treated as
            ' HTML and falls through to the LINK scan; an exception here is swallowed and also
            ' leads there.
            If Browser.Document.all(0).InnerText.indexof("<rss") < 0 Then
                If Browser.Document.all(0).InnerText.indexof("<feed") < 0 Then
                    GoTo Look_For_Links
                End If
            End If
            Dim xmlSettings_node As XmlNode
            For Each xmlSettings_node In xmlSettings.DocumentElement.SelectNodes("Channels/Channel/xmlURL")
                ' A raw feed that is already subscribed jumps to Exit_Sub with the count still 0,
                ' which hides the banner.
                If UCase(xmlSettings_node.InnerText) = txtAddress.Text.ToUpper Then
                    GoTo Exit_Sub
                End If
            Next
            ReDim Preserve feedsInPage(0)
            feedsInPage(0).Title = "shown"
            feedsInPage(numberOfFeedsInPage).Href = txtAddress.Text
            numberOfFeedsInPage = 1

            GoTo exit_sub

Look_For_Links:
        Catch
        End Try


        Try
            Dim i As Long
            For i = 0 To Browser.Document.all.length
                If UCase(Browser.Document.all(i).tagname) = "LINK" Then
                    ' Only the five feed types listed here pass; any other LINK type goes to the
                    ' next element through Continue For.
                    If LCase(Browser.Document.all(i).type) <> "application/rss+xml" Then
                        If LCase(Browser.Document.all(i).type) <> "application/rdf+xml" Then
                            If LCase(Browser.Document.all(i).type) <> "text/xml" Then
                                If LCase(Browser.Document.all(i).type) <> "application/atom+xml" Then
                                    If LCase(Browser.Document.all(i).type) <> "application/x.atom+xml" Then
                                        Continue For
                                    End If
                                End If
                            End If
                        End If
                    End If
                    If Trim(Browser.Document.all(i).href) <> "" Then
                        Dim Href As String
                        Href = Trim(Browser.Document.all(i).href)
                        ' Turns a relative href into an absolute one against the current page's
                        ' address.
                        If Not Href.ToLower.StartsWith("http") Then
                            If Href.ToLower.StartsWith("www") Then
                                Href = "http://" + Href
                            ElseIf Href.StartsWith("//") Then
                                Href = "http:" + Href
                            Else
                                Href = New Uri(New Uri(Browser.LocationURL), Href).AbsoluteUri
                            End If
                        End If

                        Dim xmlSettings_node As XmlNode
                        For Each xmlSettings_node In xmlSettings.DocumentElement.SelectNodes("Channels/Channel/xmlURL")
                            ' The comparison ignores case, and a match skips this link by jumping
                            ' to the loop's Next.
                            If UCase(xmlSettings_node.InnerText) = UCase(Href) Then
                                GoTo exit_for
                            End If
                        Next

                        ' Grows the array by one while keeping earlier entries, so
                        ' numberOfFeedsInPage is both the next free index and the total count.
                        ReDim Preserve feedsInPage(numberOfFeedsInPage)

                        feedsInPage(numberOfFeedsInPage).Title = "'" & Browser.Document.all(i).title & "'"
                        feedsInPage(numberOfFeedsInPage).Href = Href
                        numberOfFeedsInPage += 1
                    End If
                Else
                    ' The scan stops at BODY, so only LINK tags that come before it are
                    ' considered.
                    If UCase(Browser.Document.all(i).tagname) = "BODY" Then
                        GoTo Exit_Sub
                    End If
                End If
exit_for:
            Next
        Catch
        End Try
Exit_Sub:


        ' With zero feeds the banner is hidden, with one the caption names it, and with more the
        ' caption is generic.
        If numberOfFeedsInPage <= 0 Then
            pnlRSSAlert.Visible = False

        ElseIf numberOfFeedsInPage = 1 Then
            capAddFeed.Text = "Click to add feed " + feedsInPage(0).Title + " to the Aggregator"
            pnlRSSAlert.Visible = True

        ElseIf numberOfFeedsInPage > 1 Then
            capAddFeed.Text = "Click to add one of this page's feeds to the Aggregator"
            pnlRSSAlert.Visible = True

        End If

    End Sub


    Private Sub Browser_BeforeNavigate2(ByVal sender As Object, ByVal e As AxSHDocVw.DWebBrowserEvents2_BeforeNavigate2Event) Handles Browser.BeforeNavigate2
        lastURLRequested = e.uRL


    End Sub


    Private Sub Browser_NavigateError(ByVal sender As Object, ByVal e As AxSHDocVw.DWebBrowserEvents2_NavigateErrorEvent) Handles Browser.NavigateError
        ' Only an error for the most recently requested URL clears it; errors for other URLs leave
        ' it unchanged.
        If e.uRL = lastURLRequested Then
            lastURLRequested = ""
        End If


    End Sub

    Private Sub Browser_NewWindow(ByVal sender As Object, ByVal e As AxSHDocVw.DWebBrowserEvents2_NewWindow2Event) Handles Browser.NewWindow2
        ' Holding any modifier key lets the new window open, even when blocking is enabled.
        If Control.ModifierKeys <> 0 Then
            e.cancel = False

            Exit Sub
        End If


        ' Blocking depends only on whether the StopNewWindow node exists, not on its value.
        If xmlSettings.DocumentElement.SelectSingleNode("StopNewWindow") Is Nothing Then
        Else

            e.cancel = True
            Beep()

            ' Blocking is signalled with a beep and by starting FlashWindowTimer with
            ' flashStopWindow set to 11.
            flashStopWindow = 11
            FlashWindowTimer.Enabled = True
        End If

    End Sub

    ''If javascript error, mark the frame where the error occured
    Private Sub objWind_OnError(ByVal description As String, ByVal URL As String, ByVal line As Integer)
        For Each frame As DocumentFrame In DocumentFrames
            If URL = frame.URL Then
                ' Setting returnValue to True on the matching frame's window event marks the
                ' script error as handled.
                CType(frame.Window, mshtml.DispHTMLWindow2).[event].returnValue = True
            End If
        Next


        StatusBar.Text = "Handled: " + description + " in " + URL + " at line: " + line.ToString
    End Sub


End Class
