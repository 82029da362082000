' Validates the fields for the channel selected in the settings dialog and saves them into the
' channel's element in the in-memory xmlSettings document. UpdateChannelSettings first checks the
' form: the URL, the poll interval against a floor, and whether the credential fields are
' consistent. If the RSS source text differs from sInitialRSSSourceValue, it then fetches the feed
' to identify it as rss-rooted, RSS 1.0/RDF or Atom and to read its title and link. Finally it
' writes the fields into the channel element found by the list's selected index and rebuilds the
' list. It shares state with the rest of the class: blnFormClosing, sInitialRSSSourceValue,
' myHttpWebResponse, randomNumber and xmlSettings.
Option Strict Off
Option Explicit On 
Imports System.IO
Imports System.Net
Imports System.Xml
Partial Public Class frmSettings
	Inherits System.Windows.Forms.Form

    ''' <summary>
    ''' Returns False as soon as one check fails, after focusing the offending control so the caller
    ''' can abandon its own action. Some False returns from the encryption step come after the
    ''' channel element has already been partly rewritten, so those edits stay in xmlSettings.
    ''' </summary>
    Public Function UpdateChannelSettings() As Boolean

        ' Save changes to the channnel and leave the dialog open.
        ' This assumes that we've tested the data presented to us so doesn't do any further testing

        ' TRUE if the changes have been saved and FALSE if we want to bomb out of the calling routine

        If blnFormClosing Then Return True

        Dim UpdateFrequencyMinutes As Long
        Dim sDuration As String
        Dim intCharacter As Integer
        Dim strLine, strResponse As String
        Dim strFlash As String
        Dim nodFlash As XmlNode
        Dim nodChannels As XmlNode
        Dim nodTemp As XmlNode
        ' nodTitle and nodAtomTitle act as flags as well as holders: the title and htmlURL are
        ' only overwritten at save time when one of them was found by the feed probe.
        Dim nodTitle As XmlNode
        Dim nodLink As XmlNode
        Dim nodAtomTitle As XmlNode
        Dim myHttpWebRequest As HttpWebRequest

        ' An empty source is rejected before any interval or credential checks, so the user is
        ' sent to this box first.
        If txtRSSSource.Text = "" Then
            MessageBox.Show("You must specify a URL for the channel." & vbCrLf & _
                "Either enter one directly or drag a shortcut onto the RSS Source box.", _
                "Missing URL", MessageBoxButtons.OK, MessageBoxIcon.Error)
            txtRSSSource.Focus()
            Return False
        End If

        ' Checks start here.

        ' First check if the update interval's less than the specified minimum

        UpdateFrequencyMinutes = 0
        ' Example: 2 with "Hours" gives 120 minutes. An unrecognised unit leaves 0, which fails
        ' whichever minimum applies. The period is the one the box shows, which is what is saved.
        sDuration = dupdUnits.Text
        Select Case sDuration
            Case "Minutes"
                ' Val reads the leading numeric part of the text, so text that does not start with
                ' a number gives 0 and then fails the minimum check below.
                UpdateFrequencyMinutes = Val(nudFrequency.Text)
            Case "Hours"
                UpdateFrequencyMinutes = Val(nudFrequency.Text) * 60
            Case "Days"
                UpdateFrequencyMinutes = Val(nudFrequency.Text) * 60 * 24
            Case "Weeks"
                UpdateFrequencyMinutes = Val(nudFrequency.Text) * 60 * 24 * 7
        End Select

        ' The minimum comes from either the fixed floor or the provider's requested interval. A
        ' requested value replaces the floor even when it is lower: with 30 requested, 45 minutes
        ' passes, but with 1440 requested, 12 hours (720) fails.
        If txtRequestedIntervalMinutes.Text = "" Then
            If UpdateFrequencyMinutes < 60 Then
                MessageBox.Show("You may not specify an update interval less than 60 minutes." & vbCrLf & _
                    "Lower intervals are considered bad behaviour and" & vbCrLf & _
                    "risk generating error returns from feed providers.", _
                    "Update interval problem", MessageBoxButtons.OK, MessageBoxIcon.Error)
                nudFrequency.Focus()
                Return False
            End If
        Else
            ' The requested interval box must hold text that CLng can convert, or this line throws
            ' before any message is shown.
            Dim intRequestedIntervalMinutes As Long = CLng(txtRequestedIntervalMinutes.Text)
            If UpdateFrequencyMinutes < intRequestedIntervalMinutes Then
                MessageBox.Show("The feed provider requests a minimum poll interval of " _
                    & Format(CLng(txtRequestedIntervalMinutes.Text), "#,##0") & " minutes." & vbCrLf & _
                    "Requesting data more frequently is considered bad behaviour and" & vbCrLf & _
                    "risks generating error returns from feed providers.", _
                    "Update interval problem", MessageBoxButtons.OK, MessageBoxIcon.Error)
                nudFrequency.Focus()
                Return False
            End If
        End If

        ' Validate userid and/or password  - mustn't have one without the other.
        ' Must have id and pwd name, or neither.

        If txtUserId.Text <> "" And txtPassword.Text = "" Then
            ' Credentials must come as a pair. This check and the next reject a lone user id or a
            ' lone password.
            MessageBox.Show("You have specified a user id without a password.", _
                "Missing password", MessageBoxButtons.OK, MessageBoxIcon.Error)
            txtPassword.Focus()
            Return False
        End If
        If txtUserId.Text = "" And txtPassword.Text <> "" Then
            MessageBox.Show("You have specified a password without a user id.", _
                "Missing password", MessageBoxButtons.OK, MessageBoxIcon.Error)
            txtUserId.Focus()
            Return False
        End If

        ' Without credentials, the three session-login fields must all be blank, because a login
        ' page with nothing to enter is meaningless.
        If txtUserId.Text = "" Then
            If txtPwdPageTitle.Text.Trim <> "" Then
                MessageBox.Show("You have specified a password screen identity but no user id or password.", _
                    "Missing id/password", MessageBoxButtons.OK, MessageBoxIcon.Error)
                txtPwdPageTitle.Focus()
                Return False
            End If
            If txtUIDFieldName.Text.Trim <> "" Then
                MessageBox.Show("You have specified a user id text box but no user id or password.", _
                    "Missing id/password", MessageBoxButtons.OK, MessageBoxIcon.Error)
                txtUIDFieldName.Focus()
                Return False
            End If
            If txtPwdFieldName.Text.Trim <> "" Then
                MessageBox.Show("You have specified a password text box but no user id or password.", _
                    "Missing id/password", MessageBoxButtons.OK, MessageBoxIcon.Error)
                txtPwdFieldName.Focus()
                Return False
            End If
        Else
            ' With credentials, the login page title and both field names form a set: either all
            ' three are blank, so plain credentials are used, or all three are filled in.
            If txtPwdPageTitle.Text.Trim = "" Then
                If txtUIDFieldName.Text.Trim <> "" OrElse txtPwdFieldName.Text.Trim <> "" Then
                    MessageBox.Show("You have not specified a session-based password page but you have specified a user id and/or password field name.", _
                        "Missing password page", MessageBoxButtons.OK, MessageBoxIcon.Error)
                    txtPwdPageTitle.Focus()
                    Return False
                End If
            Else
                If txtUIDFieldName.Text.Trim = "" OrElse txtPwdFieldName.Text.Trim = "" Then
                    MessageBox.Show("You have specified a session-based password page but you have not specified a user id and password field name.", _
                        "Missing field names", MessageBoxButtons.OK, MessageBoxIcon.Error)
                    txtPwdPageTitle.Focus()
                    Return False
                End If
                ' The two field names must differ, or the same value would be written to one field
                ' of the login form. This comparison uses the untrimmed text.
                If txtUIDFieldName.Text = txtPwdFieldName.Text Then
                    MessageBox.Show("You have specified the same field name for both user id and password.", _
                        "Field name problem", MessageBoxButtons.OK, MessageBoxIcon.Error)
                    txtUIDFieldName.Focus()
                    Return False
                End If
            End If
        End If

        ' Fetching the feed can take a while, so the wait cursor stays up until a return. The
        ' network and lookup failures below restore the default cursor before leaving.
        Cursor.Current = Cursors.WaitCursor


        ' Check that the RSS sources look OK.
        ' Do this before we assign the changes to the xmlSettings document as if it
        ' causes a crash we'll lose our changes, forcing the user to re-enter them.

        If txtRSSSource.Text <> sInitialRSSSourceValue Then

            ' The feed is only probed when the source has changed since it was last checked, so
            ' repeated saves of the same URL skip the network.
            If OnTheNet() Then
                myHttpWebRequest = HttpWebRequest.Create(txtRSSSource.Text)
                ' A one-shot HTTP 1.0 request with no persistent connection keeps the probe
                ' self-contained.
                myHttpWebRequest.KeepAlive = False
                myHttpWebRequest.ProtocolVersion = HttpVersion.Version10
                ' An If-Modified-Since this far back makes a not-modified reply unlikely, so the
                ' server should return the full feed body.
                myHttpWebRequest.IfModifiedSince = New Date(2000, 1, 1)

                ' The proxy flag passed in is the inverse of the checkbox, matching how SetProxy
                ' is called here.
                SetProxy(myHttpWebRequest, Not cbProxy.Checked)

                ' Compressed replies are only requested when compression is not disabled. The
                ' ContentEncoding switch below then unwraps whichever encoding the server actually
                ' used.
                If Not cbDisableCompression.Checked Then
                    myHttpWebRequest.Headers.Add("Accept-Encoding", "gzip, deflate")
                End If

                Dim myStream As Stream

                Try
                    ' The response is held in a class-level field, not a local, so it is shared
                    ' with other code in the class.
                    myHttpWebResponse = myHttpWebRequest.GetResponse
                Catch myException As Exception
                    ' Error in accessing the resource, eg. the URL does not exist
                    ' Let the user deal with it as they choose
                    If MessageBox.Show("Cannot access the RSS source.  Do you want to keep this reference anyway?" & vbCrLf _
                        & "Problem found: " & myException.Message, _
                        "Invalid RSS source", MessageBoxButtons.YesNo) = Windows.Forms.DialogResult.No Then
                        txtRSSSource.Focus()
                        Cursor.Current = Cursors.Default
                        Return False
                    End If
                    ' Jumping straight to the save means nodTitle and nodAtomTitle stay Nothing, so
                    ' the stored title and link are left as they were.
                    GoTo StartChannelXMLAlteration
                End Try

                ' Try reading what's supposed to be passed back to us for an XML document.

                ' Get the XML document which hopefully has been passed back to us
                Dim objHttpWebResponseXML As New XmlDataDocument

                ' The server's reported encoding picks the decompressor. gzip uses SharpZipLib's
                ' GZip stream, deflate its zlib-style inflater, and anything else is read as is.
                Select Case myHttpWebResponse.ContentEncoding.ToLower
                    Case "gzip"
                        myStream = New ICSharpCode.SharpZipLib.GZip.GZipInputStream(myHttpWebResponse.GetResponseStream)

                    Case "deflate"
                        myStream = New ICSharpCode.SharpZipLib.Zip.Compression.Streams.InflaterInputStream(myHttpWebResponse.GetResponseStream)

                    Case Else
                        myStream = myHttpWebResponse.GetResponseStream
                End Select
                ' StreamReader with no encoding given reads the bytes as UTF-8 unless a byte-order
                ' mark says otherwise, and the whole body is then parsed in one go.
                Dim myStreamReader As New StreamReader(myStream)

                Try
                    ' Documents that conform to some flavour of RSS/RDF can be read as pure XML and then
                    ' parsed without having to strip out the HTML tags
                    objHttpWebResponseXML.LoadXml(myStreamReader.ReadToEnd)
                Catch myException As Exception
                    ' We haven't had back what we expected - complain bitterly
                    If MessageBox.Show("RSS source does not provide a valid XML document.  Do you want to keep this reference anyway?" & vbCrLf _
                        & "Problem found: " & myException.Message, _
                        "Invalid RSS source", MessageBoxButtons.YesNo) = Windows.Forms.DialogResult.No Then
                        txtRSSSource.Focus()
                        Cursor.Current = Cursors.Default
                        Return False
                    End If
                    ' A malformed body can still be kept. The save then proceeds with the title
                    ' and link left untouched.
                    GoTo StartChannelXMLAlteration
                End Try

                ' How does the XML document conform?

                ' Finally release all resources allocated by this GetResponse
                myHttpWebResponse.Close()

                ' Well, we got something - but what? Even though XML doesn't define any standards
                ' most RSS formats do

                Dim nodRSSVersion As XmlNode
                ' An unnamespaced path like "rss" only matches a root element named rss with no
                ' namespace, which is how RSS 0.9x/2.0 feeds are laid out.
                nodRSSVersion = objHttpWebResponseXML.SelectSingleNode("rss")
                If Not nodRSSVersion Is Nothing Then
                    ' Non-namespaced RSS format with version other than RDF
                    nodTitle = objHttpWebResponseXML.SelectSingleNode("rss/channel/title")
                    nodLink = objHttpWebResponseXML.SelectSingleNode("rss/channel/link")
                Else
                    ' Try various RSS namespaced versions
                    Dim myNsMgr As New XmlNamespaceManager(objHttpWebResponseXML.NameTable)
                    ' RSS 1.0 feeds put channel inside rdf:RDF in these namespaces, so both
                    ' prefixes must be registered before the namespaced XPath can match.
                    myNsMgr.AddNamespace("rss", "http://purl.org/rss/1.0/")
                    myNsMgr.AddNamespace("rdf", "http://www.w3.org/1999/02/22-rdf-syntax-ns#")
                    ' When there is no RDF channel, the document is tried as Atom: first the older
                    ' Atom namespace, then the 2005 one.
                    If objHttpWebResponseXML.SelectSingleNode("rdf:RDF/rss:channel", myNsMgr) Is Nothing Then
                        ' Not RSS - try Atom
                        Dim myNsMgrAtom As New XmlNamespaceManager(objHttpWebResponseXML.NameTable)
                        myNsMgrAtom.AddNamespace("atom", "http://purl.org/atom/ns#")
                        nodAtomTitle = objHttpWebResponseXML.SelectSingleNode("atom:feed/atom:title", myNsMgrAtom)
                        Dim strAtomURL As String = ""
                        ' The first link whose rel is "alternate" supplies the site URL. Links
                        ' without rel are skipped, and if none qualify the URL stays empty.
                        For Each nodAtomLink As XmlNode In objHttpWebResponseXML.SelectNodes("atom:feed/atom:link", myNsMgrAtom)
                            If Not nodAtomLink.Attributes("rel") Is Nothing Then
                                If nodAtomLink.Attributes("rel").Value = "alternate" Then
                                    strAtomURL = nodAtomLink.Attributes("href").Value
                                    Exit For
                                End If
                            End If
                        Next
                        ' A missing title under the older namespace triggers the 2005 Atom
                        ' namespace lookup, and the URL found so far is reset for that pass.
                        If nodAtomTitle Is Nothing Then
                            Dim myNsMgrAtom1_0 As New XmlNamespaceManager(objHttpWebResponseXML.NameTable)
                            myNsMgrAtom1_0.AddNamespace("atom", "http://www.w3.org/2005/Atom")
                            nodAtomTitle = objHttpWebResponseXML.SelectSingleNode("atom:feed/atom:title", myNsMgrAtom1_0)
                            strAtomURL = ""
                            For Each nodAtomLink As XmlNode In objHttpWebResponseXML.SelectNodes("atom:feed/atom:link", myNsMgrAtom1_0)
                                If Not nodAtomLink.Attributes("rel") Is Nothing Then
                                    If nodAtomLink.Attributes("rel").Value = "alternate" Then
                                        strAtomURL = nodAtomLink.Attributes("href").Value
                                        Exit For
                                    End If
                                End If
                            Next
                        End If
                        If nodAtomTitle Is Nothing Then
                            capTitle.Text = "No title"
                        Else
                            ' GetAtomContent is given the title node and True, and the result
                            ' becomes the channel's title caption.
                            capTitle.Text = GetAtomContent(nodAtomTitle, True)
                        End If
                        capLink.Text = strAtomURL
                        ' The Atom branch fills the captions itself and skips the RSS title/link
                        ' check below.
                        GoTo StartChannelXMLAlteration
                    End If
                    nodTitle = objHttpWebResponseXML.SelectSingleNode("rdf:RDF/rss:channel/rss:title", myNsMgr)
                    nodLink = objHttpWebResponseXML.SelectSingleNode("rdf:RDF/rss:channel/rss:link", myNsMgr)
                End If

                ' A feed missing either the title or the link is treated as unsupported. Keeping
                ' it saves the source but leaves the stored title and link as they were.
                If nodTitle Is Nothing Or nodLink Is Nothing Then
                    If MessageBox.Show("The RSS source you specified does not conform to a supported format.  Do you want to keep this reference anyway?", _
                        "Invalid RSS source", MessageBoxButtons.YesNo) = Windows.Forms.DialogResult.No Then
                        txtRSSSource.Focus()
                        Cursor.Current = Cursors.Default
                        Return False
                    End If
                Else
                    ' We have an appropriate response - just trust the provider to get it right
                    capTitle.Text = nodTitle.InnerText
                    ' The captions shown on the form are also what get written into the channel
                    ' element at save time.
                    capLink.Text = nodLink.InnerText
                End If


            Else
                ' When offline, only a warning is shown. The save continues, and the next line
                ' still marks this source as checked, so it is not probed on later saves.
                MessageBox.Show("Warning: You do not appear to be connected to the internet so the RSS source cannot be checked.", _
                    "Not connected", MessageBoxButtons.OK)
            End If

        End If

StartChannelXMLAlteration:
        ' Recording the saved source here means the probe only runs again when the URL text
        ' changes.
        sInitialRSSSourceValue = txtRSSSource.Text

        ' Now all the tests have passed, we can apply the changes.

        Dim nodChannel1 As XmlNode

        ' The list's selected index must match the position of the channel among the Channels
        ' child nodes. XmlNodeList.Item returns Nothing for an index out of range, including -1
        ' when nothing is selected.
        nodChannel1 = xmlSettings.DocumentElement.SelectSingleNode("Channels").ChildNodes.Item(ChannelList.SelectedIndex)
        If nodChannel1 Is Nothing Then
            MessageBox.Show("Impossible happened finding the channel to update.", _
                "Internal error", MessageBoxButtons.OK)
            Cursor.Current = Cursors.Default
            Return False
        End If

        With nodChannel1

            ' The title and htmlURL are only replaced when a probe found a title, so a failed or
            ' skipped probe preserves the existing values.
            If Not (nodTitle Is Nothing) Or Not (nodAtomTitle Is Nothing) Then
                .Attributes("Title").Value = capTitle.Text
                If .SelectSingleNode("htmlURL") Is Nothing Then
                    nodTemp = xmlSettings.CreateElement("htmlURL")
                    .AppendChild(nodTemp)
                End If
                .SelectSingleNode("htmlURL").InnerText = capLink.Text
            End If

            ' The feed URL is always written, whether or not it was probed or changed.
            .SelectSingleNode("xmlURL").InnerText = txtRSSSource.Text

            ' Update the interval & related fields if necessary

            If .SelectSingleNode("UpdateFrequency").InnerText <> nudFrequency.Text _
                OrElse .SelectSingleNode("UpdateUnit").InnerText <> dupdUnits.Text _
                Then

                ' Frequency and unit are only rewritten, and CheckDue only rescheduled, when one
                ' of them differs from the stored text.
                .SelectSingleNode("UpdateFrequency").InnerText = nudFrequency.Text
                .SelectSingleNode("UpdateUnit").InnerText = dupdUnits.Text

                ' A channel that has never been read gets its CheckDue removed instead of
                ' computed, because there is no LastRead to count from.
                If .SelectSingleNode("LastRead") Is Nothing Then
                    If Not .SelectSingleNode("CheckDue") Is Nothing Then
                        .RemoveChild(.SelectSingleNode("CheckDue"))
                    End If
                Else
                    Dim CheckDueUnitMultiplier As Long
                    Dim intRandomOffset As Integer
                    Dim UpdateInterval As Integer
                    ' The interval is re-read from the element just written, so it must be text
                    ' that CInt can convert.
                    UpdateInterval = CInt(nodChannel1.SelectSingleNode("UpdateFrequency").InnerText)
                    Dim strUpdateUnit As String
                    strUpdateUnit = nodChannel1.SelectSingleNode("UpdateUnit").InnerText
                    If strUpdateUnit = "Weeks" Then
                        ' CheckDue is built in minutes, as UpdateChannels reckons it.
                        CheckDueUnitMultiplier = 7 * 24 * 60
                    ElseIf strUpdateUnit = "Days" Then
                        CheckDueUnitMultiplier = 24 * 60
                    ElseIf strUpdateUnit = "Minutes" Then
                        CheckDueUnitMultiplier = 1
                    Else
                        ' Any unit other than Weeks, Days or Minutes, including Hours, counts in
                        ' 60-minute steps.
                        CheckDueUnitMultiplier = 60
                    End If
                    ' Add some randomness into the mix if requested
                    If xmlSettings.DocumentElement.SelectSingleNode("Randomise").InnerText = "1" Then
                        ' Random.Next excludes its upper bound, so the offset runs from -10 to 9
                        ' minutes. For example, 3 Hours gives 180 minutes, and an offset of -4
                        ' puts CheckDue 176 minutes after LastRead.
                        intRandomOffset = randomNumber.Next(-10, 10)
                    Else
                        intRandomOffset = 0
                    End If
                    If .SelectSingleNode("CheckDue") Is Nothing Then
                        nodTemp = xmlSettings.CreateElement("CheckDue")
                        ' Example: 2 Days with LastRead at 10:00 gives 48 hours later at 10:00,
                        ' then shifts by the random minutes. Units other than Weeks, Days and
                        ' Minutes count as hours. The "s" format writes a sortable date and time.
                        nodTemp.InnerText = _
                            DateAdd(DateInterval.Minute, intRandomOffset, _
                            (DateAdd(DateInterval.Minute, UpdateInterval * CheckDueUnitMultiplier, _
                            CType(.SelectSingleNode("LastRead").InnerText, Date)))).ToString("s")
                        ' The new CheckDue element is appended at the end of the channel's
                        ' children, while an existing one is updated in place.
                        .AppendChild(nodTemp)
                    Else
                        .SelectSingleNode("CheckDue").InnerText = _
                            DateAdd(DateInterval.Minute, intRandomOffset, _
                            (DateAdd(DateInterval.Minute, UpdateInterval * CheckDueUnitMultiplier, _
                            CType(.SelectSingleNode("LastRead").InnerText, Date)))).ToString("s")

                    End If
                End If
            End If

            ' Decide what to do with repect to a user id and password being specified
            If txtUserId.Text = "" Then
                ' Clearing the user id removes all three credential elements, so no stale
                ' password, plain or encrypted, is left behind.
                If .SelectSingleNode("UserId") IsNot Nothing Then
                    .RemoveChild(.SelectSingleNode("UserId"))
                End If
                If .SelectSingleNode("Password") IsNot Nothing Then
                    .RemoveChild(.SelectSingleNode("Password"))
                End If
                If .SelectSingleNode("EncryptedPassword") IsNot Nothing Then
                    .RemoveChild(.SelectSingleNode("EncryptedPassword"))
                End If
            Else
                If .SelectSingleNode("UserId") Is Nothing Then
                    nodTemp = xmlSettings.CreateElement("UserId")
                    .AppendChild(nodTemp)
                End If
                If .SelectSingleNode("Password") Is Nothing Then
                    nodTemp = xmlSettings.CreateElement("Password")
                    .AppendChild(nodTemp)
                End If
                .SelectSingleNode("UserId").InnerText = txtUserId.Text
                ' The Password element always receives the typed text. EncryptedPassword is only
                ' added for encryption options 2 and 3.
                .SelectSingleNode("Password").InnerText = txtPassword.Text

                Dim strEncryptionOption As String = xmlSettings.DocumentElement.SelectSingleNode("EncryptionOption").InnerText
                ' Option 1 only warns, and the password is kept in the Password element as typed.
                If strEncryptionOption = "1" Then
                    MessageBox.Show("Warning: you have not set an encryption password on the 'General settings' tab.  " _
                    & "Your password will not be stored securely." & vbCrLf _
                    & "You should set a password straightaway if there is a risk that anyone else will use this machine or have access to the Aggregator directory.", _
                    "Warning", MessageBoxButtons.OK)
                ElseIf strEncryptionOption = "2" Then
                    ' Generated password
                    If Not Encrypt(txtPassword.Text, strResponse, "ENCRYPTION_KEY_PLACEHOLDER") Then
                        ' Encrypt reports success through its return value and puts either the
                        ' encrypted text or the error message into strResponse.
                        MessageBox.Show("Problem encrypting the password.  Problem is: " & strResponse, _
                        "Encryption problem", MessageBoxButtons.OK)
                        Return False
                    End If
                    If .SelectSingleNode("EncryptedPassword") Is Nothing Then
                        nodTemp = xmlSettings.CreateElement("EncryptedPassword")
                        .AppendChild(nodTemp)
                    End If
                    .SelectSingleNode("EncryptedPassword").InnerText = strResponse
                ElseIf strEncryptionOption = "3" Then
                    ' Session-prompted password
                    If Not Encrypt(txtPassword.Text, strResponse, xmlSettings.DocumentElement.SelectSingleNode("EncryptionPassword").InnerText) Then
                        MessageBox.Show("Problem encrypting the password.  Problem is: " & strResponse, _
                        "Encryption problem", MessageBoxButtons.OK)
                        Return False
                    End If
                    If .SelectSingleNode("EncryptedPassword") Is Nothing Then
                        nodTemp = xmlSettings.CreateElement("EncryptedPassword")
                        .AppendChild(nodTemp)
                    End If
                    .SelectSingleNode("EncryptedPassword").InnerText = strResponse
                End If
            End If

            ' Always set a password screen title
            If .SelectSingleNode("PasswordPageTitle") Is Nothing Then
                nodTemp = xmlSettings.CreateElement("PasswordPageTitle")
                .AppendChild(nodTemp)
            End If
            If .SelectSingleNode("UIDFieldName") Is Nothing Then
                nodTemp = xmlSettings.CreateElement("UIDFieldName")
                .AppendChild(nodTemp)
            End If
            If .SelectSingleNode("PwdFieldName") Is Nothing Then
                nodTemp = xmlSettings.CreateElement("PwdFieldName")
                .AppendChild(nodTemp)
            End If
            ' The trimmed values are saved, so surrounding spaces entered in the boxes never reach
            ' the settings.
            .SelectSingleNode("PasswordPageTitle").InnerText = txtPwdPageTitle.Text.Trim
            .SelectSingleNode("UIDFieldName").InnerText = txtUIDFieldName.Text.Trim
            .SelectSingleNode("PwdFieldName").InnerText = txtPwdFieldName.Text.Trim

            If cbShowBalloons.Checked Then
                ' ShowBalloons and UseProxy are assumed to exist already and hold "1" or "0".
                ' Unlike the flags below, they are never created or removed here.
                .SelectSingleNode("ShowBalloons").InnerText = "1"
            Else
                .SelectSingleNode("ShowBalloons").InnerText = "0"
            End If

            If cbProxy.Checked Then
                .SelectSingleNode("UseProxy").InnerText = "1"
            Else
                .SelectSingleNode("UseProxy").InnerText = "0"
            End If

            ' For this flag and the next four, an empty element's presence means on and its
            ' absence means off, so only add and remove are needed.
            If cbSuppressHTTPHeaders.Checked Then
                If .SelectSingleNode("SuppressHTTPHeaders") Is Nothing Then
                    nodTemp = xmlSettings.CreateElement("SuppressHTTPHeaders")
                    .AppendChild(nodTemp)
                End If
            Else
                If Not .SelectSingleNode("SuppressHTTPHeaders") Is Nothing Then
                    .RemoveChild(.SelectSingleNode("SuppressHTTPHeaders"))
                End If
            End If

            If cbDisableCompression.Checked Then
                If .SelectSingleNode("DisableCompression") Is Nothing Then
                    nodTemp = xmlSettings.CreateElement("DisableCompression")
                    .AppendChild(nodTemp)
                End If
            Else
                If Not .SelectSingleNode("DisableCompression") Is Nothing Then
                    .RemoveChild(.SelectSingleNode("DisableCompression"))
                End If
            End If


            If cbNewsflashOnly.Checked Then
                If .SelectSingleNode("NewsflashOnly") Is Nothing Then
                    nodTemp = xmlSettings.CreateElement("NewsflashOnly")
                    .AppendChild(nodTemp)
                End If
            Else
                If Not .SelectSingleNode("NewsflashOnly") Is Nothing Then
                    .RemoveChild(.SelectSingleNode("NewsflashOnly"))
                End If
            End If

            If cbSuppressDownloadAlerts.Checked Then
                If .SelectSingleNode("SuppressDownloadAlerts") Is Nothing Then
                    nodTemp = xmlSettings.CreateElement("SuppressDownloadAlerts")
                    .AppendChild(nodTemp)
                End If
            Else
                If Not .SelectSingleNode("SuppressDownloadAlerts") Is Nothing Then
                    .RemoveChild(.SelectSingleNode("SuppressDownloadAlerts"))
                End If
            End If

            If cbDecodeURLs.Checked Then
                If .SelectSingleNode("DecodeURLs") Is Nothing Then
                    nodTemp = xmlSettings.CreateElement("DecodeURLs")
                    .AppendChild(nodTemp)
                End If
            Else
                If Not .SelectSingleNode("DecodeURLs") Is Nothing Then
                    .RemoveChild(.SelectSingleNode("DecodeURLs"))
                End If
            End If

            ' Writing the trimmed text back to the box means the comparison and the stored value
            ' both use the trimmed form.
            txtChannelDirectory.Text = txtChannelDirectory.Text.Trim

            ' Either blank or the placeholder wording means use the general directory, and the
            ' channel's own Directory element is then removed.
            If txtChannelDirectory.Text <> "" AndAlso txtChannelDirectory.Text <> "Use directory from 'General settings'" Then
                If .SelectSingleNode("Directory") Is Nothing Then
                    nodTemp = xmlSettings.CreateElement("Directory")
                    .AppendChild(nodTemp)
                End If
                .SelectSingleNode("Directory").InnerText = txtChannelDirectory.Text
            Else
                If Not .SelectSingleNode("Directory") Is Nothing Then
                    .RemoveChild(.SelectSingleNode("Directory"))
                End If
            End If

            ' Every existing phrase is removed first so the box's lines replace the old set
            ' instead of adding to it.
            Do While Not .SelectSingleNode("FlashPhrase") Is Nothing
                .RemoveChild(.SelectSingleNode("FlashPhrase"))
            Loop

            strLine = txtFlash.Text
            ' Splits the text on CR or LF, one line per pass. For "abc" CR LF "def": the first
            ' pass yields "abc" and leaves LF "def", the second yields nothing and leaves "def",
            ' and the third yields "def". Blank lines create no element.
            Do While Trim(strLine) <> ""
                strFlash = ""
                For intCharacter = 1 To Len(strLine)
                    If Mid$(strLine, intCharacter, 1) = vbCr Or Mid$(strLine, intCharacter, 1) = vbLf Then
                        Exit For
                    End If
                    strFlash = strFlash & Mid$(strLine, intCharacter, 1)
                Next
                If strFlash <> "" Then
                    nodFlash = xmlSettings.CreateElement("FlashPhrase")
                    nodFlash.InnerText = strFlash
                    nodChannel1.AppendChild(nodFlash)
                End If
                ' When no line break is found, the For loop ends with intCharacter one past the
                ' length, so the Mid$ call returns an empty string and the loop stops.
                If intCharacter = Len(strLine) Then
                    ' Line ends with a single CR or LF
                    strLine = ""
                Else
                    ' ditch the CR or LF
                    strLine = Mid$(strLine, intCharacter + 1)
                End If
            Loop

            ' Advert match
            Do While Not .SelectSingleNode("AdvertMatch") Is Nothing
                ' Advert matches are replaced wholesale in the same way as flash phrases.
                .RemoveChild(.SelectSingleNode("AdvertMatch"))
            Loop

            ' The same CR/LF splitting as for flash phrases turns each non-blank line into one
            ' AdvertMatch element.
            strLine = txtAdvert.Text
            Do While Trim(strLine) <> ""
                strFlash = ""
                For intCharacter = 1 To Len(strLine)
                    If Mid$(strLine, intCharacter, 1) = vbCr Or Mid$(strLine, intCharacter, 1) = vbLf Then
                        Exit For
                    End If
                    strFlash = strFlash & Mid$(strLine, intCharacter, 1)
                Next
                If strFlash <> "" Then
                    nodFlash = xmlSettings.CreateElement("AdvertMatch")
                    nodFlash.InnerText = strFlash
                    nodChannel1.AppendChild(nodFlash)
                End If
                If intCharacter = Len(strLine) Then
                    ' Line ends with a single CR or LF
                    strLine = ""
                Else
                    ' ditch the CR or LF
                    strLine = Mid$(strLine, intCharacter + 1)
                End If
            Loop

        End With

        ' update the channel names in the channel list and retain the selected index
        intCharacter = ChannelList.SelectedIndex
        ' The list is rebuilt from the document so a changed title shows. Its order follows the
        ' Channels children, which keeps index-based lookup in step.
        ChannelList.Items.Clear()
        ChannelList.BeginUpdate()
        nodChannels = xmlSettings.DocumentElement.SelectSingleNode("Channels")
        For Each nodChannel1 In nodChannels.ChildNodes
            ' Titles pass through PlainText before display, while the stored attribute keeps the
            ' raw title.
            ChannelList.Items.Add(PlainText(nodChannel1.Attributes("Title").Value))
        Next
        ChannelList.EndUpdate()
        ' The saved index is restored after the rebuild, so the same channel remains selected.
        ChannelList.SelectedIndex = intCharacter

        Cursor.Current = Cursors.Default

        Return True

    End Function
End Class
