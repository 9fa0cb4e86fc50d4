''' <summary>
''' IniFile through its callers: mod_AppConfig's IniWrite and IniRead.
''' </summary>
Public Class IniFileTests
    ''' <summary>
    ''' A fresh INI path for each test instance. Nothing creates the file here, so a test that reads
    ''' first finds no file.
    ''' </summary>
    Private ReadOnly strIni As String = Path.Combine(Path.GetTempPath(), "osm_maptool_test_" & Guid.NewGuid().ToString("N") & ".ini")

    ''' <summary>
    ''' The language files must be in place before mod_AppConfig is first used, which UseIniFile
    ''' does, hence this order.
    ''' </summary>
    Public Sub New()
        PutProgramFilesBesideTestHost()
        UseIniFile(strIni)
    End Sub

    <Fact>
    Public Sub WrittenSettingsReadBackTheSame()
        ' MapOpacity is not kept in the INI.
        OSM_settings = New OSM_Struct
        OSM_settings.OSM_URL = "http://127.0.0.1:8080/"
        OSM_settings.OSM_LocalPath = "/tmp/tiles"
        OSM_settings.max_zoom = 15
        OSM_settings.min_zoom = 6
        OSM_settings.expiration_days = 30
        OSM_settings.download_tiles = False
        OSM_settings.download_expired_tiles = False
        OSM_settings.Allow_Mixed = True
        OSM_settings.Prefer_LeadingZero = True
        cThisApp.blnDebug = True
        cThisApp.DetailedLogging = True
        cThisApp.LogfileRetentionDays = 12
        ' Holds the written values for the comparison. OSM_settings is then replaced and the three
        ' app settings changed, so only IniRead can bring them back.
        Dim before As OSM_Struct = OSM_settings
        IniWrite()
        OSM_settings = New OSM_Struct
        cThisApp.blnDebug = False
        cThisApp.DetailedLogging = False
        cThisApp.LogfileRetentionDays = 0
        IniRead()
        Assert.Equal(before, OSM_settings)
        Assert.True(cThisApp.blnDebug)
        Assert.True(cThisApp.DetailedLogging)
        Assert.Equal(12, cThisApp.LogfileRetentionDays)
    End Sub

    <Fact>
    Public Sub MissingFileAndKeysGiveTheDefaults()
        ' With no INI at all, every setting takes its default.
        IniRead()
        Assert.Equal("http://tile.openstreetmap.org/", OSM_settings.OSM_URL)
        Assert.Equal(13, OSM_settings.max_zoom)
        Assert.True(OSM_settings.download_tiles)
        Assert.False(cThisApp.blnDebug)
        ' Max_Zoom is present but empty, so the test expects the default 13 again. Min_Zoom is
        ' read, and the absent expiry key gives 200.
        File.WriteAllText(strIni, "[OpenStreetMap]" & vbCrLf & "Max_Zoom=" & vbCrLf & "Min_Zoom=7" & vbCrLf)
        IniRead()
        Assert.Equal(13, OSM_settings.max_zoom)
        Assert.Equal(7, OSM_settings.min_zoom)
        Assert.Equal(200, OSM_settings.expiration_days)
    End Sub

    <Fact>
    Public Sub NamesMatchWithoutRegardToCase()
        ' The lower-case section and upper-case key still match. The "; a comment=1" line is
        ' skipped as a comment, and the spaces around "=" are trimmed off.
        File.WriteAllText(strIni, "[openstreetmap]" & vbCrLf & "; a comment=1" & vbCrLf & "OSM_LOCALPATH = /srv/tiles" & vbCrLf)
        IniRead()
        Assert.Equal("/srv/tiles", OSM_settings.OSM_LocalPath)
    End Sub

    <Fact>
    Public Sub WriteLeavesOtherSectionsAndLines()
        File.WriteAllText(strIni, "; settings" & vbCrLf & "[Language]" & vbCrLf & "LastUsed=Nederlands" & vbCrLf & "[OpenStreetMap]" & vbCrLf & "Extra=1" & vbCrLf)
        OSM_settings.max_zoom = 14
        IniWrite()
        Dim lines As String() = File.ReadAllLines(strIni)
        ' Max_Zoom was not in the file, so it and the other keys are added inside [OpenStreetMap]
        ' after Extra=1. The first five lines stay as they were.
        Assert.Equal({"; settings", "[Language]", "LastUsed=Nederlands", "[OpenStreetMap]", "Extra=1"}, lines.Take(5).ToArray())
        Assert.Single(lines, Function(l) l = "Max_Zoom=14")
        ' The untouched [Language] section still reads back.
        Assert.Equal("Nederlands", New IniFile(strIni).GetString("Language", "LastUsed", ""))
    End Sub
End Class
