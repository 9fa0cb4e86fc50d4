''' <summary>
''' The rules the map request rests on: tile numbers and edges, zoom choice, version check, the
''' INF's degree format and the choice of zoom folder.
''' </summary>
Public Class MapRuleTests
    Public Sub New()
        PutProgramFilesBesideTestHost()
    End Sub

    <Fact>
    Public Sub TileNumbersAndEdges()
        Assert.Equal(523, tilex(4, 10))
        Assert.Equal(526, tilex(5, 10))
        Assert.Equal(338, tiley(52, 10))
        Assert.Equal(340, tiley(51.5, 10))
        ' Clamped to the last column and row.
        Assert.Equal(1, tilex(180, 1))
        Assert.Equal(1, tiley(-90, 1))
        Assert.Equal(-180.0, tile2lon(0, 3))
        Assert.Equal(3.8671875, tile2lon(523, 10))
        Assert.Equal(85.0511, tile2lat(0, 5), 4)
        Assert.Equal(0.0, tile2lat(1, 1), 10)
        ' The tile's top-left edge lies at or before the point it was computed from.
        Assert.True(tile2lat(tiley(52, 10), 10) >= 52 AndAlso tile2lat(tiley(52, 10) + 1, 10) < 52)
    End Sub

    <Fact>
    Public Sub ZoomFollowsTheLongitudeSpanPerColumn()
        Assert.Equal(10, get_zoom(1.0, 3))
        Assert.Equal(7, get_zoom(10, 4))
        Assert.Equal(0, get_zoom(200, 1))
        Assert.Equal(19, get_zoom(0, 3))
        Assert.Equal(19, get_zoom(360, 1))
    End Sub

    <Fact>
    Public Sub VersionComparison()
        Assert.Equal(0, isUpToDate("2.0.1", "2.0.1"))
        Assert.Equal(-1, isUpToDate("2.0.0", "2.0.1"))
        Assert.Equal(-1, isUpToDate("1.9.9", "2.0.1"))
        Assert.Equal(1, isUpToDate("2.1.0", "2.0.1"))
        Assert.Equal(-2, isUpToDate("2.0", "2.0.1"))
        Assert.Equal(-3, isUpToDate("-1.0.0", "2.0.1"))
    End Sub

    <Fact>
    Public Sub InfDegreesReadBackByMakeLatLong()
        Dim strInf As String = Path.Combine(NewTempFolder(), "a.inf")
        UIView32_INF(strInf, "a title that is longer than thirty characters", -33.25, -70.5, 51.5, 5.0)
        Dim lines As String() = File.ReadAllLines(strInf)
        Assert.Equal("33.15.00S, 070.30.00W", lines(0))
        Assert.Equal("a title that is longer than th", lines(2))
        Dim dblLat, dblLon As Double
        Assert.True(LatLongString2Double(lines(0), dblLat, dblLon))
        Assert.Equal(-33.25, dblLat, 6)
        Assert.Equal(-70.5, dblLon, 6)
        Assert.True(LatLongString2Double(lines(1), dblLat, dblLon))
        Assert.Equal(51.5, dblLat, 6)
        Assert.Equal(5.0, dblLon, 6)
        Assert.False(MakeLatLong(dblLat, "52.00.00X", False))
        ' Minutes that round up to a whole degree, and a fraction of a minute under a degree.
        UIView32_INF(strInf, "", 51.99999, 4.995, 0, 0)
        Assert.Equal("52.00.00N, 004.59.70E", File.ReadAllLines(strInf)(0))
    End Sub

    <Fact>
    Public Sub TilePathPrefersAnExistingZoomFolder()
        Dim strFolder As String = NewTempFolder()
        OSM_settings.OSM_LocalPath = strFolder
        Assert.Equal(strFolder & "\5\1\2.png", tile_Path(1, 2, 5, True))
        Directory.CreateDirectory(Path.Combine(strFolder, "05"))
        Assert.Equal(strFolder & "\05\1\2.png", tile_Path(1, 2, 5, True))
        ' A write goes to the preferred folder.
        Assert.Equal(strFolder & "\5\1\2.png", tile_Path(1, 2, 5, False))
        Directory.CreateDirectory(Path.Combine(strFolder, "5"))
        Assert.Equal(strFolder & "\5\1\2.png", tile_Path(1, 2, 5, True))
    End Sub
End Class
