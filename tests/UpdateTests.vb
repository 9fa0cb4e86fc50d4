''' <summary>
''' The update check against the download site stand-in (stubs/TileServer) and the installer
''' stand-in (stubs/Installer), which notes each run in installer_ran.txt in the temp folder.
''' </summary>
Public Class UpdateTests
    Implements IDisposable

    ''' <summary>
    ''' Each line the local server records. Requested reads it under a lock on the list.
    ''' </summary>
    Private ReadOnly Requests As New List(Of String)
    Private ReadOnly Site As Process
    ''' <summary>
    ''' The local server serves this folder. The constructor puts installer.exe here, and
    ''' PublishVersion writes update_info3.txt here.
    ''' </summary>
    Private ReadOnly SiteFolder As String = NewTempFolder()
    ''' <summary>
    ''' The name is fixed and shared by all tests. The constructor deletes it, so if it exists
    ''' later, an installer ran during the current test.
    ''' </summary>
    Private ReadOnly InstallerLog As String = Path.Combine(Path.GetTempPath(), "installer_ran.txt")
    ''' <summary>
    ''' Kept so Dispose can put back the process-wide default proxy that the constructor replaces.
    ''' </summary>
    Private ReadOnly ProxyBefore As Net.IWebProxy = Net.WebRequest.DefaultWebProxy
    ''' <summary>
    ''' Every URL below is built from this port, and only after the server start in the constructor.
    ''' </summary>
    Private Port As Integer

    Public Sub New()
        ' Whatever is downloaded as the installer is this copy, which notes its run in
        ' InstallerLog.
        File.Copy(Path.Combine(AppFolder, "installer.exe"), Path.Combine(SiteFolder, "installer.exe"))
        File.Delete(InstallerLog)
        Site = StartTileServer(Port, Requests, SiteFolder)
        ' What http_proxy sets for the program, for the checks in this process.
        Net.WebRequest.DefaultWebProxy = New Net.WebProxy("http://127.0.0.1:" & Port & "/")
    End Sub

    Public Sub Dispose() Implements IDisposable.Dispose
        ' xUnit builds a new instance for each test, so the constructor and Dispose bracket each
        ' test with its own server and proxy.
        Net.WebRequest.DefaultWebProxy = ProxyBefore
        EndProgram(Site)
    End Sub

    Private Sub PublishVersion(ByVal strVersion As String)
        ' The lines are joined with LF. Available_Version carries the version under test, and
        ' InstallFile names the copy placed in the same folder.
        File.WriteAllText(Path.Combine(SiteFolder, "update_info3.txt"), "[Application_OSM_Maptool]" & vbLf & "Name=OSM_Maptool" & vbLf & "Available_Version=" & strVersion & vbLf & "InstallFile=installer.exe" & vbLf)
    End Sub

    Private Function StartWithDownloadSite() As Process
        ' Both variables point the program at the local server, so its update requests show up in
        ' Requests.
        Return StartProgram("", New Dictionary(Of String, String) From {
            {"VELSAVIO_DOWNLOAD", "http://127.0.0.1:" & Port & "/downloads/beta"}, {"http_proxy", "http://127.0.0.1:" & Port & "/"}})
    End Function

    ''' <summary>
    ''' This is a substring match on any recorded line. For example, "installer.exe" matches any
    ''' request line that contains that name.
    ''' </summary>
    Private Function Requested(ByVal strName As String) As Boolean
        SyncLock Requests
            Return Requests.Any(Function(l) l.Contains(strName))
        End SyncLock
    End Function

    <Fact>
    Public Sub ProgramStartsInstallerOfNewerVersionWithItsPath()
        PublishVersion("9.0.0")
        Dim p As Process = StartWithDownloadSite()
        Try
            Dim sw As Stopwatch = Stopwatch.StartNew()
            ' Polls every 200 ms for up to 30 s. A timeout doesn't fail here; ReadAllText then
            ' throws on the missing file.
            Do Until File.Exists(InstallerLog) OrElse sw.ElapsedMilliseconds > 30000
                Threading.Thread.Sleep(200)
            Loop
            Assert.Equal("installer ran with: " & AppFolder & "/OSM_Maptool.exe", File.ReadAllText(InstallerLog).Trim())
        Finally
            EndProgram(p)
        End Try
    End Sub

    <Fact>
    Public Sub WithoutUpdateInfoNoInstallerAndProgramGoesOn()
        Dim p As Process = StartWithDownloadSite()
        Try
            Threading.Thread.Sleep(10000)
            Assert.True(Requested("update_info3.txt"), "the update check did not run")
            Assert.False(p.HasExited, "the program ended")
        Finally
            EndProgram(p)
        End Try
        ' These checks run after the program has ended, so no later request or installer run can
        ' be missed.
        Assert.False(Requested("installer.exe"))
        Assert.False(File.Exists(InstallerLog))
    End Sub

    ''' <summary>
    ''' Through ClsUpdate as check4update sets it up. The exe's version is 1.0.0.0; a published
    ''' version of 3 or 4 parts is compared, anything else is refused.
    ''' </summary>
    <Theory>
    <InlineData("9.0.0.1", True, "")>
    <InlineData("1.0.0", False, "")>
    <InlineData("1.0.0.0", False, "")>
    <InlineData("0.9.9", False, "")>
    <InlineData("9.0", False, "invalid version 9.0")>
    <InlineData("9.0.0.0.0", False, "invalid version 9.0.0.0.0")>
    Public Sub PublishedVersionDecidesTheInstall(ByVal strVersion As String, ByVal blnInstall As Boolean, ByVal strError As String)
        PublishVersion(strVersion)
        ' The program is installed in a folder whose name has spaces.
        Dim strApp As String = Path.Combine(Directory.CreateDirectory(Path.Combine(NewTempFolder(), "a folder with spaces")).FullName, "OSM_Maptool.exe")
        File.Copy(Path.Combine(AppFolder, "OSM_Maptool.exe"), strApp)
        Dim objUpdate As New ClsUpdate() With {.AppPath = strApp, .Interactive = False, .DownloadURL = "http://127.0.0.1:" & Port & "/downloads/beta"}
        objUpdate.Process()
        Assert.True(Requested("update_info3.txt"))
        Assert.Equal(blnInstall, Requested("installer.exe"))
        Assert.Equal(blnInstall, objUpdate.UpdateAvailable)
        ' xUnit's StartsWith takes the expected start first. An empty strError accepts any
        ' message, while "9.0" needs a message that begins "invalid version 9.0".
        Assert.StartsWith(strError, objUpdate.ErrorMessage)
        If blnInstall Then
            Dim sw As Stopwatch = Stopwatch.StartNew()
            Do Until File.Exists(InstallerLog) OrElse sw.ElapsedMilliseconds > 10000
                Threading.Thread.Sleep(100)
            Loop
            ' The trailing vbLf makes the match end exactly at the path, so a path cut at the
            ' first space fails.
            Assert.Contains("installer ran with: " & strApp & vbLf, File.ReadAllText(InstallerLog))
        End If
    End Sub

    <Fact>
    Public Sub FailedInstallerDownloadStartsNoEarlierInstaller()
        PublishVersion("9.0.0.1")
        Dim objUpdate As New ClsUpdate() With {.AppPath = Path.Combine(AppFolder, "OSM_Maptool.exe"), .Interactive = False, .DownloadURL = "http://127.0.0.1:" & Port & "/downloads/beta"}
        ' Places an earlier installer at the path the download writes to, overwriting any file
        ' left there.
        File.Copy(Path.Combine(AppFolder, "installer.exe"), objUpdate.InstallerPath, True)
        ' The installer of an earlier update is still open, so the new one can't be written.
        Dim strSeen As String
        ' FileShare.Read lets other handles only read, so writing the new installer fails while
        ' this stream is open.
        Using fs As New FileStream(objUpdate.InstallerPath, FileMode.Open, FileAccess.Read, FileShare.Read)
            strSeen = AnswerDialog("OK", Sub() objUpdate.Process())
        End Using
        Assert.Contains("An error occurred (1)", strSeen)
        ' Nothing is started after it (here the failed download emptied the old file, so a start
        ' would fail as error 2).
        Assert.DoesNotContain("An error occurred (2)", strSeen)
        ' Gives any installer that was wrongly started time to write its log.
        Threading.Thread.Sleep(2000)
        Assert.False(File.Exists(InstallerLog))
    End Sub

    <Fact>
    Public Sub DefaultDownloadSiteIsAskedOverTls()
        ' With both download variables empty, the program uses its default site, and only the
        ' proxy leads to the local server.
        Dim p As Process = StartProgram("", New Dictionary(Of String, String) From {
            {"VELSAVIO_DOWNLOAD", ""}, {"VELSAVIO_DOWNLOAD_OSMMAPTOOL", ""}, {"http_proxy", "http://127.0.0.1:" & Port & "/"}})
        Try
            Dim sw As Stopwatch = Stopwatch.StartNew()
            Do Until Requested("www.velsavio.nl") OrElse sw.ElapsedMilliseconds > 30000
                Threading.Thread.Sleep(200)
            Loop
        Finally
            EndProgram(p)
        End Try
        ' A CONNECT to port 443 through the proxy is a TLS tunnel. No plain http URL for the host
        ' may appear.
        Assert.True(Requested("CONNECT www.velsavio.nl:443"))
        Assert.False(Requested("http://www.velsavio.nl"))
    End Sub

    ''' <summary>
    ''' The schedule in the updater's INI: the interval (1 week unless set) since the last check.
    ''' </summary>
    <Fact>
    Public Sub CheckIsRequiredOnlyOnceTheIntervalHasPassed()
        Dim strIni As String = Path.Combine(SiteFolder, "updater.ini")
        Dim objUpdate As New ClsUpdate() With {.UpdaterINIfile = strIni}
        ' Seconds since 1/1/1970 for eight days ago: longer than the one-week default, shorter
        ' than a month.
        Dim strLastChecked As String = "LastChecked=" & DateDiff("s", CDate("1/1/1970"), Now.AddDays(-8)) & vbLf
        File.WriteAllText(strIni, "[SETUP]" & vbLf & "CheckInterval=1 month" & vbLf & strLastChecked)
        ' With a one-month interval, eight days is not enough.
        Assert.False(objUpdate.UpdateCheckRequired)
        File.WriteAllText(strIni, "[SETUP]" & vbLf & strLastChecked)
        ' Without CheckInterval, the one-week default applies and eight days exceeds it.
        Assert.True(objUpdate.UpdateCheckRequired)
    End Sub
End Class
