' Fetches OpenStreetMap tiles into a local cache folder and stitches them into map images cropped
' to a requested latitude and longitude box. get_tile looks up the cache through tile_Path,
' handles expired files, and falls back to get_tile_server, which throttles, downloads, checks the
' file and updates per-run counters; both record per-tile details in the module-level TileInfo and
' strTileStatusText. FetchTiles walks every tile of a box over a range of zoom levels to fill the
' cache. The map method picks one zoom from the requested width and longitude span, stitches the
' tiles between the two corners, crops the box by linear degree-to-pixel scaling and saves a GIF.
' gettile_boundingbox writes into the shared BoundingBox, so callers must read it straight after
' each call.
Option Strict Off
Option Explicit On
Imports System.IO
Imports System.Drawing.Imaging

Module modOSM
    '---------------------------------------------------------
    '
    ' Program      : OSM Maptool
    ' Module       : modOSM.vb
    ' Purpose      : OpenStreetMap access methods
    '
    ' Functions
    ' ---------
    ' FetchTiles
    ' UIView32_Map
    '
    '--------------------------------------------------
    '
    ' Tile
    ' ----
    '
    'An eight-bit grayscale or colour PNG. Normally, the tile images are 256x256 pixels. The tiles tesselate along the Web Mercator projection with (0,0) at the North West corner of the world.
    '
    'http://gis.stackexchange.com/questions/19632/how-to-calculate-the-bounding-box-coordinates-of-an-openlayers-map
    '
    ' Data structures
    ' ---------------------
    Structure BoundingBox_struct
        ''' <summary>
        ''' Degrees. north and south come from tile2lat of the tile's top and bottom rows, and west
        ''' and east from tile2lon of its left and right columns, so for a single tile north &gt;
        ''' south and east &gt; west.
        ''' </summary>
        Dim north As Double
        Dim south As Double
        Dim east As Double
        Dim west As Double
    End Structure
    ''' <summary>
    ''' Of these values, get_tile and get_tile_server produce TileFromLocal, Download_Successfull,
    ''' Download_Disabled, Download_Error and Download_Exceeded_Server.
    ''' </summary>
    Public Enum TileStatus_Enum
        LocalFolderNotFound
        TileFromLocal
        Download_Successfull
        Download_Disabled
        Download_Error
        Download_Exceeded_Server
        Download_Exceeded_Program

    End Enum
    Structure TileInfo_Struct
        Dim zoom As Integer
        Dim x As Integer
        Dim y As Integer
        Dim OSM_Path As String
        Dim createdate As Date
        Dim AgeDays As Double
        ''' <summary>
        ''' DownloadStart holds My.Computer.Clock.TickCount in milliseconds. DownloadSeconds is the
        ''' elapsed tick count divided by 1000, so 1500 ms gives 1.5.
        ''' </summary>
        Dim DownloadStart As Long
        Dim DownloadSeconds As Double
        ''' <summary>
        ''' Short text for the last tile handled, drawn in the debug overlay of the stitched map.
        ''' </summary>
        Dim StatusText As String
    End Structure
    ''' <summary>
    ''' Result of the last gettile_boundingbox call. Each call overwrites it, so it holds only one
    ''' tile at a time.
    ''' </summary>
    Private BoundingBox As BoundingBox_struct
    ''' <summary>
    ''' Describes the tile most recently handled by get_tile. The debug overlay reads it right after
    ''' each get_tile call.
    ''' </summary>
    Private TileInfo As TileInfo_Struct


    '--------------------------------------------------
    ' Constants
    ' ---------------------
    Public Const OSM_TILE_ROOTDIR As String = "C:\OSMTiles"
    Public Const OSM_TILE_SERVER As String = "http://tile.openstreetmap.org/"
    Public Const OSM_ZOOM_MIN As Integer = 5
    Public Const OSM_ZOOM_MAX As Integer = 13
    Public Const OSM_RETENTION_DAYS As Integer = 200
    Public Const OSM_UIVIEW_MAPSERVER_VERSION As String = "2.0.1"
    Const PI As Double = 3.1415
    Private CentreLat As Double
    Private CentreLon As Double
    Public TL_Lat As Double
    Public TL_Lon As Double
    Public BR_Lat As Double
    Public BR_Lon As Double
    Public Delta_Lat As Double
    Public Delta_Lon As Double
    Public Region_TL_X As Integer
    Public Region_TL_Y As Integer
    Public Region_BR_X As Integer
    Public Region_BR_Y As Integer
    Public Region_TL_Lon As Double
    Public Region_TL_Lat As Double
    Public Region_BR_Lon As Double
    Public Region_BR_Lat As Double
    Public TileStatus As TileStatus_Enum
    ''' <summary>
    ''' Counters for one run. FetchTiles resets them per zoom level and the map method resets them
    ''' per map. get_tile counts cache hits, and get_tile_server counts server successes and
    ''' unavailable tiles. A blocked (254 x 254) reply and a disabled download increment none of
    ''' them.
    ''' </summary>
    Private intFetchedLocal As Integer
    Private intFetchedServer As Integer
    Private intFetchedNotAvailable As Integer
    Private intLocalExpired As Integer
    ''' <summary>
    ''' Built by get_tile as a "Get tile z/x/y ..." prefix. get_tile_server prepends it to its log
    ''' lines, so that text is only meaningful after get_tile has set it.
    ''' </summary>
    Private strTileStatusText As String
    ''' <summary>
    ''' Drives the growing wait in get_tile_server. Only the map method resets it, just before its
    ''' tile loop. FetchTiles does not reset it, so there it keeps counting from earlier calls.
    ''' </summary>
    Private intDownloadedTilesPerRequest As Integer
    '---------------------------------------------------------------------------------
    ' Fetch tile, OpenStreamMap terminology
    ' Returns a TileStatus_Enum value
    ' see http://wiki.openstreetmap.org/wiki/Downloading_data
    '-------+---------+---------+---------+---------+---------+---------+---------+  
    Function get_tile(ByVal xtile As Integer, ByVal ytile As Integer, ByVal zoom As Integer) As Integer
        ' Start timing the tile fetch process
        TileInfo.x = xtile
        TileInfo.y = ytile
        ' Timing starts here and ends at the last line, so DownloadSeconds covers the cache check,
        ' any rename and the throttled download.
        TileInfo.DownloadStart = My.Computer.Clock.TickCount

        TileInfo.StatusText = ""
        strTileStatusText = ""

        ' Default result. Every branch that finds the file in the cache ends on TileFromLocal
        ' below. A missing file takes whatever get_tile_server returns.
        get_tile = TileStatus_Enum.TileFromLocal
        strTileStatusText = "Get tile " & zoom & "/" & xtile & "/" & ytile & " ... "


        ' First, check if tile is in local folder
        ' --------------------------------------        
        Dim Tilefilename As String
        Dim tmpfilename As String
        Dim strPath As String

        ' Read-mode tile_Path checks both the padded and the unpadded zoom folder, so a cache laid
        ' out either way is found.
        If File.Exists(tile_Path(xtile, ytile, zoom, True)) Then
            strTileStatusText = strTileStatusText & "  found in local cache"
            TileInfo.StatusText = "tile is local"
            Dim fi As FileInfo = New FileInfo(tile_Path(xtile, ytile, zoom, True))
            ' TimeSpan.Days truncates. With expiration_days = 200, a file created 200.9 days ago
            ' gives Days = 200, which is not greater than 200, so it still counts as fresh.
            If (Now - fi.CreationTime).Days > OSM_settings.expiration_days Then
                strTileStatusText = strTileStatusText & ", tile is expired"
                TileInfo.StatusText = "tile is local and expired"
                If OSM_settings.download_expired_tiles Then
                    'File is expired, try to re-download
                    ' --------------------------------------
                    tmpfilename = Path.GetFileNameWithoutExtension(tile_Path(xtile, ytile, zoom, True)) & "_TMP.png"
                    Tilefilename = Path.GetFileNameWithoutExtension(tile_Path(xtile, ytile, zoom, True)) & ".png"
                    strPath = Path.GetDirectoryName(tile_Path(xtile, ytile, zoom, True))
                    Try
                        ' Try to fetch tile, keep current tile in case the fetch fails
                        My.Computer.FileSystem.RenameFile(tile_Path(xtile, ytile, zoom, True), tmpfilename)
                        get_tile = get_tile_server(xtile, ytile, zoom)
                        If get_tile = TileStatus_Enum.Download_Successfull Then
                            ' Full paths are rebuilt from strPath because the later RenameFile and
                            ' DeleteFile calls need the full source path of the temporary copy.
                            My.Computer.FileSystem.DeleteFile(strPath & "\" & tmpfilename)
                        Else
                            ' On any non-success result, get_tile_server has already deleted a
                            ' zero-length or blocked reply, so the old tile gets back its original
                            ' name.
                            My.Computer.FileSystem.RenameFile(strPath & "\" & tmpfilename, Tilefilename)
                        End If

                    Catch ex As Exception
                        ' If a rename, delete or download step throws, the tile can stay under its
                        ' _TMP name. The result is still reported as TileFromLocal by the
                        ' assignment after this block.
                        Log("Exception : " & ex.Message)
                    End Try
                Else
                    'User does not want to download expired tiles
                    strTileStatusText = strTileStatusText & ", download expired tile disabled by user"
                    Log(strTileStatusText)
                    ' An expired tile that is kept without re-downloading still counts as fetched
                    ' locally.
                    intFetchedLocal = intFetchedLocal + 1
                End If
            Else
                Log(strTileStatusText)
                intFetchedLocal = intFetchedLocal + 1
            End If

            ' Every outcome of the cache branch reports TileFromLocal, including a failed or
            ' blocked re-download. Callers therefore read the cached path.
            get_tile = TileStatus_Enum.TileFromLocal
        Else
            ' File not in local folder, get it from Tile Server
            ' --------------------------------------
            get_tile = get_tile_server(xtile, ytile, zoom)
        End If

        ' Integer tick difference divided by 1000 gives seconds with a fraction, for example 2340
        ' ms gives 2.34.
        TileInfo.DownloadSeconds = (My.Computer.Clock.TickCount - TileInfo.DownloadStart) / 1000

    End Function
    ''' <summary>
    ''' Called by get_tile for missing tiles and for expired tiles that are to be refreshed. It
    ''' always writes through the write-mode tile_Path.
    ''' </summary>
    Function get_tile_server(ByVal xtile As Integer, ByVal ytile As Integer, ByVal zoom As Integer) As Integer
        '--------------------------------------------------------------------------------' 
        ' Return not downloaded if INTERNET is not connected
        ' otherwise Download tile from Tile server and return downloaded if succesful
        '
        ' The variable wait time is meant to limit access to the remote database in order to stay below OSM tile server fair usage policy of 2000 tiles per hour, 
        '
        ' First batch of 10 tiles will be served with a wait time of 200 msec
        ' Second batch of 10 tiles will be served with a wait time of 300 msec
        ' Third batch of 10 tiles will be served with a wait time of 400 msec
        ' All further tiles will be served with a wait time of 500 msec
        '
        '--------------------------------------------------------------------------------' 
        If OSM_settings.download_tiles And Internet() Then

            Dim intWait As Integer
            ' Wait between tile requests, longer as more tiles are downloaded for this request
            ' ----------------------------------------------------------
            intDownloadedTilesPerRequest = intDownloadedTilesPerRequest + 1

            ' The counter grows before the wait is chosen, so the first call of a run waits 200 ms
            ' and the 11th waits 300 ms.
            Select Case intDownloadedTilesPerRequest
                Case 1 To 10
                    intWait = 200
                Case 11 To 20
                    intWait = 300
                Case 21 To 30
                    intWait = 400
                Case Else
                    intWait = 500
            End Select

            ' The wait runs before every server attempt, including ones that then fail. A map
            ' needing 40 downloads waits 10*200 + 10*300 + 10*400 + 10*500 = 14000 ms in total.
            wait(intWait)
            Log(" wait " & intWait & " msec. between downloading tiles", "I", 3)

            ' Download OSM tile from tile server into local folder
            ' ----------------------------------------------------------
            Try
                ' Creates the tile's column folder by cutting the path at its last backslash. For
                ' example, <root>\5\17\11.png gives <root>\5\17, and any missing parent folders
                ' are created too.
                Directory.CreateDirectory(Microsoft.VisualBasic.Left(tile_Path(xtile, ytile, zoom, False), InStrRev(tile_Path(xtile, ytile, zoom, False), "\") - 1))
                ' Write-mode tile_Path returns the preferred zoom folder whether or not it exists,
                ' which is why the folder is created just before.
                My.Computer.Network.DownloadFile(tile_URL(xtile, ytile, zoom), tile_Path(xtile, ytile, zoom, False))
            Catch ex As Exception
                Log(strTileStatusText & "  error downloading " & ex.Message, "E")
            End Try

            ' handle result 1. no download 2. download but image not available, 3. download succesful
            ' https://msdn.microsoft.com/en-us/library/microsoft.visualbasic.devices.network.downloadfile(v=vs.90).aspx
            If File.Exists(tile_Path(xtile, ytile, zoom, False)) Then

                ' A missing file means the download threw, and a zero-length file is treated as
                ' unavailable and removed. Both count as not available and return Download_Error.
                Dim fileinfo As System.IO.FileInfo
                fileinfo = My.Computer.FileSystem.GetFileInfo(tile_Path(xtile, ytile, zoom, False))

                If fileinfo.Length = 0 Then
                    Log("File is " & fileinfo.Length & " bytes.", "I")
                    File.Delete(tile_Path(xtile, ytile, zoom, False))
                    intFetchedNotAvailable = intFetchedNotAvailable + 1
                    get_tile_server = TileStatus_Enum.Download_Error
                Else
                    ' The file is opened only to read its pixel size. The bitmap and stream are
                    ' released before any File.Delete below, so the delete does not hit a file
                    ' still in use.
                    Dim fsTile As New FileStream(tile_Path(xtile, ytile, zoom, False), FileMode.Open, FileAccess.Read)
                    Dim newImage As Bitmap = New Bitmap(fsTile)
                    Dim imageSize As Size = newImage.Size
                    newImage.Dispose()
                    fsTile.Close()
                    ' Only an image of exactly 254 x 254 pixels is taken as the server's blocking
                    ' reply instead of a map tile. It is removed, so it is not kept as the tile.
                    If imageSize.Height = 254 And imageSize.Width = 254 Then
                        Log(strTileStatusText & "  tile size is 254 * 254 ; Download blocked by OSM tile server? ", "E")
                        File.Delete(tile_Path(xtile, ytile, zoom, False))
                        get_tile_server = TileStatus_Enum.Download_Exceeded_Server
                    Else
                        Log(strTileStatusText & "  downloaded from tile server", "I")
                        TileInfo.StatusText = "tile is downloaded from tile server"
                        ' Only a non-empty file whose size is not 254 x 254 counts as a server
                        ' success.
                        intFetchedServer = intFetchedServer + 1
                        get_tile_server = TileStatus_Enum.Download_Successfull
                    End If

                End If
            Else
                ' No file after the attempt means DownloadFile threw, and the exception was
                ' already logged above.
                intFetchedNotAvailable = intFetchedNotAvailable + 1
                get_tile_server = TileStatus_Enum.Download_Error
            End If

        ElseIf OSM_settings.download_tiles Then
            ' INTERNET is not connected
            '--------------------------------------
            Log(strTileStatusText & ", No INTERNET,  failed to download to local cache", "E")
            ' Downloads are enabled but Internet() reported no connection, so no request is made
            ' and no wait is spent.
            intFetchedNotAvailable = intFetchedNotAvailable + 1
            get_tile_server = TileStatus_Enum.Download_Error
        Else
            ' Download tiles from OSM tile server disabled in App.Config
            '--------------------------------------
            Log(strTileStatusText & ", Download of tiles from OSM tile server disabled by user, see " & cThisApp.strApplication & " settings.")
            ' Downloads are disabled in the settings. None of the counters is incremented.
            get_tile_server = TileStatus_Enum.Download_Disabled
        End If

    End Function


    '---------------------------------------------------------------------------------
    ' Fetch touched tiles from tile server
    '-------+---------+---------+---------+---------+---------+---------+---------+  
    Sub FetchTiles(ByVal lat_tl As Double, ByVal lon_tl As Double, ByVal lat_br As Double, ByVal lon_br As Double, ByVal zoomMin As Integer, ByVal ZoomMax As Integer)
        Dim strName As String
        Dim imgFile As String
        Dim lngFetchedLocalGrand As Long = 0
        ' Grand totals are Long and summed once per zoom level from the per-zoom Integer counters.
        Dim lngFetchedServerGrand As Long
        Dim lngFetchedNotAvailableGrand As Long = 0

        ' These public fields are set from the arguments. Here they are used only for the log
        ' line.
        TL_Lat = lat_tl
        TL_Lon = lon_tl
        BR_Lat = lat_br
        BR_Lon = lon_br
        Log("Maintenance : TL Lat = " & TL_Lat & _
            ", TL Lon = " & TL_Lon & _
            ", BR_Lat = " & BR_Lat & _
            ", BR Lon = " & BR_Lon & _
            ", ZoomMin = " & zoomMin & _
            ", ZoomMax = " & ZoomMax _
            )

        Dim intZoom As Integer
        Dim i As Integer
        Dim intDeltaLat As Integer
        Dim intDeltaLon As Integer
        Dim intFetchLat As Integer
        Dim intFetchLon As Integer
        Dim intToLat As Integer
        Dim intToLon As Integer

        ' Each zoom level is handled independently, and its counters restart at zero.
        For intZoom = zoomMin To ZoomMax
            intFetchedLocal = 0
            intFetchedServer = 0
            intFetchedNotAvailable = 0

            ' ---- OpenStreetMap ----
            i = 0
            ' tilex and tiley clamp into range. At zoom 5, lon -180 gives column 0 and lon 0 gives
            ' column 16.
            intFetchLon = tilex(lon_tl, intZoom)
            intFetchLat = tiley(lat_tl, intZoom)
            intToLon = tilex(lon_br, intZoom)
            intToLat = tiley(lat_br, intZoom)
            ' Inclusive count. Columns 16 to 18 give 3 tiles, and the product with the row count
            ' is the progress total.
            intDeltaLon = Math.Abs(intToLon - intFetchLon) + 1
            intDeltaLat = Math.Abs(intToLat - intFetchLat) + 1
            Log("Number of tiles required for this map : " & intDeltaLon * intDeltaLat & " (X=" & intDeltaLon & ", Y=" & intDeltaLat & ")", "I", 3)

            ' The loops step upward only. They cover the block when the top-left indices are not
            ' above the bottom-right ones; otherwise no tile of that zoom is fetched.
            For intTileX As Integer = intFetchLon To intToLon
                For intTileY As Integer = intFetchLat To intToLat
                    ' show activity to prevent hanged impression
                    i = i + 1
                    wait(10)
                    ' Progress text such as "Zoom : 7, Tile 3 from 12" is written into the
                    ' maintenance form for every tile.
                    frmMaintenance.txtStatus.Text = "Zoom : " & intZoom & ", Tile " & i & " from " & intDeltaLon * intDeltaLat

                    ' get_tile fills the cache and updates the counters logged after the loops.
                    Select Case get_tile(intTileX, intTileY, intZoom)
                        Case TileStatus_Enum.TileFromLocal, TileStatus_Enum.Download_Successfull
                            strName = tile_Path(intTileX, intTileY, intZoom, True)
                        Case TileStatus_Enum.Download_Exceeded_Server
                            imgFile = Application.StartupPath & "\uiview_download_quota_exceeded.png"
                        Case TileStatus_Enum.Download_Error
                            imgFile = Application.StartupPath & "\uiview_download_error.png"
                        Case TileStatus_Enum.Download_Disabled
                            imgFile = Application.StartupPath & "\uiview_download_disabled.png"
                        Case Else
                            imgFile = Application.StartupPath & "\uiview_download_error.png"
                    End Select

                Next
            Next

            ' Per-zoom counts are logged, then added to the grand totals reported once all zoom
            ' levels are done.
            Log("Zoom " & intZoom & " tile stats : fetched local = " & intFetchedLocal & _
                ", fetched from server = " & intFetchedServer & _
                ", not available = " & intFetchedNotAvailable _
                )
            lngFetchedLocalGrand = lngFetchedLocalGrand + intFetchedLocal
            lngFetchedServerGrand = lngFetchedServerGrand + intFetchedServer
            lngFetchedNotAvailableGrand = lngFetchedNotAvailableGrand + intFetchedNotAvailable
        Next
        Log("Grand tile stats : fetched local = " & lngFetchedLocalGrand & _
            ", fetched from server = " & lngFetchedServerGrand & _
            ", not available = " & lngFetchedNotAvailableGrand _
            )

    End Sub
#Region "Gif or Png type tile"
    '------------------------------------------------------------------------------------------------
    ' Create the map image requested by UIView32
    '------------------------------------------------------------------------------------------------
    Public Sub UIView32_Map( _
         ByVal version As String, _
         ByVal mapfilename As String, _
         ByVal width As Integer, _
         ByVal height As Integer, _
         ByVal Lon_TL As Double, _
         ByVal Lat_TL As Double, _
         ByVal Lon_BR As Double, _
         ByVal Lat_BR As Double, _
Optional ByVal Magnify As Integer = 0 _
    )
        '------------------------------------------------------------------------------------------------
        ' Zoom levels
        ' See http://wiki.openstreetmap.org/wiki/Zoom_levels
        '-----------------------------------------------------------------------------------------------

        Dim myImage As Bitmap

        Dim strFileName As String
        Dim gUnits As GraphicsUnit
        Dim gRect As System.Drawing.Rectangle '
        Dim gr_stitch, gr_draw_rot As Graphics
        Dim numtilesX As Integer
        Dim numtilesY As Integer
        Dim num_tiles_stitch_X As Integer
        Dim num_tiles_stitch_Y As Integer
        Dim wid_req_tiledmap As Integer
        Dim hgt_req_tiledmap As Integer
        Dim intTilesX As Integer
        Dim intTilesY As Integer

        Dim bitmap_FromFile As Bitmap
        Dim srcRect As Rectangle

        ' Size 24 is used for the watermark, 10 for the debug tile labels and 6 for the
        ' attribution line.
        Dim misc_font As Font = New Font(FontFamily.GenericSansSerif, 24)
        Dim coord_font As Font = New Font(FontFamily.GenericSansSerif, 10)
        Dim attrib_font As Font = New Font(FontFamily.GenericSansSerif, 6)

        Dim pntLabel As Drawing.Point

        ' Init variables
        ' --------------------
        srcRect = New Rectangle
        pntLabel = New Drawing.Point


        ' ====== Save parameters to public variables
        ' ----------------------------------
        intFetchedLocal = 0
        ' Counters are reset so the tile-stats log after the loop covers this map only. The
        ' download throttle counter is reset later, just before that loop.
        intFetchedServer = 0
        intFetchedNotAvailable = 0
        ' The public fields receive the requested corners. Delta_Lat and Delta_Lon below are
        ' derived from them.
        TL_Lat = Lat_TL
        TL_Lon = Lon_TL
        BR_Lat = Lat_BR
        BR_Lon = Lon_BR

        Log("UIView32 map request : mapserver version = " & version & _
             ", filename = " & mapfilename & _
             ", user map width = " & width & _
             ", height = " & height & _
             ", TL Lat = " & TL_Lat & _
             ", TL Lon = " & TL_Lon & _
             ", BR_Lat = " & BR_Lat & _
             ", BR Lon = " & BR_Lon & _
             ", Magnify = " & Magnify _
             )
        ' Check mapserver version
        ' ----------------------------------------------------------------------------------------

        Select Case isUpToDate(version, OSM_UIVIEW_MAPSERVER_VERSION)
            ' isUpToDate gives -1, 0 or 1 here. Other values are ignored, and the map is built in
            ' every case. A too-low version only adds a message box, which blocks until dismissed.
            Case -1
                Log("Version VELSAVIO mapserver too low, please try to install mapserver version " & OSM_UIVIEW_MAPSERVER_VERSION, "E")
                MsgBox("Version VELSAVIO mapserver (" & version & ") too low." & vbNewLine & "please try to install mapserver version " & OSM_UIVIEW_MAPSERVER_VERSION, MsgBoxStyle.Exclamation, "VELSAVIO Mapserver version too low")
            Case 0
                Log("Version VELSAVIO mapserver is ok : " & OSM_UIVIEW_MAPSERVER_VERSION, "I")
            Case 1
                Log("Version VELSAVIO mapserver too high, this app is written for mapserver version " & OSM_UIVIEW_MAPSERVER_VERSION, "E")
        End Select

        ' The centre is only logged. It is computed assuming the top-left corner is north-west of
        ' the bottom-right one.
        Log("Centre Lat, Lon = " & TL_Lat - (Math.Abs(TL_Lat - BR_Lat)) / 2 & ", " & TL_Lon + (Math.Abs(TL_Lon - BR_Lon)) / 2, "I", 3)

        Log("Delta Lat = " & Math.Abs(TL_Lat - BR_Lat), "I", 3)

        ' Only Delta_Lon feeds the zoom choice. Delta_Lat is stored and logged.
        Delta_Lon = Math.Abs(TL_Lon - BR_Lon)

        Delta_Lat = Math.Abs(TL_Lat - BR_Lat)

        ' Calculate the number of tiles required for the Area X, Y
        ' -------------------------------------------------------------------------------------

        wid_req_tiledmap = width
        hgt_req_tiledmap = height
        ' Integer division plus one. A width of 600 gives 3, 512 gives 3 and 255 gives 1.
        numtilesX = wid_req_tiledmap \ 256 + 1
        numtilesY = hgt_req_tiledmap \ 256 + 1
        Log(" num tiles on map area X, Y = " & numtilesX & ", " & numtilesY, "I", 3)

        ' Calculate the number of tiles required from OSM map server
        ' -------------------------------------------------------------------------------------
        Dim zoom_OSM As Integer = get_zoom(Delta_Lon, numtilesX)
        Log("Zoom from Delta Lon : " & zoom_OSM, "I", 3)
        Log("Magnify = " & Magnify, "I", 3)
        ' Magnify 0 or 1 keeps the zoom, 2 lowers it by one level and 4 by two. Any other value
        ' leaves it unchanged.
        Select Case Magnify
            Case 0
                zoom_OSM = zoom_OSM
            Case 1
                zoom_OSM = zoom_OSM
            Case 2
                zoom_OSM = zoom_OSM - 1
            Case 4
                zoom_OSM = zoom_OSM - 2
        End Select
        ' Keeps the zoom valid for tilex and tiley. For example, zoom 1 with Magnify 4 gives -1,
        ' which becomes 0.
        If zoom_OSM < 0 Then
            zoom_OSM = 0
        End If

        ' These counts are only logged. The stitching loop uses intTilesX and intTilesY, computed
        ' below after the zoom cap.
        num_tiles_stitch_X = Math.Abs(tilex(TL_Lon, zoom_OSM) - tilex(BR_Lon, zoom_OSM)) + 1
        num_tiles_stitch_Y = Math.Abs(tiley(TL_Lat, zoom_OSM) - tiley(BR_Lat, zoom_OSM)) + 1
        Log(" num tiles OSM  X, Y = " & num_tiles_stitch_X & ", " & num_tiles_stitch_Y, "I", 3)

        ' Limit OSM zoom to the configured maximum
        '-------------------------------------------------------------------------------------
        If zoom_OSM > OSM_settings.max_zoom Then
            ' Only an upper cap comes from the settings. For example, a chosen zoom 15 with
            ' max_zoom 13 becomes 13, and the tile counts are recomputed at that zoom.
            zoom_OSM = OSM_settings.max_zoom
            Log("zoom > OSM_ZOOM_MAX (" & OSM_settings.max_zoom & ")", "I")
            num_tiles_stitch_X = Math.Abs(tilex(TL_Lon, zoom_OSM) - tilex(BR_Lon, zoom_OSM)) + 1
            num_tiles_stitch_Y = Math.Abs(tiley(TL_Lat, zoom_OSM) - tiley(BR_Lat, zoom_OSM)) + 1
            Log(" num tiles OSM  X, Y = " & num_tiles_stitch_X & ", " & num_tiles_stitch_Y, "I", 3)
        End If

        ' The next code segment determines the bounding box of a map 
        '============================================================
        ' Initiate the variables for box
        '------------------------------------------
        Dim dblLatMin As Double = 99999999.0
        ' dblLatMin, dblLatMax, dblLonMin and dblLonMax start at values beyond any real degree, so
        ' the first Min or Max always takes the tile value. After both corner tiles are folded in,
        ' dblLatMin holds the smallest latitude (the southern edge of the stitched area), dblLatMax
        ' the largest (the northern edge), dblLonMin the western and dblLonMax the eastern longitude.
        Dim dblLatMax As Double = -9999999
        Dim dblLonMin As Double = 999999
        Dim dblLonMax As Double = -9999999

        ' Tiles at the corners of the map
        '------------------------------------------
        Dim intTile_TL_X As Integer = tilex(Lon_TL, zoom_OSM)
        Dim intTile_TL_Y As Integer = tiley(Lat_TL, zoom_OSM)
        Dim intTile_BR_X As Integer = tilex(Lon_BR, zoom_OSM)
        Dim intTile_BR_Y As Integer = tiley(Lat_BR, zoom_OSM)
        ' Same inclusive count as above at the final zoom. It sizes the stitched bitmap and the
        ' pixel-per-degree scale.
        intTilesX = Math.Abs(intTile_BR_X - intTile_TL_X) + 1
        intTilesY = Math.Abs(intTile_BR_Y - intTile_TL_Y) + 1
        Log("Number of tiles required for this map : " & intTilesX * intTilesY & " (X=" & intTilesX & ", Y=" & intTilesY & ")", "I", 3)

        ' Min/Max - Lat/Lon of tiled map on OSM
        ' Lat_TL, Long_TL
        ' -------------------------------------------------
        gettile_boundingbox(intTile_TL_X, intTile_TL_Y, zoom_OSM)
        Log(" Top Left Bounding Box = North = " & BoundingBox.north & _
            ",  South = " & BoundingBox.south & _
            ",  East = " & BoundingBox.east & _
            ",  West = " & BoundingBox.west, "I", 3)

        ' gettile_boundingbox overwrites the shared BoundingBox, so each corner's values must be
        ' folded into dblLatMin, dblLatMax, dblLonMin and dblLonMax before the next call.
        dblLatMin = Math.Min(dblLatMin, Math.Min(BoundingBox.south, BoundingBox.north))
        dblLatMax = Math.Max(dblLatMax, Math.Max(BoundingBox.south, BoundingBox.north))
        dblLonMin = Math.Min(dblLonMin, Math.Min(BoundingBox.east, BoundingBox.west))
        dblLonMax = Math.Max(dblLonMax, Math.Max(BoundingBox.east, BoundingBox.west))

        ' Lat_BR, Long_BR
        '-------------------------------------------- -----
        gettile_boundingbox(intTile_BR_X, intTile_BR_Y, zoom_OSM)
        Log(" Bottom Right Bounding Box = North = " & BoundingBox.north & _
            ",  South = " & BoundingBox.south & _
            ",  East = " & BoundingBox.east & _
            ",  West = " & BoundingBox.west, "I", 3)

        ' Example at zoom 1: TL tile (1,0) spans latitude 0 to 85.05 and BR tile (1,1) spans
        ' -85.05 to 0. Folded together, latitude runs from -85.05 to 85.05 and longitude from 0 to
        ' 180.
        dblLatMin = Math.Min(dblLatMin, Math.Min(BoundingBox.south, BoundingBox.north))
        dblLatMax = Math.Max(dblLatMax, Math.Max(BoundingBox.south, BoundingBox.north))
        dblLonMin = Math.Min(dblLonMin, Math.Min(BoundingBox.east, BoundingBox.west))
        dblLonMax = Math.Max(dblLonMax, Math.Max(BoundingBox.east, BoundingBox.west))

        ' Save the entire result map and stitched from the tiles as specified in the following.
        ' Initialize Bitmap and Graphics:
        '------------------------------------------------------------------------------------------
        Log("TiledMap Lat Min, Max = " & dblLatMin & ", " & dblLatMax, "I", 3)
        Log("TiledMap Lon Min, Max = " & dblLonMin & ", " & dblLonMax, "I", 3)

        ' One 256-pixel cell per tile. A 3 x 2 block gives a 768 x 512 bitmap.
        Dim bmap_tiledmap_stitch As Bitmap = New Bitmap(256 * intTilesX, 256 * intTilesY)
        gr_stitch = Graphics.FromImage(bmap_tiledmap_stitch)

        Dim strLabel As String

        ' Restarts the 200/300/400/500 ms throttle for this map's downloads.
        intDownloadedTilesPerRequest = 0

        ' The loops step upward only. When a BR tile index is below the TL one, no tiles are
        ' drawn.
        For intTileX As Integer = intTile_TL_X To intTile_BR_X ' from left to right
            For intTileY As Integer = intTile_TL_Y To intTile_BR_Y  ' top to bottom

                ' The placeholder PNG files must exist in the application folder, because
                ' opening a missing file throws.
                Select Case get_tile(intTileX, intTileY, zoom_OSM)
                    ' A cached or freshly downloaded tile is read through read-mode tile_Path.
                    ' Every other status uses a placeholder PNG from the startup folder.
                    Case TileStatus_Enum.TileFromLocal, TileStatus_Enum.Download_Successfull
                        strFileName = tile_Path(intTileX, intTileY, zoom_OSM, True)

                    Case TileStatus_Enum.Download_Exceeded_Server
                        strFileName = Application.StartupPath & "\uiview_download_quota_exceeded.png"
                    Case TileStatus_Enum.Download_Error
                        strFileName = Application.StartupPath & "\uiview_download_error.png"
                    Case TileStatus_Enum.Download_Disabled
                        strFileName = Application.StartupPath & "\uiview_download_disabled.png"
                    Case Else
                        strFileName = Application.StartupPath & "\uiview_download_error.png"
                End Select
                ' stitch all of them together in the output bitmap
                ' -------------------------------------------------------
                Dim fsTile As New FileStream(strFileName, FileMode.Open, FileAccess.Read)
                bitmap_FromFile = Image.FromStream(fsTile)
                ' Each tile is placed by its offset from the top-left tile, e.g. second column and
                ' third row at (256, 512). The image needs its stream until it is drawn.
                gr_stitch.DrawImage(bitmap_FromFile, New Point((Math.Abs(intTileX - intTile_TL_X)) * 256, (Math.Abs(intTileY - intTile_TL_Y)) * 256))
                ' Each tile's image and stream are released before the next tile, so at most one
                ' tile file is open at a time.
                bitmap_FromFile.Dispose()
                fsTile.Close()

                ' Show tile info
                '  ----------------------------------------------------
                If cThisApp.blnDebug Then
                    ' The debug overlay outlines each tile cell and writes three labels 15 px
                    ' apart. TileInfo still describes this tile, because get_tile has just run for
                    ' it.
                    srcRect.X = (Math.Abs(intTileX - intTile_TL_X)) * 256
                    srcRect.Y = (Math.Abs(intTileY - intTile_TL_Y)) * 256
                    srcRect.Width = 256
                    srcRect.Height = 256
                    gr_stitch.DrawRectangle(Pens.OrangeRed, srcRect)

                    pntLabel.X = (Math.Abs(intTileX - intTile_TL_X)) * 256
                    pntLabel.Y = (Math.Abs(intTileY - intTile_TL_Y)) * 256

                    strLabel = "Tile " & zoom_OSM & "/" & intTileX & "/" & intTileY
                    gr_stitch.DrawString(strLabel, coord_font, Brushes.Black, pntLabel)

                    pntLabel.X = (Math.Abs(intTileX - intTile_TL_X)) * 256
                    pntLabel.Y = (Math.Abs(intTileY - intTile_TL_Y)) * 256 + 15
                    strLabel = TileInfo.StatusText
                    gr_stitch.DrawString(strLabel, coord_font, Brushes.Black, pntLabel)

                    pntLabel.X = (Math.Abs(intTileX - intTile_TL_X)) * 256
                    pntLabel.Y = (Math.Abs(intTileY - intTile_TL_Y)) * 256 + 30
                    strLabel = "fetched in " & TileInfo.DownloadSeconds & " seconds."
                    gr_stitch.DrawString(strLabel, coord_font, Brushes.Black, pntLabel)
                End If
            Next
        Next
        ' Covers only this map, since the counters were reset at the start.
        Log("Tile stats : fetched local = " & intFetchedLocal & _
            ", fetched from server = " & intFetchedServer & _
            ", not available = " & intFetchedNotAvailable _
            )
        Dim pix_per_degree_hor As Double
        Dim pix_per_degree_ver As Double
        Dim pix_TL_X As Integer
        Dim pix_TL_Y As Integer
        Dim wid_BR As Integer
        Dim hgt_BR As Integer
        Dim pnt_TL As Drawing.Point
        Dim pnt_BR As Drawing.Point

        ' Linear scale across the stitched area. One tile spanning 180 degrees of longitude gives
        ' 256 / 180 = 1.42 pixels per degree.
        pix_per_degree_hor = intTilesX * 256 / (dblLonMax - dblLonMin)
        pix_per_degree_ver = intTilesY * 256 / (dblLatMax - dblLatMin)

        ' In the normal west-to-east case the crop offset is measured from the western edge
        ' dblLonMin. Latitude is normally north-to-south, so the offset is measured down from the
        ' northern edge dblLatMax.
        If Lon_TL < Lon_BR Then
            ' Example: Lon_TL 10 and Lon_BR 90 at zoom 1 fall in tile column 1, which spans 0 to
            ' 180. This gives pix_TL_X = CInt(10 * 1.42) = 14.
            pix_TL_X = CInt((Lon_TL - dblLonMin) * pix_per_degree_hor)
        Else
            pix_TL_X = CInt((dblLonMax - Lon_TL) * pix_per_degree_hor)
        End If
        ' With the same numbers, CInt(80 * 1.42) = 114 pixels.
        wid_BR = CInt(Math.Abs(Lon_BR - Lon_TL) * pix_per_degree_hor)
        If Lat_TL < Lat_BR Then
            pix_TL_Y = CInt((Lat_TL - dblLatMin) * pix_per_degree_ver)
        Else
            ' Example: Lat_TL 60 and Lat_BR 10 at zoom 1 fall in row 0, which spans 0 to 85.05.
            ' The scale is 256 / 85.05 = 3.01 px per degree, and CInt(25.05 * 3.01) = 75.
            pix_TL_Y = CInt((dblLatMax - Lat_TL) * pix_per_degree_ver)

        End If
        ' With the same numbers, CInt(50 * 3.01) = 150 pixels.
        hgt_BR = CInt(Math.Abs(Lat_BR - Lat_TL) * pix_per_degree_ver)
        ' srcRect held the last debug tile rectangle, and all four fields are overwritten here.
        srcRect.X = pix_TL_X
        srcRect.Y = pix_TL_Y
        ' Width and height are taken as absolute values, so the crop size stays positive whichever
        ' way the corners were given.
        srcRect.Width = Math.Abs(wid_BR)
        srcRect.Height = Math.Abs(hgt_BR)


        If cThisApp.blnDebug Then
            ' In debug mode the crop area is outlined in red and crossed by green and blue
            ' diagonals on the stitched bitmap.
            gr_stitch.DrawRectangle(Pens.Red, srcRect)

            pnt_TL = New Point(pix_TL_X, pix_TL_Y)
            pnt_BR = New Point(pix_TL_X + Math.Abs(wid_BR), pix_TL_Y + Math.Abs(hgt_BR))
            gr_stitch.DrawLine(Pens.Green, pnt_TL, pnt_BR)
            pnt_TL.X = pix_TL_X + Math.Abs(wid_BR)
            pnt_TL.Y = pix_TL_Y
            pnt_BR.X = pix_TL_X
            pnt_BR.Y = pix_TL_Y + Math.Abs(hgt_BR)
            gr_stitch.DrawLine(Pens.Blue, pnt_TL, pnt_BR)
        End If
        '-------------------------------------------
        pntLabel.X = pix_TL_X + 5
        ' The attribution sits 5 px inside the crop's top-left corner, so it stays within the
        ' cropped output.
        pntLabel.Y = pix_TL_Y + 5
        strLabel = "Maps by  " & cThisApp.strTitle & " , map data OpenStreetMap"
        gr_stitch.DrawString(strLabel, attrib_font, Brushes.Gray, pntLabel)

        ' Double results are converted implicitly. With crop (14,75) of 114 x 150, the first
        ' watermark lands at (28,94) and the second at (71,169).
        pntLabel.X = pix_TL_X + Math.Abs(wid_BR) / 8
        pntLabel.Y = pix_TL_Y + Math.Abs(hgt_BR) / 8
        gr_stitch.DrawString("Beta Test SydaLin VELSAVIO", misc_font, Brushes.Blue, pntLabel)
        pntLabel.X = pix_TL_X + Math.Abs(wid_BR) / 2
        pntLabel.Y = pix_TL_Y + (Math.Abs(hgt_BR) / 8) * 5
        gr_stitch.DrawString("Beta Test SydaLin VELSAVIO", misc_font, Brushes.Blue, pntLabel)

        ' Only the drawing surface is released here. bmap_tiledmap_stitch is still needed as the
        ' source of the crop.
        gr_stitch.Dispose()

        'Crop the map to original size
        '==============================

        ' Save the image as gif
        '-------------------
        myImage = New Bitmap(width, height)
        ' DrawImage scales srcRect onto the full output, possibly by different amounts on each
        ' axis. A 114 x 150 crop drawn into 600 x 400 is stretched about 5.26 times horizontally
        ' and 2.67 times vertically.
        gr_draw_rot = Graphics.FromImage(myImage)
        gUnits = GraphicsUnit.Pixel
        gRect = New Rectangle(0, 0, width, height)
        gr_draw_rot.DrawImage( _
            bmap_tiledmap_stitch, _
            gRect, _
            srcRect, _
            gUnits)
        gr_draw_rot.Dispose()
        Try
            ' FileMode.Create overwrites an existing map file. Any error is only logged, so the
            ' caller gets no failure signal.
            Dim fsMap As New FileStream(mapfilename, FileMode.Create)
            myImage.Save(fsMap, Imaging.ImageFormat.Gif)
            fsMap.Close()
        Catch ex As Exception
            Log(" Error saving map image " & ex.Message, "E")
        End Try

    End Sub
#End Region
#Region "Utility"


    Function SetImgOpacity(imgPic As Image, imgOpac As Single) As Image
        Dim bmp As New Bitmap(imgPic.Width, imgPic.Height)
        Dim gr As Graphics = Graphics.FromImage(bmp)
        Dim colormatrix1 As New ColorMatrix()
        Dim imgAttribute As New ImageAttributes()
        ' A new ColorMatrix is the identity, so only alpha is scaled. imgOpac 0.5 halves every
        ' pixel's alpha, and 1 leaves it unchanged. The input image is left untouched, and the
        ' caller owns the returned bitmap.
        colormatrix1.Matrix33 = imgOpac
        imgAttribute.SetColorMatrix(colormatrix1, ColorMatrixFlag.[Default], ColorAdjustType.Bitmap)
        gr.DrawImage(imgPic, New Rectangle(0, 0, bmp.Width, bmp.Height), 0, 0, imgPic.Width, _
         imgPic.Height, GraphicsUnit.Pixel, imgAttribute)
        gr.Dispose()
        imgAttribute.Dispose()
        Return bmp
    End Function

#End Region
    Function get_zoom(ByVal deltaLon As Double, ByVal numTiles As Integer) As Integer
        Dim dblTilestot As Double
        ' Determine the optimum zoom level to cover the map based on the amount of Delta Longtitude and required number of tiles X dir
        '----------------------------------------------------------------------------------------------------------------------------------

        get_zoom = 19
        ' Fraction of the world's longitude that one output tile must cover. Example: 1 degree
        ' over 3 tiles gives 1/360/3 = 0.000926, which lies between 1/2^11 and 1/2^10, so the zoom
        ' is 10.
        dblTilestot = deltaLon / 360 / numTiles
        For zoom = 0 To 19
            ' Both bounds are strict. A value exactly equal to 1/2^k, a value of 1 or more, or one
            ' at or below 1/2^20 matches no level, and the zoom stays 19.
            If dblTilestot < (1 / 2 ^ zoom) And dblTilestot > (1 / 2 ^ (zoom + 1)) Then
                get_zoom = zoom
                Exit For
            End If
        Next

    End Function

#Region "OSM Tile Functions"
    Function tile_URL(ByVal xtile As Integer, ByVal ytile As Integer, ByVal zoom As Integer) As String
        '---------------------------------------------------------------------------------------------
        ' Return path to OpenStreetMap tile 
        '---------------------------------------
        '-------+---------+---------+---------+---------+---------+---------+---------+---------+
        tile_URL = OSM_settings.OSM_URL & zoom & "/" & xtile & "/" & ytile & ".png"
    End Function
    Function tile_Path(ByVal xtile As Integer, ByVal ytile As Integer, ByVal zoom As Integer, ByVal blnRead As Boolean) As String
        '---------------------------------------------------------------------------------------------
        ' Return path to OpenStreetMap tile.
        ' When reading, search for both structures, leading zero path or not zero path
        '---------------------------------------
        '-------+---------+---------+---------+---------+---------+---------+---------+---------+
        Dim OSM_LocalPath As String
        Dim prefer_leading_zero_folder As Boolean
        Dim preferred_path As String
        Dim alternative_path As String

        OSM_LocalPath = OSM_settings.OSM_LocalPath

        ' prefer_leading_zero_folder is a local that is not assigned here, so it stays False and
        ' the unpadded folder such as "5" is preferred over "05". From zoom 10 upward both
        ' spellings are the same.
        If prefer_leading_zero_folder Then
            preferred_path = OSM_LocalPath & "\" & Format(zoom, "00")
            alternative_path = OSM_LocalPath & "\" & Format(zoom, "0")
        Else
            preferred_path = OSM_LocalPath & "\" & Format(zoom, "0")
            alternative_path = OSM_LocalPath & "\" & Format(zoom, "00")
        End If

        ' Return preferred path if File does not exist
        '---------------------------------------------
        If prefer_leading_zero_folder Or blnRead Then
            ' Read mode returns the first existing zoom folder, preferred spelling first. If
            ' neither exists, the preferred path is returned, which then does not exist.
            If Directory.Exists(preferred_path) Then
                Return preferred_path & "\" & xtile & "\" & ytile & ".png"
            ElseIf Directory.Exists(alternative_path) Then
                Return alternative_path & "\" & xtile & "\" & ytile & ".png"
            Else
                Return preferred_path & "\" & xtile & "\" & ytile & ".png"
            End If
        Else
            ' Write mode always uses the preferred spelling, whether or not that folder exists,
            ' and get_tile_server creates the folder before downloading.
            Return preferred_path & "\" & xtile & "\" & ytile & ".png"
        End If
    End Function

    Function tile_zoom_leadingzero() As Boolean
        Dim OSM_LocalPath As String
        Dim blnSingleDigit As Boolean
        Dim blnLeadingZeroFolder As Boolean
        Dim blnMixedDigit As Boolean
        OSM_LocalPath = OSM_settings.OSM_LocalPath
        Dim strLogPrefix As String = "Structure of OSMTiles folder : "
        blnMixedDigit = False

        ' Check leading zero folders
        '---------------------------------------------
        For j As Integer = 0 To 9
            ' Only zoom levels 0 to 9 are checked, because from 10 on both formats give the same
            ' folder name.
            blnSingleDigit = Directory.Exists(OSM_LocalPath & "\" & Format(j, "0"))
            blnLeadingZeroFolder = Directory.Exists(OSM_LocalPath & "\" & Format(j, "00"))
            If blnSingleDigit And blnLeadingZeroFolder Then
                blnMixedDigit = True
            End If
            If blnLeadingZeroFolder Then
                ' Any padded folder makes the result True. Otherwise the function result keeps its
                ' default False.
                tile_zoom_leadingzero = True
            End If
        Next
        ' After the loop, blnLeadingZeroFolder holds the check for j = 9, and blnMixedDigit is
        ' True if any level had both spellings.
        If Not blnMixedDigit Then
            If blnLeadingZeroFolder Then
                Log(strLogPrefix & "All leading zero folders (00, 01, 02, ...) ", "I", 3)
            Else
                Log(strLogPrefix & "All single digit folders (0, 1, 2, ...)", "I", 3)
            End If
        Else
            Log(strLogPrefix & "Mixed (leading zero and single digit) folders", "I", 3)
        End If

        Return tile_zoom_leadingzero
    End Function

    Function deg2rad(ByVal degrees As Double) As Double
        ' For example, 180 degrees gives Math.PI.
        deg2rad = degrees * Math.PI / 180.0
    End Function


    Function rad2deg(ByVal radians As Double) As Double
        rad2deg = radians * 180 / Math.PI
    End Function

    Function tilex(ByVal lon As Double, ByVal zoom As Integer) As Integer
        ' Example: lon 10 at zoom 5 gives (190 / 360) * 32 = 16.89, which floors to column 16.
        tilex = CInt(Math.Floor((lon + 180) / 360 * (2 ^ zoom)))
        If tilex < 0 Then tilex = 0
        ' lon 180 gives exactly 2^zoom, one past the last column, so it is clamped to 2^zoom - 1.
        ' Anything below -180 is clamped to 0.
        If tilex >= 1 << zoom Then tilex = (1 << zoom) - 1
    End Function

    Function tiley(ByVal lat As Double, ByVal zoom As Integer) As Integer

        ' Keeps the south pole away from the infinite Mercator value by moving it to -89.5.
        If lat <= -90 Then
            lat = -89.5
        End If
        Try
            ' Web Mercator row. Example: lat 60 at zoom 5 gives (1 - 0.419) / 2 * 32 = 9.29, which
            ' floors to row 9. Lat 0 at zoom 1 gives row 1.
            tiley = CInt(Math.Floor((1 - Math.Log(Math.Tan(lat * Math.PI / 180.0) + 1 / Math.Cos(lat * Math.PI / 180.0)) / Math.PI) / 2 * (2 ^ zoom)))
        Catch ex As Exception
            Debug.Print("TileY error, Lat = " & lat & ", zoom = " & zoom & ", error = " & ex.Message)
            ' If the expression throws, for example because CInt gets a value out of Integer
            ' range, the row becomes 1 and is still clamped below.
            tiley = 1

        End Try

        ' Latitudes near 90 give large negative values, which become row 0. Very southern
        ' latitudes are clamped to the last row.
        If tiley < 0 Then tiley = 0
        If tiley >= 1 << zoom Then tiley = (1 << zoom) - 1

    End Function


    Function display_tile(ByVal lat As Double, ByVal lon As Double, ByVal zoom As Integer) As String
        Dim fstream As IO.FileStream
        Dim xtile As Integer = tilex(lon, zoom)
        Dim ytile As Integer = tiley(lat, zoom)

        Debug.Print("Tile Path = " & tile_Path(xtile, ytile, zoom, True))
        Debug.Print("Tile URL = " & tile_URL(xtile, ytile, zoom))
        ' The picture box is emptied and the form refreshed, so the old tile disappears while this
        ' one is fetched.
        Form1.pboxTile.Image = Nothing
        Form1.pboxTile.ForeColor = Color.White
        Form1.pboxTile.BackColor = Color.Gray
        Form1.Refresh()

        Dim strFileName As String
        Select Case get_tile(xtile, ytile, zoom)
            Case TileStatus_Enum.TileFromLocal, TileStatus_Enum.Download_Successfull

                strFileName = tile_Path(xtile, ytile, zoom, True)
            Case Else
                ' Any status other than a cached or downloaded tile shows the not_fetched_yet.png
                ' placeholder.
                strFileName = Application.StartupPath & "\not_fetched_yet.png"
        End Select
        fstream = New IO.FileStream(strFileName, IO.FileMode.Open, IO.FileAccess.Read)
        ' A copy, since an image from a stream needs the stream as long as it is shown.
        Form1.pboxTile.Image = New Bitmap(Image.FromStream(fstream))
        fstream.Close()

        ' The tile's corners go into the shared BoundingBox and are printed to the debug output
        ' straight away.
        gettile_boundingbox(xtile, ytile, zoom)
        Debug.Print(" Bounding Box = North = " & BoundingBox.north & _
                    "South = " & BoundingBox.south & _
                    "East = " & BoundingBox.east & _
                    "West = " & BoundingBox.west)
        Debug.Print(" resolution = " & resolution(lat, zoom))
        Debug.Print("---")


        ' Always returns a single space. The tile is shown on the form as a side effect.
        Return " "
    End Function

    Sub gettile_boundingbox(ByVal xtile As Integer, ByVal ytile As Integer, ByVal zoom As Integer)
        Log("Bounding box for tile zoom=" & zoom & ", x=" & xtile & ", y=" & ytile, "I", 3)
        ' Example: tile (1,0) at zoom 1 gives north 85.05, south 0, west 0 and east 180. The
        ' bottom and right edges come from the next row and column.
        BoundingBox.north = tile2lat(ytile, zoom)
        BoundingBox.south = tile2lat(ytile + 1, zoom)
        BoundingBox.west = tile2lon(xtile, zoom)
        BoundingBox.east = tile2lon(xtile + 1, zoom)
    End Sub
    Function tile2lon(ByVal x As Integer, ByVal z As Integer) As Double
        ' Linear in x. x = 1 at zoom 1 gives 0, and x = 2^z gives 180.
        tile2lon = x / (2.0 ^ z) * 360.0 - 180.0
    End Function
    Function tile2lat(ByVal y As Integer, ByVal zoom As Integer) As Double

        Dim n As Double
        ' Inverse of tiley. y = 0 gives n = pi and latitude 85.0511, y = 2^(zoom-1) gives 0, and y
        ' = 2^zoom gives -85.0511.
        n = Math.PI - ((2.0 * Math.PI * y) / 2.0 ^ zoom)

        tile2lat = Math.Atan(Math.Sinh(n))
        tile2lat = tile2lat * 180 / Math.PI
    End Function

#End Region

End Module
