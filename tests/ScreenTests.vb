Imports System.Windows.Forms
Imports OSM_Maptool.My

''' <summary>
''' The settings panel and the other screens, driven in this process through the program's own
''' forms as the program joins them (init_app, then frmConfig), or run as its own process where
''' the job ends the program or starts another one.
''' </summary>
Public Class ScreenTests
    ''' <summary>
    ''' Shared, unlike the instance, which xUnit makes anew for every test. The panel is therefore
    ''' set up once per test process, and every test works on the same forms.
    ''' </summary>
    Private Shared blnStarted As Boolean

    Public Sub New()
        PutProgramFilesBesideTestHost()
        ' The program files must be beside the test host before init_app runs.
        StartConfigPanel()
    End Sub

    ''' <summary>
    ''' What frmCommandLine does without a command line, once in this test process. The update
    ''' timer is stopped: its job has tests of its own.
    ''' </summary>
    <Runtime.CompilerServices.MethodImpl(Runtime.CompilerServices.MethodImplOptions.NoInlining)>
    Private Shared Sub StartConfigPanel()
        If blnStarted Then Return
        blnStarted = True
        init_app()
        ' Disabled before the form is shown, so its tick never fires while these tests run.
        MyProject.Forms.frmConfig.Timer1.Enabled = False
        MyProject.Forms.frmConfig.Show()
    End Sub

    ''' <summary>
    ''' The form's default instance, so a value one test leaves in a control is still there in the
    ''' next test.
    ''' </summary>
    Private ReadOnly Property Config As frmConfig
        Get
            Return MyProject.Forms.frmConfig
        End Get
    End Property

    ''' <summary>
    ''' Points the tile settings at a new tile folder and the stand-in (or no server) and saves them,
    ''' so that forms that run init_app again read them back.
    ''' </summary>
    Private Function UseTileFolder(ByVal strServer As String, ByVal blnDownload As Boolean) As String
        Dim strFolder As String = NewTempFolder()
        OSM_settings.OSM_LocalPath = strFolder
        OSM_settings.OSM_URL = strServer
        OSM_settings.download_tiles = blnDownload
        ' Max zoom is fixed at 13 for the forms that use these settings.
        OSM_settings.max_zoom = 13
        ' Saved so that a form that runs init_app again reads the same folder and server back.
        IniWrite()
        Return strFolder
    End Function

    <Fact>
    Public Sub SettingsControlsCopyValuesAndSaveWritesThemForTheNextStart()
        Dim strFolder As String = NewTempFolder()
        With Config
            ' Each control is set directly. Its change handler, not the save button, is expected
            ' to copy the value into the settings at once.
            .txtLocalOSMFolder.Text = strFolder
            .txtOSMTileServer.Text = "http://127.0.0.1:1/"
            .nudZoomMin.Value = 6
            .nudZoomMax.Value = 15
            .nudTileExpiryDays.Value = 30
            .chkDownloadTiles.Checked = False
            .chkDownloadExpiredTiles.Checked = False
            .chkAllowMixed.Checked = True
            .chkPreferLeadingZero.Checked = True
            .nudMapOpacity.Value = 40
            .nudLogFileRetentionDays.Value = 20
            .chkDetailedLogging.Checked = True
            .chkDebug.Checked = True
            ' Fields not set here keep their defaults in the expected value, so both download
            ' flags must be False, as the check boxes were just set.
            Assert.Equal(New OSM_Struct With {.OSM_LocalPath = strFolder, .OSM_URL = "http://127.0.0.1:1/", .min_zoom = 6, .max_zoom = 15, .expiration_days = 30,
                         .Allow_Mixed = True, .Prefer_LeadingZero = True, .MapOpacity = 40}, OSM_settings)
            ' CInt(True) is -1 in Visual Basic, so multiplying by -1 gives 1 for each set flag.
            Assert.Equal({20, 1, 1}, {cThisApp.LogfileRetentionDays, CInt(cThisApp.DetailedLogging) * -1, CInt(cThisApp.blnDebug) * -1})
            .btnSaveSettings.PerformClick()
            ' Cleared after the save. The INI read below must still say True, which shows the save
            ' wrote the values as they were when it was clicked.
            .chkDetailedLogging.Checked = False
            .chkDebug.Checked = False
        End With
        ' The INI path init_app settled on for this test process.
        Dim ini As New IniFile(cThisApp.strIniFilePath)
        Assert.Equal(strFolder, ini.GetString("OpenStreetMap", "OSM_LocalPath", ""))
        Assert.Equal(15, ini.GetInteger("OpenStreetMap", "Max_Zoom", 0))
        Assert.True(ini.GetBoolean("App", "DetailedLogging", False))
        ' The next start of the program reads the same INI back.
        Directory.CreateDirectory(DataFolder)
        ' IniPath is the INI a program started from the command line uses, so the copy shows
        ' whether a new start takes the saved settings.
        File.Copy(cThisApp.strIniFilePath, IniPath, True)
        Dim intLogLength As Integer = TodaysLog().Length
        Dim p As Process = StartProgram("")
        Try
            ' The test expects the server and folder lines to be logged by the time the panel
            ' starts.
            Assert.True(WaitForLog(intLogLength, "starting Config Panel"))
            Assert.Contains("Using OSM Server : http://127.0.0.1:1/", TodaysLog().Substring(intLogLength))
            Assert.Contains("Using OSM Folder : " & strFolder, TodaysLog().Substring(intLogLength))
        Finally
            ' The settings panel stays open, so the program is killed.
            EndProgram(p)
        End Try
    End Sub

    <Fact>
    Public Sub TileFolderBoxShowsWhetherTheFolderIsWritable()
        With Config
            .txtLocalOSMFolder.Text = NewTempFolder()
            ' Colours are compared by ARGB value, because Color equality also compares whether a
            ' colour is named. Packing colour and label into one array checks both in one
            ' assertion.
            Assert.Equal({Drawing.Color.LightGreen.ToArgb().ToString(), "Folder checked OK"}, {.txtLocalOSMFolder.BackColor.ToArgb().ToString(), .lblTileFolderStatus.Text})
            ' /proc exists but takes no new files, so the folder is found but fails the write
            ' check.
            .txtLocalOSMFolder.Text = "/proc"
            Assert.Equal({Drawing.Color.OrangeRed.ToArgb().ToString(), "Cannot write in this folder"}, {.txtLocalOSMFolder.BackColor.ToArgb().ToString(), .lblTileFolderStatus.Text})
            ' A path that does not exist at all gives the third state.
            .txtLocalOSMFolder.Text = "/no/such/folder"
            Assert.Equal({Drawing.Color.OrangeRed.ToArgb().ToString(), "This is not a folder...."}, {.txtLocalOSMFolder.BackColor.ToArgb().ToString(), .lblTileFolderStatus.Text})
        End With
    End Sub

    <Fact>
    Public Sub SelectFolderTakesTheFolderFromTheDialog()
        Dim strFolder As String = NewTempFolder()
        ' A bad path goes in the box first, so the result can only come from the dialog.
        Config.txtLocalOSMFolder.Text = "/no/such/folder"
        ' The dialog opens at the tile folder; OK takes the folder it shows.
        OSM_settings.OSM_LocalPath = strFolder
        ' AnswerDialog clicks OK on the DialogForm it finds; NotNull shows a dialog did open.
        Assert.NotNull(AnswerDialog("OK", Sub() Config.btnSelectOSMfolder.PerformClick(), "DialogForm"))
        Assert.Equal(strFolder, Config.txtLocalOSMFolder.Text)
        ' Choosing the folder also saves it to the INI.
        Assert.Equal(strFolder, New IniFile(cThisApp.strIniFilePath).GetString("OpenStreetMap", "OSM_LocalPath", ""))
    End Sub

    <Fact>
    Public Sub RestoreDefaultsAskedYesRestoresAndNoKeeps()
        Config.nudZoomMax.Value = 15
        ' The first answer is No: the question must mention restoring defaults, and the zoom stays
        ' at 15.
        Assert.Contains("restore defaults", AnswerDialog("No", Sub() Config.btnRestoreDefaults.PerformClick()))
        Assert.Equal(15, OSM_settings.max_zoom)
        ' Yes restores the defaults into the settings, the form's controls and the INI.
        AnswerDialog("Yes", Sub() Config.btnRestoreDefaults.PerformClick())
        Assert.Equal(13, OSM_settings.max_zoom)
        Assert.Equal(13D, Config.nudZoomMax.Value)
        Assert.Equal("C:\OSMTiles", Config.txtLocalOSMFolder.Text)
        Assert.Equal(13, New IniFile(cThisApp.strIniFilePath).GetInteger("OpenStreetMap", "Max_Zoom", 0))
    End Sub

    <Fact>
    Public Sub LanguageMenuTranslatesChecksAndRemembers()
        Dim items As List(Of ToolStripMenuItem) = Config.LanguageToolStripMenuItem.DropDownItems.Cast(Of ToolStripMenuItem).ToList()
        ' Checks which names the menu offers, ignoring order and repeats.
        Assert.Equal({"English", "Nederlands"}, items.Select(Function(i) i.Text).Distinct().OrderBy(Function(t) t).ToArray())
        Try
            items.First(Function(i) i.Text = "Nederlands").PerformClick()
            Assert.Equal("OSM_Maptool instellen", Config.lblFormTitle.Text)
            Assert.Equal("Bestand", Config.FileToolStripMenuItem.Text)
            Assert.StartsWith("Kaarten gebruiken zoomniveau", Config.txtZoomLevelsExplained.Text)
            ' Only the chosen language is checked.
            Assert.Equal({"Nederlands"}, items.Where(Function(i) i.Checked).Select(Function(i) i.Text).ToArray())
            Assert.Equal("Nederlands", New IniFile(cThisApp.strIniFilePath).GetString("Language", "LastUsed", ""))
        Finally
            ' Switches back to English whatever happened, as later tests read English texts from
            ' the same shared form.
            items.First(Function(i) i.Text = "English").PerformClick()
        End Try
        Assert.Equal("Configure OSM_Maptool", Config.lblFormTitle.Text)
    End Sub

    <Fact>
    Public Sub HelpItemsShowAboutProblemInformationAndMissingManual()
        Config.AboutToolStripMenuItem.PerformClick()
        ' The menu item shows the about box's default instance, whose labels come from the
        ' assembly information.
        Dim about As AboutBox1 = MyProject.Forms.AboutBox1
        Assert.True(about.Visible)
        Assert.Equal(MyProject.Application.Info.ProductName, about.LabelProductName.Text)
        Assert.Equal(MyProject.Application.Info.CompanyName, about.LabelCompanyName.Text)
        about.OKButton.PerformClick()
        ' OK closes the box.
        Assert.False(about.Visible)
        ' The problem information comes in a message box; AnswerDialog returns its caption and
        ' text.
        Dim strInfo As String = AnswerDialog("OK", Sub() Config.ProblemsolvinginformationToolStripMenuItem.PerformClick())
        Assert.Contains("Operating System = ", strInfo)
        Assert.Contains("Program Path = " & Application.StartupPath, strInfo)
        Assert.Contains("App Data Path = " & cThisApp.strAppDataPath, strInfo)
        Assert.Contains("Configuration file = " & cThisApp.strIniFilePath, strInfo)
        ' No manual exists in the test folders, so the program reports it missing.
        Assert.Contains("User Manual not found", AnswerDialog("OK", Sub() Config.UserManualPDFToolStripMenuItem.PerformClick()))
    End Sub

    <Fact>
    Public Sub OpenLogfileFolderWithoutExplorerShowsTheProgramsMessage()
        ' The working directory is process-wide, so it is saved and restored to keep later tests
        ' unaffected.
        Dim strWorkFolder As String = Environment.CurrentDirectory
        ' An empty temp folder holds no explorer.exe, so the program cannot start it and shows its
        ' message.
        Environment.CurrentDirectory = NewTempFolder()
        Try
            Assert.Contains("Can not open the logfile folder", AnswerDialog("OK", Sub() Config.btnOpenLogfileFolder.PerformClick()))
        Finally
            Environment.CurrentDirectory = strWorkFolder
        End Try
    End Sub

    ''' <summary>
    ''' The program as a user runs it, from a folder that holds the explorer.exe stand-in; the
    ''' button is clicked where the centred settings panel shows it on a 1280x1024 screen.
    ''' </summary>
    <Fact>
    Public Sub OpenLogfileFolderStartsExplorerWithTheLogFolder()
        Dim intLogLength As Integer = TodaysLog().Length
        Dim p As Process = StartProgram("")
        Try
            Assert.True(WaitForLog(intLogLength, "starting Config Panel"))
            ' Gives the panel time to appear before the screen is clicked.
            Threading.Thread.Sleep(2000)
            ClickScreen(876, 647)
        Finally
            EndProgram(p)
        End Try
        ' The test expects explorer's lines in the program's redirected output, read in full once
        ' the process has ended.
        Dim strOut As String = p.StandardOutput.ReadToEnd()
        ' The folder is expected with a backslash before Logs, as the program passes it.
        Assert.Contains("explorer: " & DataFolder & "\Logs", strOut)
        Assert.Contains(Date.Now.ToString("yyyyMMdd") & "_OSM_Maptool.txt", strOut)
    End Sub

    ''' <summary>
    ''' File, Exit is clicked where the centred settings panel shows it on a 1280x1024 screen.
    ''' </summary>
    <Theory>
    <InlineData("File, Exit")>
    <InlineData("close the window")>
    Public Sub ExitAndClosingWriteTheIniAndEnd(ByVal strHow As String)
        ' This INI has no Max_Zoom. Finding 13 in it after the program ends shows that leaving
        ' wrote all settings back.
        WriteProgramIni("/tmp", "http://127.0.0.1:1/")
        Dim intLogLength As Integer = TodaysLog().Length
        Dim p As Process = StartProgram("")
        Try
            Assert.True(WaitForLog(intLogLength, "starting Config Panel"))
            Threading.Thread.Sleep(2000)
            If strHow = "File, Exit" Then
                ' Opens the File menu, then clicks Exit below it.
                ClickScreen(333, 200)
                ClickScreen(366, 225)
            Else
                ' Sends the window the close request a window manager would send.
                CloseWindow("OSM_Maptool V")
            End If
            ' Ten seconds to end on its own; the kill in Finally only acts on a program that
            ' hangs.
            Assert.True(p.WaitForExit(10000), "the program did not end")
        Finally
            EndProgram(p)
        End Try
        Dim ini As New IniFile(IniPath)
        Assert.Equal(13, ini.GetInteger("OpenStreetMap", "Max_Zoom", 0))
        Assert.Equal("/tmp", ini.GetString("OpenStreetMap", "OSM_LocalPath", ""))
    End Sub

    <Fact>
    Public Sub MaintenanceStartRefreshFetchesEveryTileOfTheArea()
        Dim Requests As New List(Of String)
        Dim intPort As Integer
        ' With intPort zero, StartTileServer picks a free port and sets it here.
        Dim server As Process = StartTileServer(intPort, Requests)
        Try
            Dim strFolder As String = UseTileFolder("http://127.0.0.1:" & intPort & "/", True)
            Config.MaintToolStripMenuItem.PerformClick()
            Dim maint As FrmMaintenance = MyProject.Forms.FrmMaintenance
            Dim shown As New List(Of String)
            ' Records every status text, since only the last one stays in the box.
            AddHandler maint.TxtStatus.TextChanged, Sub() shown.Add(maint.TxtStatus.Text)
            maint.NudZoomMin.Value = 7
            maint.NudZoomMax.Value = 7
            maint.BtnStartRefresh.PerformClick()
            ' The area set on load, 53.66 N 3.0 E to 50.25 N 7.33 E, at zoom 7.
            Dim tiles = From x In Enumerable.Range(tilex(3.0, 7), tilex(7.33, 7) - tilex(3.0, 7) + 1)
                        From y In Enumerable.Range(tiley(53.66, 7), tiley(50.25, 7) - tiley(53.66, 7) + 1) Select Path.Combine(strFolder, "7", CStr(x), y & ".png")
            ' Each Range runs from the top-left tile's number to the bottom-right's, both
            ' included, hence the +1 in each count.
            Assert.All(tiles, Sub(t) Assert.True(File.Exists(t), t))
            ' The first status names the first tile and the total, which must equal the number of
            ' tiles in the area.
            Assert.Equal("Zoom : 7, Tile 1 from " & tiles.Count(), shown.First())
            Assert.Equal(vbCrLf & "Finished!", maint.TxtStatus.Text)
            ' An area typed in the boxes is the one fetched.
            maint.TxtLatTopLeft.Text = "61"
            maint.TxtLonTopLeft.Text = "20"
            maint.TxtLatBottomRight.Text = "60"
            maint.TxtLonBottomRight.Text = "21"
            maint.BtnStartRefresh.PerformClick()
            ' The tile at the typed top-left corner is fetched.
            Assert.True(File.Exists(Path.Combine(strFolder, "7", CStr(tilex(20, 7)), tiley(61, 7) & ".png")))
        Finally
            EndProgram(server)
        End Try
    End Sub

    ''' <summary>
    ''' OnMouseDown, OnMouseMove and OnMouseUp are protected members of Control, so they are called
    ''' through reflection. This runs the picture box's handlers as a real left-button event would,
    ''' without moving a pointer.
    ''' </summary>
    Private Sub RaiseMouse(ByVal c As Control, ByVal strEvent As String, ByVal x As Integer, ByVal y As Integer)
        GetType(Control).GetMethod(strEvent, Reflection.BindingFlags.NonPublic Or Reflection.BindingFlags.Instance).Invoke(c, {New MouseEventArgs(MouseButtons.Left, 1, x, y, 0)})
    End Sub

    <Fact>
    Public Sub MapWindowPansZoomsCreatesAndSelectsMaps()
        Dim Requests As New List(Of String)
        Dim intPort As Integer
        Dim server As Process = StartTileServer(intPort, Requests)
        Try
            UseTileFolder("http://127.0.0.1:" & intPort & "/", True)
            Config.MapToolStripMenuItem.PerformClick()
            Dim map As frmMap = MyProject.Forms.frmMap
            Dim strMap As String = cThisApp.strAppDataPath & "/map.gif"
            ' a.INF is written in the working directory; deleting it first makes the read below
            ' see this render's file.
            File.Delete("a.INF")
            ' Button3 renders the starting view into map.gif and shows it at the box's size.
            map.Button3.PerformClick()
            Assert.Equal(map.pboxFinalMap.Size, map.pboxFinalMap.Image.Size)
            Assert.True(File.Exists(strMap))
            Assert.Equal("52.08.33N, 004.37.97E", File.ReadAllLines("a.INF")(0))
            ' Each button moves the view by its share of the current span and shows the new map.
            Dim steps As New Dictionary(Of Button, Double()) From {
                {map.btnPanNorth, {0.25, 0, 0.25, 0}}, {map.btnPanSouth, {-0.25, 0, -0.25, 0}},
                {map.btnPanEast, {0, 0.25, 0, 0.25}}, {map.btnPanWest, {0, -0.25, 0, -0.25}},
                {map.btnZoomOut, {0.5, -0.5, -0.5, 0.5}}, {map.btnZoomIn, {-0.25, 0.25, 0.25, -0.25}}}
            ' Each value is a share of the span before the click: even places are latitudes (times
            ' Delta_Lat), odd places longitudes (times Delta_Lon). Zoom out adds half the span on
            ' each side, so a 1-degree span becomes 2. Zoom in takes a quarter off each side,
            ' which halves it.
            For Each kv In steps
                ' Read before the click, as the click changes both the corners and the spans.
                Dim before As Double() = {TL_Lat, TL_Lon, BR_Lat, BR_Lon}
                Dim dblLat As Double = Delta_Lat, dblLon As Double = Delta_Lon
                Dim image As Drawing.Image = map.pboxFinalMap.Image
                kv.Key.PerformClick()
                Dim after As Double() = {TL_Lat, TL_Lon, BR_Lat, BR_Lon}
                For i As Integer = 0 To 3
                    Assert.Equal(before(i) + kv.Value(i) * If(i Mod 2 = 0, dblLat, dblLon), after(i), 9)
                Next
                ' A new image object shows the map was drawn again.
                Assert.NotSame(image, map.pboxFinalMap.Image)
            Next
            ' The mouse shows where it is; at the top-left corner that is the view's corner.
            RaiseMouse(map.pboxFinalMap, "OnMouseMove", 0, 0)
            ' The status text is " Mouse Lon, Lat = " followed by the longitude, a comma and the
            ' latitude.
            Dim strPlace As String() = map.ToolStripStatusLabel1.Text.Replace(" Mouse Lon, Lat = ", "").Split(","c)
            Assert.Equal(TL_Lon, CDbl(strPlace(0)), 9)
            Assert.Equal(TL_Lat, CDbl(strPlace(1)), 9)
            ' A drag down and right renders the area it covers, after a message with its corners.
            Dim expected As Double() = {TL_Lon + 100 * Delta_Lon / map.get_pboxWidth(), TL_Lat - 200 * Delta_Lat / map.get_pboxHeight()}
            ' Made a day old, so a fresh write time proves the drag rendered the file again.
            File.SetLastWriteTime(strMap, Date.Now.AddDays(-1))
            Dim shown As Drawing.Image = map.pboxFinalMap.Image
            Dim strInfo As String = AnswerDialog("OK", Sub()
                                                           ' Down, move and up make the drag; the new top-left
                                                           ' is the point where the button went down.
                                                           RaiseMouse(map.pboxFinalMap, "OnMouseDown", 100, 200)
                                                           RaiseMouse(map.pboxFinalMap, "OnMouseMove", 500, 600)
                                                           RaiseMouse(map.pboxFinalMap, "OnMouseUp", 500, 600)
                                                       End Sub)
            Assert.StartsWith("New map info: TL lon, lay= ", strInfo)
            Assert.Equal(expected(0), TL_Lon, 9)
            Assert.Equal(expected(1), TL_Lat, 9)
            Assert.True(File.GetLastWriteTime(strMap) > Date.Now.AddMinutes(-1))
            Assert.NotSame(shown, map.pboxFinalMap.Image)
            ' A click without a drag asks for no map.
            Assert.Null(AnswerDialog("OK", Sub()
                                               RaiseMouse(map.pboxFinalMap, "OnMouseDown", 300, 300)
                                               RaiseMouse(map.pboxFinalMap, "OnMouseUp", 300, 300)
                                           End Sub))
            ' The view is unchanged.
            Assert.Equal(expected(0), TL_Lon, 9)
        Finally
            EndProgram(server)
        End Try
    End Sub

    <Fact>
    Public Sub Form1FetchesATileAndARegion()
        ' No download and a server URL on port 1: tiles come only from the tile folder.
        Dim strFolder As String = UseTileFolder("http://127.0.0.1:1/", False)
        ' A blue tile at 10/523/338, the tile of 52 N 4 E at zoom 10.
        Directory.CreateDirectory(Path.Combine(strFolder, "10", "523"))
        Using tile As New Drawing.Bitmap(256, 256), g As Drawing.Graphics = Drawing.Graphics.FromImage(tile)
            g.Clear(Drawing.Color.Blue)
            tile.Save(Path.Combine(strFolder, "10", "523", "338.png"), Drawing.Imaging.ImageFormat.Png)
        End Using
        Dim f As Form1 = MyProject.Forms.Form1
        f.Show()
        f.txtTileLat.Text = "52"
        f.txtTileLon.Text = "4"
        f.nudZoom.Value = 10
        f.Button1.PerformClick()
        ' A blue centre pixel shows the tile was read from disk.
        Assert.Equal(Drawing.Color.Blue.ToArgb(), CType(f.pboxTile.Image, Drawing.Bitmap).GetPixel(128, 128).ToArgb())
        ' A tile that can't be had shows the placeholder.
        f.txtTileLat.Text = "-52"
        f.Button1.PerformClick()
        ' No tile for 52 S is in the folder, and none can be downloaded.
        Assert.Equal(Drawing.Color.White.ToArgb(), CType(f.pboxTile.Image, Drawing.Bitmap).GetPixel(128, 128).ToArgb())
        ' a.gif goes in the working directory; it is deleted so the size check sees this run's
        ' file.
        File.Delete("a.gif")
        f.txtTL_Lat.Text = "52.1"
        f.txtTL_Lon.Text = "4.0"
        f.txtBR_Lat.Text = "51.9"
        f.txtBR_Lon.Text = "4.3"
        ' Form1 asks for mapserver version 2.0.0, which the program reports as too low.
        Assert.Contains("too low", AnswerDialog("OK", Sub() f.Button2.PerformClick()))
        Using fs As New FileStream("a.gif", FileMode.Open, FileAccess.Read), gif As Drawing.Image = Drawing.Image.FromStream(fs)
            Assert.Equal(New Drawing.Size(400, 600), gif.Size)
        End Using
        ' Creating the region also shows the map window.
        Assert.True(MyProject.Forms.frmMap.Visible)
    End Sub

    <Fact>
    Public Sub TilesFormDrawsMissingFreshAndExpiredTiles()
        Dim strFolder As String = UseTileFolder("http://127.0.0.1:1/", False)
        ' Tiles older than 200 days count as expired.
        OSM_settings.expiration_days = 200
        ' frmTiles shows 53.66 N 3.0 E to 50.25 N 7.33 E at zoom 14: the first column's first two
        ' tiles are fresh and expired, the third is missing.
        Dim x0 As Integer = tilex(3.0, 14), y0 As Integer = tiley(53.66, 14)
        Directory.CreateDirectory(Path.Combine(strFolder, "14", CStr(x0)))
        ' Empty files: only whether a tile exists and its write time matter to this drawing.
        File.WriteAllText(Path.Combine(strFolder, "14", CStr(x0), y0 & ".png"), "")
        File.WriteAllText(Path.Combine(strFolder, "14", CStr(x0), y0 + 1 & ".png"), "")
        ' 300 days is past the 200-day limit.
        File.SetLastWriteTime(Path.Combine(strFolder, "14", CStr(x0), y0 + 1 & ".png"), Date.Now.AddDays(-300))
        ' Xvfb has no window manager to maximize the window: it is made big enough for cells of a
        ' few pixels.
        Dim t As New frmTiles With {.Size = New Drawing.Size(1200, 1000)}
        t.Show()
        Dim bmp As Drawing.Bitmap = CType(t.PictureBox1.Image, Drawing.Bitmap)
        Dim intRows As Integer = tiley(50.25, 14) - y0 + 1, intColumns As Integer = tilex(7.33, 14) - x0 + 1
        ' The test assumes cells of equal size within a two-pixel margin, rounded down by integer
        ' division.
        Dim dy As Integer = (t.PictureBox1.Height - 2) \ intRows, dx As Integer = (t.PictureBox1.Width - 2) \ intColumns
        ' Inside the first column the cells are green for the fresh tile, black for the expired
        ' one and red for the missing one.
        Assert.Equal(Drawing.Color.Green.ToArgb(), bmp.GetPixel(1, 1).ToArgb())
        Assert.Equal(Drawing.Color.Black.ToArgb(), bmp.GetPixel(1, dy + 1).ToArgb())
        Assert.Equal(Drawing.Color.Red.ToArgb(), bmp.GetPixel(1, 2 * dy + 1).ToArgb())
        ' The last tile's cell lies inside the picture.
        Assert.Equal(Drawing.Color.Red.ToArgb(), bmp.GetPixel((intColumns - 1) * dx + 2, (intRows - 1) * dy + 1).ToArgb())
        ' Closed so the form does not stay open for later tests.
        t.Close()
    End Sub

    <Fact>
    Public Sub StartWritesTheDaysLogAndPurgesOldLogs()
        Dim strLogs As String = DataFolder & "/Logs"
        Directory.CreateDirectory(strLogs)
        ' The INI holds only the retention setting: 30 days.
        File.WriteAllText(IniPath, "[App]" & vbLf & "LogfileRetention_days=30" & vbLf)
        For Each strName As String In {"old.txt", "old.log", "new.txt"}
            File.WriteAllText(Path.Combine(strLogs, strName), "")
            ' 40 days old, past the 30-day limit.
            If strName.StartsWith("old") Then File.SetLastWriteTime(Path.Combine(strLogs, strName), Date.Now.AddDays(-40))
        Next
        Dim intLogLength As Integer = TodaysLog().Length
        Dim p As Process = StartProgram("")
        Try
            Assert.True(WaitForLog(intLogLength, "starting Config Panel"))
        Finally
            EndProgram(p)
        End Try
        ' Only .txt files past the limit are purged; the old .log and the new .txt stay.
        Assert.False(File.Exists(Path.Combine(strLogs, "old.txt")))
        Assert.True(File.Exists(Path.Combine(strLogs, "old.log")))
        Assert.True(File.Exists(Path.Combine(strLogs, "new.txt")))
        ' A new day's log starts with a header of # lines naming the program and its version.
        Assert.StartsWith("####", TodaysLog())
        Assert.Contains("# logfile of app OSM_Maptool V1.0.0", TodaysLog())
    End Sub
End Class
