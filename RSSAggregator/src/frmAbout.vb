''' <summary>
''' About box whose picture and two link labels open web pages in the default browser through
''' Process.Start, catching any failure and showing its message in an error box so the handler never
''' throws. On load it switches its captions and button to Segoe UI when the OS major version is 6
''' or above, fills in the settings location and version text from the shared settingsFileName and
''' versionNumber values, and, only when mainShowing is set, lines itself up against mainForm. OK
''' just closes the form.
''' </summary>
Public Class frmAbout
    Private Sub picWELTENOR_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles picWELTENOR.Click
        Try
            System.Diagnostics.Process.Start("http://www.northwind-software.example")
        Catch ex As Exception
            MessageBox.Show("Problem displaying the Northwind home page." & _
                vbCrLf & "Problem is: " & ex.Message, _
                "Web page problem", MessageBoxButtons.OK, MessageBoxIcon.Error)
        End Try
    End Sub

    Private Sub capRSSA_LinkClicked(ByVal sender As Object, ByVal e As System.Windows.Forms.LinkLabelLinkClickedEventArgs) Handles capRSSA.LinkClicked
        Try
            System.Diagnostics.Process.Start("http://www.northwind-software.example/RSSA")
        Catch ex As Exception
            MessageBox.Show("Problem displaying the RSS Aggregator home page." & _
                vbCrLf & "Problem is: " & ex.Message, _
                "Web page problem", MessageBoxButtons.OK, MessageBoxIcon.Error)
        End Try
    End Sub

    Private Sub capWELTENOR_LinkClicked(ByVal sender As Object, ByVal e As System.Windows.Forms.LinkLabelLinkClickedEventArgs) Handles capWELTENOR.LinkClicked
        Try
            System.Diagnostics.Process.Start("http://www.northwind-software.example")
        Catch ex As Exception
            MessageBox.Show("Problem displaying the Northwind home page." & _
                vbCrLf & "Problem is: " & ex.Message, _
                "Web page problem", MessageBoxButtons.OK, MessageBoxIcon.Error)
        End Try
    End Sub

    Private Sub btnOK_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles btnOK.Click
        Close()
    End Sub

    Private Sub frmAbout_Load(ByVal sender As Object, ByVal e As System.EventArgs) Handles MyBase.Load
        ' Use the Segoe UI font on Windows Vista and later
        If System.Environment.OSVersion.Version.Major >= 6 Then
            ' If the font cannot be created or applied, the error is swallowed and the designer
            ' fonts stay in place.
            Try
                ' One Font instance is shared by all six controls.
                Dim labelFont As New Font("Segoe UI", 9)
                capWELTENOR.Font = labelFont
                capCopyright.Font = labelFont
                capRSSA.Font = labelFont
                capRSSAVersion.Font = labelFont
                labSettingsDirectory.Font = labelFont
                btnOK.Font = labelFont
            Catch ex As Exception
            End Try
        End If

        labSettingsDirectory.Text = "Settings stored at: " & settingsFileName

        capRSSAVersion.Text = "RSS Aggregator version " & versionNumber

        ' Without this check the form keeps its default position.
        If mainShowing Then
            Me.Top = mainForm.Top
            ' This aligns the right edges: with mainForm.Left 100 and Width 600, and this form 300
            ' wide, Left becomes 100 + 600 - 300 = 400.
            Me.Left = mainForm.Left + mainForm.Width - Me.Width
        End If

    End Sub
End Class
