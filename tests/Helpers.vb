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

    Public Sub EndProgram(ByVal p As Process)
        If Not p.HasExited Then p.Kill()
        p.WaitForExit()
    End Sub
End Module
