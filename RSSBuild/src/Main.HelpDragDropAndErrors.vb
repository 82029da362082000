' Handles the main form's Help menu, the description preview and link test buttons, drag-and-drop
' onto four link and URL text boxes, the version 0.91 item-count check, the help-label fade timer
' and last-resort error handling. FieldDragEnter decides whether a drag may drop, and
' FieldDragDrop then fills the text box from plain text, from an Internet shortcut's URL= line, or
' with a dropped file's path. Timer_Tick advances the shared iFadeCount counter on each tick and
' turns it into the transparency of two help labels. HandleThreadException and
' HandleUnhandledException both pass their exception to ErrorHandler, which appends a report to a
' log file, tells the user, and then ends the application.
#Region " Imports "

Imports System.IO
Imports System.Xml

#End Region

Partial Public Class Main
    Inherits System.Windows.Forms.Form

#Region " Misc form Variables "

#End Region

#Region " Drop-down menus "

    Private Sub mnuContents_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles mnuContents.Click
        ' The help file is looked for in the executable's folder, and all four help items share
        ' that path; they differ only in the HelpNavigator they pass.
        Help.ShowHelp(Me, Application.StartupPath & "/RSSBuild.chm", HelpNavigator.TableOfContents)

    End Sub

    Private Sub mnuIndex_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles mnuIndex.Click
        Help.ShowHelp(Me, Application.StartupPath & "/RSSBuild.chm", HelpNavigator.Index)

    End Sub

    Private Sub mnuSearch_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles mnuSearch.Click
        ' An empty search parameter opens the Find page with no query filled in.
        Help.ShowHelp(Me, Application.StartupPath & "/RSSBuild.chm", HelpNavigator.Find, "")

    End Sub

    Private Sub mnuGettingStarted_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles mnuGettingStarted.Click
        ' Opens one named topic page inside the compiled help file.
        Help.ShowHelp(Me, Application.StartupPath & "/RSSBuild.chm", HelpNavigator.Topic, "GettingStarted.htm")

    End Sub

#End Region

#Region " Text test buttons "

    ' Show a Web page with the description in it
    Private Sub btnItemShowDescription_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnItemShowDescription.Click

        Dim fsDataOut As FileStream
        Dim swText As StreamWriter

        ' A description made only of whitespace counts as empty, so no file is written and nothing
        ' is opened.
        If txtItemDescription.Text.Trim = "" Then
            MessageBox.Show("You have not entered a description to show.", "No description specified", MessageBoxButtons.OK, MessageBoxIcon.Stop)

        Else
            ' FileMode.Create overwrites any earlier Display.html, so only the latest preview is
            ' kept in the work file directory.
            fsDataOut = New FileStream(System.IO.Path.Combine(GetWorkFileDirectory, "Display.html"), FileMode.Create)
            swText = New StreamWriter(fsDataOut, System.Text.Encoding.Unicode)

            swText.Write("<HTML>" & vbCrLf)
            swText.Write("<HEAD>" & vbCrLf)
            swText.Write("<TITLE>Item description</Title>" & vbCrLf)
            swText.Write("<meta http-equiv=""Content-Type"" content=""text/html; charset=iso-8859-1"">" & vbCrLf)
            swText.Write("</HEAD>" & vbCrLf)
            swText.Write("<BODY>" & vbCrLf)
            swText.Write("This is the item description you have specified...<BR><BR>")
            ' The description is written in unchanged, so any HTML markup in it is rendered by the
            ' browser rather than shown as text, which is what lets the user preview a formatted
            ' description.
            swText.Write(txtItemDescription.Text.Trim)
            swText.Write(vbCrLf)
            swText.Write("</BODY>" & vbCrLf)
            swText.Write("</HTML>" & vbCrLf)
            ' Closing the writer flushes it and closes the underlying FileStream before the file
            ' is handed to the shell, so the viewer reads complete content.
            swText.Close()

            ' The shell opens the page with whatever program is associated with .html files.
            Process.Start(System.IO.Path.Combine(GetWorkFileDirectory, "Display.html"))

        End If

    End Sub

    ' Test the link out

    Private Sub btnItemTest_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnItemTest.Click

        ' As with the description, a link made only of whitespace is treated as empty.
        If txtItemLink.Text.Trim = "" Then
            MessageBox.Show("You have not entered a link to test.", "No link specified", MessageBoxButtons.OK, MessageBoxIcon.Stop)

        Else
            ' The trimmed text goes straight to the shell, which opens a URL in the default
            ' browser; a file path or program name would be opened the same way.
            Process.Start(txtItemLink.Text.Trim)

        End If

    End Sub

#End Region

#Region " Drag and Drop - Fields "

    ' This is common for ALL text fields
    Private Sub FieldDragDrop(ByVal sender As Object, ByVal e As System.Windows.Forms.DragEventArgs) Handles txtChLink.DragDrop, txtImgURL.DragDrop, txtItemLink.DragDrop, txtImgLink.DragDrop

        Dim txtField As TextBox
        Dim sCheckDrop As String
        Dim sReadLine As String
        Dim sReadLink As String
        Dim srStreamReader As StreamReader

        ' If this is a read-only field, do nothing.  This *should* be superfluous, but just in case the Drop Enter event didn't set the 'effects'
        If CType(sender, System.Windows.Forms.TextBox).Enabled = False Then Exit Sub

        ' Otherwise...
        txtField = CType(sender, TextBox)

        ' Plain text takes priority, so a drag that carries both text and a file list fills the
        ' field with the text.
        If e.Data.GetDataPresent(DataFormats.StringFormat) Then
            txtField.Text = e.Data.GetData(DataFormats.StringFormat).ToString

        ElseIf e.Data.GetDataPresent(DataFormats.FileDrop) = True Then
            ' Only the first dropped file is used; any others are ignored.
            sCheckDrop = e.Data.GetData(DataFormats.FileDrop)(0)

            ' The extension test ignores case; a name shorter than four characters fails both
            ' tests and falls through to the plain-path case.
            If UCase(Microsoft.VisualBasic.Right(sCheckDrop, 4)) = ".URL" Then
                ' An Internet shortcut file has been dropped from Explorer.
                '   Read the .URL to see if and where it points!
                srStreamReader = New StreamReader(CStr(e.Data.GetData(DataFormats.FileDrop)(0)))

                sReadLine = srStreamReader.ReadLine
                ' sReadLink starts empty, so it is still empty after the loop only if no usable
                ' URL= line was found.
                sReadLink = ""

                While (sReadLine IsNot Nothing)
                    If Len(sReadLine) > 4 AndAlso UCase(Microsoft.VisualBasic.Left(sReadLine, 4)) = "URL=" Then
                        sReadLink = Mid(sReadLine, 5)
                    End If
                    sReadLine = srStreamReader.ReadLine
                End While
                srStreamReader.Close()

                If sReadLink <> "" Then
                    ' Have read a URL from the icon;  just use that
                    txtField.Text = sReadLink
                Else
                    ' The field keeps its old contents when the shortcut has no usable URL line.
                    MessageBox.Show("That link does not appear to contain a URL.  Sorry.", "No URL found.", MessageBoxButtons.OK)
                End If
            ElseIf UCase(Microsoft.VisualBasic.Right(sCheckDrop, 4)) = ".LNK" Then
                ' A LNK file - a shortcut to a program or document - has been dropped.
                ' LNK shortcuts are not accepted here.

                MessageBox.Show("You have dragged a link to a program.  The Builder cannot use it.", "Inappropriate drop", MessageBoxButtons.OK)

            Else
                ' Ordinary drop of a file.  No need to read it, just use its path.
                txtField.Text = sCheckDrop

            End If
        End If

    End Sub

    ' This is common for ALL text fields
    Private Sub FieldDragEnter(ByVal sender As Object, ByVal e As System.Windows.Forms.DragEventArgs) Handles txtChLink.DragEnter, txtImgURL.DragEnter, txtItemLink.DragEnter, txtImgLink.DragEnter

        Dim txtField As TextBox

        ' Extra code to avoid the disabled field getting the DragDrop.
        txtField = CType(sender, TextBox)
        ' The Effect set here controls the drag cursor and whether DragDrop is raised at all, so a
        ' disabled field refuses every drop.
        If txtField.Enabled = False Then
            e.Effect = DragDropEffects.None

        ElseIf e.Data.GetDataPresent(DataFormats.StringFormat) Then
            ' Copy is offered for text and for file lists alike; every other data format is
            ' refused.
            e.Effect = DragDropEffects.Copy

        ElseIf e.Data.GetDataPresent(DataFormats.FileDrop) Then
            e.Effect = DragDropEffects.Copy

        Else
            e.Effect = DragDropEffects.None

        End If

    End Sub

#End Region

#Region " Generic Utility Procedures "

    ' Check the item limit for version 0.91 before adding a new item
    Private Function ItemCountCheck() As Boolean

        ' AndAlso short-circuits, so the items are counted only when 0.91 is selected, and the
        ' question is asked only when there are already 15 or more. In the message, {0} is the
        ' line break and {1:#0} the count, so 15 items reads "You currently have 15 items."
        If rb91.Checked AndAlso xmlDocument.SelectNodes("rss/channel/item").Count >= 15 AndAlso _
           MessageBox.Show(String.Format("Version 0.91 has a limit of 15 items per channel.  You currently have {1:#0} items.{0}Most Aggregators can cope with larger numbers of items though.{0}Do you want to proceed with adding a new item?", vbCrLf, xmlDocument.SelectNodes("rss/channel/item").Count), _
                           "Item limit reached", MessageBoxButtons.YesNo, MessageBoxIcon.Question) = DialogResult.No Then
            ' Only a No answer blocks the new item; in every other case the function returns True.
            Return False
        End If

        Return True

    End Function

    Private Sub Timer_Tick(ByVal sender As Object, ByVal e As EventArgs) Handles Timer.Tick
        ' Fade the help text from 255 to 0 and back again
        If iFadeCount < 800 Then
            ' Each tick adds 10 until the counter reaches 800, then the next tick resets it to 0,
            ' so one full cycle takes 81 ticks.
            iFadeCount += 10
        Else
            iFadeCount = 0
        End If

        Dim UsedColour As Color

        Dim intColour As Integer
        ' Below 600 the labels are fully opaque. From 600 to 699 the alpha falls linearly, so 650
        ' gives (50/100)*255 = 127.5, which CInt rounds to the even value 128. From 700 to 800 it
        ' rises again and reaches 255 at 800.
        If iFadeCount < 600 Then
            intColour = 255
        ElseIf iFadeCount < 700 Then
            intColour = CInt(((700 - iFadeCount) / 100) * 255)
        Else
            intColour = CInt(((iFadeCount - 700) / 100) * 255)
        End If

        ' Only the alpha changes and the colour stays black, so the help text fades in and out
        ' against the form.
        UsedColour = Color.FromArgb(intColour, 0, 0, 0)
        labChHelp.ForeColor = UsedColour
        labItemHelp.ForeColor = UsedColour

    End Sub

#End Region

    ' General Error handling
    Private Sub HandleThreadException(ByVal Sender As Object, ByVal e As Threading.ThreadExceptionEventArgs)

        ' Reports an exception raised on the UI thread; ErrorHandler ends the process, so control
        ' never returns here.
        ErrorHandler(e.Exception)

    End Sub

    Private Sub HandleUnhandledException(ByVal Sender As Object, ByVal SuppliedException As UnhandledExceptionEventArgs)

        ' ExceptionObject is typed Object, so it is cast to Exception before the shared handler is
        ' called.
        ErrorHandler(CType(SuppliedException.ExceptionObject, Exception))

    End Sub

    ''' <summary>
    ''' Whether logging succeeds or fails, the Finally block calls Application.Exit and then End, so
    ''' the application always terminates after the user dismisses the message.
    ''' </summary>
    Private Sub ErrorHandler(ByVal e As Exception)

        Dim ErrorMessage As String

        ' Record the original error message in case we trigger a second one within the handler
        ErrorMessage = e.Message

        ' If creating or writing the log fails, the Catch block shows the saved original message
        ' together with the logging error instead.
        Try

            ' Open an error logging file to record the error.
            Dim LogFullLocation As String
            ' FileMode.Append creates the log in the user's Documents folder on first use and adds
            ' each later report after the earlier ones.
            LogFullLocation = System.IO.Path.Combine(System.Environment.GetFolderPath(Environment.SpecialFolder.MyDocuments), "RSSBuilderError.log")
            Dim fsDataOut As New FileStream(LogFullLocation, FileMode.Append)
            Dim swText As New StreamWriter(fsDataOut, System.Text.Encoding.ASCII)

            ' Log the details
            swText.WriteLine("=========================================================================================")
            swText.WriteLine("Please send this file to RSSAError@quadevik.example")
            swText.WriteLine("Thank you for your assistance and our apology")
            swText.WriteLine("for the inconvenience.")
            swText.WriteLine("")
            ' Writes the day, the full month name, the year and the 24-hour time.
            swText.WriteLine("Error encountered at " & Format(Now, "d MMMM yyyy HH:mm"))
            swText.WriteLine("")
            swText.WriteLine("Builder version: " & versionNumber)
            swText.WriteLine("")
            swText.WriteLine("Error was:")
            swText.WriteLine("  " & e.Message)
            swText.WriteLine("")
            swText.WriteLine("Error was in object: " & e.Source)
            swText.WriteLine("")
            swText.WriteLine("Stack trace follows:")
            swText.WriteLine(e.StackTrace)
            swText.WriteLine("")
            swText.WriteLine("")
            ' Closing here flushes the report to disk before the message box shows the file's path
            ' to the user.
            swText.Close()

            ' Tell the user that an error has occurred
            MessageBox.Show("We are sorry, but an unexpected problem has occurred in the WELTENOR RSS Builder." & _
                            ControlChars.CrLf & ControlChars.CrLf & "Details of the problem have been written to file:" & _
                            ControlChars.CrLf & LogFullLocation & "." & _
                            ControlChars.CrLf & ControlChars.CrLf & _
                            "It would help us understand and correct the problem if you could send a copy of" & _
                            ControlChars.CrLf & "this file to us at Email address RSSAError@quadevik.example" & _
                            ControlChars.CrLf & ControlChars.CrLf & "The Builder will close when you click 'OK'.", _
                            "Unexpected Problem", MessageBoxButtons.OK, MessageBoxIcon.Stop)

        Catch e2 As Exception

            ' Tell the user that an error has occurred
            MessageBox.Show("We are sorry, but an unexpected problem has occurred in the WELTENOR RSS Builder." & _
                            ControlChars.CrLf & ControlChars.CrLf & _
                            "Unfortunately we have also been unable to log the error." & _
                            ControlChars.CrLf & ControlChars.CrLf & _
                            "It would help us understand and correct the problem if you could Email us at RSSAError@quadevik.example with this detail:" & _
                            ControlChars.CrLf & ControlChars.CrLf & "Original error:" & ControlChars.CrLf & ErrorMessage & _
                            ControlChars.CrLf & "Logging error:" & ControlChars.CrLf & e2.Message & _
                            ControlChars.CrLf & ControlChars.CrLf & "The Builder will close when you click 'OK'.", _
                            "Unexpected Problem", MessageBoxButtons.OK, MessageBoxIcon.Stop)

        Finally
            ' Exit the app
            Application.Exit()
            End

        End Try

    End Sub

End Class
