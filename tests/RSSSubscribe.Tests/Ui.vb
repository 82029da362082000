' Runs RSSSubscribe.exe as a user would, on the X display the tests run on (xvfb-run), in a home
' folder of its own (registry, temp files, aggregator list), and reads what it shows: windows by
' their text through xdotool, and the feed address that Main puts on the clipboard.
Friend Class Ui
    Implements IDisposable

    Public Shared ReadOnly Folder As String = Path.GetDirectoryName(New Uri(GetType(RSSSubscribe.Main).Assembly.CodeBase).LocalPath)
    Public ReadOnly Home As String = Path.Combine(Path.GetTempPath(), "rsssubscribe-" & Guid.NewGuid().ToString("N"))
    Private ReadOnly started As New List(Of Process)

    Public Sub New()
        Directory.CreateDirectory(Home)
    End Sub

    Public Function Start(ByVal ParamArray args() As String) As Process
        Dim info As New ProcessStartInfo("mono", """" & Path.Combine(Folder, "RSSSubscribe.exe") & """ " & String.Join(" ", args))
        info.UseShellExecute = False
        info.EnvironmentVariables("HOME") = Home
        info.EnvironmentVariables("XDG_CONFIG_HOME") = Path.Combine(Home, ".config")
        info.EnvironmentVariables("XDG_DATA_HOME") = Path.Combine(Home, ".local/share")
        info.EnvironmentVariables("MONO_REGISTRY_PATH") = Path.Combine(Home, "registry")
        info.EnvironmentVariables("MONO_IOMAP") = "all"
        ' Its named pipe (stubs/winapi) in its own folder, apart from other programs and tests.
        info.EnvironmentVariables("WINAPI_PIPE_DIR") = Home
        ' The Notepad stand-in is built beside the tests.
        info.EnvironmentVariables("PATH") = Folder & ":" & Environment.GetEnvironmentVariable("PATH")
        Dim program As Process = Process.Start(info)
        started.Add(program)
        Return program
    End Function

    ' The first visible window (form or control) whose text matches pattern, or "" after the wait.
    Public Shared Function Window(ByVal pattern As String, Optional ByVal seconds As Integer = 30) As String
        Dim deadline As DateTime = Now.AddSeconds(seconds)
        Do
            Dim found As String = Xdotool("search --onlyvisible --name """ & pattern & """").Split(ChrW(10))(0).Trim()
            If found <> "" OrElse Now > deadline Then Return found
            Thread.Sleep(300)
        Loop
    End Function

    Public Shared Sub Click(ByVal pattern As String)
        Dim found As String = Window(pattern)
        Assert.True(found <> "", "no window " & pattern)
        Xdotool("mousemove --window " & found & " 5 5 click 1")
    End Sub

    ' Takes the visible windows whose text matches pattern off the screen, uncovering what lies below.
    Public Shared Sub Hide(ByVal pattern As String)
        Xdotool("search --onlyvisible --name """ & pattern & """ windowunmap %@")
    End Sub

    ' Presses the close button on the title bar of the window whose text matches pattern: with no
    ' window manager here, the WM_DELETE_WINDOW message that one would send is sent through Xlib.
    Public Shared Sub CloseByTitleBar(ByVal pattern As String)
        Dim found As String = Window(pattern)
        Assert.True(found <> "", "no window " & pattern)
        Dim display As IntPtr = XOpenDisplay(IntPtr.Zero)
        Dim message As New XClientMessageEvent With {.type = 33, .window = New IntPtr(CLng(found)), .format = 32,
            .messageType = XInternAtom(display, "WM_PROTOCOLS", False), .protocol = XInternAtom(display, "WM_DELETE_WINDOW", False)}
        XSendEvent(display, message.window, False, IntPtr.Zero, message)
        XCloseDisplay(display)
    End Sub

    <StructLayout(LayoutKind.Explicit, Size:=192)>
    Private Structure XClientMessageEvent
        <FieldOffset(0)> Public type As Integer
        <FieldOffset(32)> Public window As IntPtr
        <FieldOffset(40)> Public messageType As IntPtr
        <FieldOffset(48)> Public format As Integer
        <FieldOffset(56)> Public protocol As IntPtr
    End Structure

    <DllImport("libX11.so.6")> Private Shared Function XOpenDisplay(ByVal name As IntPtr) As IntPtr
    End Function
    <DllImport("libX11.so.6")> Private Shared Function XInternAtom(ByVal display As IntPtr, ByVal name As String, ByVal onlyIfExists As Boolean) As IntPtr
    End Function
    <DllImport("libX11.so.6")> Private Shared Function XSendEvent(ByVal display As IntPtr, ByVal window As IntPtr, ByVal propagate As Boolean, ByVal mask As IntPtr, ByRef message As XClientMessageEvent) As Integer
    End Function
    <DllImport("libX11.so.6")> Private Shared Function XCloseDisplay(ByVal display As IntPtr) As Integer
    End Function

    Private Shared Function Xdotool(ByVal args As String) As String
        Dim info As New ProcessStartInfo("xdotool", args)
        info.UseShellExecute = False
        info.RedirectStandardOutput = True
        Using tool As Process = Process.Start(info)
            Dim text As String = tool.StandardOutput.ReadToEnd()
            tool.WaitForExit()
            Return text
        End Using
    End Function

    ' The clipboard's text once it is expected, or what it holds after the wait.
    Public Shared Function ClipboardText(ByVal expected As String) As String
        Dim text As String = ""
        Dim deadline As DateTime = Now.AddSeconds(30)
        Do
            Dim reader As New Thread(Sub() text = Clipboard.GetText())
            reader.SetApartmentState(ApartmentState.STA)
            reader.Start()
            reader.Join()
            If text = expected OrElse Now > deadline Then Return text
            Thread.Sleep(300)
        Loop
    End Function

    Public Sub Dispose() Implements IDisposable.Dispose
        For Each program As Process In started
            If Not program.HasExited Then program.Kill()
        Next
        ' What the subscriber started (the Notepad stand-in) names a file under Home.
        For Each entry As String In Directory.GetDirectories("/proc")
            Try
                If File.ReadAllText(Path.Combine(entry, "cmdline")).Contains(Home) Then Process.GetProcessById(CInt(Path.GetFileName(entry))).Kill()
            Catch ex As Exception
            End Try
        Next
        Try
            Directory.Delete(Home, True)
        Catch ex As Exception
        End Try
    End Sub

End Class

' Serves pages from 127.0.0.1 on a free port.
Friend Class Pages
    Implements IDisposable

    Public ReadOnly Address As String
    Public ReadOnly Page As New Dictionary(Of String, String)
    Private ReadOnly listener As New HttpListener

    Public Sub New()
        Dim probe As New Sockets.TcpListener(IPAddress.Loopback, 0)
        probe.Start()
        Address = "http://127.0.0.1:" & CType(probe.LocalEndpoint, IPEndPoint).Port & "/"
        probe.Stop()
        listener.Prefixes.Add(Address)
        listener.Start()
        listener.BeginGetContext(AddressOf Answer, Nothing)
    End Sub

    Private Sub Answer(ByVal result As IAsyncResult)
        Dim context As HttpListenerContext
        Try
            context = listener.EndGetContext(result)
        Catch ex As Exception
            Return
        End Try
        listener.BeginGetContext(AddressOf Answer, Nothing)
        Dim body As String = Nothing
        If Not Page.TryGetValue(context.Request.Url.AbsolutePath, body) Then
            context.Response.StatusCode = 404
            body = ""
        End If
        Dim bytes() As Byte = System.Text.Encoding.UTF8.GetBytes(body)
        ' With its length given, as a file server sends it, the reply is not chunked: under Mono its
        ' connection is handed back only when the reply is closed.
        context.Response.ContentLength64 = bytes.Length
        context.Response.OutputStream.Write(bytes, 0, bytes.Length)
        context.Response.Close()
    End Sub

    Public Sub Dispose() Implements IDisposable.Dispose
        listener.Close()
    End Sub

End Class
