<Assembly: CollectionBehavior(DisableTestParallelization:=True)>

''' <summary>
''' Runs OSM_Maptool.exe from the test's bin folder as a user does, and finds its INI and logs.
''' </summary>
Friend Module Helpers
    Public ReadOnly AppFolder As String = AppDomain.CurrentDomain.BaseDirectory.TrimEnd("/"c)
    Public Const DataFolder As String = "/usr/share/VELSAVIO/OSM_Maptool"
    Public ReadOnly IniPath As String = DataFolder & "/OSM_Maptool.ini"

    ''' <summary>
    ''' In a test, Application.StartupPath is the test host's folder: the language files and the
    ''' placeholder tiles go there before mod_AppConfig first lists them.
    ''' </summary>
    Public Sub PutProgramFilesBesideTestHost()
        Directory.CreateDirectory(Path.Combine(Windows.Forms.Application.StartupPath, "language"))
        For Each strFile As String In Directory.GetFiles(Path.Combine(AppFolder, "language")).Concat(Directory.GetFiles(AppFolder, "*.png"))
            Dim strTarget As String = Path.Combine(Windows.Forms.Application.StartupPath, strFile.Substring(AppFolder.Length + 1))
            If Not File.Exists(strTarget) Then File.Copy(strFile, strTarget)
        Next
    End Sub

    ''' <summary>
    ''' Points the program's settings at a test INI. Kept out of line: Mono runs mod_AppConfig's
    ''' initialiser, which lists the language files, when it compiles the method that uses it.
    ''' </summary>
    <Runtime.CompilerServices.MethodImpl(Runtime.CompilerServices.MethodImplOptions.NoInlining)>
    Public Sub UseIniFile(ByVal strIni As String)
        cThisApp.strIniFilePath = strIni
    End Sub

    Public Function TodaysLog() As String
        Dim strLog As String = DataFolder & "/Logs/" & Date.Now.ToString("yyyyMMdd") & "_OSM_Maptool.txt"
        If File.Exists(strLog) Then Return File.ReadAllText(strLog)
        Return ""
    End Function

    Public Function StartProgram(ByVal Arguments As String, Optional ByVal Environment As Dictionary(Of String, String) = Nothing) As Process
        Dim psi As New ProcessStartInfo("mono", """" & AppFolder & "/OSM_Maptool.exe"" " & Arguments) With {
            .UseShellExecute = False, .WorkingDirectory = AppFolder, .RedirectStandardOutput = True}
        psi.EnvironmentVariables("MONO_IOMAP") = "all"
        If Environment IsNot Nothing Then
            For Each kv In Environment
                psi.EnvironmentVariables(kv.Key) = kv.Value
            Next
        End If
        Return Process.Start(psi)
    End Function

    ''' <summary>
    ''' Starts the web stand-in on 127.0.0.1, at a free port unless one is given; Requests collects
    ''' the request lines it prints.
    ''' </summary>
    Public Function StartTileServer(ByRef Port As Integer, ByVal Requests As List(Of String), Optional ByVal SiteFolder As String = "") As Process
        If Port = 0 Then
            Dim probe As New Net.Sockets.TcpListener(Net.IPAddress.Loopback, 0)
            probe.Start()
            Port = CType(probe.LocalEndpoint, Net.IPEndPoint).Port
            probe.Stop()
        End If
        Dim psi As New ProcessStartInfo("mono", """" & AppFolder & "/TileServer.exe"" " & Port & If(SiteFolder = "", "", " """ & SiteFolder & """")) With {
            .UseShellExecute = False, .RedirectStandardOutput = True}
        Dim p As Process = Process.Start(psi)
        AddHandler p.OutputDataReceived, Sub(sender, e)
                                             If e.Data IsNot Nothing Then SyncLock Requests : Requests.Add(e.Data) : End SyncLock
                                         End Sub
        p.BeginOutputReadLine()
        Dim sw As Stopwatch = Stopwatch.StartNew()
        Do While sw.ElapsedMilliseconds < 10000
            SyncLock Requests
                If Requests.Count > 0 Then Exit Do
            End SyncLock
            Threading.Thread.Sleep(50)
        Loop
        Return p
    End Function

    ''' <summary>
    ''' Writes the program's INI with the tile folder and the tile server it is to use.
    ''' </summary>
    Public Sub WriteProgramIni(ByVal TileFolder As String, ByVal TileServerUrl As String)
        Directory.CreateDirectory(DataFolder)
        File.WriteAllText(IniPath, "[OpenStreetMap]" & vbLf & "OSM_URL=" & TileServerUrl & vbLf & "OSM_LocalPath=" & TileFolder & vbLf)
    End Sub

    Public Function NewTempFolder() As String
        Dim strFolder As String = Path.Combine(Path.GetTempPath(), "osm_maptool_test_" & Guid.NewGuid().ToString("N"))
        Directory.CreateDirectory(strFolder)
        Return strFolder
    End Function

    ''' <summary>
    ''' Runs the action; each dialog of that type it opens (a message box unless named) is answered
    ''' with the button of that text. Returns the dialogs' captions and texts, or Nothing.
    ''' </summary>
    Public Function AnswerDialog(ByVal strButton As String, ByVal action As Action, Optional ByVal strDialogType As String = "MessageBoxForm") As String
        Dim strSeen As String = Nothing
        Dim answered As New List(Of Windows.Forms.Form)
        Dim t As New Windows.Forms.Timer With {.Interval = 200}
        AddHandler t.Tick, Sub()
                               For Each f As Windows.Forms.Form In Windows.Forms.Application.OpenForms.Cast(Of Windows.Forms.Form).ToList()
                                   If f.GetType().Name = strDialogType AndAlso Not answered.Contains(f) Then
                                       answered.Add(f)
                                       Dim fi As Reflection.FieldInfo = f.GetType().GetField("msgbox_text", Reflection.BindingFlags.NonPublic Or Reflection.BindingFlags.Instance)
                                       strSeen &= f.Text & ": " & If(fi Is Nothing, "", CStr(fi.GetValue(f))) & vbLf
                                       FindButton(f, strButton).PerformClick()
                                   End If
                               Next
                           End Sub
        t.Start()
        action()
        t.Stop()
        Return strSeen
    End Function

    Private Function FindButton(ByVal parent As Windows.Forms.Control, ByVal strText As String) As Windows.Forms.Button
        For Each c As Windows.Forms.Control In parent.Controls
            If TypeOf c Is Windows.Forms.Button AndAlso c.Text.Replace("&", "") = strText Then Return CType(c, Windows.Forms.Button)
            Dim b As Windows.Forms.Button = FindButton(c, strText)
            If b IsNot Nothing Then Return b
        Next
        Return Nothing
    End Function

    ''' <summary>
    ''' Clicks the screen of the test's Xvfb display (1280x1024, no window manager) at x, y.
    ''' </summary>
    Public Sub ClickScreen(ByVal x As Integer, ByVal y As Integer)
        Process.Start("xdotool", "mousemove " & x & " " & y & " click 1").WaitForExit()
        Threading.Thread.Sleep(1000)
    End Sub

    ''' <summary>
    ''' Waits until the log written since intLogLength holds the text.
    ''' </summary>
    Public Function WaitForLog(ByVal intLogLength As Integer, ByVal strText As String) As Boolean
        Dim sw As Stopwatch = Stopwatch.StartNew()
        Do Until TodaysLog().Length > intLogLength AndAlso TodaysLog().Substring(intLogLength).Contains(strText)
            If sw.ElapsedMilliseconds > 30000 Then Return False
            Threading.Thread.Sleep(200)
        Loop
        Return True
    End Function

    <Runtime.InteropServices.DllImport("libX11.so.6")>
    Private Function XOpenDisplay(ByVal name As IntPtr) As IntPtr
    End Function
    <Runtime.InteropServices.DllImport("libX11.so.6")>
    Private Function XInternAtom(ByVal display As IntPtr, ByVal name As String, ByVal onlyIfExists As Boolean) As IntPtr
    End Function
    <Runtime.InteropServices.DllImport("libX11.so.6")>
    Private Function XSendEvent(ByVal display As IntPtr, ByVal window As IntPtr, ByVal propagate As Boolean, ByVal mask As IntPtr, ByVal xevent As IntPtr()) As Integer
    End Function
    <Runtime.InteropServices.DllImport("libX11.so.6")>
    Private Function XCloseDisplay(ByVal display As IntPtr) As Integer
    End Function

    ''' <summary>
    ''' Asks the last window whose name starts so to close, as a window manager's close button does
    ''' (a WM_DELETE_WINDOW client message); Xvfb has no window manager.
    ''' </summary>
    Public Sub CloseWindow(ByVal strName As String)
        Dim psi As New ProcessStartInfo("xdotool", "search --name """ & strName & """") With {.UseShellExecute = False, .RedirectStandardOutput = True}
        Dim p As Process = Process.Start(psi)
        Dim window As New IntPtr(CLng(p.StandardOutput.ReadToEnd().Trim().Split(CChar(vbLf)).Last()))
        Dim display As IntPtr = XOpenDisplay(IntPtr.Zero)
        ' An XClientMessageEvent: type, serial, send_event, display, window, message_type, format, data.
        Dim xevent As IntPtr() = New IntPtr(23) {}
        xevent(0) = New IntPtr(33)
        xevent(2) = New IntPtr(1)
        xevent(3) = display
        xevent(4) = window
        xevent(5) = XInternAtom(display, "WM_PROTOCOLS", False)
        xevent(6) = New IntPtr(32)
        xevent(7) = XInternAtom(display, "WM_DELETE_WINDOW", False)
        XSendEvent(display, window, False, IntPtr.Zero, xevent)
        XCloseDisplay(display)
    End Sub

    Public Sub EndProgram(ByVal p As Process)
        If Not p.HasExited Then p.Kill()
        p.WaitForExit()
    End Sub
End Module
