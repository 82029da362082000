Imports RSSAggregator

<Collection("Aggregator")>
Public Class ExtrasPasswordTests
    Implements IDisposable

    ''' <summary>
    ''' Each test ends by stopping the program and deleting its settings folder.
    ''' </summary>
    Public Sub Dispose() Implements IDisposable.Dispose
        Aggregator.Stop()
    End Sub

    Private Function Channel() As XmlNode
        ' Returns the first channel in the settings; each test here asserts on its Password and
        ' UserId.
        Return xmlSettings.DocumentElement.SelectSingleNode("Channels/Channel")
    End Function

    ''' <summary>
    ''' A channel and the proxy with ids and passwords; the General tab of the settings dialog (Tools >
    ''' Options) sets the encryption (choose ticks its radio button), the settings are saved, edit changes the
    ''' saved file, and the program starts again on it while answer handles the open forms.
    ''' </summary>
    Private Sub SaveAndRestart(ByVal choose As Func(Of frmSettings, RadioButton), ByVal answer As Action(Of Form), Optional ByVal edit As Action(Of XmlDocument) = Nothing)
        Aggregator.Start()
        Dim added As XmlDocumentFragment = xmlSettings.CreateDocumentFragment()
        ' The added channel has a user id and password, and the proxy gets an id and password too,
        ' so the chosen encryption has secrets to protect.
        added.InnerXml = "<Channel Title=""Locked""><xmlURL>http://127.0.0.1:1/feed.xml</xmlURL><Description>d</Description><UpdateFrequency>1</UpdateFrequency><UpdateUnit>Hours</UpdateUnit>" & _
            "<ShowBalloons>1</ShowBalloons><UseProxy>0</UseProxy><UserId>me</UserId><Password>pw1</Password><Items /><FlashPhrase /></Channel>"
        xmlSettings.DocumentElement.SelectSingleNode("Channels").AppendChild(added)
        xmlSettings.DocumentElement.SelectSingleNode("Proxy/ProxyId").InnerText = "proxyme"
        xmlSettings.DocumentElement.SelectSingleNode("Proxy/ProxyPassword").InnerText = "pp"
        initForm.NotifyIcon.ContextMenu.MenuItems(0).PerformClick()
        Aggregator.WhileAnswering(Sub(shown)
                                      Dim settings As frmSettings = TryCast(shown, frmSettings)
                                      ' The empty second password box means the dialog has not yet
                                      ' been answered. The dialog may appear on several timer
                                      ' ticks, so this check makes it answered only once.
                                      If settings IsNot Nothing AndAlso settings.Visible AndAlso settings.txtEncryptionPassword2.Text = "" Then
                                          choose(settings).Checked = True
                                          settings.txtEncryptionPassword.Text = "secret"
                                          settings.txtEncryptionPassword2.Text = "secret"
                                          settings.btnSaveExit4.PerformClick()
                                      End If
                                  End Sub,
                                  Sub() mainForm.mnuTOptions.PerformClick())
        ' Settings are saved explicitly before the file is read back and edited.
        SaveSettings()

        Dim saved As New XmlDocument
        saved.Load(settingsFileName)
        ' After saving, no element in the file may be named Password.
        Assert.Null(saved.SelectSingleNode("//Password"))
        ' The edit is applied to the saved file before the program starts again on it.
        If edit IsNot Nothing Then edit(saved)
        saved.Save(settingsFileName)
        ExtrasRestart.Restart(answer)
    End Sub

    <Fact>
    Public Sub AtStartTheGeneralTabsPasswordIsAskedForAndDecryptsTheChannelAndProxyPasswords()
        Dim boxes As New List(Of String)

        SaveAndRestart(Function(settings) settings.rbExternalEncryption,
                       Sub(shown)
                           ' The entry form is answered again only once the box about the last answer is gone.
                           If TypeOf shown Is frmPasswordEntry AndAlso shown.Visible AndAlso boxes.LastOrDefault() <> "entry" AndAlso boxes.Count < 3 Then
                               ' The first entry is "wrong", which is expected to bring the
                               ' "Invalid password" box; the second entry is "secret".
                               CType(shown, frmPasswordEntry).txtPassword.Text = If(boxes.Count = 0, "wrong", "secret")
                               boxes.Add("entry")
                               ' Clicked after this tick, so that the ticks go on inside the box it opens.
                               shown.BeginInvoke(New Action(AddressOf CType(shown, frmPasswordEntry).btnOK.PerformClick))
                           ElseIf shown.Text = "Invalid password" Then
                               boxes.Add(shown.Text)
                               shown.DialogResult = DialogResult.OK
                           End If
                       End Sub)

        ' The entry form is answered exactly twice, with the invalid-password box between the two
        ' answers.
        Assert.Equal({"entry", "Invalid password", "entry"}, boxes)
        ' Option 3 is expected for the radio button chosen above. After the restart, the right
        ' password must bring back the clear channel and proxy passwords.
        Assert.Equal("3", xmlSettings.DocumentElement.SelectSingleNode("EncryptionOption").InnerText)
        Assert.Equal("pw1", Channel().SelectSingleNode("Password").InnerText)
        Assert.Equal("pp", xmlSettings.DocumentElement.SelectSingleNode("Proxy/ProxyPassword").InnerText)
        Assert.True(initForm.NotifyIcon.Visible)
    End Sub

    <Fact>
    Public Sub PermanentlyRemoveTurnsEncryptionOffAndDropsTheIdsAndPasswords()
        SaveAndRestart(Function(settings) settings.rbExternalEncryption,
                       Sub(shown)
                           ' Remove is clicked every time the entry form shows, instead of giving
                           ' a password.
                           If TypeOf shown Is frmPasswordEntry AndAlso shown.Visible Then CType(shown, frmPasswordEntry).btnRemove.PerformClick()
                       End Sub)

        ' After removal, encryption is option 1, the channel's UserId and Password are gone, and
        ' ProxyAuthentication reads "2".
        Assert.Equal("1", xmlSettings.DocumentElement.SelectSingleNode("EncryptionOption").InnerText)
        Assert.Null(Channel().SelectSingleNode("UserId"))
        Assert.Null(Channel().SelectSingleNode("Password"))
        Assert.Equal("2", xmlSettings.DocumentElement.SelectSingleNode("Proxy/ProxyAuthentication").InnerText)
    End Sub

    <Fact>
    Public Sub TheProgramsOwnKeyDecryptsWithoutAskingAndReplacesAnOldClearProxyPassword()
        ' Any password entry form appearing during the restart fails the test.
        SaveAndRestart(Function(settings) settings.rbInternalEncryption,
                       Sub(shown) Assert.IsNotType(Of frmPasswordEntry)(shown),
                       Sub(saved) saved.SelectSingleNode("Settings/Proxy").AppendChild(saved.CreateElement("ProxyPassword")).InnerText = "old")

        Assert.Equal("2", xmlSettings.DocumentElement.SelectSingleNode("EncryptionOption").InnerText)
        Assert.Equal("pw1", Channel().SelectSingleNode("Password").InnerText)
        Assert.Equal("pp", xmlSettings.DocumentElement.SelectSingleNode("Proxy/ProxyPassword").InnerText)
    End Sub
End Class
