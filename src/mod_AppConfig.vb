''' <summary>
''' Holds the program's shared settings and runs its startup. init_app derives the data, INI and log
''' paths, creates missing folders, sets the ranges of the configuration form's numeric controls and
''' loads the INI settings. It then purges old logs, builds one menu item per available language,
''' restores the last used language and translates the form. Clicking a language item stores the
''' choice and translates again. IniRead and IniWrite use the same section and key names.
''' validate_commandline parses an ampersand-separated command line, gathers all errors into one
''' message and, when every value passes, writes the map and its info file.
''' </summary>
Module mod_AppConfig

#Region "Appconfig"


    Public Const APP_XXX As String = "yyy"
    ''' <summary>
    ''' Fallback retention that IniRead uses when the INI file has no LogfileRetention_days key.
    ''' </summary>
    Public Const APP_LOGGING_RETENTION_DAYS As Integer = 100

    ''' <summary>
    ''' Application-wide paths and flags; its single instance cThisApp is also read by the logging
    ''' module for the folder, file name, retention and detailed-logging flag.
    ''' </summary>
    Public Structure ThisApp_Struct
        Dim strTitle As String
        Dim strAppDataPath As String
        Dim strIniFilePath As String
        Dim strBackupFolder As String


        Dim strLogFileFolder As String
        Dim LogfileRetentionDays As Integer
        Dim strLogFileName As String
        Dim DetailedLogging As Boolean
        Dim strCompany As String
        Dim strApplication As String
        Dim blnAppStatusOK As Boolean
        Dim blnDebug As Boolean
    End Structure

    Public cThisApp As ThisApp_Struct

    ''' <summary>
    ''' Tile settings that IniRead fills and IniWrite writes back under the OpenStreetMap section.
    ''' </summary>
    Public Structure OSM_Struct
        Dim max_zoom As Integer
        Dim min_zoom As Integer
        Dim OSM_URL As String
        Dim OSM_LocalPath As String
        Dim Allow_Mixed As Boolean
        Dim Prefer_LeadingZero As Boolean
        Dim expiration_days As Integer
        Dim download_tiles As Boolean
        Dim download_expired_tiles As Boolean
        Dim MapOpacity As Integer
    End Structure

    Public OSM_settings As OSM_Struct
    ''' <summary>
    ''' Language engine shared by the menu builder, the INI language routines and do_translate.
    ''' </summary>
    Public m_Lang As New clsLanguage()
    Private commanderror As String
#End Region

#Region "App Initialize"
    Public Sub init_app()

        cThisApp.strTitle = Application.ProductName & " V" & Application.ProductVersion
        cThisApp.strCompany = "VELSAVIO"
        cThisApp.strApplication = Application.ProductName

        ' The INI file and the Logs folder are both built under this folder, so it is created
        ' first when missing.
        cThisApp.strAppDataPath = getAppDataPath()
        Debug.Print("Path Common ApplicationData= " & cThisApp.strAppDataPath)


        '=====================================================================================
        If Not IO.Directory.Exists(cThisApp.strAppDataPath) Then
            Debug.Print("App data folder not found (" & cThisApp.strAppDataPath & ").")
            IO.Directory.CreateDirectory(cThisApp.strAppDataPath)
        End If

        '=====================================================================================

        cThisApp.strIniFilePath = cThisApp.strAppDataPath & "\" & Application.ProductName & ".ini"
        Debug.Print("Path INI file = " & cThisApp.strIniFilePath)

        '=====================================================================================
        ' for logging
        cThisApp.strLogFileFolder = cThisApp.strAppDataPath & "\" & "Logs"
        ' Created before any logging, because Log writes into this folder; when it is missing,
        ' writes fail and the text only collects in the log buffer.
        If Not IO.Directory.Exists(cThisApp.strLogFileFolder) Then
            IO.Directory.CreateDirectory(cThisApp.strLogFileFolder)
        End If
        ' Only a starting value: IniRead below replaces it with the INI value or, when the key is
        ' absent, with APP_LOGGING_RETENTION_DAYS, so 100 days, not 30, applies on a fresh
        ' install.
        cThisApp.LogfileRetentionDays = 30

        ' The ranges are set before IniRead, and IniRead itself does not clamp the zoom or expiry
        ' values it loads to them.
        frmConfig.nudZoomMax.Minimum = 9
        frmConfig.nudZoomMax.Maximum = 17

        frmConfig.nudZoomMin.Minimum = 4
        frmConfig.nudZoomMin.Maximum = 16

        frmConfig.nudTileExpiryDays.Minimum = 7
        frmConfig.nudTileExpiryDays.Maximum = 1000

        ' Must come before purge_old_logfiles, because it loads the retention period and the
        ' detailed-logging flag that the purge uses.
        IniRead()

        purge_old_logfiles()


        Debug.Print("Language list : " & m_Lang.LanguageList)
        ' make the language menu
        Dim LanguageNames() As String

        ' Comma-separated list: for example "en,nl" gives two names and so two menu items.
        LanguageNames = Microsoft.VisualBasic.Strings.Split(m_Lang.LanguageList, ",")

        ' build the menu
        Dim MyMenuItem As ToolStripMenuItem
        For Each Lang As String In LanguageNames

            Debug.Print("Lang : " & Lang & ".")
            ' Name and Text both hold the language name; the check-mark loops match on Name, while
            ' the click handler reads Text.
            MyMenuItem = New ToolStripMenuItem With {
                .Text = Lang,
                .Name = Lang
            }


            ' add event handler
            For Each SubItem As System.Windows.Forms.ToolStripMenuItem In frmConfig.OptionsToolStripMenuItem.DropDownItems


                ' The item is attached only under the Options entry with this name, and its
                ' handler is added at the same point, so an item that finds no such entry stays
                ' detached and unhandled.
                If SubItem.Name = "LanguageToolStripMenuItem" Then
                    SubItem.DropDownItems.Add(MyMenuItem)
                    AddHandler MyMenuItem.Click, AddressOf MyMenuItems_Click
                End If


            Next
        Next


        ' Runs after the menu exists, so that the loop below can mark the restored language.
        IniReadLanguage()

        For Each SubItem2 As System.Windows.Forms.ToolStripMenuItem In frmConfig.LanguageToolStripMenuItem.DropDownItems


            ' Exact comparison, so only the item whose name equals the chosen language is checked.
            If SubItem2.Name = m_Lang.language Then
                SubItem2.CheckState = CheckState.Checked
            Else
                SubItem2.CheckState = CheckState.Unchecked
            End If

        Next

        Debug.Print("translators : " & vbNewLine & m_Lang.translators)

        ' now the language files are in place, start translation
        m_Lang.translate_start()

        do_translate()

    End Sub

    ''' <summary>
    ''' Handles every language item: the clicked item's Text becomes the new language, is saved to
    ''' the INI file, and the check marks and form texts are refreshed.
    ''' </summary>
    Private Sub MyMenuItems_Click(ByVal sender As Object, ByVal e As System.EventArgs)
        Dim ClickedItem As ToolStripMenuItem
        ClickedItem = CType(sender, ToolStripMenuItem)
        Debug.Print("Menu item : " & ClickedItem.Text)
        Select Case ClickedItem.Text
            Case "Menu1"
                MessageBox.Show("Menu1 was clicked")

            Case "Menu2"
                MessageBox.Show("Menu2 was clicked")

        End Select

        ' selected language is in m_lang.language default .\language\def\en.txt

        m_Lang.language = ClickedItem.Text

        ' Saved before translating again, so the choice is kept even when translation reports
        ' errors.
        IniWriteLanguage()

        ' Clears every item first, so that exactly one stays checked after the next line.
        For Each SubItem2 As System.Windows.Forms.ToolStripMenuItem In frmConfig.LanguageToolStripMenuItem.DropDownItems
            SubItem2.CheckState = CheckState.Unchecked
        Next

        ClickedItem.CheckState = CheckState.Checked
        do_translate()

    End Sub
    ''' <summary>
    ''' Sets each translatable caption on frmConfig through m_Lang.translate, using either the
    ''' English caption or a MENU code as key, then has the form rebuild its explanation texts. Any
    ''' translation errors are reported once at the end. The language items are not retitled here,
    ''' so their Text stays equal to their language name.
    ''' </summary>
    Public Sub do_translate()
        Debug.Print("translators : " & vbNewLine & m_Lang.translators)


        ' setting texts
        With frmConfig

            .lblFormTitle.Text = m_Lang.translate("Configure OSM_Maptool", "4")

            .GroupBox1.Text = m_Lang.translate("Local OSM Tile store")
            .GroupBox2.Text = m_Lang.translate("OSM Tile server settings")
            .GroupBox3.Text = m_Lang.translate("Logging and Debug info")

            .lblLocalOSMFolder.Text = m_Lang.translate("Local OSM tile folder")


            .chkAllowMixed.Text = m_Lang.translate("Allow Mixed format")
            .chkPreferLeadingZero.Text = m_Lang.translate("Leading Zero preferred")

            .lblTileExpiryDays.Text = m_Lang.translate("Tile expiry (days)")
            .chkDownloadExpiredTiles.Text = m_Lang.translate("Download expired tiles")
            .chkDownloadTiles.Text = m_Lang.translate("Download tiles")

            .FileToolStripMenuItem.Text = m_Lang.translate("MENU0100")
            .ExitToolStripMenuItem.Text = m_Lang.translate("MENU0102")


            .OptionsToolStripMenuItem.Text = m_Lang.translate("MENU0200")

            .AboutToolStripMenuItem.Text = m_Lang.translate("MENU0301")
            .UserManualPDFToolStripMenuItem.Text = m_Lang.translate("MENU0302")

            .ProblemsolvinginformationToolStripMenuItem.Text = m_Lang.translate("MENU0304")

            .CheckForUpdateToolStripMenuItem.Text = m_Lang.translate("MENU0307")

            .lblOSMUsagePolicy.Text = m_Lang.translate("OSM Usage Policy")
            .btnRestoreDefaults.Text = m_Lang.translate("Restore Defaults")
            .btnSaveSettings.Text = m_Lang.translate("Save Settings")

            .chkDetailedLogging.Text = m_Lang.translate("Detailed logging")
            .chkDebug.Text = m_Lang.translate("Debug info on map")

        End With
        ' Rebuilt on every translation pass, after the captions above have been set.
        frmConfig.ExplainFolderFormat()
        frmConfig.ExplainTileServerSettings()
        frmConfig.ExplainLogfileSettings()

        ' One message per pass, naming the language and the m_Lang log file that holds the
        ' details.
        If m_Lang.translate_errors > 0 Then
            MsgBox("There are " & CStr(m_Lang.translate_errors) & _
                   " translation errors, language is " & m_Lang.language & vbNewLine & _
                   "please see for detail file " & m_Lang.logfilename, MsgBoxStyle.Information, Application.ProductName)
        End If
    End Sub

    ''' <summary>
    ''' Stores only the language name, under the same Language/LastUsed key that IniReadLanguage
    ''' reads.
    ''' </summary>
    Public Sub IniWriteLanguage()
        Dim oIniFile As New IniFile(cThisApp.strIniFilePath)

        Dim INI_Section As String = "Language"

        oIniFile.WriteString(INI_Section, "LastUsed", m_Lang.language)

    End Sub
    Public Sub IniReadLanguage()
        Dim oIniFile As New IniFile(cThisApp.strIniFilePath)
        Dim OneLanguage As String
        Dim LanguageNames() As String
        Dim langFound As String = ""
        '------------------------------------------------------------------------------------
        ' get the settings

        Dim INI_Section As String = "Language"

        ' Empty when the key is absent; langFound then stays empty, so the default language is
        ' used below.
        Dim langfromini As String = oIniFile.GetString(INI_Section, "LastUsed", "")

        '   now validate if a language file is available
        '
        '   find all *.txt in the language folder
        '   .\language\<lang>.txt


        LanguageNames = Microsoft.VisualBasic.Strings.Split(m_Lang.LanguageList, ",")

        ' Accepts the stored name only if it is still in the current list: LastUsed=nl with the
        ' list "en,nl" selects nl, while LastUsed=de falls back to DefaultLanguage.
        For Each OneLanguage In LanguageNames
            If OneLanguage = langfromini Then
                langFound = OneLanguage
                Exit For
            End If
        Next

        If langFound <> "" Then
            m_Lang.language = langFound

        Else
            ' not found, use the default 
            m_Lang.language = m_Lang.DefaultLanguage
        End If


    End Sub

    ''' <summary>
    ''' Loads each setting with a fallback default for a missing key, and copies the two App flags
    ''' into the form's check boxes so that the form opens showing the stored state.
    ''' </summary>
    Public Sub IniRead()

        Dim oIniFile As New IniFile(cThisApp.strIniFilePath)
        Dim INI_Section As String = "OpenStreetMap"

        OSM_settings.OSM_URL = oIniFile.GetString(INI_Section, "OSM_URL", OSM_TILE_SERVER)
        OSM_settings.OSM_LocalPath = oIniFile.GetString(INI_Section, "OSM_LocalPath", OSM_TILE_ROOTDIR)

        OSM_settings.Allow_Mixed = oIniFile.GetBoolean(INI_Section, "FolderAllowMixedFormat", False)
        OSM_settings.Prefer_LeadingZero = oIniFile.GetBoolean(INI_Section, "PreferLeadingZeroFolderFormat", False)


        OSM_settings.max_zoom = oIniFile.GetInteger(INI_Section, "Max_Zoom", OSM_ZOOM_MAX)
        OSM_settings.min_zoom = oIniFile.GetInteger(INI_Section, "Min_Zoom", OSM_ZOOM_MIN)
        OSM_settings.expiration_days = oIniFile.GetInteger(INI_Section, "Expiration_days", OSM_RETENTION_DAYS)

        OSM_settings.download_expired_tiles = oIniFile.GetBoolean(INI_Section, "DownloadExpiredTiles", True)
        OSM_settings.download_tiles = oIniFile.GetBoolean(INI_Section, "DownloadTiles", True)


        INI_Section = "App"
        cThisApp.blnDebug = oIniFile.GetBoolean(INI_Section, "Debug", False)
        frmConfig.chkDebug.Checked = cThisApp.blnDebug
        cThisApp.DetailedLogging = oIniFile.GetBoolean(INI_Section, "DetailedLogging", False)
        frmConfig.chkDetailedLogging.Checked = cThisApp.DetailedLogging
        ' Replaces the starting value of 30 set in init_app.
        cThisApp.LogfileRetentionDays = oIniFile.GetInteger(INI_Section, "LogfileRetention_days", APP_LOGGING_RETENTION_DAYS)


    End Sub
    ''' <summary>
    ''' Writes the same sections and keys that IniRead uses; a key renamed in only one of the two
    ''' routines makes that value fall back to its default at the next start.
    ''' </summary>
    Public Sub IniWrite()
        ' set the info when validated
        Dim oIniFile As New IniFile(cThisApp.strIniFilePath)
        Dim INI_Section As String = "OpenStreetMap"


        oIniFile.WriteString(INI_Section, "OSM_URL", OSM_settings.OSM_URL)
        oIniFile.WriteString(INI_Section, "OSM_LocalPath", OSM_settings.OSM_LocalPath)

        oIniFile.WriteInteger(INI_Section, "Max_Zoom", OSM_settings.max_zoom)
        oIniFile.WriteInteger(INI_Section, "Min_Zoom", OSM_settings.min_zoom)
        oIniFile.WriteInteger(INI_Section, "Expiration_days", OSM_settings.expiration_days)

        oIniFile.WriteBoolean(INI_Section, "DownloadExpiredTiles", OSM_settings.download_expired_tiles)
        oIniFile.WriteBoolean(INI_Section, "DownloadTiles", OSM_settings.download_tiles)

        oIniFile.WriteBoolean(INI_Section, "FolderAllowMixedFormat", OSM_settings.Allow_Mixed)
        oIniFile.WriteBoolean(INI_Section, "PreferLeadingZeroFolderFormat", OSM_settings.Prefer_LeadingZero)

        INI_Section = "App"
        oIniFile.WriteBoolean(INI_Section, "Debug", cThisApp.blnDebug)
        oIniFile.WriteBoolean(INI_Section, "DetailedLogging", cThisApp.DetailedLogging)
        oIniFile.WriteInteger(INI_Section, "LogfileRetention_days", cThisApp.LogfileRetentionDays)

    End Sub
#End Region


    ''' <summary>
    ''' Returns the all-users application data folder with its last path segment removed:
    ''' "C:\Data\A\B\C" becomes "C:\Data\A\B".
    ''' </summary>
    Public Function getAppDataPath() As String
        Dim strPath As String
        Dim strApp As String

        ' needed for configuration files
        strApp = My.Computer.FileSystem.SpecialDirectories.ProgramFiles & "\" & Application.CompanyName & "\" & Application.ProductName


        strPath = My.Computer.FileSystem.SpecialDirectories.AllUsersApplicationData
        strPath = strPath.Substring(0, strPath.LastIndexOfAny("\/".ToCharArray()))
        Return strPath

    End Function
    ''' <summary>
    ''' Help text whose example joins its parameters with the same "&amp;" separator that
    ''' validate_commandline splits on.
    ''' </summary>
    Public Function usage() As String


        Dim strSeparator As String = "&"
        Dim strExample As String = "UIView32Mapserver" & _
            strSeparator & "version=2.0.1" & _
            strSeparator & "filename=c:\temp\b.gif" & _
            strSeparator & "width=600" & _
            strSeparator & "height=400" & _
            strSeparator & "lat1=52.0" & _
            strSeparator & "lon1=4" & _
            strSeparator & "lat2=51.5" & _
            strSeparator & "lon2=5.0"


        Return "Usage:" & vbNewLine & _
        cThisApp.strApplication & "<client-app> <param1=value> <param2=value> ..." & vbNewLine & vbNewLine & _
        "Example:" & vbNewLine & strExample

    End Function

    ''' <summary>
    ''' Each parsed value has a _present flag that is set only after the value converts; for
    ''' filename, only when its folder exists.
    ''' </summary>
    Structure commandline_struct
        Dim version As String
        Dim filename As String
        Dim filename_map As String
        Dim filename_inf As String
        Dim filename_present As Boolean
        Dim width As Integer
        Dim width_present As Boolean
        Dim height As Integer
        Dim height_present As Boolean
        Dim lat1 As Double
        Dim lat1_present As Boolean
        Dim lon1 As Double
        Dim lon1_present As Boolean
        Dim lat2 As Double
        Dim lat2_present As Boolean
        Dim lon2 As Double
        Dim lon2_present As Boolean
        Dim magnify As Integer
        Dim magnify_present As Boolean
    End Structure
    ''' <summary>
    ''' Module-level, so values from one call stay until a later call overwrites them.
    ''' </summary>
    Dim commandline As commandline_struct
    Public Function validate_commandline() As Boolean
        Dim strErrors As String


        Dim strSeparator As String = "&"


        ' Command returns the arguments after the program name; the whole text is split on "&", so
        ' a value that contains "&" is cut in two.
        Dim strCommand As String = Command()
        Dim Parameters() As String
        Parameters = strCommand.Split(strSeparator.ToCharArray())
        strErrors = ""
        ' the command line with parameters ( + myapp.exe ) including commas or quotes
        ModLogging.Log(" command string = " & strCommand, "I", 1)


        ' An empty command line returns False at once, without a message.
        If strCommand = "" Then Return False

        ' Token 0 names the client application and is compared in upper case, so any letter case
        ' is accepted.
        Select Case UCase(Parameters(0))

            ' The return value starts as True here; each later error sets it to False, so the
            ' parameter loop can only lower it.
            Case UCase("UIView32mapserver")
                ' we do have to handle this one
                validate_commandline = True


            Case Else
                ModLogging.Log("Unknown client app , got  : " & strCommand, "E", 1)

                MsgBox("Unknown client app , got  : " & strCommand & vbNewLine & usage(), MsgBoxStyle.Critical, cThisApp.strApplication & " commandline error(s)")

                Return False

        End Select

        ' Ten tokens means the client name plus nine name=value pairs. A wrong count ends the
        ' whole program with End after the message, instead of returning to the caller.
        If Parameters.Count <> 10 Then
            ModLogging.Log("Missing parameter(s) , got this : " & strCommand & " please be sure you run the latest version of the UIView32 mapserver", "E", 1)

            MsgBox("missing parameter(s) , got this : " & vbNewLine & strCommand & _
                   vbNewLine & vbNewLine & _
                   usage() & _
                   vbNewLine & vbNewLine & _
                   " please be sure you run the latest version of the UIView32 mapserver", MsgBoxStyle.Critical, cThisApp.strApplication & " commandline error(s)")
            End

        End If

        ' VB array bounds are upper indexes, so these hold Count+1 slots; slot 0 belongs to the
        ' client name and stays empty.
        Dim paramname(Parameters.Count) As String
        Dim paramvalue(Parameters.Count) As String

        For I = 1 To Parameters.Count - 1
            Dim index As Integer
            ' Only the first "=" splits the token: for "width=600" InStr gives 6, so the name is
            ' "width" and the value "600"; any later "=" stays in the value.
            index = InStr(Parameters(I), "=")
            If index > 0 Then
                paramvalue(I) = Mid(Parameters(I), index + 1)
                paramname(I) = Mid(Parameters(I), 1, index - 1)
                ModLogging.Log("arg " & CStr(I) & " : " & paramname(I) & " = " & paramvalue(I), "I", 3)

                Try
                ' A repeated parameter overwrites the earlier value.
                Select Case paramname(I)
                    Case "version"
                        commandline.version = paramvalue(I)

                    Case "filename"
                        commandline.filename = paramvalue(I)
                        ' The output paths are built only when the folder exists: c:\temp\b.gif
                        ' gives c:\temp\b.gif for the map and c:\temp\b.inf for the info file,
                        ' replacing whatever extension was given.
                        If IO.Directory.Exists(IO.Path.GetDirectoryName(commandline.filename)) Then
                            commandline.filename_map = IO.Path.GetDirectoryName(commandline.filename) & "\" & IO.Path.GetFileNameWithoutExtension(commandline.filename) & ".gif"

                            commandline.filename_inf = IO.Path.GetDirectoryName(commandline.filename) & "\" & IO.Path.GetFileNameWithoutExtension(commandline.filename) & ".inf"

                            commandline.filename_present = True
                        Else
                            strErrors = strErrors & "Parameter filename : Folder " & IO.Path.GetDirectoryName(commandline.filename) & " does not exist."
                            validate_commandline = False
                        End If

                    Case "width"
                        ' An empty or non-numeric value makes this conversion throw, and is reported
                        ' as a command line error.
                        commandline.width = CType(paramvalue(I), Integer)
                        commandline.width_present = True

                    Case "height"
                        commandline.height = CType(paramvalue(I), Integer)
                        commandline.height_present = True

                    Case "lat1"
                        ' The decimal separator is a dot, whatever the regional settings: "52.0"
                        ' reads as fifty-two.
                        commandline.lat1 = Double.Parse(paramvalue(I), Globalization.CultureInfo.InvariantCulture)
                        commandline.lat1_present = True

                    Case "lon1"
                        commandline.lon1 = Double.Parse(paramvalue(I), Globalization.CultureInfo.InvariantCulture)
                        commandline.lon1_present = True

                    Case "lat2"
                        commandline.lat2 = Double.Parse(paramvalue(I), Globalization.CultureInfo.InvariantCulture)
                        commandline.lat2_present = True

                    Case "lon2"
                        commandline.lon2 = Double.Parse(paramvalue(I), Globalization.CultureInfo.InvariantCulture)
                        commandline.lon2_present = True

                    Case "magnify"
                        ' Same conversion rules as width.
                        commandline.magnify = CType(paramvalue(I), Integer)
                        commandline.magnify_present = True

                    ' Unknown names are added to the error text instead of stopping the loop, so a
                    ' single run reports all of them.
                    Case Else
                        strErrors = strErrors & " unknown parameter " & paramname(I)
                        validate_commandline = False

                End Select
                Catch ex As Exception
                    ' An empty value is reported below.
                    If paramvalue(I) <> "" Then strErrors = strErrors & " invalid value for parameter " & paramname(I)
                    validate_commandline = False
                End Try

                ' Runs for every token, including a name such as version whose empty value
                ' converts without an error.
                If paramvalue(I) = "" Then
                    strErrors = strErrors & " missing value for parameter " & paramname(I)
                    validate_commandline = False
                Else

                End If
            Else    ' no = 
                ' Counted as a missing value, which keeps the result False and leads to the error
                ' branch below.
                strErrors = strErrors & " missing value for parameter " & paramname(I)
                validate_commandline = False
            End If

        Next

        ' True only when the client name matched and every token passed.
        If validate_commandline Then


            ' the command line is ok, start processing

            ' get a tileserver

            ' get the tiles

            ' stitch them together 

            ' cut a part

            ' save a part
            ' UIView32_Map takes longitude before latitude for each corner. UIView32_INF below
            ' takes latitude first.
            UIView32_Map(commandline.version, _
                         commandline.filename_map, _
                         commandline.width, commandline.height, _
                         commandline.lon1, commandline.lat1, _
                         commandline.lon2, commandline.lat2, commandline.magnify)

            ' Written after the map, to the .inf path derived from the same filename parameter,
            ' with a fixed description text.
            UIView32_INF(commandline.filename_inf, _
                         "_VELSAVIOSvr, UIview32 MapServer", _
                         commandline.lat1, commandline.lon1, commandline.lat2, commandline.lon2)
            Return True


        Else
            ' All errors appear in one dialog, joined in the order they were found and followed by
            ' the usage text.
            If strErrors <> "" Then
                ModLogging.Log("Commandline Error : " & strErrors, "E", 1)

                MsgBox(strErrors & vbNewLine & usage(), MsgBoxStyle.Critical, cThisApp.strApplication & " commandline error(s)")
            Else
                ' Covers a False result with no collected error text.
                ModLogging.Log("Missing parameter value : " & strErrors, "E", 1)

                MsgBox("missing arguments. " & vbNewLine & usage(), MsgBoxStyle.Critical, cThisApp.strApplication & " commandline error(s)")
            End If
            Return True
        End If

    End Function

End Module
