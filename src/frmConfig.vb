' Edits the shared OSM_settings and cThisApp values and writes them to the configuration file
' through IniWrite. On load the form copies those values into its controls and then fills three
' read-only explanation boxes. Each control's change handler writes its value straight back into
' the shared settings and refreshes the matching explanation, so the in-memory settings follow the
' form as the user edits. The values reach the file only when IniWrite runs: on the save button,
' after choosing a folder, after restoring defaults, on the Exit menu and when the form closes.
' Menu items also open other forms, the log folder and the manual, and start update checks on
' background threads.
Imports OSM_Maptool.mod_AppConfig
Imports OSM_Maptool.Module1

Public Class frmConfig
    ''' <summary>
    ''' Saves the settings first, then End stops the whole application, so closing this window quits
    ''' the program instead of just hiding the form.
    ''' </summary>
    Private Sub frmConfig_FormClosing(ByVal sender As System.Object, ByVal e As System.Windows.Forms.FormClosingEventArgs) Handles Me.FormClosing
        IniWrite()

        End
    End Sub

    Private Sub frmConfig_Load(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles MyBase.Load
        Me.Text = cThisApp.strTitle

        Me.BringToFront()
        Me.SetTopLevel(True)

        CenterToScreen()
        Me.Show()
        ' Order matters here: the controls are filled from the settings before the three Explain
        ' methods build their texts from those same settings. Assigning control values can also
        ' raise the change handlers, which write the same values back and refresh the
        ' explanations.
        Config_Load_Values()
        ExplainFolderFormat()
        ExplainTileServerSettings()
        ExplainLogfileSettings()

    End Sub

    Private Sub nudZoomMax_ValueChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles nudZoomMax.ValueChanged
        ' Convert.ToInt32 rounds the spinner's Decimal value to a whole number. The new maximum
        ' zoom takes effect in memory at once and reaches the file only when IniWrite next runs.
        OSM_settings.max_zoom = Convert.ToInt32(nudZoomMax.Value)

        ExplainTileServerSettings()

    End Sub

    Private Sub btnSelectOSMfolder_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnSelectOSMfolder.Click
        Dim strFolder As String

        ' The dialog opens at the current tile folder, so cancelling leaves the path as it was.
        FolderBrowserDialog1.SelectedPath = OSM_settings.OSM_LocalPath

        If FolderBrowserDialog1.ShowDialog() = DialogResult.OK Then
            strFolder = FolderBrowserDialog1.SelectedPath
            ' Assigning the text raises txtLocalOSMFolder_TextChanged, which also stores the path
            ' and colours the box by the writability check.
            txtLocalOSMFolder.Text = strFolder
            OSM_settings.OSM_LocalPath = strFolder
        End If
        ' Runs even when the dialog is cancelled, saving whatever settings are currently in
        ' memory.
        IniWrite()

    End Sub

    Private Sub LinkLabel1_LinkClicked(ByVal sender As System.Object, ByVal e As System.Windows.Forms.LinkLabelLinkClickedEventArgs) Handles LinkLabel1.LinkClicked
        ' Process.Start passes the link text to the shell, which opens it with the default handler
        ' for that kind of address.
        Process.Start(LinkLabel1.Text)

    End Sub

    Private Sub nudZoomMin_ValueChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles nudZoomMin.ValueChanged
        OSM_settings.min_zoom = Convert.ToInt32(nudZoomMin.Value)

        ExplainTileServerSettings()
    End Sub

    Private Sub nudTileExpiryDays_ValueChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles nudTileExpiryDays.ValueChanged
        OSM_settings.expiration_days = Convert.ToInt32(nudTileExpiryDays.Value)

        ExplainTileServerSettings()
    End Sub

    Private Sub ExitToolStripMenuItem_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles ExitToolStripMenuItem.Click
        IniWrite()
        End

    End Sub

    ''' <summary>
    ''' Runs on every change to the text, including each typed character and assignments from code,
    ''' so the stored path and the colour check follow partial paths as they are typed.
    ''' </summary>
    Private Sub txtLocalOSMFolder_TextChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles txtLocalOSMFolder.TextChanged
        OSM_settings.OSM_LocalPath = txtLocalOSMFolder.Text

        If My.Computer.FileSystem.DirectoryExists(OSM_settings.OSM_LocalPath) = True Then

            Dim sFolderWriteable As String = TestFolderWriteable(OSM_settings.OSM_LocalPath)
            ' Only the exact return text "Folder checked OK" counts as success and turns the box
            ' green. Any other text from TestFolderWriteable is shown as the status on a red
            ' background.
            Select Case sFolderWriteable
                Case "Folder checked OK"
                    txtLocalOSMFolder.BackColor = Color.LightGreen
                    lblTileFolderStatus.Text = sFolderWriteable
                Case Else
                    txtLocalOSMFolder.BackColor = Color.OrangeRed
                    lblTileFolderStatus.Text = sFolderWriteable
            End Select

        Else
            ' Reached for any path that is not an existing directory, for example an empty or
            ' half-typed path.
            txtLocalOSMFolder.BackColor = Color.OrangeRed
            lblTileFolderStatus.Text = "This is not a folder...."

        End If

    End Sub

    Private Sub chkDownloadExpiredTiles_CheckedChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles chkDownloadExpiredTiles.CheckedChanged
        OSM_settings.download_expired_tiles = chkDownloadExpiredTiles.Checked
        ExplainTileServerSettings()

    End Sub

    Private Sub chkDownloadTiles_CheckedChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles chkDownloadTiles.CheckedChanged
        OSM_settings.download_tiles = chkDownloadTiles.Checked

        ExplainTileServerSettings()

    End Sub

    Private Sub OpenLogfileFolderToolStripMenuItem_Click(ByVal sender As System.Object, ByVal e As System.EventArgs)
        Try
            System.Diagnostics.Process.Start("explorer.exe", cThisApp.strLogFileFolder)
        Catch ex As Exception
            MsgBox("Can not open the logfile folder" & vbCrLf & cThisApp.strLogFileFolder, MsgBoxStyle.Critical, cThisApp.strTitle & " , Error")
        End Try
    End Sub

    Private Sub ProblemsolvinginformationToolStripMenuItem_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles ProblemsolvinginformationToolStripMenuItem.Click
        Dim strText As String
        strText = "Operating System = " & GetOSName() & ", Version " & GetOSVersion()
        strText = strText & vbCrLf & "Program Path = " & Application.StartupPath
        strText = strText & vbCrLf & "App Data Path = " & cThisApp.strAppDataPath

        strText = strText & vbCrLf & "Configuration file = " & cThisApp.strIniFilePath

        MsgBox(strText, MsgBoxStyle.MsgBoxSetForeground, cThisApp.strTitle & " Problemsolvinginformation")

    End Sub

    Private Sub nudMapOpacity_ValueChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles nudMapOpacity.ValueChanged
        OSM_settings.MapOpacity = Convert.ToInt32(nudMapOpacity.Value)

    End Sub

    Private Sub SaveSettingsToolStripMenuItem_Click(ByVal sender As System.Object, ByVal e As System.EventArgs)
        IniWrite()

    End Sub

    Private Sub AboutToolStripMenuItem_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles AboutToolStripMenuItem.Click
        AboutBox1.Show()

    End Sub

    Private Sub txtOSMTileServer_TextChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles txtOSMTileServer.TextChanged
        ' The server address is stored without refreshing any explanation text, because none of
        ' the explanations shows it.
        OSM_settings.OSM_URL = txtOSMTileServer.Text

    End Sub

    Private Sub Timer1_Tick(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Timer1.Tick
        Debug.Print(" checking for update")
        ' The update check runs on its own thread so the form stays responsive. Disabling the
        ' timer after the first tick makes this a one-time check unless the timer is enabled
        ' again.
        Dim cu As New Threading.Thread(AddressOf check4update)
        cu.Name = cThisApp.strTitle & " CheckUpdate"
        cu.Start()
        Timer1.Enabled = False

    End Sub

    Private Sub btnSaveSettings_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnSaveSettings.Click
        IniWrite()

    End Sub

    Private Sub chkAllowMixed_CheckedChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles chkAllowMixed.CheckedChanged
        OSM_settings.Allow_Mixed = chkAllowMixed.Checked
        ExplainFolderFormat()

    End Sub

    Private Sub chkPreferLeadingZero_CheckedChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles chkPreferLeadingZero.CheckedChanged
        OSM_settings.Prefer_LeadingZero = chkPreferLeadingZero.Checked
        ExplainFolderFormat()

    End Sub

    Private Sub nudLogFileRetentionDays_ValueChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles nudLogFileRetentionDays.ValueChanged
        cThisApp.LogfileRetentionDays = Convert.ToInt32(nudLogFileRetentionDays.Value)
        ExplainLogfileSettings()

    End Sub

    Private Sub chkDetailedLogging_CheckedChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles chkDetailedLogging.CheckedChanged
        cThisApp.DetailedLogging = chkDetailedLogging.Checked
        ExplainLogfileSettings()

    End Sub

    Private Sub chkDebug_CheckedChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles chkDebug.CheckedChanged
        cThisApp.blnDebug = chkDebug.Checked
        ExplainLogfileSettings()

    End Sub

    Private Sub btnOpenLogfileFolder_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnOpenLogfileFolder.Click
        Try
            System.Diagnostics.Process.Start("explorer.exe", """" & cThisApp.strLogFileFolder & """")
        Catch ex As Exception
            MsgBox("Can not open the logfile folder : " & cThisApp.strLogFileFolder & vbCrLf & ex.Message, MsgBoxStyle.Critical, cThisApp.strTitle & " , Error")
        End Try

    End Sub

    Private Sub UserManualPDFToolStripMenuItem_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles UserManualPDFToolStripMenuItem.Click
        ' For example, with StartupPath C:\Prog and ProductName X, the English path becomes
        ' C:\Prog\X_usermanual.pdf.
        Dim strPdfPath_NL As String = (Application.StartupPath & "\" & Application.ProductName) & "_gebruikersHandleiding.pdf"
        Dim strPdfPath_en As String = (Application.StartupPath & "\" & Application.ProductName) & "_usermanual.pdf"
        ' Only the exact language name "Nederlands" selects the Dutch manual. Every other language
        ' gets the English one.
        If m_Lang.language = "Nederlands" Then
            Try
                ' Process.Start opens the PDF with its associated viewer. A missing file or a
                ' missing viewer raises an exception, which becomes an information message.
                Diagnostics.Process.Start(strPdfPath_NL)
            Catch ex As Exception
                MsgBox("Gebruiker handleiding niet gevonden" & vbCrLf & ex.Message, MsgBoxStyle.Information, cThisApp.strTitle)
            End Try
        Else
            Try
                Diagnostics.Process.Start(strPdfPath_en)
            Catch ex As Exception
                MsgBox("User Manual not found" & vbCrLf & ex.Message, MsgBoxStyle.Information, cThisApp.strTitle)
            End Try

        End If
    End Sub


    Private Sub btnRestoreDefaults_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnRestoreDefaults.Click
        Dim strText As String = "This will restore all default values used in this form" & vbCrLf & "Use this option in case of errors" & vbCrLf & vbCrLf & "Are you sure ?"
        Dim strTitle As String = cThisApp.strTitle & ", restore defaults"
        ' Answering No leaves every setting untouched.
        Select Case MsgBox(strText, MsgBoxStyle.YesNo, strTitle)
            Case MsgBoxResult.Yes
                ' Only the values assigned here are reset, to the module constants and fixed
                ' literals. Allow_Mixed and MapOpacity keep their current values.
                OSM_settings.download_expired_tiles = True
                OSM_settings.download_tiles = True
                OSM_settings.expiration_days = OSM_RETENTION_DAYS
                OSM_settings.max_zoom = OSM_ZOOM_MAX
                OSM_settings.min_zoom = OSM_ZOOM_MIN
                OSM_settings.OSM_LocalPath = OSM_TILE_ROOTDIR
                OSM_settings.OSM_URL = OSM_TILE_SERVER
                OSM_settings.Prefer_LeadingZero = False

                cThisApp.LogfileRetentionDays = 30
                cThisApp.DetailedLogging = False
                cThisApp.blnDebug = False

                ' The defaults are written to the file first. Config_Load_Values then pushes them
                ' into the controls, and the controls' change handlers refresh the explanation
                ' texts.
                IniWrite()
                Config_Load_Values()

            Case MsgBoxResult.No

        End Select


    End Sub

    Sub ExplainFolderFormat()

        ' Picks one of four texts from the two flags. For example, Allow_Mixed True with
        ' Prefer_LeadingZero False selects "Mixed format, no leading zero preferred". The
        ' read-only styling is reapplied on every call.
        With Me.txtFolderFormatExplained
            If OSM_settings.Allow_Mixed Then
                If OSM_settings.Prefer_LeadingZero Then
                    .Text = m_Lang("Mixed format, preferred leading zero", "", "")
                Else
                    .Text = m_Lang("Mixed format, no leading zero preferred", "", "")
                End If
            Else
                If OSM_settings.Prefer_LeadingZero Then
                    .Text = m_Lang("Single format, preferred leading zero", "", "")
                Else
                    .Text = m_Lang("Single format, no leading zero preferred", "", "")
                End If

            End If
            .ScrollBars = ScrollBars.None
            .ForeColor = Color.Black
            .BackColor = Color.NavajoWhite
            .ReadOnly = True

        End With
    End Sub

    Sub ExplainTileServerSettings()

        With Me.txtZoomLevelsExplained
            ' Builds three lines: the zoom range, with max and min passed as the two values; a
            ' line about downloading missing tiles; and a line about expired tiles that carries
            ' expiration_days. Each tile-setting handler calls this method again.
            .Text = m_Lang("Explain Tile server settings", OSM_settings.max_zoom, OSM_settings.min_zoom)
            If OSM_settings.download_tiles Then
                .Text = .Text & vbCrLf & m_Lang("Missing tiles will be downloaded", "", "")
            Else
                .Text = .Text & vbCrLf & m_Lang("Missing tiles will NOT be downloaded", "", "")
            End If
            If OSM_settings.download_expired_tiles Then
                .Text = .Text & vbCrLf & m_Lang("Expired tiles will be downloaded", OSM_settings.expiration_days, "")
            Else
                .Text = .Text & vbCrLf & m_Lang("Expired tiles will be NOT downloaded", OSM_settings.expiration_days, "")

            End If

            .ScrollBars = ScrollBars.None
            .ForeColor = Color.Black
            .BackColor = Color.NavajoWhite
            .ReadOnly = True

        End With
    End Sub

    Sub ExplainLogfileSettings()
        With Me.txtLogfilesExplained
            .ScrollBars = ScrollBars.None
            .ForeColor = Color.Black
            .BackColor = Color.NavajoWhite
            .ReadOnly = True
            ' The text depends only on LogfileRetentionDays, so calls from the detailed-logging
            ' and debug handlers rebuild the same text.
            .Text = m_Lang("Explain Logfile", cThisApp.LogfileRetentionDays, "")

        End With

    End Sub

    Sub Config_Load_Values()

        ' Assigning these texts raises their TextChanged handlers, so the folder check and the
        ' tile-server store both run during loading.
        txtLocalOSMFolder.Text = OSM_settings.OSM_LocalPath
        txtOSMTileServer.Text = OSM_settings.OSM_URL

        chkAllowMixed.Checked = OSM_settings.Allow_Mixed
        chkPreferLeadingZero.Checked = OSM_settings.Prefer_LeadingZero
        ' A NumericUpDown throws ArgumentOutOfRangeException when Value falls outside Minimum to
        ' Maximum. Zoom, opacity and retention values from the file must therefore lie within the
        ' ranges set on the controls.
        nudZoomMax.Value = OSM_settings.max_zoom
        nudZoomMin.Value = OSM_settings.min_zoom
        ' For example, an expiration_days of 400 against a Maximum of 365 raises the Maximum to
        ' 400 before Value is set. Only the Maximum is widened, and the Minimum is never lowered.
        If OSM_settings.expiration_days > nudTileExpiryDays.Maximum Then nudTileExpiryDays.Maximum = OSM_settings.expiration_days
        nudTileExpiryDays.Value = OSM_settings.expiration_days
        chkDownloadExpiredTiles.Checked = OSM_settings.download_expired_tiles
        chkDownloadTiles.Checked = OSM_settings.download_tiles
        nudMapOpacity.Value = OSM_settings.MapOpacity
        nudLogFileRetentionDays.Value = cThisApp.LogfileRetentionDays
        chkDetailedLogging.Checked = cThisApp.DetailedLogging
        chkDebug.Checked = cThisApp.blnDebug

    End Sub

    Private Sub MaintToolStripMenuItem_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles MaintToolStripMenuItem.Click
        frmMaintenance.Show()

    End Sub

    Private Sub MapToolStripMenuItem_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles MapToolStripMenuItem.Click
        frmMap.Show()

    End Sub

    Private Sub CheckForUpdateToolStripMenuItem_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles CheckForUpdateToolStripMenuItem.Click
        Debug.Print(" checking for update")
        ' Starts the interactive check on a separate thread so the form keeps responding. Unlike
        ' the timer's one-time check, this can run any number of times.
        Dim cu As New Threading.Thread(AddressOf check4updateInteractive)
        cu.Name = cThisApp.strTitle & " CheckUpdate"
        cu.Start()

    End Sub

    Private Sub OpenLogfileFolderToolStripMenuItem_Click_1(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles OpenLogfileFolderToolStripMenuItem.Click
        Try
            ' The path is wrapped in double quotes so that a folder containing spaces reaches
            ' explorer as a single argument. On failure the message shows the path and the
            ' exception text.
            System.Diagnostics.Process.Start("explorer.exe", """" & cThisApp.strLogFileFolder & """")
        Catch ex As Exception
            MsgBox("Can not open the logfile folder : " & cThisApp.strLogFileFolder & vbCrLf & ex.Message, MsgBoxStyle.Critical, cThisApp.strTitle & " , Error")

        End Try

    End Sub
End Class
