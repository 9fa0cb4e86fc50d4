<Assembly: CollectionBehavior(DisableTestParallelization:=True)>

''' <summary>
''' Runs OSM_Maptool.exe from the test's bin folder as a user does, and finds its INI and logs.
''' </summary>
Friend Module Helpers
    Public ReadOnly AppFolder As String = AppDomain.CurrentDomain.BaseDirectory.TrimEnd("/"c)
    Public Const DataFolder As String = "/usr/share/VELSAVIO/OSM_Maptool"
    Public ReadOnly IniPath As String = DataFolder & "/OSM_Maptool.ini"

    ''' <summary>
    ''' In a test, Application.StartupPath is the test host's folder: the language files go there
    ''' before mod_AppConfig first lists them.
    ''' </summary>
    Public Sub PutLanguageFilesBesideTestHost()
        Dim strTarget As String = Path.Combine(Windows.Forms.Application.StartupPath, "language")
        Directory.CreateDirectory(strTarget)
        For Each strFile As String In Directory.GetFiles(Path.Combine(AppFolder, "language"))
            If Not File.Exists(Path.Combine(strTarget, Path.GetFileName(strFile))) Then File.Copy(strFile, Path.Combine(strTarget, Path.GetFileName(strFile)))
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
            .UseShellExecute = False, .WorkingDirectory = AppFolder}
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

    Public Sub EndProgram(ByVal p As Process)
        If Not p.HasExited Then p.Kill()
        p.WaitForExit()
    End Sub
End Module
