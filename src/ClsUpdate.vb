Imports OSM_Maptool.IniFile
Imports System.IO
Imports System.IO.Compression
Imports System.Net
Imports System.Text
Imports Microsoft.Win32
Imports System.Runtime.InteropServices
Imports System.Diagnostics
Imports System.ComponentModel

Public Class ClsUpdate
    ' public constants
    Public Const SECONDS_1WEEK = 1 * 7 * 24 * 60 * 60        ' 7 days
    ''' <summary>
    ''' Interval lengths in seconds used by CheckInterval; a week is 604,800, two weeks 1,209,600,
    ''' and months are counted as 31 days, so 1 month is 2,678,400, 3 months 8,035,200, 6 months
    ''' 16,070,400 and 1 year 32,140,800.
    ''' </summary>
    Public Const SECONDS_2WEEKS = 2 * 7 * 24 * 60 * 60        ' 14 days
    Public Const SECONDS_1MONTH = 1 * 31 * 24 * 60 * 60        ' 31 days
    Public Const SECONDS_3MONTHS = 3 * 31 * 24 * 60 * 60        ' 3 x 31 days
    Public Const SECONDS_6MONTHS = 6 * 31 * 24 * 60 * 60        ' 6 x 31 days
    Public Const SECONDS_1YEAR = 12 * 31 * 24 * 60 * 60     ' 12 x 31 days

    ' private constants
    Private ReadOnly CompletedState As Integer
    ''' <summary>
    ''' Path of the INI file whose SETUP section holds CheckInterval and LastChecked;
    ''' GetIntervalSettings reads it and SetLastChecked writes it, so it must be set through
    ''' UpdaterINIfile before UpdateCheckRequired is read.
    ''' </summary>
    Private c_strUpdaterINIfile As String
    Private ReadOnly c_strUpdateInfo As String
    Private ReadOnly c_intWebRetries As Integer
    Private ReadOnly c_strConnectionError As String
    Private ReadOnly c_strDepotPath As String

    'private variables
    Private c_URL As String
    ''' <summary>
    ''' Written only by NetworkAvailable; DownloadAppInfo and Process call that method and then test
    ''' this field straight away.
    ''' </summary>
    Private c_blnNetworkAvailable As Boolean
    Private c_blnUpdateAvailable As Boolean
    Private c_FullAppPath As String
    Private c_AppInfo As AppInfoStruct
    Private ReadOnly c_FullInstallerPath As String
    ''' <summary>
    ''' Shared error flag for the whole class: any step that fails sets it False and fills
    ''' c_ErrorMessage, and later steps test it and skip their work. Only the constructor sets it
    ''' True, so after one failure every later step on the same instance is skipped.
    ''' </summary>
    Private c_blnSanityCheck As Boolean
    Private c_ErrorMessage As String
    Private ReadOnly c_blnNeedToCheck As Boolean
    ''' <summary>
    ''' Seconds elapsed since 1 January 1970 at the last check, counted by DateDiff against the
    ''' local clock, so it is compared against values computed the same way.
    ''' </summary>
    Private c_lngLastChecked As Long
    ''' <summary>
    ''' Raw text of the CheckInterval setting; CheckInterval matches it literally and
    ''' case-sensitively against its Case labels.
    ''' </summary>
    Private c_DefaultCheckInterval As String
    ''' <summary>
    ''' Name passed to GetProcessesByName when stopping the application; it is filled either from
    ''' the info file by Read_apps_ini_extra or from the current process by UpdateINI.
    ''' </summary>
    Private c_ProcessName As String
    ''' <summary>
    ''' Local path of the setup program. The InstallerSetup methods set it, DownloadAppSetupFile
    ''' downloads to it and may repoint it at an extracted exe, and InstallApplication runs it.
    ''' </summary>
    Private c_LocalSetupPath As String
    Private c_UpdateState As Integer
    Private c_Interactive As Boolean
    Private _localSetupOptions As String
    Private ReadOnly _tempDir As String
    ''' <summary>
    ''' Full URL of the setup program, built as c_URL, then the optional download path, then the
    ''' install file name, each joined with "/".
    ''' </summary>
    Private _appDownloadURL As String
    Private ReadOnly _appVersionReleased As String
    Private ReadOnly _lastCheckedUsed As Boolean
    Private _updaterMode As String
    Private _updating As Boolean
    Private c_InstallingBeta As Boolean
    ''' <summary>
    ''' Folder under the temp directory that receives the setup exe extracted from a zip, or an
    ''' inline setup file; it is emptied before each extraction.
    ''' </summary>
    Private c_LocalSetupFolder As String
    Private c_LocalSetupOptions As String
    Private c_InlineExeFile As String   ' optional exe file
    Private c_AppInstallPath As String
    ''' <summary>
    ''' Per-application inline info file in the temp folder. Only the AppName setter assigns it, so
    ''' AppName must be set before Read_inline runs.
    ''' </summary>
    Private c_AppInlineInfoFile As String

    'Beta: get INI for existing application from OS, independent of apps_ini.txt
    Private ReadOnly c_AppInfoFile As String
    ''' <summary>
    ''' Name of the info file on the server; it is appended to c_URL with "/" and downloaded over
    ''' c_AppInfoFile.
    ''' </summary>
    Private c_AppInfoFileWeb As String
    Private c_InstallerDownloadFilename As String
    Private c_InstallerDownloadFolder As String
    Private c_InstallerFolder As String
    Private c_InstallerFilename As String
    Private c_IsRunning As Boolean

    ''' <summary>
    ''' Sets the default state and creates the working folders under the user's temp path. Any
    ''' failure to create app_setup or the installer folder is not caught here and leaves the
    ''' constructor with an exception.
    ''' </summary>
    Public Sub New()
        c_UpdateState = UpdateStates.Initialize
        c_blnSanityCheck = True
        c_ErrorMessage = ""
        c_URL = ""
        c_Interactive = False
        c_InstallingBeta = False
        c_blnUpdateAvailable = False
        _lastCheckedUsed = False
        c_FullAppPath = ""
        c_FullInstallerPath = ""
        c_AppInfo.AppName = "Undefined"
        _updaterMode = "UPDATER"
        _updating = False
        ' temp folder
        _tempDir = Path.GetTempPath() & "_VELSAVIO_Updater_"
        Try
            My.Computer.FileSystem.
            CreateDirectory(_tempDir)
        Catch ex As Exception
            ' If the sub-folder cannot be created, the temp folder itself is used. Its trailing
            ' separator is cut off so that later "\"-joined paths still get a single separator;
            ' for example "C:\Temp\" becomes "C:\Temp".
            _tempDir = Path.GetTempPath()
            _tempDir = _tempDir.Substring(0, _tempDir.LastIndexOf("\"))
        End Try

        c_AppInfoFile = _tempDir & "\_VELSAVIO_Updater_AppInfo.INI"
        c_AppInfoFileWeb = "update_info3.txt"

        c_LocalSetupFolder = _tempDir & "\app_setup"
        ' The app_setup folder must exist before DownloadAppSetupFile extracts into it, because
        ' ExtractToFile does not create folders.
        If Not IO.Directory.Exists(c_LocalSetupFolder) Then
            IO.Directory.CreateDirectory(c_LocalSetupFolder)
        End If

        c_InstallerDownloadFilename = "installer.zip"
        c_InstallerDownloadFolder = _tempDir
        c_InstallerFolder = _tempDir & "/installer"
        c_InstallerFilename = "installer.exe"
        ' The installer exe lives inside the installer folder; DownloadInstaller extracts into it,
        ' and ProcessInline and Process run it from there.
        c_FullInstallerPath = c_InstallerFolder & "\" & c_InstallerFilename

        ' Created up front for the same reason as app_setup: the zip entry is extracted to a file
        ' path whose folder must already exist.
        If Not IO.Directory.Exists(c_InstallerFolder) Then
            IO.Directory.CreateDirectory(c_InstallerFolder)
        End If

        c_IsRunning = False

    End Sub
    Public Property Interactive() As Boolean
        Get
            Return c_Interactive
        End Get
        Set(value As Boolean)
            c_Interactive = value
        End Set
    End Property

    ReadOnly Property UpdateState() As Integer
        Get
            Return c_UpdateState
        End Get
    End Property

    ReadOnly Property TempDir() As String
        Get
            Return _tempDir
        End Get
    End Property

    ReadOnly Property InstallerPath() As String
        Get
            Return c_FullInstallerPath
        End Get
    End Property

    ''' <summary>
    ''' Only "APP" and "UPDATER" are accepted, compared case-sensitively. Any other value is still
    ''' stored, but it clears the sanity flag, so every later step on this instance is skipped.
    ''' </summary>
    Property UpdaterMode() As String
        Get
            Return _updaterMode
        End Get
        Set(value As String)
            _updaterMode = value
            Select Case _updaterMode
                Case "APP"
                Case "UPDATER"
                Case Else
                    c_blnSanityCheck = False
                    c_ErrorMessage = "Invalid Mode" & _updaterMode
            End Select
        End Set
    End Property

    Property AppPath() As String
        Get
            Return c_FullAppPath
        End Get
        Set(value As String)
            c_FullAppPath = value
        End Set
    End Property

    Property UpdaterINIfile() As String
        Get
            Return c_strUpdaterINIfile
        End Get
        Set(value As String)
            c_strUpdaterINIfile = value
        End Set
    End Property

    ''' <summary>
    ''' GetIntervalSettings returns True on every path, so the result comes from CheckInterval
    ''' alone. A failed INI read shows up only through SanityCheck and ErrorMessage.
    ''' </summary>
    ReadOnly Property UpdateCheckRequired() As Boolean
        Get
            Dim blnRequired As Boolean
            blnRequired = False
            ' get "last checked" and "check interval variables"
            If GetIntervalSettings() Then
                blnRequired = CheckInterval()
            End If
            Return blnRequired
        End Get
    End Property

    ReadOnly Property NeedToCheck() As Boolean
        Get
            Return c_blnNeedToCheck
        End Get
    End Property

    ReadOnly Property SanityCheck() As Boolean
        Get
            Return c_blnSanityCheck
        End Get
    End Property

    ReadOnly Property ErrorMessage() As String
        Get
            Return c_ErrorMessage
        End Get
    End Property

    ReadOnly Property InstallingBeta() As Boolean
        Get
            Return c_InstallingBeta
        End Get
    End Property

    Property DownloadURL() As String
        Get
            Return c_URL
        End Get
        Set(value As String)
            c_URL = value
        End Set
    End Property

    ''' <summary>
    ''' Setting the name also fixes the inline info file path. For example, the name Tool gives a
    ''' file named _VELSAVIO_Inline_Tool_Info.INI in the temp folder.
    ''' </summary>
    Property AppName() As String
        Get
            Return c_AppInfo.AppName
        End Get
        Set(value As String)
            c_AppInfo.AppName = value
            c_AppInlineInfoFile = _tempDir & "\_VELSAVIO_Inline_" & c_AppInfo.AppName & "_Info.INI"
        End Set
    End Property

    ReadOnly Property InstalledVersionString() As String
        Get
            With c_AppInfo
                Return CStr(.InstalledMajor) & "." & CStr(.InstalledMinor) & "." & CStr(.InstalledBuild) & "." & CStr(.InstalledRevision)
            End With
        End Get
    End Property

    ReadOnly Property ReleasedVersionString() As String
        Get
            With c_AppInfo
                Return CStr(.ReleasedMajor) & "." & CStr(.ReleasedMinor) & "." & CStr(.ReleasedBuild) & "." & CStr(.ReleasedRevision)
            End With
        End Get
    End Property
    ReadOnly Property BetaVersionString() As String
        Get
            Return c_AppInfo.BetaVersion
        End Get
    End Property

    ReadOnly Property Updating() As Boolean
        Get
            Return _updating
        End Get
    End Property

    ReadOnly Property UpdateAvailable() As Boolean
        Get
            Return c_blnUpdateAvailable
        End Get
    End Property
    ''' <summary>
    ''' Holds both sides of the version comparison. The Installed parts come from the exe's product
    ''' version, and the Released parts and download details come from the downloaded info file.
    ''' </summary>
    Private Structure AppInfoStruct
        Public InstalledMajor As Integer
        Public InstalledMinor As Integer
        Public InstalledBuild As Integer
        Public InstalledRevision As Integer
        Public InstallPath As String
        Public AppFolder As String
        Public ReleasedMajor As Integer
        Public ReleasedMinor As Integer
        Public ReleasedBuild As Integer
        Public ReleasedRevision As Integer
        Public OnlineInfo As String
        Public VersionStoredIn As String
        Public RegKey As String
        Public RegSubKey As String
        Public VersionKey As String
        Public Uninstall As String
        Public AppName As String
        Public InstallFile As String
        Public DownloadPath As String
        Public Description As String
        Public Copyright As String
        Public DownloadSize As String
        Public Released As String
        Public Updating As Boolean
        Public InstallingBeta As Boolean
        Public BetaVersion As String
        Public BetaDownloadPath As String
        Public BetaInstallFile As String
    End Structure
    ''' <summary>
    ''' Fetches the server's info file and loads this application's section from it. It runs four
    ''' steps in order, and each runs only if the previous one left the sanity flag set: validate
    ''' the path and URL, probe the network, download the file, then parse it. It returns False as
    ''' soon as one step fails.
    ''' </summary>
    Public Function DownloadAppInfo() As Boolean
        Dim blnRetVal As Boolean

        blnRetVal = True
        ' The name and folder are split off the exe path. For example "C:\Apps\Tool.exe" gives the
        ' name Tool, which selects the section "Application_Tool", and the folder "C:\Apps".
        c_AppInfo.AppName = Path.GetFileNameWithoutExtension(c_FullAppPath)
        c_AppInfo.AppFolder = c_FullAppPath.Substring(0, c_FullAppPath.LastIndexOfAny("\/".ToCharArray()))
        c_AppInfo.InstallPath = c_AppInfo.AppFolder

        If Not c_blnSanityCheck Then                                        ' If error, nothing to do.
            blnRetVal = False
        ElseIf c_FullAppPath = "" Then                                        ' no full app path ? leave
            c_blnSanityCheck = False
            c_ErrorMessage = "AppPath not defined"
            blnRetVal = False
        ElseIf c_URL = "" Then                                        ' no download url can be found, exit, no update check possible
            c_blnSanityCheck = False
            c_ErrorMessage = "URL of software download site not defined"
            blnRetVal = False
        Else
            ' all systems go..
            ' are we logged onto the network ?
            NetworkAvailable()

            If Not c_blnNetworkAvailable Then
                ' No network, no fun....
                c_blnSanityCheck = False
                c_ErrorMessage = "No network available"
                blnRetVal = False
            Else

                ' The download's return value is not used; success is judged by the sanity flag
                ' that CopyURLToFile clears on failure.
                CopyURLToFile(c_URL & "/" & c_AppInfoFileWeb, c_AppInfoFile)

                If Not c_blnSanityCheck Then
                    blnRetVal = False
                Else
                    ' Get the INI file information
                    Read_apps_ini()
                    If Not c_blnSanityCheck Then
                        blnRetVal = False
                    Else
                        If _lastCheckedUsed Then
                            c_lngLastChecked = DateDiff("s", CDate("1/1/1970"), Now)
                            SetLastChecked()
                        End If
                    End If
                End If
            End If
        End If
        Return blnRetVal
    End Function
    ''' <summary>
    ''' Combines DownloadAppInfo, the exe version read and IsUpToDate. It returns True only when all
    ''' of them succeed and the released version is higher than the installed one. On a True result
    ''' c_blnUpdateAvailable is left as it was.
    ''' </summary>
    Public Function IsUpdateAvailable() As Boolean
        Dim blnRetVal As Boolean
        If Not DownloadAppInfo() Then
            blnRetVal = False
        Else
            ' get version, check version
            GetVersionFromExe()

            If Not c_blnSanityCheck Then       ' is the update information OK?

                blnRetVal = False
            Else
                If IsUpToDate() Then
                    ' application is up to date
                    c_blnUpdateAvailable = False
                    blnRetVal = False
                Else
                    ' update needed
                    blnRetVal = True
                End If
            End If
        End If

        Return blnRetVal
    End Function
    ''' <summary>
    ''' Runs the whole update from inside the application. It stores the install path, URL and
    ''' process name in the info file, downloads and unpacks the installer, then runs it with the
    ''' quoted exe path as its argument and blocks until the installer exits. The version fields it
    ''' compares must already be loaded by an earlier call such as IsUpdateAvailable.
    ''' </summary>
    Public Sub ProcessInline()
        ' called from inside the application, not from the updater
        ' Setup appinfo path so that update info can be stored correctly
        c_AppInfo.AppName = Path.GetFileNameWithoutExtension(c_FullAppPath)
        c_AppInfo.AppFolder = c_FullAppPath.Substring(0, c_FullAppPath.LastIndexOfAny("\/".ToCharArray()))
        c_AppInfo.InstallPath = c_AppInfo.AppFolder

        If c_blnSanityCheck = True Then

            If c_FullAppPath = "" Then                                        ' no full app path ? leave
                c_blnSanityCheck = False
                c_ErrorMessage = "AppPath not defined"
                Exit Sub
            ElseIf c_URL = "" Then                                        ' no download url can be found, exit, no update check possible
                c_blnSanityCheck = False
                c_ErrorMessage = "URL of software download site not defined"
                Exit Sub
            End If

            ' time to check updates
            If _lastCheckedUsed Then
                c_lngLastChecked = DateDiff("s", CDate("1/1/1970"), Now)
                SetLastChecked()
            End If

            ' get version, check version
            VersionCheck()

            ' Update INI
            UpdateINI()

            ' Now, in the application part, download the SETUP for the latest version
            c_UpdateState = UpdateStates.DownloadInstaller

            ' Download the new version installer
            DownloadInstaller()

            ' The state moves to StartInstaller even when the download failed; the guard on the
            ' next statement then keeps the installer from running.
            c_UpdateState = UpdateStates.StartInstaller
            ' Execute the new version installer (magic. reads the ini information and installs the correct stuff in the correct location)
            If c_blnSanityCheck Then ExecuteAndWait(c_FullInstallerPath, """" & c_FullAppPath & """")

            ' close, exit. Installer now starts the new application
            If c_blnSanityCheck = False Then
            Else
                ' OK, setup finished
            End If
        End If

    End Sub
    ''' <summary>
    ''' Downloads installer.zip into the temp folder, empties the installer folder and extracts the
    ''' installer exe. A missing download stops the steps after it, and a missing exe after
    ''' extraction clears the sanity flag.
    ''' </summary>
    Public Sub DownloadInstaller()
        'Download the installer.zip file.
        CopyURLToFile(c_URL & "/" & c_InstallerDownloadFilename, c_InstallerDownloadFolder & "\" & c_InstallerDownloadFilename)
        If c_blnSanityCheck Then
            'delete the old contents of install folder 
            If Directory.Exists(c_InstallerFolder) Then
                ' The old files must go first, because ExtractToFile without its overwrite
                ' argument throws when the target file already exists.
                For Each files As String In Directory.GetFiles(c_InstallerFolder, "*.*", SearchOption.AllDirectories)
                    File.Delete(files)
                Next
            End If
            'open zip file and extract installer.exe to install folder
            Using zip As ZipArchive = ZipFile.OpenRead(c_InstallerDownloadFolder & "\" & c_InstallerDownloadFilename)
                For Each entry As ZipArchiveEntry In zip.Entries
                    ' Only a root-level entry whose full name is exactly "installer.exe", compared
                    ' case-sensitively, is extracted; every other entry in the archive is ignored.
                    If entry.FullName = c_InstallerFilename Then
                        entry.ExtractToFile(c_FullInstallerPath)
                    End If
                Next
            End Using

            'check if installer.exe is present in the install folder
            If Not IO.File.Exists(c_FullInstallerPath) Then
                ' Only the flag is cleared here, so ErrorMessage keeps whatever text it held
                ' before.
                c_blnSanityCheck = False
            End If


        End If

    End Sub
    ''' <summary>
    ''' Updater-side check. It reads the exe version, downloads and parses the info file and
    ''' compares versions, and if the app is up to date it stops with UpdateAvailable False.
    ''' Otherwise it writes the INI, downloads the installer exe directly, not as a zip, and starts
    ''' it without waiting, so the caller can exit while the installer works.
    ''' </summary>
    Public Sub Process()
        '
        ' finds out if update is needed, updates INI file if needed, downloads the updater (if needed) for a later ExecuteAndReturn()
        '
        ' Setup appinfo path so that update info can be stored correctly
        c_AppInfo.AppName = Path.GetFileNameWithoutExtension(c_FullAppPath)
        c_AppInfo.AppFolder = c_FullAppPath.Substring(0, c_FullAppPath.LastIndexOfAny("\/".ToCharArray()))
        c_AppInfo.InstallPath = c_AppInfo.AppFolder

        If c_blnSanityCheck Then                                        ' If no error. GO


            If c_FullAppPath = "" Then                                        ' no full app path ? leave
                c_blnSanityCheck = False
                c_ErrorMessage = "AppPath not defined"
                Exit Sub
            End If

            ' get version, check version
            GetVersionFromExe()

            If c_blnSanityCheck Then       ' is the information OK?

                If c_URL = "" Then                                        ' no download url can be found, exit, no update check possible
                    c_blnSanityCheck = False
                    c_ErrorMessage = "URL of software download site not defined"
                    Exit Sub
                End If

                ' are we logged onto the network ?
                NetworkAvailable()

                If Not c_blnNetworkAvailable Then
                    ' No network, no fun....
                    c_blnSanityCheck = False
                    c_ErrorMessage = "No network available"
                    Exit Sub
                End If

                ' download the info file templatename
                CopyURLToFile(c_URL & "/" & c_AppInfoFileWeb, c_AppInfoFile)

                ' Reached only when the download succeeded; otherwise the method falls through to
                ' its end with the flag already cleared.
                If c_blnSanityCheck Then
                    ' Get the INI file information
                    Read_apps_ini()

                    If c_blnSanityCheck Then

                        If _lastCheckedUsed Then
                            c_lngLastChecked = DateDiff("s", CDate("1/1/1970"), Now)
                            SetLastChecked()
                        End If

                        ' time to check updates
                        If IsUpToDate() Then
                            ' application is up to date
                            c_blnUpdateAvailable = False
                            ' When the installed version is equal or newer, nothing is written or
                            ' downloaded.
                            Exit Sub                ' up, up and away....
                        End If
                        '
                        ' update needed
                        '
                        c_blnUpdateAvailable = True

                        ' so go grab the new version (stored in "Depot", i.e. application critical path
                        ' get version, check version
                        VersionCheck()

                        ' Update INI
                        UpdateINI()

                        ' download the Updater Exe
                        CopyURLToFile(c_URL & "/" & c_InstallerFilename, c_FullInstallerPath)

                        ' Download failures are shown to the user in a message box, so this path
                        ' expects an interactive session.
                        If Not c_blnSanityCheck Then
                            MsgBox("An error occurred (1): " & vbCrLf & c_ErrorMessage, vbOKOnly, "Manual check for update")
                            Exit Sub
                        End If

                        ' Execute the updater (asynchronous). Updater will wait a few seconds before starting work, allowing the application to shut down nicely
                        ExecuteAndReturn(c_FullInstallerPath, """" & c_FullAppPath & """")

                        ' ExecuteAndReturn clears the flag only when the process could not be
                        ' started; whatever the started installer does afterwards is not observed
                        ' here.
                        If Not c_blnSanityCheck Then
                            MsgBox("An error occurred (2): " & vbCrLf & c_ErrorMessage, vbOKOnly, "Manual check for update")
                        End If

                        If Not c_blnUpdateAvailable Then
                            MsgBox("No update available", vbOKOnly, "Manual check for update")
                        End If

                    End If
                End If
            End If
        End If


    End Sub


    ''' <summary>
    ''' Empties extractPath and then unpacks the whole archive into extractPath's parent folder. For
    ''' example, with extractPath "T\app_setup" the archive is unpacked into "T". It returns False
    ''' with a reason instead of throwing.
    ''' </summary>
    Private Function UnzipArchive(ByRef reason As String, zipPath As String, extractPath As String) As Boolean
        Dim blnRetVal As Boolean = True
        ' extract zip file
        reason = ""
        ' delete pre-existing install files in unzip folder before unpacking
        If Directory.Exists(extractPath) Then
            For Each files As String In Directory.GetFiles(extractPath, "*.*", SearchOption.AllDirectories)
                File.Delete(files)
            Next
        End If

        ' ExtractToDirectory throws when a file it would write already exists, which is why the
        ' old files are deleted before extracting.
        Dim extractFolder = Directory.GetParent(extractPath).FullName

        Try
            ZipFile.ExtractToDirectory(zipPath, extractFolder)
        Catch ex As Exception
            reason = "Could not unzip  " & zipPath & vbCrLf &
                         "reason : " & ex.Message
            blnRetVal = False
        End Try

        Return blnRetVal

    End Function


    ''' <summary>
    ''' Loads the check interval and the last-checked time from the SETUP section. Default values
    ''' are passed for both keys, and any exception only clears the sanity flag, because the
    ''' function returns True whatever happens.
    ''' </summary>
    Private Function GetIntervalSettings() As Boolean

        Dim objIniFile As New IniFile(c_strUpdaterINIfile)
        Const strSection As String = "SETUP"
        Try

            c_DefaultCheckInterval = objIniFile.GetString(strSection, "CheckInterval", "1 week")
            c_lngLastChecked = objIniFile.GetInteger(strSection, "LastChecked", 4711)

        Catch ex As Exception
            c_blnSanityCheck = False
            c_ErrorMessage = "failed in getIntervalSettings"
        End Try

        Return True

    End Function

    ''' <summary>
    ''' Stamps the current time into the SETUP section. CInt raises an overflow once the seconds
    ''' count passes Integer.MaxValue (2,147,483,647), and the Catch turns that into a cleared
    ''' sanity flag.
    ''' </summary>
    Private Sub SetLastChecked()

        Dim objIniFile As New IniFile(c_strUpdaterINIfile)

        c_lngLastChecked = DateDiff("s", CDate("1/1/1970"), Now)
        Const strSection As String = "SETUP"
        Try

            objIniFile.WriteInteger(strSection, "LastChecked", CInt(c_lngLastChecked))

        Catch ex As Exception
            c_blnSanityCheck = False
            c_ErrorMessage = "failed in setLastChecked"
        End Try

    End Sub

    ''' <summary>
    ''' Returns True when the stored time plus the configured interval is before now. For example,
    ''' with LastChecked 1,000,000 and "1 week", a check is due once now exceeds 1,604,800. An
    ''' interval text that matches no Case returns False.
    ''' </summary>
    Private Function CheckInterval() As Boolean
        '
        ' if the configured time since last try > time between checks
        ' then return true => check needed
        '

        Dim lngSecondsSinceEpoch As Long
        ' Uses the same local-clock epoch count as SetLastChecked, so the two values can be
        ' compared directly.
        lngSecondsSinceEpoch = DateDiff("s", CDate("1/1/1970"), Now)
        CheckInterval = False

        Select Case c_DefaultCheckInterval
            ' "time you logon" asks for a check on every call, whatever the stored time is.
            Case "time you logon"
                ' always to a check.
                CheckInterval = True
            Case "1 week"
                If c_lngLastChecked + SECONDS_1WEEK < lngSecondsSinceEpoch Then
                    CheckInterval = True
                End If
            Case "2 weeks"
                If c_lngLastChecked + SECONDS_2WEEKS < lngSecondsSinceEpoch Then
                    CheckInterval = True
                End If
            Case "1 month"
                If c_lngLastChecked + SECONDS_1MONTH < lngSecondsSinceEpoch Then
                    CheckInterval = True
                End If
            Case "3 months"
                If c_lngLastChecked + SECONDS_3MONTHS < lngSecondsSinceEpoch Then
                    CheckInterval = True
                End If
            Case "6 months"
                If c_lngLastChecked + SECONDS_6MONTHS < lngSecondsSinceEpoch Then
                    CheckInterval = True
                End If
            Case "1 year"
                If c_lngLastChecked + SECONDS_1YEAR < lngSecondsSinceEpoch Then
                    CheckInterval = True
                End If
        End Select

    End Function

    ''' <summary>
    ''' Reports a usable network only when the machine has a network connection and a test request
    ''' to a public web site succeeds.
    ''' </summary>
    Private Sub NetworkAvailable()
        'Determines if network connected and sets reason for failure if not
        c_blnNetworkAvailable = False

        If My.Computer.Network.IsAvailable Then
            If InternetAvailable() Then
                c_blnNetworkAvailable = True
            Else
                c_blnNetworkAvailable = False
            End If
        End If

    End Sub
    ''' <summary>
    ''' Opens and immediately closes a stream to a fixed public web site. Any exception clears the
    ''' sanity flag and gives False, and both Catch branches do the same thing.
    ''' </summary>
    Private Function InternetAvailable() As Boolean
        Dim blnResult As Boolean

        Try
            Using client = New WebClient()
                Using stream = client.OpenRead("http://www.google.com")
                    blnResult = True
                End Using
            End Using
        Catch ex As HttpListenerException
            c_blnSanityCheck = False
            c_ErrorMessage = "Error accessing the Internet - " & ex.Message
            blnResult = False
        Catch ex As Exception
            c_blnSanityCheck = False
            c_ErrorMessage = "Error accessing the Internet - " & ex.Message
            blnResult = False
        End Try

        Return blnResult
    End Function

    Private Sub GetVersionFromExe()

        Dim exePath As String = c_FullAppPath
        Try

            Dim myFVI As FileVersionInfo = FileVersionInfo.GetVersionInfo(exePath)
            c_AppInfo.InstalledMajor = myFVI.ProductMajorPart
            c_AppInfo.InstalledMinor = myFVI.ProductMinorPart
            c_AppInfo.InstalledBuild = myFVI.ProductBuildPart
            c_AppInfo.InstalledRevision = myFVI.ProductPrivatePart

        Catch ex As Exception
            c_blnSanityCheck = False
            c_ErrorMessage = "Error getting version from file. " & ex.Message
        End Try
    End Sub

    ''' <summary>
    ''' Updater-side setup for installing or updating an application that was named through AppName.
    ''' It reads that application's section and its extra keys from the local info file, rebuilds
    ''' the exe path, and works out the setup download URL, the local setup path and the silent
    ''' install options.
    ''' </summary>
    Public Sub InstallerSetupUpdater()
        Dim strInstallfile As String
        Dim strDownLoadPath As String

        Read_apps_ini()
        Read_apps_ini_extra()

        ' The exe path is rebuilt from the stored install path and name; for example "C:\Apps" and
        ' Tool give "C:\Apps\Tool.exe".
        c_FullAppPath = c_AppInfo.InstallPath & "\" & c_AppInfo.AppName & ".exe"

        With c_AppInfo
            If .AppName = "Undefined" Then
                c_blnSanityCheck = False
                c_ErrorMessage = "Appname undefined"
                Exit Sub
            End If
            ' An empty install path is treated as a fresh install: there is no exe yet, so the
            ' version read below is skipped.
            If .InstallPath = "" Then                                        ' install path known. ?
                _updating = False
            Else
                _updating = True
            End If

            If c_URL = "" Then      ' no download url can be found, exit, no update check possible
                c_blnSanityCheck = False
                c_ErrorMessage = "Required data missing. No data updated by application"
                Exit Sub
            End If
            '
            ' if no version available, we are installing...
            'get version, check version
            If _updating Then
                GetVersionFromExe()
            End If

            ' The beta flag comes from the info file. The beta download path and file then replace
            ' the normal ones for the URL and the local setup path.
            If .InstallingBeta Then
                strInstallfile = .BetaInstallFile
                strDownLoadPath = .BetaDownloadPath
            Else

                ' determine the installers location and store the data
                ' Probably not downloading from the depot but from the chosen URL... somewhere in the Internet
                strInstallfile = .InstallFile
                strDownLoadPath = .DownloadPath
            End If

            ' store the data for the apps setup
            _appDownloadURL = c_URL

            ' For example, URL U, path p and file setup.exe give U/p/setup.exe; with an empty path
            ' the result is U/setup.exe.
            If strDownLoadPath <> "" Then
                _appDownloadURL &= "/" & strDownLoadPath        'Is Null-string for a depot-hosted file
            End If

            _appDownloadURL &= "/" & strInstallfile  'contains only the  name of the installer file

            c_LocalSetupPath = _tempDir & "\" & strInstallfile

            ' The folder goes in without quotes here; InstallApplication rebuilds these options
            ' with the path quoted before it runs the setup.
            If .InstallPath <> "" Then
                _localSetupOptions = "/SILENT /DIR=" & .InstallPath
            Else
                _localSetupOptions = "/SILENT"
            End If

        End With

    End Sub
    ''' <summary>
    ''' App-side version of InstallerSetupUpdater. It takes the name and folder from the running
    ''' exe's path, reads the info file, reads the installed version and builds the normal, non-beta
    ''' setup URL and local path.
    ''' </summary>
    Public Sub InstallerSetupApp()
        '
        ' called from inside the application, not from the updater
        '
        Dim strInstallfile As String
        Dim strDownLoadPath As String

        ' Setup appinfo path so that update info can be stored correctly
        c_AppInfo.AppName = Path.GetFileNameWithoutExtension(c_FullAppPath)
        c_AppInfo.AppFolder = c_FullAppPath.Substring(0, c_FullAppPath.LastIndexOfAny("\/".ToCharArray()))
        c_AppInfo.InstallPath = c_AppInfo.AppFolder

        Read_apps_ini()

        ' Read_apps_ini_extra overwrites the install path, the URL and the process name with the
        ' file's values, replacing the folder derived from the exe path a few lines above.
        Read_apps_ini_extra()

        If c_URL = "" Then        ' no download url can be found, exit, no update check possible
            c_blnSanityCheck = False
            c_ErrorMessage = "Required data missing. No data updated by application"
            Exit Sub
        End If

        'get version, check version
        GetVersionFromExe()

        With c_AppInfo

            ' determine the installers location and store the data
            strInstallfile = .InstallFile
            strDownLoadPath = .DownloadPath
            ' store the data for the apps setup
            _appDownloadURL = c_URL

            If strDownLoadPath <> "" Then
                _appDownloadURL &= "/" & strDownLoadPath        'in depot = ""
            End If

            _appDownloadURL &= "/" & strInstallfile  'only app-name

            c_LocalSetupPath = _tempDir & "\" & strInstallfile

            If .InstallPath <> "" Then
                _localSetupOptions = "/SILENT /DIR=" & .InstallPath
            Else
                _localSetupOptions = "/SILENT"
            End If

        End With

    End Sub
    ''' <summary>
    ''' Downloads the setup file. When it is a zip, the setup folder is emptied and the setup exe is
    ''' extracted from the archive, and c_LocalSetupPath is pointed at that exe so
    ''' InstallApplication runs it rather than the archive.
    ''' </summary>
    Public Sub DownloadAppSetupFile()
        Dim SetupExe As String = ""

        CopyURLToFile(_appDownloadURL, c_LocalSetupPath)
        If c_blnSanityCheck And Path.GetExtension(c_LocalSetupPath).ToLower = ".zip" Then
            ' delete the old contents of installer folder 
            If Directory.Exists(c_LocalSetupFolder) Then
                For Each files As String In Directory.GetFiles(c_LocalSetupFolder, "*.*", SearchOption.AllDirectories)
                    File.Delete(files)
                Next
            End If
            Using zip As ZipArchive = ZipFile.OpenRead(c_LocalSetupPath)
                For Each entry As ZipArchiveEntry In zip.Entries
                    ' Matches entries whose names start with "setup_" and end with ".exe",
                    ' ignoring case. When several entries match, the last one extracted becomes
                    ' the setup path.
                    If entry.FullName.StartsWith("setup_", StringComparison.OrdinalIgnoreCase) And entry.FullName.EndsWith(".exe", StringComparison.OrdinalIgnoreCase) Then
                        SetupExe = IO.Path.Combine(c_LocalSetupFolder, entry.FullName)
                        entry.ExtractToFile(SetupExe)
                    End If
                Next
            End Using
            ' If no entry matched, SetupExe is still "" and the setup path becomes empty, so
            ' InstallApplication's run fails with "Path not found".
            c_LocalSetupPath = SetupExe
        End If

    End Sub
    Public Sub StopApplication()                  ' stop the application
        Proc_stop(c_ProcessName)
    End Sub

    ''' <summary>
    ''' Kills every process with the stored name, without checking the sanity flag. The return value
    ''' and c_IsRunning both record whether any instance was found.
    ''' </summary>
    Public Function StopApplicationIfRunning() As Boolean                  ' stop the application
        Dim processes() As Process
        processes = System.Diagnostics.Process.GetProcessesByName(c_ProcessName)
        If processes.Count > 0 Then
            c_IsRunning = True
            For Each pr As Process In processes
                pr.Kill()                               'terminate all running instances of the application
            Next
        Else
            c_IsRunning = False
        End If
        Return c_IsRunning
    End Function

    ''' <summary>
    ''' Runs the setup silently into the stored install path, quoted so that paths with spaces
    ''' survive, and blocks until the setup exits.
    ''' </summary>
    Public Sub InstallApplication()
        If c_blnSanityCheck Then
            _localSetupOptions = "/SILENT /DIR=""" & c_AppInfo.InstallPath & """"
            ExecuteAndWait(c_LocalSetupPath, _localSetupOptions)                  ' and now install the released version on the basepath
        End If
    End Sub
    ''' <summary>
    ''' The five-second pause comes before the restart; during it, Wait keeps the UI responsive by
    ''' pumping messages.
    ''' </summary>
    Public Sub StartApplication()
        If c_blnSanityCheck Then
            Wait(5000)
            Proc_start(c_FullAppPath, c_AppInfo.AppFolder)

        End If

    End Sub

    ''' <summary>
    ''' Busy-waits for the given number of milliseconds while calling DoEvents, so the calling UI
    ''' thread keeps processing messages; zero or a negative value returns at once.
    ''' </summary>
    Public Sub Wait(interval As Integer)
        Dim sw As New Stopwatch
        sw.Start()
        Do While sw.ElapsedMilliseconds < interval
            ' Allow our UI to update 
            Application.DoEvents()
        Loop
        sw.Stop()
    End Sub

    Private Sub Proc_stop(strProcessName As String)

        Dim objProcess() As Process
        If c_blnSanityCheck Then
            objProcess = System.Diagnostics.Process.GetProcessesByName(strProcessName)
            For i = 0 To objProcess.Length - 1
                objProcess(i).Kill()
            Next
        End If

    End Sub

    ''' <summary>
    ''' Starts the program directly with its own folder as working directory. Because shell
    ''' execution is off, the FileName must be an executable, and a start failure is turned into a
    ''' cleared sanity flag.
    ''' </summary>
    Private Sub Proc_start(strProgramName As String, strWorkDir As String)

        If c_blnSanityCheck Then
            Dim ExternalProgram As New Process
            Try
                ExternalProgram.StartInfo.UseShellExecute = False
                ExternalProgram.StartInfo.FileName = strProgramName
                ExternalProgram.StartInfo.CreateNoWindow = False
                ExternalProgram.StartInfo.WorkingDirectory = strWorkDir
                ExternalProgram.Start()

            Catch ex As Exception
                c_blnSanityCheck = False
                c_ErrorMessage = "Could not start process " & strProgramName & vbCrLf & "reason : " & ex.Message
            End Try
        End If

    End Sub

    ''' <summary>
    ''' Prepares an inline update: it reads the exe version and the inline info file, compares
    ''' versions and builds the setup URL and local setup path. AppName must have been set before
    ''' this call, because both the inline info file path and the error text depend on it.
    ''' </summary>
    Public Sub InstallerSetupInline()
        '
        ' called from inside the application, not from the updater!
        '
        ' ASSUMES APP_info file has been read
        '

        ' Setup appinfo path so that update info can be stored correctly

        c_AppInfo.AppFolder = c_FullAppPath.Substring(0, c_FullAppPath.LastIndexOfAny("\/".ToCharArray()))
        c_AppInfo.InstallPath = c_AppInfo.AppFolder

        If c_URL = "" Then      ' no download url can be found, exit, no update check possible
            c_blnSanityCheck = False
            c_ErrorMessage = "INLINE() Required data missing. No data updated by application"
            Exit Sub
        End If
        'get version, check version
        GetVersionFromExe()

        ' Read_inline does nothing if the version read just above already cleared the flag, so the
        ' message box below also reports exe-version errors.
        Read_inline()
        If Not c_blnSanityCheck Then
            MsgBox("An error occurred: " & vbCrLf & c_ErrorMessage, vbOKOnly, "Inline update")
            Exit Sub
        Else
            ' time to check updates

            If IsUpToDate() Then
                ' application is up to date
                c_blnUpdateAvailable = False
            Else
                ' New version found
                c_blnUpdateAvailable = True
            End If
        End If
        With c_AppInfo

            ' determine the installers location and store the data
            ' Probably not downloading from the depot but from the chosen URL... somewhere in the Internet
            ' 
            ' store the data for the apps setup

            _appDownloadURL = c_URL

            If .DownloadPath <> "" Then
                _appDownloadURL &= "/" & .DownloadPath
            End If

            _appDownloadURL &= "/" & .InstallFile  'contains only the  name of the installer file

            ' Download setup program to temp directory
            c_LocalSetupPath = c_LocalSetupFolder & "\" & .InstallFile

            ' /VERYSILENT is used here, and the install folder is passed only when one is known;
            ' otherwise the options are empty.
            If .InstallPath <> "" Then
                'when passed in command line, quotes do not need to be escaped, but futher down in code, they do.
                c_LocalSetupOptions = "/VERYSILENT /DIR=" & .InstallPath
            Else
                c_LocalSetupOptions = ""
            End If
        End With
    End Sub

    ''' <summary>
    ''' Downloads the inline exe named by Read_inline. For example, the name Tool and file Tool.exe
    ''' give c_URL/inline_updates/tool/Tool.exe, saved as Tool.exe in the temp folder. The name is
    ''' lower-cased in the URL.
    ''' </summary>
    Public Sub Inline_update()
        Dim strFromURL As String
        Dim strToFilename As String


        strFromURL = c_URL & "/inline_updates/" & c_AppInfo.AppName.ToLower & "/" & c_InlineExeFile      'exeName is just the filename, not the full path

        strToFilename = _tempDir & "\" & c_InlineExeFile
        CopyURLToFile(strFromURL, strToFilename)
        If Not c_blnSanityCheck Then
            MsgBox("inline_update() An error occurred: " & vbCrLf & c_ErrorMessage, vbOKOnly, "Inline update")
        End If

    End Sub

    ''' <summary>
    ''' Scans the inline info file line by line for the first VER= and the first FILE= entries, then
    ''' splits the version into the Released parts and stores the file name for Inline_update.
    ''' </summary>
    Public Sub Read_inline()

        Dim strRecord As String
        Dim blnIsComment As Boolean
        Dim blnIsEmpty As Boolean
        Dim blnVerReadDone As Boolean
        Dim strVer As String = ""
        Dim strVerSplit() As String
        Dim blnFileReadDone As Boolean
        Dim strFile As String = ""

        ' A generic message is set first, so ErrorMessage is non-empty after this call even when
        ' it succeeds; the specific failures below replace it.
        c_ErrorMessage = "unknown error in read_inline()"

        If c_blnSanityCheck Then

            If Not My.Computer.FileSystem.FileExists(c_AppInlineInfoFile) Then
                c_blnSanityCheck = False
                c_ErrorMessage = "Application information file not found."
                Exit Sub
            End If

            Dim objStreamReader As StreamReader
            objStreamReader = New StreamReader(c_AppInlineInfoFile)

            blnVerReadDone = False : blnFileReadDone = False
            While objStreamReader.EndOfStream <> True
                strRecord = objStreamReader.ReadLine
                blnIsComment = False : blnIsEmpty = False
                ' Lines starting with ";" are comments and empty lines are skipped; keys must
                ' start in the first column and are case-sensitive.
                If Mid(strRecord, 1, 1) = ";" Then                 'a comment
                    blnIsComment = True
                ElseIf Len(strRecord) = 0 Then                'empty
                    blnIsEmpty = True
                End If
                If blnIsComment = False And blnIsEmpty = False Then
                    ' Only the first VER= line counts; for "VER=1.2.3", Mid from position 5 gives
                    ' "1.2.3".
                    If blnVerReadDone = False Then
                        If Mid(strRecord, 1, 4) = "VER=" Then
                            strVer = Mid(strRecord, 5, Len(strRecord) - 4)
                            blnVerReadDone = True
                        End If
                    End If
                    If blnFileReadDone = False Then
                        If Mid(strRecord, 1, 5) = "FILE=" Then
                            strFile = Mid(strRecord, 6, Len(strRecord) - 5)
                            blnFileReadDone = True
                        End If
                    End If
                End If
            End While
            objStreamReader.Close()

            With c_AppInfo
                .Released = strVer
                ' A three-part version gets revision 0, so "1.2.3" compares as 1.2.3.0. Any part
                ' count other than 3 or 4 clears the flag.
                strVerSplit = Split(.Released, ".")
                Select Case strVerSplit.Count        '3 or 4 elements
                    Case 3      'if clicknsnap, the fourth element of the full version is not in the installer INI file
                        .ReleasedMajor = CInt(strVerSplit(0))
                        .ReleasedMinor = CInt(strVerSplit(1))
                        .ReleasedBuild = CInt(strVerSplit(2))
                        .ReleasedRevision = 0
                    Case 4              'may need to refine for case of app like clicknsnap with letter as last char in version
                        .ReleasedMajor = CInt(strVerSplit(0))
                        .ReleasedMinor = CInt(strVerSplit(1))
                        .ReleasedBuild = CInt(strVerSplit(2))
                        .ReleasedRevision = CInt(strVerSplit(3))
                    Case Else
                        c_blnSanityCheck = False
                        c_ErrorMessage = "invalid version " & .Released & " found for Application " & .AppName & "in application definition file"
                End Select
                c_InlineExeFile = strFile
            End With
        End If
    End Sub


    ''' <summary>
    ''' Describes the installed version relative to the released one, where "Older" means the
    ''' installed copy is behind. Unlike IsUpToDate, it compares the revision before the build.
    ''' </summary>
    Private Function VersionCheck() As String
        Const TXT_ABSENT As String = "Absent, not installed"
        Const TXT_OLDER_MAJOR As String = "Older, on Major"
        Const TXT_OLDER_MINOR As String = "Older, on Minor"
        Const TXT_OLDER_REVISION As String = "Older, on Revision"
        Const TXT_OLDER_BUILD As String = "Older, on Build"
        Const TXT_NEWER_MAJOR As String = "Newer, on Major"
        Const TXT_NEWER_MINOR As String = "Newer, on Minor"
        Const TXT_NEWER_REVISION As String = "Newer, on Revision"
        Const TXT_NEWER_BUILD As String = "Newer, on Build"
        Const TXT_EQUAL As String = "Equal"
        Const TXT_UNDETERMINED As String = "Undetermined"

        Dim strVerCheck As String

        strVerCheck = TXT_UNDETERMINED

        With c_AppInfo
            If .InstalledMajor = -1 Then
                strVerCheck = TXT_ABSENT
                Return strVerCheck
            End If

            If .ReleasedMajor > .InstalledMajor Then
                strVerCheck = TXT_OLDER_MAJOR
            Else
                If .ReleasedMajor = .InstalledMajor Then
                    ' check minor
                    If .ReleasedMinor > .InstalledMinor Then
                        strVerCheck = TXT_OLDER_MINOR
                    Else
                        If .ReleasedMinor = .InstalledMinor Then
                            'check revision
                            If .ReleasedRevision > .InstalledRevision Then
                                strVerCheck = TXT_OLDER_REVISION
                            Else
                                If .ReleasedRevision = .InstalledRevision Then
                                    'check build
                                    If .ReleasedBuild > .InstalledBuild Then
                                        strVerCheck = TXT_OLDER_BUILD
                                    Else
                                        If .ReleasedBuild = .InstalledBuild Then
                                            strVerCheck = TXT_EQUAL
                                        Else
                                            ' newer on build
                                            strVerCheck = TXT_NEWER_BUILD
                                        End If
                                    End If
                                Else
                                    ' newer on revision
                                    strVerCheck = TXT_NEWER_REVISION
                                End If
                            End If
                        Else
                            ' newer on minor
                            strVerCheck = TXT_NEWER_MINOR
                        End If
                    End If
                Else
                    ' newer on major
                    strVerCheck = TXT_NEWER_MAJOR
                End If
            End If
        End With
        Return strVerCheck
    End Function

    Private Function IsUpToDate() As Boolean
        ' comparison of versions chapter and verse

        Dim blnNewer As Boolean = False

        With c_AppInfo

            If .InstalledMajor = -1 Then
                blnNewer = False
                Return blnNewer
            End If

            If .ReleasedMajor > .InstalledMajor Then
                blnNewer = False
            Else
                If .ReleasedMajor = .InstalledMajor Then
                    ' check minor
                    If .ReleasedMinor > .InstalledMinor Then
                        blnNewer = False
                    Else
                        If .ReleasedMinor = .InstalledMinor Then
                            'check build
                            If .ReleasedBuild > .InstalledBuild Then
                                blnNewer = False
                            Else
                                If .ReleasedBuild = .InstalledBuild Then
                                    'check revision
                                    If .ReleasedRevision > .InstalledRevision Then
                                        blnNewer = False
                                    Else
                                        ' not newer on revision
                                        blnNewer = True
                                    End If
                                Else
                                    ' not newer on build
                                    blnNewer = True
                                End If
                            End If
                        Else
                            ' not newer on minor
                            blnNewer = True
                        End If
                    End If
                Else
                    ' not newer on major
                    blnNewer = True
                End If
            End If

        End With
        Return blnNewer

    End Function
    ''' <summary>
    ''' Reads the per-application keys that the app side writes through UpdateINI or
    ''' UpdaterUpdateINI. It overwrites the install path, the download URL, the process name and the
    ''' beta flag from the local info file.
    ''' </summary>
    Private Sub Read_apps_ini_extra()

        'optional data from online apps_info file. App name is a key.
        'Added field InstallingBeta 
        Dim objIniFile As New IniFile(c_AppInfoFile)
        Dim strSection As String

        If c_blnSanityCheck Then

            If Not My.Computer.FileSystem.FileExists(c_AppInfoFile) Then
                c_blnSanityCheck = False
                c_ErrorMessage = "Application information file not found."
                Exit Sub
            End If
            With c_AppInfo
                strSection = "Application_" & .AppName
                .InstallingBeta = objIniFile.GetBoolean(strSection, "InstallingBeta", False)            'don't care if not present
                c_InstallingBeta = .InstallingBeta
                .InstallPath = objIniFile.GetString(strSection, "InstallPath", "")
                c_URL = objIniFile.GetString(strSection, "UpdateURL", "")
                c_ProcessName = objIniFile.GetString(strSection, "ProcessName", "")
            End With
        End If
    End Sub



    ''' <summary>
    ''' Fills the release and download details from the section "Application_" plus the app name. A
    ''' missing Name key counts as no section and stops the read before any other field changes.
    ''' </summary>
    Private Sub Read_apps_ini()
        '
        ' analyze apps_ini.txt 
        '
        Dim objIniFile As New IniFile(c_AppInfoFile)
        Dim strTemp As String
        Dim strSection As String
        Dim strVerSplit As String()

        If c_blnSanityCheck Then

            If Not My.Computer.FileSystem.FileExists(c_AppInfoFile) Then
                c_blnSanityCheck = False
                c_ErrorMessage = "Application information file not found."
                Exit Sub
            End If

            With c_AppInfo
                strSection = "Application_" & .AppName

                strTemp = objIniFile.GetString(strSection, "Name", "")
                If strTemp = "" Then
                    c_blnSanityCheck = False
                    c_ErrorMessage = "No info found, application information file."
                    Exit Sub
                End If
                .Description = objIniFile.GetString(strSection, "Description", "")
                .Copyright = objIniFile.GetString(strSection, "Copyright", "")
                .DownloadPath = objIniFile.GetString(strSection, "DownloadPath", "")
                .InstallFile = objIniFile.GetString(strSection, "InstallFile", "")
                .DownloadSize = objIniFile.GetString(strSection, "Downloadsize", "")
                .Released = objIniFile.GetString(strSection, "Available_Version", "")
                strVerSplit = Split(.Released, ".")
                Select Case strVerSplit.Count        '3 or 4 elements
                    Case 3      'if clicknsnap, the fourth element of the full version is not in the installer INI file
                        .ReleasedMajor = CInt(strVerSplit(0))
                        .ReleasedMinor = CInt(strVerSplit(1))
                        .ReleasedBuild = CInt(strVerSplit(2))
                        .ReleasedRevision = 0
                    Case 4              'may need to refine for case of app like clicknsnap with letter as last char in version
                        .ReleasedMajor = CInt(strVerSplit(0))
                        .ReleasedMinor = CInt(strVerSplit(1))
                        .ReleasedBuild = CInt(strVerSplit(2))
                        .ReleasedRevision = CInt(strVerSplit(3))
                    Case Else
                        c_blnSanityCheck = False
                        c_ErrorMessage = "invalid version " & .Released & " found for Application " & .AppName & "in application definition file"
                End Select
                .OnlineInfo = objIniFile.GetString(strSection, "OnlineInfo", "")
                ' When no VersionStoredIn key is present, the value passed as its default is
                ' "File".
                .VersionStoredIn = objIniFile.GetString(strSection, "VersionStoredIn", "File")
                .RegKey = objIniFile.GetString(strSection, "RegistryKey", "")
                .RegSubKey = objIniFile.GetString(strSection, "RegistrySubKey", "")
                .VersionKey = objIniFile.GetString(strSection, "VersionRegistrySubKey", "")
                .Uninstall = objIniFile.GetString(strSection, "Uninstaller", "")
                .BetaVersion = objIniFile.GetString(strSection, "BetaAvailable_Version", "")           'don't care if not present
                .BetaDownloadPath = objIniFile.GetString(strSection, "BetaDownloadPath", "")           'don't care if not present
                .BetaInstallFile = objIniFile.GetString(strSection, "BetaInstallFile", "")          'don't care if not present
                .InstallingBeta = objIniFile.GetBoolean(strSection, "InstallingBeta", False)            'don't care if not present

            End With
        End If
    End Sub

    ''' <summary>
    ''' Starts the program and returns without waiting. Only a failure to start is recorded;
    ''' whatever the program does afterwards is not observed.
    ''' </summary>
    Private Sub ExecuteAndReturn(strProgram As String, strArguments As String)
        'startupinfo clause initialized to defaults
        Try
            Dim startupinfo As New ProcessStartInfo With {
                .FileName = strProgram,
                .Arguments = strArguments,
                .WindowStyle = ProcessWindowStyle.Normal
            }
            System.Diagnostics.Process.Start(startupinfo)

        Catch ex As Exception
            c_blnSanityCheck = False
            c_ErrorMessage = "Could not start process " & strProgram & vbCrLf &
                             "reason : " & ex.Message
        End Try

    End Sub

    ''' <summary>
    ''' Runs the program and blocks the calling thread until it exits. A missing file is reported as
    ''' "Path not found" without trying to start it, and the exit code is not checked.
    ''' </summary>
    Private Sub ExecuteAndWait(ProcessPath As String, strArguments As String)

        ' The purpose of the extra file close method calls is to release the system resource as soon as possible.

        If Not IO.File.Exists(ProcessPath) Then
            c_ErrorMessage = "Path not found"
            c_blnSanityCheck = False
            Exit Sub
        End If
        Try

            Dim pr As New Process
            With pr.StartInfo
                .FileName = ProcessPath
                .Arguments = strArguments
                .WindowStyle = ProcessWindowStyle.Normal
            End With
            pr.Start()

            ' Close releases the process handle straight after exit instead of leaving it for the
            ' garbage collector.
            pr.WaitForExit()
            pr.Close()

        Catch ex As Exception
            c_blnSanityCheck = False
            c_ErrorMessage = ex.Message & ", " & ProcessPath
        End Try
    End Sub

    ''' <summary>
    ''' Stores the install path, the URL and the current process's name in this app's section of the
    ''' local info file, so that Read_apps_ini_extra can read them back and StopApplication can find
    ''' the running process.
    ''' </summary>
    Private Sub UpdateINI()

        Dim objIniFile As New IniFile(c_AppInfoFile)
        Dim objThisProcess As Process
        Dim strSection As String

        ' minimal configuration

        objThisProcess = System.Diagnostics.Process.GetCurrentProcess()
        c_ProcessName = objThisProcess.ProcessName

        ' Section handle
        strSection = "Application_" & c_AppInfo.AppName

        objIniFile.WriteString(strSection, "InstallPath", c_AppInfo.InstallPath)
        objIniFile.WriteString(strSection, "UpdateURL", c_URL)
        objIniFile.WriteString(strSection, "ProcessName", c_ProcessName)

    End Sub
    ''' <summary>
    ''' Writes the same keys as UpdateINI for an application given by name. The process name is
    ''' stored empty and the beta flag comes from the caller.
    ''' </summary>
    Public Sub UpdaterUpdateINI(strAppname As String, strURL As String, strInstallPath As String, beta As Boolean)

        'update data coming in over the API...
        ' Called from the application
        ' Updates infofile stored in application main directory

        Dim objIniFile As New IniFile(c_AppInfoFile)
        Dim strSection As String

        ' minimal configuration

        ' Section handle
        strSection = "Application_" & strAppname

        objIniFile.WriteString(strSection, "InstallPath", strInstallPath)
        objIniFile.WriteString(strSection, "UpdateURL", strURL)

        objIniFile.WriteString(strSection, "ProcessName", "")
        objIniFile.WriteBoolean(strSection, "InstallingBeta", beta)

    End Sub

    ''' <summary>
    ''' Downloads the URL to the file, replacing any existing file. Every exception clears the
    ''' sanity flag with the URL in the message, and callers check that flag rather than the return
    ''' value.
    ''' </summary>
    Private Function CopyURLToFile(strURL As String, Filename As String) As Boolean
        Dim blnResult As Boolean = True
        Dim progress_url As String = String.Empty
        Try
            Dim client As New WebClient()
            progress_url = strURL          'for error messages
            client.DownloadFile(progress_url, Filename)
        Catch ex As System.Net.WebException
            c_blnSanityCheck = False
            c_ErrorMessage = "Error accessing " & progress_url & vbCrLf & " - " & ex.Message
            blnResult = False
        Catch ex As Exception
            c_blnSanityCheck = False
            c_ErrorMessage = "Error accessing " & progress_url & vbCrLf & " - " & ex.Message
            blnResult = False
        End Try

        Return blnResult

    End Function


End Class
