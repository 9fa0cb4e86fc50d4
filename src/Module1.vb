' Shared helpers for the map tool. They convert picture-box pixels to longitude and latitude, give
' the map resolution for a zoom level, wrap longitudes, report the connection and platform,
' compare version strings, test whether a folder is writeable, wait while keeping the UI alive and
' start clsUpdate. The pixel conversions read frmMap's picture box size on every call, so they
' follow resizes but need that form to exist. The two update routines differ only in the
' Interactive flag set before Process runs. The module keeps no state of its own between calls.
Option Strict Off
Option Explicit On
Imports System.Runtime.InteropServices

Module Module1
    ''' <summary>
    ''' Each pixel is worth modOSM.Delta_Lon divided by the picture box width. With a span of 0.5
    ''' and a width of 500, one pixel is 0.001, so X = 100 with TL_Lon 4.0 and BR_Lon 4.5 gives 4.1.
    ''' </summary>
    Public Function map_X_to_Lon(ByVal TL_Lon As Double, ByVal BR_Lon As Double, ByVal X As Integer) As Double
        Dim dblStep As Double = modOSM.Delta_Lon / My.Forms.frmMap.get_pboxWidth()

        If TL_Lon < BR_Lon Then
            Return TL_Lon + (X * dblStep)
        Else
            ' When the corners are reversed, the distance is measured back from the right edge,
            ' starting at BR_Lon.
            Return BR_Lon + (My.Forms.frmMap.get_pboxWidth() - X) * dblStep
        End If
    End Function

    ''' <summary>
    ''' Works like map_X_to_Lon, using modOSM.Delta_Lat and the picture box height.
    ''' </summary>
    Public Function map_Y_to_Lat(ByVal TL_Lat As Double, ByVal BR_Lat As Double, ByVal Y As Integer) As Double
        Dim dblStep As Double = modOSM.Delta_Lat / My.Forms.frmMap.get_pboxHeight()

        If TL_Lat < BR_Lat Then
            Return TL_Lat + (Y * dblStep)
        Else
            ' In the reversed case, Y is counted from the bottom edge up from BR_Lat.
            Return BR_Lat + ((My.Forms.frmMap.get_pboxHeight() - Y) * dblStep)
        End If
    End Function

    ''' <summary>
    ''' Standard Web Mercator ground resolution in metres per pixel. At the equator it is 156543.034
    ''' at zoom 0 and 78271.517 at zoom 1. At latitude 60 the cosine halves each value.
    ''' </summary>
    Public Function resolution(ByVal lat As Double, ByVal zoom As Integer) As Double
        Return 156543.034 * Math.Cos(modOSM.deg2rad(lat)) / 2 ^ zoom
    End Function

    Public Function scale() As Double
        Return 1
    End Function

    Function Internet() As Boolean
        Dim desc As Integer

        ' ----- Check the network connection; without wininet.dll ask the framework.
        Try
            ' The flags written into desc are not read; only the Boolean result counts.
            Internet = InternetGetConnectedState(desc, 0&)
        Catch ex As DllNotFoundException
            ' Reached when the native library cannot be loaded, as on systems without wininet.
            Internet = My.Computer.Network.IsAvailable
        End Try

    End Function
    ''' <summary>
    ''' The empty body is never run; DllImport sends the call to the native function.
    ''' </summary>
    <DllImport("wininet.dll", EntryPoint:="InternetGetConnectedState", ExactSpelling:=True, CharSet:=CharSet.Ansi, SetLastError:=True)> _
    Private Function InternetGetConnectedState(ByRef lpdwFlags As Integer, ByVal dwReserved As Integer) As Boolean
        ' ----- Determines whether the system has an Internet connection.
    End Function

    ''' <summary>
    ''' Only one 360 shift is applied. 190 becomes -170 and -200 becomes 160, so the input must lie
    ''' within -540..540 to end up inside -180..180.
    ''' </summary>
    Public Function adjust_lon(ByVal Lon As Double) As Double
        If Lon < -180 Then
            Return Lon + 360
        ElseIf Lon > 180 Then
            Return Lon - 360
        Else
            Return Lon
        End If
    End Function

    Public Function GetOSName() As String
        Dim name As String = "Unknown"

        ' ----- Determine the platform.
        Select Case System.Environment.OSVersion.Platform

            ' Major and minor numbers that no case matches, such as 6.3 or 10, leave name as
            ' "Unknown".
            Case PlatformID.Win32NT
                ' ----- Windows NT systems.
                Select Case System.Environment.OSVersion.Version.Major
                    Case 3
                        name = "NT 3.51"
                    Case 4
                        name = "NT 4.0"
                    Case 5
                        ' ----- Windows 2000 onward.
                        Select Case System.Environment.OSVersion.Version.Minor
                            Case 0
                                name = "Win2000"
                            Case 1
                                name = "WinXP"
                            Case 2
                                name = "Win2003"
                        End Select
                    Case 6
                        ' ----- Windows Vista and 2008 Server.
                        Select Case System.Environment.OSVersion.Version.Minor
                            Case 0
                                name = "Vista/Win2008Server"
                            Case 1
                                name = "Windows 7"
                            Case 2
                                name = "Windows 8"
                        End Select
                    Case Else
                        name = "Unknown"
                End Select

            Case PlatformID.Win32Windows
                ' ----- Older Windows (95 and friends).
                Select Case System.Environment.OSVersion.Version.Minor
                    Case 0
                        name = "Win95"
                    Case 10
                        name = "Win98"
                    Case 90
                        name = "WinME"
                    Case Else
                        name = "Unknown"
                End Select
            Case PlatformID.Win32S
                name = "Win 3.1"
                ' Returns early, so this platform gets no service pack suffix.
                Return name
            Case Else
                name = System.Environment.OSVersion.Platform.ToString
        End Select

        ' ServicePack may be empty, which leaves a trailing space.
        name = name & " " & System.Environment.OSVersion.ServicePack
        GetOSName = name

    End Function

    Public Function GetOSVersion() As String

        Dim version As String
        Dim intPlatformID As Integer = Nothing

        ' 0 - Win32S
        ' 1 - Win32Windows
        ' 2 - Win32NT
        ' 3 - WinCE
        ' 4 - Unix
        ' 5 - Xbox
        ' 6 - MacOSX
        Select Case System.Environment.OSVersion.Platform
            Case PlatformID.Win32S       : intPlatformID = 0
            Case PlatformID.Win32Windows : intPlatformID = 1
            Case PlatformID.Win32NT      : intPlatformID = 2
            Case PlatformID.WinCE        : intPlatformID = 3
            Case PlatformID.Unix         : intPlatformID = 4
            Case PlatformID.Xbox         : intPlatformID = 5
            Case PlatformID.MacOSX       : intPlatformID = 6
        End Select


        ' Major.Minor.Build.Revision
        Dim major As Integer = System.Environment.OSVersion.Version.Major
        Dim minor As Integer = System.Environment.OSVersion.Version.Minor
        Dim build As Integer = System.Environment.OSVersion.Version.Build
        Dim revision As Integer = System.Environment.OSVersion.Version.Revision

        ' Gives a plain dotted four-part string built from the runtime's OSVersion.
        version = major & "." & minor & "." & build & "." & revision

        GetOSVersion = version

    End Function


    Function get_regionalsettings() As String

        ' Puts the current culture's decimal separator, LCID and full date-time pattern into one
        ' readable line.
        get_regionalsettings = "Number seperator = " & Windows.Forms.Application.CurrentCulture.NumberFormat.NumberDecimalSeparator() & ", " _
                        & "LCID = " & Windows.Forms.Application.CurrentCulture.LCID() & ", " _
                        & "Datetime format = " & Windows.Forms.Application.CurrentCulture.DateTimeFormat.FullDateTimePattern

    End Function


    ' assumptions:
    ' * a version number is a number between 0 and 99 prefixed or followed by anything non-numeric, usually a dot
    ' * the longest known version string is a.b.c.d

    ''' <summary>
    ''' isUpToDate # Check the version string of this application and the remote file
    ''' @param var:version (a, b, c, d) locale version number
    ''' @param var:check (x, y, z, w) server version number
    ''' @returns Int (-3, -2, -1, 0, 1) -3: application version value is not set. version is never outdated
    ''' -2: version strings are not of the same length
    ''' -1: version is outdated
    ''' 0: version matches
    ''' 1: version is newer then expected
    ''' </summary>
    ''' <remarks></remarks>
    Public Function isUpToDate(version As String, check As String) As Integer

        ' With Option Strict Off, the string parts are converted to Integer on assignment, and a
        ' non-numeric part throws.
        Dim alv, blv, clv, dlv, arv, brv, crv, drv As Integer
        Dim FuncResult As Integer = -3 'uptodate

        ' It is possible that version is not set
        ' This is only for development
        Dim avers As String() = version.Split(".")
        ' Compare to see if both strings are of the same length
        ' if the string isnt mathing the format, skip this version
        Dim bvers As String() = check.Split(".")

        If bvers.Count() <> avers.Count() Then
            Return -2
        End If

        ' Convert the strings to integers.
        alv = avers(0)
        blv = avers(1)
        clv = avers(2)
        arv = bvers(0).ToString()
        brv = bvers(1).ToString()
        crv = bvers(2).ToString()
        ' For three-part strings, dlv and drv stay 0, so when the first three parts match the
        ' final sign is 0.
        If avers.Count() > 3 Then
            dlv = avers(3)
            drv = bvers(3)
        End If

        ' Check if the version is set at all like (0.0.0.0)
        If alv = -1 Then
            ' This is reached only when the first local part parses to -1.
            FuncResult = -3
        Else
            ' Parts are compared from the most significant down. A larger remote part means the
            ' local version is outdated (-1). A larger local part gives 1. For example, local
            ' "2.1.0" against remote "2.0.9" ties on 2 and then gives 1 because 0 < 1.
            If arv > alv Then
                FuncResult = -1
            ElseIf arv = alv Then
                If brv > blv Then
                    FuncResult = -1
                ElseIf brv = blv Then
                    If crv > clv Then
                        FuncResult = -1
                    ElseIf crv = clv Then
                        ' The fourth part, if any, decides: "1.0.0.1" against "1.0.0.2" gives -1.
                        FuncResult = Math.Sign(dlv - drv)
                    Else
                        FuncResult = 1
                    End If
                Else
                    FuncResult = 1
                End If
            Else
                FuncResult = 1
            End If
        End If

        Return FuncResult

    End Function


    Function TestFolderWriteable(ByVal strFoldername As String) As String

        ' The file name is timestamped to the millisecond, so it is unlikely to match a file
        ' already in the folder.
        Dim strFilename As String = "Testfile_" & DateTime.Now.ToString("yyyyMMddHHmmssfff") & ".txt"
        Dim strPath As String = strFoldername & "\" & strFilename

        ' The success text stays unless one of the steps below replaces it and exits.
        TestFolderWriteable = "Folder checked OK"

        If Not System.IO.File.Exists(strPath) Then
            Try
                ' The stream is disposed at once so the handle is closed before the delete below.
                System.IO.File.Create(strPath).Dispose()
            Catch ex As Exception
                TestFolderWriteable = "Cannot write in this folder"
                Exit Function
            End Try
        End If

        ' This deletes whatever file is at strPath, including one that was already there when
        ' creation was skipped.
        If System.IO.File.Exists(strPath) Then
            Try
                System.IO.File.Delete(strPath)
            Catch ex As Exception
                ' A delete failure returns the exception text rather than a fixed message.
                TestFolderWriteable = ex.Message
                Exit Function
            End Try
        End If

    End Function

    Public Sub wait(ByVal interval As Integer)

        Dim sw As New Stopwatch
        sw.Start()
        ' This busy-waits while pumping messages, so UI events, including re-entrant clicks, run
        ' during the wait. A zero or negative interval returns at once.
        Do While sw.ElapsedMilliseconds < interval
            Windows.Forms.Application.DoEvents()
        Loop
        sw.Stop()

    End Sub
    ''' <summary>
    ''' strDownloadSite wins over strAppDownloadSite, and both over the built-in address.
    ''' </summary>
    Public Sub check4update()

        Dim objUpdate As New clsUpdate()

        objUpdate.AppPath = Windows.Forms.Application.ExecutablePath
        objUpdate.Interactive = False

        Dim strDownloadSite As String = System.Environment.GetEnvironmentVariable("VELSAVIO_DOWNLOAD")
        Dim strAppDownloadSite As String = System.Environment.GetEnvironmentVariable("VELSAVIO_DOWNLOAD_OSMMAPTOOL")

        ' An unset variable comes back as Nothing. VB string comparison treats Nothing as "", so
        ' it falls through to the next choice.
        If strDownloadSite <> "" Then
            objUpdate.DownloadURL = strDownloadSite
        ElseIf strAppDownloadSite <> "" Then
            objUpdate.DownloadURL = strAppDownloadSite
        Else
            objUpdate.DownloadURL = "https://www.velsavio.nl/downloads/beta"
        End If

        ' AppPath, Interactive and DownloadURL are all set before Process runs.
        objUpdate.Process()

    End Sub
    ''' <summary>
    ''' Same as check4update, except that clsUpdate runs with Interactive set to True.
    ''' </summary>
    Public Sub check4updateInteractive()

        Dim objUpdate As New clsUpdate()

        objUpdate.AppPath = Windows.Forms.Application.ExecutablePath
        objUpdate.Interactive = True

        Dim strDownloadSite As String = System.Environment.GetEnvironmentVariable("VELSAVIO_DOWNLOAD")
        Dim strAppDownloadSite As String = System.Environment.GetEnvironmentVariable("VELSAVIO_DOWNLOAD_OSMMAPTOOL")

        If strDownloadSite <> "" Then
            objUpdate.DownloadURL = strDownloadSite
        ElseIf strAppDownloadSite <> "" Then
            objUpdate.DownloadURL = strAppDownloadSite
        Else
            objUpdate.DownloadURL = "https://www.velsavio.nl/downloads/beta"
        End If

        objUpdate.Process()

    End Sub
End Module
