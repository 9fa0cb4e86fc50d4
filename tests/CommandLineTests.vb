''' <summary>
''' The UIView32 map request as UIView32 starts it: OSM_Maptool.exe with its command line, tiles
''' from the tile server stand-in.
''' </summary>
Public Class CommandLineTests
    Implements IDisposable

    ''' <summary>
    ''' Request lines the tile server process prints. They are added from its output-reading thread,
    ''' so every read and write locks the list.
    ''' </summary>
    Private ReadOnly Requests As New List(Of String)
    Private ReadOnly TileServer As Process
    ''' <summary>
    ''' Tile cache the program is pointed at through OSM_LocalPath in the INI; the tests look for
    ''' saved tiles here.
    ''' </summary>
    Private ReadOnly TileFolder As String = NewTempFolder()
    Private ReadOnly OutFolder As String = NewTempFolder()
    ''' <summary>
    ''' Folder the tile server answers from before it draws a tile, so a test can plant a reply of
    ''' its own.
    ''' </summary>
    Private ReadOnly SiteFolder As String = NewTempFolder()
    ''' <summary>
    ''' Zero until the constructor, where StartTileServer takes it ByRef and sets a free loopback
    ''' port. It is not ReadOnly for that reason.
    ''' </summary>
    Private Port As Integer

    ''' <summary>
    ''' xUnit makes a new instance for each test, so each test has its own server, folders and INI.
    ''' The server starts first because the INI's URL needs its port.
    ''' </summary>
    Public Sub New()
        TileServer = StartTileServer(Port, Requests, SiteFolder)
        WriteProgramIni(TileFolder, "http://127.0.0.1:" & Port & "/")
    End Sub

    ''' <summary>
    ''' Kills the tile server after each test; the temp folders are left in place.
    ''' </summary>
    Public Sub Dispose() Implements IDisposable.Dispose
        EndProgram(TileServer)
    End Sub

    ''' <summary>
    ''' One quoted argument: a 600 x 400 map of 52.0 N 4 E to 51.5 N 5.0 E, written as b.gif in the
    ''' given folder.
    ''' </summary>
    Private Function MapRequest(ByVal strFolder As String) As String
        Return """UIView32Mapserver&version=2.0.1&filename=" & strFolder & "/b.gif&width=600&height=400&lat1=52.0&lon1=4&lat2=51.5&lon2=5.0&magnify=0"""
    End Function

    Private Sub RunJob(Optional ByVal strLanguage As String = "")
        ' With a language given, LANG and LC_ALL select that culture for the program, and nl_NL
        ' writes numbers with a decimal comma. An empty string passes no extra environment.
        Dim p As Process = StartProgram(MapRequest(OutFolder), If(strLanguage = "", Nothing, New Dictionary(Of String, String) From {{"LANG", strLanguage}, {"LC_ALL", strLanguage}}))
        ' Fails the test if the job runs past two minutes.
        Assert.True(p.WaitForExit(120000), "the program did not end")
    End Sub

    Private Function TileRequests() As Integer
        SyncLock Requests
            ' Counts GET lines only, so the server's own "listening on" line is left out.
            Return Requests.Where(Function(l) l.StartsWith("GET ")).Count()
        End SyncLock
    End Function

    ''' <summary>
    ''' The coordinates have a dot for decimal separator, whatever the machine's regional settings.
    ''' </summary>
    <Theory>
    <InlineData("")>
    <InlineData("nl_NL.UTF-8")>
    Public Sub MapRequestWritesGifAndInfThenEnds(ByVal strLanguage As String)
        RunJob(strLanguage)
        Using fs As New FileStream(Path.Combine(OutFolder, "b.gif"), FileMode.Open, FileAccess.Read), gif As Drawing.Image = Drawing.Image.FromStream(fs)
            Assert.Equal(New Drawing.Size(600, 400), gif.Size)
        End Using
        Dim lines As String() = File.ReadAllLines(Path.Combine(OutFolder, "b.inf"))
        ' 51.5 degrees is 51 degrees 30 minutes, hence 51.30.00N; longitudes get three degree
        ' digits.
        Assert.Equal("52.00.00N, 004.00.00E", lines(0))
        Assert.Equal("51.30.00N, 005.00.00E", lines(1))
        ' At zoom 10 the area covers columns 523 to 526 and rows 338 to 340, the values
        ' MapRuleTests asserts for tilex and tiley: 4 x 3 = 12 tiles.
        Assert.Equal(12, TileRequests())
        Assert.True(File.Exists(Path.Combine(TileFolder, "10/523/338.png")))
    End Sub

    ''' <summary>
    ''' The server answers 10/523/338 with the planted 254-pixel PNG. The map is still written, but
    ''' that reply is not stored as a tile, while its neighbour 339 is.
    ''' </summary>
    <Fact>
    Public Sub BlockingReplyOfTheTileServerIsNotKeptAsTile()
        ' The server's blocking reply is an image of 254 x 254 pixels.
        Directory.CreateDirectory(Path.Combine(SiteFolder, "10", "523"))
        Using tile As New Drawing.Bitmap(254, 254)
            tile.Save(Path.Combine(SiteFolder, "10", "523", "338.png"), Drawing.Imaging.ImageFormat.Png)
        End Using
        RunJob()
        Assert.True(File.Exists(Path.Combine(OutFolder, "b.gif")))
        Assert.False(File.Exists(Path.Combine(TileFolder, "10/523/338.png")))
        Assert.True(File.Exists(Path.Combine(TileFolder, "10/523/339.png")))
    End Sub

    <Fact>
    Public Sub SecondRequestTakesTilesFromTheTileFolder()
        RunJob()
        Dim intFirst As Integer = TileRequests()
        ' Deleting the map means the second run must write it again, so the final check shows that
        ' it did.
        File.Delete(Path.Combine(OutFolder, "b.gif"))
        RunJob()
        ' An unchanged count shows the second run asked the server for nothing and built the map
        ' from the tile folder.
        Assert.Equal(intFirst, TileRequests())
        Assert.True(File.Exists(Path.Combine(OutFolder, "b.gif")))
    End Sub

    <Theory>
    <InlineData("/no/such/folder", "&magnify=0", "Parameter filename : Folder /no/such/folder does not exist.")>
    <InlineData("", "&colour=red", " unknown parameter colour")>
    <InlineData("", "&magnify=", " missing value for parameter magnify")>
    <InlineData("", "&magnify=x", " invalid value for parameter magnify")>
    Public Sub BadParameterIsLoggedAndNoMapIsWritten(ByVal strFolder As String, ByVal strExtra As String, ByVal strError As String)
        ' An empty folder means the real output folder, which leaves the extra parameter as the
        ' only bad one.
        If strFolder = "" Then strFolder = OutFolder
        ' The extra parameter replaces magnify, so the count of ten stays.
        Dim strRequest As String = MapRequest(strFolder).Replace("&magnify=0", strExtra)
        ' The day's log is shared by every run; only text after this length belongs to this one.
        Dim intLogLength As Integer = TodaysLog().Length
        Dim p As Process = StartProgram(strRequest)
        Try
            ' A message box then waits for the user: read the log, then end the process.
            Dim sw As Stopwatch = Stopwatch.StartNew()
            ' Polls every 200 ms for up to 30 s.
            Do Until TodaysLog().Substring(intLogLength).Contains("Commandline Error") OrElse sw.ElapsedMilliseconds > 30000
                Threading.Thread.Sleep(200)
            Loop
            Assert.Contains("Commandline Error : " & strError, TodaysLog().Substring(intLogLength))
        Finally
            ' Kills the program, which is still waiting on its message box.
            EndProgram(p)
        End Try
        Assert.False(File.Exists(Path.Combine(OutFolder, "b.gif")))
        ' The bad parameter is caught before any tile is fetched.
        Assert.Equal(0, TileRequests())
    End Sub
End Class
