Imports Microsoft.VisualBasic
Imports System.ComponentModel
Imports System.Windows.Forms
Imports System.Runtime.InteropServices
Imports System.IO
Imports System.Net
Imports System.Xml
Imports System.Threading
Imports System.Web.HttpUtility

Public Class Main
    Inherits System.Windows.Forms.Form

    Public Const FILE_ATTRIBUTE_NORMAL As Short = &H80
    Public Const FILE_FLAG_NO_BUFFERING As Integer = &H20000000
    Public Const FILE_FLAG_WRITE_THROUGH As Integer = &H80000000
    Public Const PIPE_ACCESS_DUPLEX As Short = &H3
    Public Const PIPE_READMODE_MESSAGE As Short = &H2
    Public Const PIPE_TYPE_MESSAGE As Short = &H4
    Public Const PIPE_WAIT As Short = &H0
    Public Const INVALID_HANDLE_VALUE As Short = -1

    Dim feedPage As String
    Dim feedPageWritten As Boolean = False

    Dim xmlAggregatorList As XmlDocument

    Public Declare Function CreateNamedPipe Lib "kernel32" Alias "CreateNamedPipeA" (ByVal lpName As String, ByVal dwOpenMode As Integer, ByVal dwPipeMode As Integer, ByVal nMaxInstances As Integer, ByVal nOutBufferSize As Integer, ByVal nInBufferSize As Integer, ByVal nDefaultTimeOut As Integer, ByVal lpSecurityAttributes As IntPtr) As Integer
    Public Declare Function ConnectNamedPipe Lib "kernel32" (ByVal hNamedPipe As Integer, ByVal lpOverlapped As Integer) As Integer
    Public Declare Function DisconnectNamedPipe Lib "kernel32" (ByVal hNamedPipe As Integer) As Integer
    Public Declare Function WriteFile Lib "kernel32" (ByVal hFile As Integer, ByRef lpBuffer As Byte, ByVal nNumberOfBytesToWrite As Integer, ByRef lpNumberOfBytesWritten As Integer, ByVal lpOverlapped As Integer) As Integer
    Public Declare Function ReadFile Lib "kernel32" (ByVal hFile As Integer, ByRef lpBuffer As Byte, ByVal nNumberOfBytesToRead As Integer, ByRef lpNumberOfBytesRead As Integer, ByVal lpOverlapped As Integer) As Integer
    Public Declare Function FlushFileBuffers Lib "kernel32" (ByVal hFile As Integer) As Integer
    Public Declare Function CloseHandle Lib "kernel32" (ByVal hObject As Integer) As Integer
    Public Declare Function CallNamedPipe Lib "kernel32" Alias "CallNamedPipeA" (ByVal lpNamedPipeName As String, ByRef lpInBuffer As Byte, ByVal nInBufferSize As Integer, ByRef lpOutBuffer As Byte, ByVal nOutBufferSize As Integer, ByRef lpBytesRead As Integer, ByVal nTimeOut As Integer) As Integer

    Public Sub New()
        MyBase.New()
        InitializeComponent()
    End Sub

    Private Sub Main_Load(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles MyBase.Load

        ' If the utility has previously started, and still running, the access to the feed will be
        ' via a named pipe.  If that is not running, we need to delay the start of this second
        ' instance until the first one closes down.

        Dim strBuffer As Byte
        Dim strLine As Byte
        Dim lngBytesRead As Integer
        Dim lngResult As Integer
        strBuffer = 0
        lngBytesRead = 0
        lngResult = CallNamedPipe("\\.\pipe\CITARSSAggregator", strBuffer, 1, strLine, 1, lngBytesRead, 1000)

        ' lngResult tells us if we successfully read from a pipe.  The pipe may be running,
        ' but may not actually have provided us with any data.
        ' We keep attempting to read from the pipe - if successful (lngResult > 0),
        ' but the number of bytes read is less than 1, it might mean the pipe is being set up.

        ' If 0 is returned, the feed has the URL and we've finished this phase of the operation
        ' so the pipe server can close.

        If lngResult > 0 Then
            If lngBytesRead > 0 Then
                strBuffer = 1
                While strLine <> 0 And lngBytesRead > 0 And lngResult > 0
                    lngResult = CallNamedPipe("\\.\pipe\CITARSSAggregator", strBuffer, 1, strLine, 1, lngBytesRead, 1000)
                End While
            End If
        End If

        txtFeedAddress.Text = feedURL

        capScreenText.Text = updateDescription

        ' Copy the feed URL text to the clipboard in case the end-user doesn't want to
        ' use this utility to go direct to an aggregator, but to copy the content of
        ' the clipboard to a location of their choosing.

        System.Windows.Forms.Clipboard.SetDataObject(feedURL)

        If Not feedProvided Then

            Dim sPos As Integer
            feedPage = ""
            For sPos = Len(feedFileName) - 1 To 0 Step -1
                If feedFileName.Substring(sPos, 1) = "\" Or feedFileName.Substring(sPos, 1) = "/" Or feedFileName.Substring(sPos, 1) = ":" Then Exit For
                feedPage = feedFileName.Substring(sPos, 1) & feedPage
            Next

            feedPage = Path.Combine(GetTempFilesFolder(), feedPage & ".xml")

            File.Copy(feedFileName, feedPage, True)
        End If

        loadAggregators()

        ' Start the thread that will respond to the clients requests for the address.
        Dim messagingThread As New Thread(AddressOf ThreadTask)
        messagingThread.Start()

    End Sub

    Private Sub btnExit_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnExit.Click
        CloseDown()
    End Sub

    Public Sub CloseDown()

        ' Close down the RSS Aggregator - removing temp files, if they get built.
        If tempFilesFolder <> "" Then
            Dim tmpFile As String
            For Each tmpFile In Directory.GetFiles(tempFilesFolder)
                Try
                    File.Delete(tmpFile)
                Catch ex As Exception
                End Try
            Next
        End If

        Application.Exit()
        End

    End Sub

    Public Sub WriteFeedPage()

        Dim StreamOut As FileStream
        Dim response As HttpWebResponse
        Dim content As String = GetPageText(response, feedURL)

        StreamOut = New FileStream(Path.Combine(GetTempFilesFolder(), "Feed.xml"), FileMode.Create)
        Dim feedWriter As New StreamWriter(StreamOut, System.Text.Encoding.ASCII)
        feedWriter.WriteLine(content)
        feedWriter.Close()
        feedPageWritten = True

    End Sub


    Public Sub ThreadTask()

        Dim bytesRead As Integer
        Dim bytesWritten As Integer
        Dim lngCharacterRead As Byte
        Dim lngCharacterToWrite As Byte
        Dim iPointer As Integer = 0

        Dim lngPipe As Integer
        lngPipe = CreateNamedPipe( _
                 "\\.\pipe\CITARSSAggregator", _
                 PIPE_ACCESS_DUPLEX Or FILE_FLAG_WRITE_THROUGH, _
                 PIPE_READMODE_MESSAGE Or PIPE_TYPE_MESSAGE Or PIPE_WAIT, _
                 10, _
                 10000, _
                 2000, _
                 10000, _
                 IntPtr.Zero)

        Dim lngResult As Integer


        Do

            lngResult = ConnectNamedPipe(lngPipe, 0)

            lngResult = ReadFile(lngPipe, lngCharacterRead, 1, bytesRead, 0)


            ' 0 indicates that we're starting for the first time, so we reset
            ' iPointer to scan the feedURL string from the start.

            If lngCharacterRead = 0 Then iPointer = 0


            If iPointer >= feedURL.Length Then

                ' We've already written out all the characters, so this time we write out '0'
                ' to tell the client that we've reached the end of the RSS feed URL.
                ' After writing this value we close the pipe - won't be using it again.

                lngCharacterToWrite = 0

                CloseDown()

            Else

                ' We write the URL out 1 character at a time in the hope that this prevents
                ' the thread from getting "out of sync" with the main task causing problems.

                lngCharacterToWrite = CByte(Asc(feedURL.Substring(iPointer, 1)))
                iPointer += 1

            End If

            lngResult = WriteFile(lngPipe, lngCharacterToWrite, 1, bytesWritten, 0)
            lngResult = FlushFileBuffers(lngPipe)
            lngResult = DisconnectNamedPipe(lngPipe)

        Loop

    End Sub

    Private Sub linkAbout_LinkClicked(ByVal sender As System.Object, ByVal e As System.Windows.Forms.LinkLabelLinkClickedEventArgs) Handles linkAbout.LinkClicked
        Dim aboutForm As New About
        aboutForm.ShowDialog()
        aboutForm.Dispose()
    End Sub

    Public Sub loadAggregators()

        ' Defensive coding follows:
        ' Try to find the list of Aggregators in Application and Local Settings folders.
        ' If we can't, default to the Startup Path.  This may or may not help but it can't
        ' do any harm modify it let's try to find a better folder to use.
        ' The reason for thinking that it might be useful to work in the local settings
        ' folder: updates to the list would be stored on each computer how updates the
        ' list of aggregators from the internet.

        If aggregatorListFileName = "" Then
            If File.Exists(Path.Combine(Path.Combine(Environment.GetFolderPath(Environment.SpecialFolder.ApplicationData), "WELTENOR\RSSA"), "AggregatorList.xml")) Then
                aggregatorListFileName = Path.Combine(Path.Combine(Environment.GetFolderPath(Environment.SpecialFolder.ApplicationData), "WELTENOR\RSSA"), "AggregatorList.xml")
            ElseIf File.Exists(Path.Combine(Path.Combine(Environment.GetFolderPath(Environment.SpecialFolder.LocalApplicationData), "WELTENOR\RSSA"), "AggregatorList.xml")) Then
                aggregatorListFileName = Path.Combine(Path.Combine(Environment.GetFolderPath(Environment.SpecialFolder.LocalApplicationData), "WELTENOR\RSSA"), "AggregatorList.xml")
            Else
                aggregatorListFileNameCanBeOverridden = True
                aggregatorListFileName = Path.Combine(Application.StartupPath, "AggregatorList.xml")
            End If
        End If

        Try
            xmlAggregatorList = New XmlDocument()
            Dim readerSettings As New XmlReaderSettings()
            readerSettings.DtdProcessing = DtdProcessing.Ignore
            Using listReader As XmlReader = XmlReader.Create(aggregatorListFileName, readerSettings)
                xmlAggregatorList.Load(listReader)
            End Using

            Dim childNode As XmlNode

            cbAggList.Items.Clear()
            cbAggList.Items.Add("Select an aggregator")
            For Each childNode In xmlAggregatorList.DocumentElement.ChildNodes
                cbAggList.Items.Add(childNode.SelectSingleNode("name").InnerText)
            Next
        Catch ex As Exception
            MessageBox.Show("Problem loading the list of aggregators." & vbCrLf & "Problem is: " & ex.Message, "WELTENOR RSS Subscriber", MessageBoxButtons.OK, MessageBoxIcon.Error)
        End Try

    End Sub

    Private Sub btnAggUpdate_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnAggUpdate.Click

        If aggregatorListFileNameCanBeOverridden Then

            Dim aggregatorFolder As String = ""

            If Directory.Exists(Environment.GetFolderPath(Environment.SpecialFolder.ApplicationData)) Then
                Try
                    Directory.CreateDirectory(Path.Combine(Environment.GetFolderPath(Environment.SpecialFolder.ApplicationData), "WELTENOR\RSSA"))
                    aggregatorFolder = Path.Combine(Environment.GetFolderPath(Environment.SpecialFolder.ApplicationData), "WELTENOR\RSSA")
                Catch ex As Exception
                End Try
            End If

            If aggregatorFolder = "" Then
                Try
                    Directory.CreateDirectory(Path.Combine(Environment.GetFolderPath(Environment.SpecialFolder.LocalApplicationData), "WELTENOR\RSSA"))
                    aggregatorFolder = Path.Combine(Environment.GetFolderPath(Environment.SpecialFolder.LocalApplicationData), "WELTENOR\RSSA")
                Catch ex As Exception
                End Try
            End If

            If aggregatorFolder <> "" Then aggregatorListFileName = Path.Combine(aggregatorFolder, "AggregatorList.xml")
            aggregatorListFileNameCanBeOverridden = False
        End If

        Try
            xmlAggregatorList = New XmlDocument()
            Dim readerSettings As New XmlReaderSettings()
            readerSettings.DtdProcessing = DtdProcessing.Ignore
            Using listReader As XmlReader = XmlReader.Create("http://www.QuadeVik.example/RSSA/AggregatorList.xml", readerSettings)
                xmlAggregatorList.Load(listReader)
            End Using
            xmlAggregatorList.Save(aggregatorListFileName)
            loadAggregators()
            MessageBox.Show("Aggregator list successfully updated from the Example Software web site.", "WELTENOR RSS Subscriber", MessageBoxButtons.OK, MessageBoxIcon.Information)
        Catch ex As Exception
            MessageBox.Show("Problem loading the list of aggregators from the WELTENOR web site." & vbCrLf & "Problem is: " & ex.Message, "WELTENOR RSS Subscriber", MessageBoxButtons.OK, MessageBoxIcon.Error)
        End Try

    End Sub

    Private Sub btnAdd2Agg_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnAdd2Agg.Click

        Dim childNode As XmlNode
        For Each childNode In xmlAggregatorList.SelectNodes("/*/*")
            If childNode.SelectSingleNode("name").InnerText = cbAggList.Text Then
                Try
                    System.Diagnostics.Process.Start(childNode.SelectSingleNode("action").InnerText.Replace("&1", txtFeedAddress.Text))
                Catch ex As Exception
                    MessageBox.Show("Problem executing the specified action for this aggregators." & vbCrLf & "Problem is: " & ex.Message, "WELTENOR RSS Subscriber", MessageBoxButtons.OK, MessageBoxIcon.Error)
                End Try
                Return
            End If
        Next

        MessageBox.Show("You must first select an aggregator from the list.", "Need an aggregator", MessageBoxButtons.OK, MessageBoxIcon.Error)
        cbAggList.Focus()

    End Sub

    Private Sub btnShowInNotepad_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnShowInNotepad.Click
        If feedProvided Then
            If Not feedPageWritten Then WriteFeedPage()
            Shell("Notepad.exe """ & Path.Combine(GetTempFilesFolder(), "Feed.xml") & """", AppWinStyle.NormalFocus)
        Else
            Shell("Notepad.exe """ & feedPage & """", AppWinStyle.NormalFocus)
        End If
    End Sub

    Private Sub btnShowInBrowser_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnShowInBrowser.Click
        If feedProvided Then
            If Not feedPageWritten Then WriteFeedPage()
            System.Diagnostics.Process.Start(Path.Combine(GetTempFilesFolder(), "Feed.xml"))
        Else
            System.Diagnostics.Process.Start(feedPage)
        End If
    End Sub

    Private Sub Main_Closing(ByVal sender As Object, ByVal e As System.ComponentModel.CancelEventArgs) Handles MyBase.Closing
    End Sub


End Class
