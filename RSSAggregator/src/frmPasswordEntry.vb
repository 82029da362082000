Option Strict On
Option Explicit On 

Imports System.IO
Imports System.Xml
Imports System.Security.Cryptography
Imports System.Drawing.Font

''' <summary>
''' Asks for the session encryption password, checks it against the encrypted check value stored in
''' the shared xmlSettings document, and on success writes plain copies of the proxy password and of
''' each channel password next to their encrypted forms. Load places the dialog by the AlertPosition
''' setting. Remove instead clears stored credentials and sets EncryptionOption to 1. Both OK and
''' Remove close with DialogResult.OK, so the caller cannot tell them apart by result alone, while
''' Cancel leaves xmlSettings as it was.
''' </summary>
Public Class frmPasswordEntry

    Private Sub frmPasswordEntry_Load(ByVal sender As Object, ByVal e As System.EventArgs) Handles MyBase.Load
        ' Allow for user-defined alert position
        Select Case xmlSettings.DocumentElement.SelectSingleNode("AlertPosition").InnerText
            ' Positions use the working area of the screen holding the form, so the taskbar is
            ' excluded. Any text other than 1, 2 or 3 falls through to bottom right.
            Case "1"
                ' Top left of screen
                Me.Left = System.Windows.Forms.Screen.GetWorkingArea(Me).Left
                Me.Top = System.Windows.Forms.Screen.GetWorkingArea(Me).Top
            ' Right alignment subtracts the form width from the area's right edge. A working area
            ' starting at 0 and 1920 wide, with a form 300 wide, gives Left = 1620.
            Case "2"
                ' Top right of screen
                Me.Left = System.Windows.Forms.Screen.GetWorkingArea(Me).Left + System.Windows.Forms.Screen.GetWorkingArea(Me).Width - Me.Width
                Me.Top = System.Windows.Forms.Screen.GetWorkingArea(Me).Top
            Case "3"
                ' Bottom left of screen
                Me.Left = System.Windows.Forms.Screen.GetWorkingArea(Me).Left
                Me.Top = System.Windows.Forms.Screen.GetWorkingArea(Me).Top + System.Windows.Forms.Screen.GetWorkingArea(Me).Height - Me.Height
            Case Else ' value should be "4"
                ' Bottom right of screen
                Me.Left = System.Windows.Forms.Screen.GetWorkingArea(Me).Left + System.Windows.Forms.Screen.GetWorkingArea(Me).Width - Me.Width
                Me.Top = System.Windows.Forms.Screen.GetWorkingArea(Me).Top + System.Windows.Forms.Screen.GetWorkingArea(Me).Height - Me.Height
        End Select
        ' Set up the help for the form
        Me.HelpProvider.HelpNamespace = Path.Combine(System.Windows.Forms.Application.StartupPath, "RSSAggregator.chm")

        ' Set font for OSes later than XP to Segoe UI
        If Environment.OSVersion.Version.Major >= 6 Then
            ' A failure creating or assigning the font is swallowed, so the dialog still opens
            ' with its designer fonts. One Font instance is shared by all eight controls.
            Try
                Dim fontNew As New System.Drawing.Font("Segoe UI", 9)
                Me.btnCancel.Font = fontNew
                Me.btnHelp.Font = fontNew
                Me.btnOK.Font = fontNew
                Me.btnRemove.Font = fontNew
                Me.labCancel.Font = fontNew
                Me.labPassword.Font = fontNew
                Me.labRemove.Font = fontNew
                Me.txtPassword.Font = fontNew
            Catch ex As Exception
            End Try
        End If
    End Sub

    Private Sub btnCancel_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnCancel.Click
        ' Cancel - exit with cancel result
        Me.DialogResult = DialogResult.Cancel
    End Sub

    ''' <summary>
    ''' The steps run in order: check for empty input, verify the password, store it, then decrypt
    ''' the proxy password and each channel password with it. A failure at any step returns with the
    ''' earlier steps' changes already in xmlSettings.
    ''' </summary>
    Private Sub btnOK_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnOK.Click
        Dim xmlChannel, xmlFeedPassword As System.Xml.XmlNode
        Dim xmlEncryptedFeedPassword As System.Xml.XmlNode
        Dim xmlEncryptionPassword As System.Xml.XmlNode
        Dim xmlEncryptedProxyPassword As System.Xml.XmlNode
        Dim xmlElement As System.Xml.XmlElement
        Dim xmlProxyPassword As System.Xml.XmlNode
        Dim strPasswordDecrypted As String

        ' Check whether password has been entered
        If txtPassword.Text = "" Then
            MessageBox.Show("You have not entered a password.", "Missing password")
            txtPassword.Focus()
            Exit Sub
        End If

        ' Check password against check password - if not a match, display
        ' a message, set focus on the password textbox and return, otherwise
        ' save the settings and close
        xmlElement = xmlSettings.DocumentElement
        ' A wrong password is caught in one of two ways. Either decryption fails outright, or it
        ' succeeds but the result is not the expected fixed prefix followed by the typed text.
        If Not Decrypt(xmlElement.SelectSingleNode("EncryptedEncryptionPassword").InnerText, strPasswordDecrypted, txtPassword.Text) Then
            MessageBox.Show("The password you entered is invalid.  Sorry.", "Invalid password")
            txtPassword.Focus()
            Exit Sub
        End If
        If strPasswordDecrypted <> "Jordan Blake" & txtPassword.Text Then
            MessageBox.Show("The password you entered is invalid.  Sorry.", "Invalid password")
            txtPassword.Focus()
            Exit Sub
        End If

        ' Store the password
        If Not xmlElement.SelectSingleNode("EncryptionPassword") Is Nothing Then xmlElement.RemoveChild(xmlElement.SelectSingleNode("EncryptionPassword"))
        ' Any earlier plain EncryptionPassword was removed just above, so exactly one remains,
        ' appended as the root's last child.
        xmlEncryptionPassword = xmlSettings.CreateElement("EncryptionPassword")
        xmlEncryptionPassword.InnerText = txtPassword.Text
        xmlElement.AppendChild(xmlEncryptionPassword)

        ' Decrypt the proxy password, if used
        If Not xmlElement.SelectSingleNode("Proxy/EncryptedProxyPassword") Is Nothing Then
            If Not xmlElement.SelectSingleNode("Proxy/ProxyPassword") Is Nothing Then
                ' The old plain copy is removed first, so the appended one is the only
                ' ProxyPassword.
                xmlElement.SelectSingleNode("Proxy").RemoveChild(xmlElement.SelectSingleNode("Proxy/ProxyPassword"))
            End If
            xmlEncryptedProxyPassword = xmlElement.SelectSingleNode("Proxy/EncryptedProxyPassword")
            ' If this fails, EncryptionPassword is already stored and the old ProxyPassword
            ' already removed. The dialog stays open with those changes in place.
            If Not Decrypt(xmlEncryptedProxyPassword.InnerText, strPasswordDecrypted, txtPassword.Text) Then
                MessageBox.Show("Decryption of the proxy password failed.  Problem is: " & strPasswordDecrypted, "Decryption problem")
                txtPassword.Focus()
                Exit Sub
            End If
            xmlProxyPassword = xmlSettings.CreateElement("ProxyPassword")
            xmlProxyPassword.InnerText = strPasswordDecrypted
            xmlElement.SelectSingleNode("Proxy").AppendChild(xmlProxyPassword)
        End If

        ' Loop through all channels decrypting the passwords
        For Each xmlChannel In xmlElement.SelectSingleNode("Channels").ChildNodes
            ' Channels without EncryptedPassword keep whatever plain Password they have. A failure
            ' on one channel returns after earlier channels were already updated and after that
            ' channel's own Password was removed.
            If Not xmlChannel.SelectSingleNode("EncryptedPassword") Is Nothing Then
                If Not xmlChannel.SelectSingleNode("Password") Is Nothing Then xmlChannel.RemoveChild(xmlChannel.SelectSingleNode("Password"))
                xmlEncryptedFeedPassword = xmlChannel.SelectSingleNode("EncryptedPassword")
                If Not Decrypt(xmlEncryptedFeedPassword.InnerText, strPasswordDecrypted, txtPassword.Text) Then
                    MessageBox.Show("Decryption of the channel password failed.  Problem is: " & strPasswordDecrypted, "Decryption problem")
                    txtPassword.Focus()
                    Exit Sub
                End If
                xmlFeedPassword = xmlSettings.CreateElement("Password")
                xmlFeedPassword.InnerText = strPasswordDecrypted
                xmlChannel.AppendChild(xmlFeedPassword)
            End If
        Next
        xmlElement = Nothing
        Me.DialogResult = DialogResult.OK
        Me.Close()
    End Sub

    ''' <summary>
    ''' Encryption is switched off: the plain session password is blanked, EncryptionOption becomes
    ''' 1 and ProxyAuthentication becomes 2. The Proxy/ProxyAuthentication and EncryptionOption
    ''' elements must exist. Encrypted values, including EncryptedEncryptionPassword and each
    ''' channel's EncryptedPassword, are left in place.
    ''' </summary>
    Private Sub btnRemove_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnRemove.Click
        Dim xmlChannel As System.Xml.XmlNode
        Dim xmlElement As System.Xml.XmlElement

        ' Remove the password
        xmlElement = xmlSettings.DocumentElement
        If Not xmlElement.SelectSingleNode("EncryptionPassword") Is Nothing Then xmlElement.SelectSingleNode("EncryptionPassword").InnerText = ""
        xmlElement.SelectSingleNode("EncryptionOption").InnerText = "1"
        ' Remove proxy password, if applicable
        If Not xmlElement.SelectSingleNode("Proxy/ProxyPassword") Is Nothing Then
            xmlElement.SelectSingleNode("Proxy/ProxyPassword").InnerText = ""
        End If
        xmlElement.SelectSingleNode("Proxy/ProxyAuthentication").InnerText = "2"

        ' Loop through all channels, removing any passwords
        For Each xmlChannel In xmlElement.SelectSingleNode("Channels").ChildNodes
            ' UserId and Password go together, so no channel keeps one without the other.
            If Not xmlChannel.SelectSingleNode("UserId") Is Nothing Then xmlChannel.RemoveChild(xmlChannel.SelectSingleNode("UserId"))
            If Not xmlChannel.SelectSingleNode("Password") Is Nothing Then xmlChannel.RemoveChild(xmlChannel.SelectSingleNode("Password"))
        Next

        xmlElement = Nothing
        Me.DialogResult = DialogResult.OK
        Me.Close()
    End Sub

    Private Sub btnHelp_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnHelp.Click
        ' Opens the PasswordEntry.htm topic in the same help file that Load assigns to
        ' HelpProvider.
        System.Windows.Forms.Help.ShowHelp(Me, Path.Combine(System.Windows.Forms.Application.StartupPath, "RSSAggregator.chm"), "PasswordEntry.htm")
    End Sub
End Class
