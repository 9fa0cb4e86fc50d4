<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class frmConfig
    Inherits System.Windows.Forms.Form

    'Form overrides dispose to clean up the component list.
    <System.Diagnostics.DebuggerNonUserCode()> _
    Protected Overrides Sub Dispose(ByVal disposing As Boolean)
        Try
            If disposing AndAlso components IsNot Nothing Then
                components.Dispose()
            End If
        Finally
            MyBase.Dispose(disposing)
        End Try
    End Sub

    'Required by the Windows Form Designer
    Private components As System.ComponentModel.IContainer

    'NOTE: The following procedure is required by the Windows Form Designer
    'It can be modified using the Windows Form Designer.  
    'Do not modify it using the code editor.
    <System.Diagnostics.DebuggerStepThrough()> _
    Private Sub InitializeComponent()
        Me.components = New System.ComponentModel.Container()
        Dim resources As System.ComponentModel.ComponentResourceManager = New System.ComponentModel.ComponentResourceManager(GetType(frmConfig))
        Me.lblFormTitle = New System.Windows.Forms.Label()
        Me.MenuStrip1 = New System.Windows.Forms.MenuStrip()
        Me.FileToolStripMenuItem = New System.Windows.Forms.ToolStripMenuItem()
        Me.ExitToolStripMenuItem = New System.Windows.Forms.ToolStripMenuItem()
        Me.OptionsToolStripMenuItem = New System.Windows.Forms.ToolStripMenuItem()
        Me.LanguageToolStripMenuItem = New System.Windows.Forms.ToolStripMenuItem()
        Me.OpenLogfileFolderToolStripMenuItem = New System.Windows.Forms.ToolStripMenuItem()
        Me.HelpToolStripMenuItem = New System.Windows.Forms.ToolStripMenuItem()
        Me.AboutToolStripMenuItem = New System.Windows.Forms.ToolStripMenuItem()
        Me.ToolStripSeparator2 = New System.Windows.Forms.ToolStripSeparator()
        Me.UserManualPDFToolStripMenuItem = New System.Windows.Forms.ToolStripMenuItem()
        Me.ProblemsolvinginformationToolStripMenuItem = New System.Windows.Forms.ToolStripMenuItem()
        Me.ToolStripSeparator1 = New System.Windows.Forms.ToolStripSeparator()
        Me.CheckForUpdateToolStripMenuItem = New System.Windows.Forms.ToolStripMenuItem()
        Me.MaintToolStripMenuItem = New System.Windows.Forms.ToolStripMenuItem()
        Me.MapToolStripMenuItem = New System.Windows.Forms.ToolStripMenuItem()
        Me.lblOSMTileServer = New System.Windows.Forms.Label()
        Me.nudZoomMax = New System.Windows.Forms.NumericUpDown()
        Me.chkDownloadExpiredTiles = New System.Windows.Forms.CheckBox()
        Me.nudZoomMin = New System.Windows.Forms.NumericUpDown()
        Me.lblZoomLevelMin = New System.Windows.Forms.Label()
        Me.lblZoomLevelMax = New System.Windows.Forms.Label()
        Me.txtOSMTileServer = New System.Windows.Forms.TextBox()
        Me.txtLocalOSMFolder = New System.Windows.Forms.TextBox()
        Me.lblLocalOSMFolder = New System.Windows.Forms.Label()
        Me.btnSelectOSMfolder = New System.Windows.Forms.Button()
        Me.FolderBrowserDialog1 = New System.Windows.Forms.FolderBrowserDialog()
        Me.LinkLabel1 = New System.Windows.Forms.LinkLabel()
        Me.lblTileExpiryDays = New System.Windows.Forms.Label()
        Me.nudTileExpiryDays = New System.Windows.Forms.NumericUpDown()
        Me.chkDownloadTiles = New System.Windows.Forms.CheckBox()
        Me.Label11 = New System.Windows.Forms.Label()
        Me.lblOSMUsagePolicy = New System.Windows.Forms.Label()
        Me.btnSaveSettings = New System.Windows.Forms.Button()
        Me.Timer1 = New System.Windows.Forms.Timer(Me.components)
        Me.chkAllowMixed = New System.Windows.Forms.CheckBox()
        Me.chkPreferLeadingZero = New System.Windows.Forms.CheckBox()
        Me.GroupBox1 = New System.Windows.Forms.GroupBox()
        Me.txtFolderFormatExplained = New System.Windows.Forms.TextBox()
        Me.lblTileFolderStatus = New System.Windows.Forms.Label()
        Me.nudMapOpacity = New System.Windows.Forms.NumericUpDown()
        Me.Label10 = New System.Windows.Forms.Label()
        Me.GroupBox2 = New System.Windows.Forms.GroupBox()
        Me.txtZoomLevelsExplained = New System.Windows.Forms.TextBox()
        Me.btnTestTileServer = New System.Windows.Forms.Button()
        Me.GroupBox3 = New System.Windows.Forms.GroupBox()
        Me.txtLogfilesExplained = New System.Windows.Forms.TextBox()
        Me.chkDebug = New System.Windows.Forms.CheckBox()
        Me.btnOpenLogfileFolder = New System.Windows.Forms.Button()
        Me.nudLogFileRetentionDays = New System.Windows.Forms.NumericUpDown()
        Me.Label3 = New System.Windows.Forms.Label()
        Me.chkDetailedLogging = New System.Windows.Forms.CheckBox()
        Me.btnRestoreDefaults = New System.Windows.Forms.Button()
        Me.MenuStrip1.SuspendLayout()
        CType(Me.nudZoomMax, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.nudZoomMin, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.nudTileExpiryDays, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.GroupBox1.SuspendLayout()
        CType(Me.nudMapOpacity, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.GroupBox2.SuspendLayout()
        Me.GroupBox3.SuspendLayout()
        CType(Me.nudLogFileRetentionDays, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.SuspendLayout()
        '
        'lblFormTitle
        '
        Me.lblFormTitle.AutoSize = True
        Me.lblFormTitle.Font = New System.Drawing.Font("Microsoft Sans Serif", 15.75!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.lblFormTitle.Location = New System.Drawing.Point(12, 23)
        Me.lblFormTitle.Name = "lblFormTitle"
        Me.lblFormTitle.Size = New System.Drawing.Size(248, 25)
        Me.lblFormTitle.TabIndex = 0
        Me.lblFormTitle.Text = "Configure OSM_Maptool"
        '
        'MenuStrip1
        '
        Me.MenuStrip1.Items.AddRange(New System.Windows.Forms.ToolStripItem() {Me.FileToolStripMenuItem, Me.OptionsToolStripMenuItem, Me.HelpToolStripMenuItem, Me.MaintToolStripMenuItem, Me.MapToolStripMenuItem})
        Me.MenuStrip1.Location = New System.Drawing.Point(0, 0)
        Me.MenuStrip1.Name = "MenuStrip1"
        Me.MenuStrip1.Size = New System.Drawing.Size(569, 24)
        Me.MenuStrip1.TabIndex = 1
        Me.MenuStrip1.Text = "MenuStrip1"
        '
        'FileToolStripMenuItem
        '
        Me.FileToolStripMenuItem.DropDownItems.AddRange(New System.Windows.Forms.ToolStripItem() {Me.ExitToolStripMenuItem})
        Me.FileToolStripMenuItem.Name = "FileToolStripMenuItem"
        Me.FileToolStripMenuItem.Size = New System.Drawing.Size(35, 20)
        Me.FileToolStripMenuItem.Text = "File"
        '
        'ExitToolStripMenuItem
        '
        Me.ExitToolStripMenuItem.Name = "ExitToolStripMenuItem"
        Me.ExitToolStripMenuItem.Size = New System.Drawing.Size(92, 22)
        Me.ExitToolStripMenuItem.Text = "Exit"
        '
        'OptionsToolStripMenuItem
        '
        Me.OptionsToolStripMenuItem.DropDownItems.AddRange(New System.Windows.Forms.ToolStripItem() {Me.LanguageToolStripMenuItem, Me.OpenLogfileFolderToolStripMenuItem})
        Me.OptionsToolStripMenuItem.Name = "OptionsToolStripMenuItem"
        Me.OptionsToolStripMenuItem.Size = New System.Drawing.Size(56, 20)
        Me.OptionsToolStripMenuItem.Text = "Options"
        '
        'LanguageToolStripMenuItem
        '
        Me.LanguageToolStripMenuItem.Name = "LanguageToolStripMenuItem"
        Me.LanguageToolStripMenuItem.Size = New System.Drawing.Size(162, 22)
        Me.LanguageToolStripMenuItem.Text = "Language"
        '
        'OpenLogfileFolderToolStripMenuItem
        '
        Me.OpenLogfileFolderToolStripMenuItem.Name = "OpenLogfileFolderToolStripMenuItem"
        Me.OpenLogfileFolderToolStripMenuItem.Size = New System.Drawing.Size(162, 22)
        Me.OpenLogfileFolderToolStripMenuItem.Text = "Open logfile folder"
        '
        'HelpToolStripMenuItem
        '
        Me.HelpToolStripMenuItem.DropDownItems.AddRange(New System.Windows.Forms.ToolStripItem() {Me.AboutToolStripMenuItem, Me.ToolStripSeparator2, Me.UserManualPDFToolStripMenuItem, Me.ProblemsolvinginformationToolStripMenuItem, Me.ToolStripSeparator1, Me.CheckForUpdateToolStripMenuItem})
        Me.HelpToolStripMenuItem.Name = "HelpToolStripMenuItem"
        Me.HelpToolStripMenuItem.Size = New System.Drawing.Size(40, 20)
        Me.HelpToolStripMenuItem.Text = "Help"
        '
        'AboutToolStripMenuItem
        '
        Me.AboutToolStripMenuItem.Name = "AboutToolStripMenuItem"
        Me.AboutToolStripMenuItem.Size = New System.Drawing.Size(199, 22)
        Me.AboutToolStripMenuItem.Text = "About"
        '
        'ToolStripSeparator2
        '
        Me.ToolStripSeparator2.Name = "ToolStripSeparator2"
        Me.ToolStripSeparator2.Size = New System.Drawing.Size(196, 6)
        '
        'UserManualPDFToolStripMenuItem
        '
        Me.UserManualPDFToolStripMenuItem.Name = "UserManualPDFToolStripMenuItem"
        Me.UserManualPDFToolStripMenuItem.ShortcutKeys = System.Windows.Forms.Keys.F1
        Me.UserManualPDFToolStripMenuItem.Size = New System.Drawing.Size(199, 22)
        Me.UserManualPDFToolStripMenuItem.Text = "User Manual (PDF)"
        '
        'ProblemsolvinginformationToolStripMenuItem
        '
        Me.ProblemsolvinginformationToolStripMenuItem.Name = "ProblemsolvinginformationToolStripMenuItem"
        Me.ProblemsolvinginformationToolStripMenuItem.Size = New System.Drawing.Size(199, 22)
        Me.ProblemsolvinginformationToolStripMenuItem.Text = "Problemsolvinginformation"
        '
        'ToolStripSeparator1
        '
        Me.ToolStripSeparator1.Name = "ToolStripSeparator1"
        Me.ToolStripSeparator1.Size = New System.Drawing.Size(196, 6)
        '
        'CheckForUpdateToolStripMenuItem
        '
        Me.CheckForUpdateToolStripMenuItem.Name = "CheckForUpdateToolStripMenuItem"
        Me.CheckForUpdateToolStripMenuItem.Size = New System.Drawing.Size(199, 22)
        Me.CheckForUpdateToolStripMenuItem.Text = "Check for update"
        '
        'MaintToolStripMenuItem
        '
        Me.MaintToolStripMenuItem.Name = "MaintToolStripMenuItem"
        Me.MaintToolStripMenuItem.Size = New System.Drawing.Size(45, 20)
        Me.MaintToolStripMenuItem.Text = "maint"
        Me.MaintToolStripMenuItem.Visible = False
        '
        'MapToolStripMenuItem
        '
        Me.MapToolStripMenuItem.Name = "MapToolStripMenuItem"
        Me.MapToolStripMenuItem.Size = New System.Drawing.Size(39, 20)
        Me.MapToolStripMenuItem.Text = "Map"
        Me.MapToolStripMenuItem.Visible = False
        '
        'lblOSMTileServer
        '
        Me.lblOSMTileServer.AutoSize = True
        Me.lblOSMTileServer.Location = New System.Drawing.Point(11, 30)
        Me.lblOSMTileServer.Name = "lblOSMTileServer"
        Me.lblOSMTileServer.Size = New System.Drawing.Size(83, 13)
        Me.lblOSMTileServer.TabIndex = 2
        Me.lblOSMTileServer.Text = "OSM Tile server"
        '
        'nudZoomMax
        '
        Me.nudZoomMax.Location = New System.Drawing.Point(130, 80)
        Me.nudZoomMax.Name = "nudZoomMax"
        Me.nudZoomMax.Size = New System.Drawing.Size(44, 20)
        Me.nudZoomMax.TabIndex = 23
        '
        'chkDownloadExpiredTiles
        '
        Me.chkDownloadExpiredTiles.AutoSize = True
        Me.chkDownloadExpiredTiles.Location = New System.Drawing.Point(6, 135)
        Me.chkDownloadExpiredTiles.Name = "chkDownloadExpiredTiles"
        Me.chkDownloadExpiredTiles.RightToLeft = System.Windows.Forms.RightToLeft.Yes
        Me.chkDownloadExpiredTiles.Size = New System.Drawing.Size(137, 17)
        Me.chkDownloadExpiredTiles.TabIndex = 25
        Me.chkDownloadExpiredTiles.Text = "Download Expired Tiles"
        Me.chkDownloadExpiredTiles.UseVisualStyleBackColor = True
        '
        'nudZoomMin
        '
        Me.nudZoomMin.Location = New System.Drawing.Point(130, 54)
        Me.nudZoomMin.Name = "nudZoomMin"
        Me.nudZoomMin.Size = New System.Drawing.Size(44, 20)
        Me.nudZoomMin.TabIndex = 22
        '
        'lblZoomLevelMin
        '
        Me.lblZoomLevelMin.AutoSize = True
        Me.lblZoomLevelMin.Location = New System.Drawing.Point(11, 56)
        Me.lblZoomLevelMin.Name = "lblZoomLevelMin"
        Me.lblZoomLevelMin.Size = New System.Drawing.Size(103, 13)
        Me.lblZoomLevelMin.TabIndex = 6
        Me.lblZoomLevelMin.Text = "Zoom level Minimum"
        '
        'lblZoomLevelMax
        '
        Me.lblZoomLevelMax.AutoSize = True
        Me.lblZoomLevelMax.Location = New System.Drawing.Point(11, 82)
        Me.lblZoomLevelMax.Name = "lblZoomLevelMax"
        Me.lblZoomLevelMax.Size = New System.Drawing.Size(106, 13)
        Me.lblZoomLevelMax.TabIndex = 7
        Me.lblZoomLevelMax.Text = "Zoom level Maximum"
        '
        'txtOSMTileServer
        '
        Me.txtOSMTileServer.Location = New System.Drawing.Point(130, 27)
        Me.txtOSMTileServer.Name = "txtOSMTileServer"
        Me.txtOSMTileServer.Size = New System.Drawing.Size(256, 20)
        Me.txtOSMTileServer.TabIndex = 20
        '
        'txtLocalOSMFolder
        '
        Me.txtLocalOSMFolder.Location = New System.Drawing.Point(130, 25)
        Me.txtLocalOSMFolder.Name = "txtLocalOSMFolder"
        Me.txtLocalOSMFolder.Size = New System.Drawing.Size(293, 20)
        Me.txtLocalOSMFolder.TabIndex = 10
        '
        'lblLocalOSMFolder
        '
        Me.lblLocalOSMFolder.AutoSize = True
        Me.lblLocalOSMFolder.Location = New System.Drawing.Point(11, 28)
        Me.lblLocalOSMFolder.Name = "lblLocalOSMFolder"
        Me.lblLocalOSMFolder.Size = New System.Drawing.Size(105, 13)
        Me.lblLocalOSMFolder.TabIndex = 9
        Me.lblLocalOSMFolder.Text = "Local OSM tile folder"
        '
        'btnSelectOSMfolder
        '
        Me.btnSelectOSMfolder.Location = New System.Drawing.Point(439, 22)
        Me.btnSelectOSMfolder.Name = "btnSelectOSMfolder"
        Me.btnSelectOSMfolder.Size = New System.Drawing.Size(97, 24)
        Me.btnSelectOSMfolder.TabIndex = 11
        Me.btnSelectOSMfolder.Text = "Select folder"
        Me.btnSelectOSMfolder.UseVisualStyleBackColor = True
        '
        'LinkLabel1
        '
        Me.LinkLabel1.AutoSize = True
        Me.LinkLabel1.Location = New System.Drawing.Point(18, 551)
        Me.LinkLabel1.Name = "LinkLabel1"
        Me.LinkLabel1.Size = New System.Drawing.Size(260, 13)
        Me.LinkLabel1.TabIndex = 27
        Me.LinkLabel1.TabStop = True
        Me.LinkLabel1.Tag = "http://wiki.openstreetmap.org/wiki/Tile_usage_policy"
        Me.LinkLabel1.Text = "http://wiki.openstreetmap.org/wiki/Tile_usage_policy"
        '
        'lblTileExpiryDays
        '
        Me.lblTileExpiryDays.AutoSize = True
        Me.lblTileExpiryDays.Location = New System.Drawing.Point(11, 109)
        Me.lblTileExpiryDays.Name = "lblTileExpiryDays"
        Me.lblTileExpiryDays.Size = New System.Drawing.Size(85, 13)
        Me.lblTileExpiryDays.TabIndex = 14
        Me.lblTileExpiryDays.Text = "Tile expiry (days)"
        '
        'nudTileExpiryDays
        '
        Me.nudTileExpiryDays.Location = New System.Drawing.Point(130, 107)
        Me.nudTileExpiryDays.Name = "nudTileExpiryDays"
        Me.nudTileExpiryDays.Size = New System.Drawing.Size(44, 20)
        Me.nudTileExpiryDays.TabIndex = 24
        '
        'chkDownloadTiles
        '
        Me.chkDownloadTiles.AutoSize = True
        Me.chkDownloadTiles.Location = New System.Drawing.Point(3, 158)
        Me.chkDownloadTiles.Name = "chkDownloadTiles"
        Me.chkDownloadTiles.RightToLeft = System.Windows.Forms.RightToLeft.Yes
        Me.chkDownloadTiles.Size = New System.Drawing.Size(140, 17)
        Me.chkDownloadTiles.TabIndex = 26
        Me.chkDownloadTiles.Text = "Download Missing Tiles "
        Me.chkDownloadTiles.UseVisualStyleBackColor = True
        '
        'Label11
        '
        Me.Label11.AutoSize = True
        Me.Label11.Location = New System.Drawing.Point(159, 530)
        Me.Label11.Name = "Label11"
        Me.Label11.Size = New System.Drawing.Size(15, 13)
        Me.Label11.TabIndex = 31
        Me.Label11.Text = "%"
        Me.Label11.Visible = False
        '
        'lblOSMUsagePolicy
        '
        Me.lblOSMUsagePolicy.AutoSize = True
        Me.lblOSMUsagePolicy.Location = New System.Drawing.Point(18, 534)
        Me.lblOSMUsagePolicy.Name = "lblOSMUsagePolicy"
        Me.lblOSMUsagePolicy.Size = New System.Drawing.Size(115, 13)
        Me.lblOSMUsagePolicy.TabIndex = 32
        Me.lblOSMUsagePolicy.Text = "OSM tile usage policy :"
        '
        'btnSaveSettings
        '
        Me.btnSaveSettings.Location = New System.Drawing.Point(448, 530)
        Me.btnSaveSettings.Name = "btnSaveSettings"
        Me.btnSaveSettings.Size = New System.Drawing.Size(110, 38)
        Me.btnSaveSettings.TabIndex = 41
        Me.btnSaveSettings.Text = "Save settings"
        Me.btnSaveSettings.UseVisualStyleBackColor = True
        '
        'Timer1
        '
        Me.Timer1.Enabled = True
        Me.Timer1.Interval = 5000
        '
        'chkAllowMixed
        '
        Me.chkAllowMixed.AutoSize = True
        Me.chkAllowMixed.Location = New System.Drawing.Point(30, 84)
        Me.chkAllowMixed.Name = "chkAllowMixed"
        Me.chkAllowMixed.RightToLeft = System.Windows.Forms.RightToLeft.Yes
        Me.chkAllowMixed.Size = New System.Drawing.Size(114, 17)
        Me.chkAllowMixed.TabIndex = 12
        Me.chkAllowMixed.Text = "Allow Mixed format"
        Me.chkAllowMixed.UseVisualStyleBackColor = True
        '
        'chkPreferLeadingZero
        '
        Me.chkPreferLeadingZero.AutoSize = True
        Me.chkPreferLeadingZero.Location = New System.Drawing.Point(10, 106)
        Me.chkPreferLeadingZero.Name = "chkPreferLeadingZero"
        Me.chkPreferLeadingZero.RightToLeft = System.Windows.Forms.RightToLeft.Yes
        Me.chkPreferLeadingZero.Size = New System.Drawing.Size(134, 17)
        Me.chkPreferLeadingZero.TabIndex = 13
        Me.chkPreferLeadingZero.Text = "Leading Zero preferred"
        Me.chkPreferLeadingZero.UseVisualStyleBackColor = True
        '
        'GroupBox1
        '
        Me.GroupBox1.Controls.Add(Me.txtFolderFormatExplained)
        Me.GroupBox1.Controls.Add(Me.lblTileFolderStatus)
        Me.GroupBox1.Controls.Add(Me.lblLocalOSMFolder)
        Me.GroupBox1.Controls.Add(Me.chkPreferLeadingZero)
        Me.GroupBox1.Controls.Add(Me.chkAllowMixed)
        Me.GroupBox1.Controls.Add(Me.txtLocalOSMFolder)
        Me.GroupBox1.Controls.Add(Me.btnSelectOSMfolder)
        Me.GroupBox1.Location = New System.Drawing.Point(11, 51)
        Me.GroupBox1.Name = "GroupBox1"
        Me.GroupBox1.Size = New System.Drawing.Size(547, 129)
        Me.GroupBox1.TabIndex = 37
        Me.GroupBox1.TabStop = False
        Me.GroupBox1.Text = "Local OSM Tile store"
        '
        'txtFolderFormatExplained
        '
        Me.txtFolderFormatExplained.BackColor = System.Drawing.Color.NavajoWhite
        Me.txtFolderFormatExplained.Location = New System.Drawing.Point(150, 64)
        Me.txtFolderFormatExplained.Multiline = True
        Me.txtFolderFormatExplained.Name = "txtFolderFormatExplained"
        Me.txtFolderFormatExplained.ReadOnly = True
        Me.txtFolderFormatExplained.Size = New System.Drawing.Size(386, 58)
        Me.txtFolderFormatExplained.TabIndex = 38
        '
        'lblTileFolderStatus
        '
        Me.lblTileFolderStatus.AutoSize = True
        Me.lblTileFolderStatus.Location = New System.Drawing.Point(128, 48)
        Me.lblTileFolderStatus.Name = "lblTileFolderStatus"
        Me.lblTileFolderStatus.Size = New System.Drawing.Size(64, 13)
        Me.lblTileFolderStatus.TabIndex = 37
        Me.lblTileFolderStatus.Text = "folder status"
        '
        'nudMapOpacity
        '
        Me.nudMapOpacity.Increment = New Decimal(New Integer() {10, 0, 0, 0})
        Me.nudMapOpacity.Location = New System.Drawing.Point(108, 528)
        Me.nudMapOpacity.Name = "nudMapOpacity"
        Me.nudMapOpacity.Size = New System.Drawing.Size(45, 20)
        Me.nudMapOpacity.TabIndex = 29
        Me.nudMapOpacity.Visible = False
        '
        'Label10
        '
        Me.Label10.AutoSize = True
        Me.Label10.Location = New System.Drawing.Point(22, 530)
        Me.Label10.Name = "Label10"
        Me.Label10.Size = New System.Drawing.Size(80, 13)
        Me.Label10.TabIndex = 30
        Me.Label10.Text = "Default Opacity"
        Me.Label10.Visible = False
        '
        'GroupBox2
        '
        Me.GroupBox2.Controls.Add(Me.txtZoomLevelsExplained)
        Me.GroupBox2.Controls.Add(Me.btnTestTileServer)
        Me.GroupBox2.Controls.Add(Me.lblZoomLevelMax)
        Me.GroupBox2.Controls.Add(Me.lblOSMTileServer)
        Me.GroupBox2.Controls.Add(Me.nudZoomMax)
        Me.GroupBox2.Controls.Add(Me.chkDownloadExpiredTiles)
        Me.GroupBox2.Controls.Add(Me.nudZoomMin)
        Me.GroupBox2.Controls.Add(Me.lblZoomLevelMin)
        Me.GroupBox2.Controls.Add(Me.txtOSMTileServer)
        Me.GroupBox2.Controls.Add(Me.chkDownloadTiles)
        Me.GroupBox2.Controls.Add(Me.nudTileExpiryDays)
        Me.GroupBox2.Controls.Add(Me.lblTileExpiryDays)
        Me.GroupBox2.Location = New System.Drawing.Point(12, 196)
        Me.GroupBox2.Name = "GroupBox2"
        Me.GroupBox2.Size = New System.Drawing.Size(546, 185)
        Me.GroupBox2.TabIndex = 38
        Me.GroupBox2.TabStop = False
        Me.GroupBox2.Text = "OSM Tile server settings"
        '
        'txtZoomLevelsExplained
        '
        Me.txtZoomLevelsExplained.BackColor = System.Drawing.Color.NavajoWhite
        Me.txtZoomLevelsExplained.Location = New System.Drawing.Point(180, 54)
        Me.txtZoomLevelsExplained.Multiline = True
        Me.txtZoomLevelsExplained.Name = "txtZoomLevelsExplained"
        Me.txtZoomLevelsExplained.ReadOnly = True
        Me.txtZoomLevelsExplained.Size = New System.Drawing.Size(355, 121)
        Me.txtZoomLevelsExplained.TabIndex = 39
        '
        'btnTestTileServer
        '
        Me.btnTestTileServer.Location = New System.Drawing.Point(447, 24)
        Me.btnTestTileServer.Name = "btnTestTileServer"
        Me.btnTestTileServer.Size = New System.Drawing.Size(88, 25)
        Me.btnTestTileServer.TabIndex = 21
        Me.btnTestTileServer.Text = "Test"
        Me.btnTestTileServer.UseVisualStyleBackColor = True
        Me.btnTestTileServer.Visible = False
        '
        'GroupBox3
        '
        Me.GroupBox3.Controls.Add(Me.txtLogfilesExplained)
        Me.GroupBox3.Controls.Add(Me.chkDebug)
        Me.GroupBox3.Controls.Add(Me.btnOpenLogfileFolder)
        Me.GroupBox3.Controls.Add(Me.nudLogFileRetentionDays)
        Me.GroupBox3.Controls.Add(Me.Label3)
        Me.GroupBox3.Controls.Add(Me.chkDetailedLogging)
        Me.GroupBox3.Location = New System.Drawing.Point(11, 396)
        Me.GroupBox3.Name = "GroupBox3"
        Me.GroupBox3.Size = New System.Drawing.Size(547, 126)
        Me.GroupBox3.TabIndex = 39
        Me.GroupBox3.TabStop = False
        Me.GroupBox3.Text = "Logging and  Debug Info"
        '
        'txtLogfilesExplained
        '
        Me.txtLogfilesExplained.BackColor = System.Drawing.Color.NavajoWhite
        Me.txtLogfilesExplained.Location = New System.Drawing.Point(150, 50)
        Me.txtLogfilesExplained.Multiline = True
        Me.txtLogfilesExplained.Name = "txtLogfilesExplained"
        Me.txtLogfilesExplained.ReadOnly = True
        Me.txtLogfilesExplained.Size = New System.Drawing.Size(386, 62)
        Me.txtLogfilesExplained.TabIndex = 40
        '
        'chkDebug
        '
        Me.chkDebug.AutoSize = True
        Me.chkDebug.Location = New System.Drawing.Point(24, 75)
        Me.chkDebug.Name = "chkDebug"
        Me.chkDebug.RightToLeft = System.Windows.Forms.RightToLeft.Yes
        Me.chkDebug.Size = New System.Drawing.Size(118, 17)
        Me.chkDebug.TabIndex = 33
        Me.chkDebug.Text = "Debug Info on Map"
        Me.chkDebug.UseVisualStyleBackColor = True
        '
        'btnOpenLogfileFolder
        '
        Me.btnOpenLogfileFolder.Location = New System.Drawing.Point(422, 20)
        Me.btnOpenLogfileFolder.Name = "btnOpenLogfileFolder"
        Me.btnOpenLogfileFolder.Size = New System.Drawing.Size(114, 25)
        Me.btnOpenLogfileFolder.TabIndex = 31
        Me.btnOpenLogfileFolder.Text = "Open logfile folder"
        Me.btnOpenLogfileFolder.UseVisualStyleBackColor = True
        '
        'nudLogFileRetentionDays
        '
        Me.nudLogFileRetentionDays.Location = New System.Drawing.Point(130, 24)
        Me.nudLogFileRetentionDays.Name = "nudLogFileRetentionDays"
        Me.nudLogFileRetentionDays.Size = New System.Drawing.Size(45, 20)
        Me.nudLogFileRetentionDays.TabIndex = 30
        '
        'Label3
        '
        Me.Label3.AutoSize = True
        Me.Label3.Location = New System.Drawing.Point(11, 26)
        Me.Label3.Name = "Label3"
        Me.Label3.Size = New System.Drawing.Size(113, 13)
        Me.Label3.TabIndex = 20
        Me.Label3.Text = "Logfile retention (days)"
        '
        'chkDetailedLogging
        '
        Me.chkDetailedLogging.AutoSize = True
        Me.chkDetailedLogging.Location = New System.Drawing.Point(24, 52)
        Me.chkDetailedLogging.Name = "chkDetailedLogging"
        Me.chkDetailedLogging.RightToLeft = System.Windows.Forms.RightToLeft.Yes
        Me.chkDetailedLogging.Size = New System.Drawing.Size(102, 17)
        Me.chkDetailedLogging.TabIndex = 32
        Me.chkDetailedLogging.Text = "Detailed logging"
        Me.chkDetailedLogging.UseVisualStyleBackColor = True
        '
        'btnRestoreDefaults
        '
        Me.btnRestoreDefaults.Location = New System.Drawing.Point(290, 530)
        Me.btnRestoreDefaults.Name = "btnRestoreDefaults"
        Me.btnRestoreDefaults.Size = New System.Drawing.Size(129, 38)
        Me.btnRestoreDefaults.TabIndex = 40
        Me.btnRestoreDefaults.Text = "Restore Defaults"
        Me.btnRestoreDefaults.UseVisualStyleBackColor = True
        '
        'frmConfig
        '
        Me.AutoScaleDimensions = New System.Drawing.SizeF(6.0!, 13.0!)
        Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font
        Me.ClientSize = New System.Drawing.Size(569, 581)
        Me.Controls.Add(Me.btnRestoreDefaults)
        Me.Controls.Add(Me.GroupBox3)
        Me.Controls.Add(Me.GroupBox2)
        Me.Controls.Add(Me.GroupBox1)
        Me.Controls.Add(Me.btnSaveSettings)
        Me.Controls.Add(Me.Label11)
        Me.Controls.Add(Me.lblOSMUsagePolicy)
        Me.Controls.Add(Me.Label10)
        Me.Controls.Add(Me.nudMapOpacity)
        Me.Controls.Add(Me.lblFormTitle)
        Me.Controls.Add(Me.MenuStrip1)
        Me.Controls.Add(Me.LinkLabel1)
        Me.Icon = CType(resources.GetObject("$this.Icon"), System.Drawing.Icon)
        Me.MainMenuStrip = Me.MenuStrip1
        Me.Name = "frmConfig"
        Me.Text = "frmConfig"
        Me.MenuStrip1.ResumeLayout(False)
        Me.MenuStrip1.PerformLayout()
        CType(Me.nudZoomMax, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.nudZoomMin, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.nudTileExpiryDays, System.ComponentModel.ISupportInitialize).EndInit()
        Me.GroupBox1.ResumeLayout(False)
        Me.GroupBox1.PerformLayout()
        CType(Me.nudMapOpacity, System.ComponentModel.ISupportInitialize).EndInit()
        Me.GroupBox2.ResumeLayout(False)
        Me.GroupBox2.PerformLayout()
        Me.GroupBox3.ResumeLayout(False)
        Me.GroupBox3.PerformLayout()
        CType(Me.nudLogFileRetentionDays, System.ComponentModel.ISupportInitialize).EndInit()
        Me.ResumeLayout(False)
        Me.PerformLayout()

    End Sub
    Friend WithEvents lblFormTitle As System.Windows.Forms.Label
    Friend WithEvents MenuStrip1 As System.Windows.Forms.MenuStrip
    Friend WithEvents FileToolStripMenuItem As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents ExitToolStripMenuItem As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents HelpToolStripMenuItem As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents AboutToolStripMenuItem As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents lblOSMTileServer As System.Windows.Forms.Label
    Friend WithEvents nudZoomMax As System.Windows.Forms.NumericUpDown
    Friend WithEvents chkDownloadExpiredTiles As System.Windows.Forms.CheckBox
    Friend WithEvents nudZoomMin As System.Windows.Forms.NumericUpDown
    Friend WithEvents lblZoomLevelMin As System.Windows.Forms.Label
    Friend WithEvents lblZoomLevelMax As System.Windows.Forms.Label
    Friend WithEvents txtOSMTileServer As System.Windows.Forms.TextBox
    Friend WithEvents txtLocalOSMFolder As System.Windows.Forms.TextBox
    Friend WithEvents lblLocalOSMFolder As System.Windows.Forms.Label
    Friend WithEvents btnSelectOSMfolder As System.Windows.Forms.Button
    Friend WithEvents FolderBrowserDialog1 As System.Windows.Forms.FolderBrowserDialog
    Friend WithEvents LinkLabel1 As System.Windows.Forms.LinkLabel
    Friend WithEvents lblTileExpiryDays As System.Windows.Forms.Label
    Friend WithEvents nudTileExpiryDays As System.Windows.Forms.NumericUpDown
    Friend WithEvents chkDownloadTiles As System.Windows.Forms.CheckBox
    Friend WithEvents ProblemsolvinginformationToolStripMenuItem As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents Label11 As System.Windows.Forms.Label
    Friend WithEvents lblOSMUsagePolicy As System.Windows.Forms.Label
    Friend WithEvents CheckForUpdateToolStripMenuItem As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents btnSaveSettings As System.Windows.Forms.Button
    Friend WithEvents Timer1 As System.Windows.Forms.Timer
    Friend WithEvents chkAllowMixed As System.Windows.Forms.CheckBox
    Friend WithEvents chkPreferLeadingZero As System.Windows.Forms.CheckBox
    Friend WithEvents GroupBox1 As System.Windows.Forms.GroupBox
    Friend WithEvents nudMapOpacity As System.Windows.Forms.NumericUpDown
    Friend WithEvents Label10 As System.Windows.Forms.Label
    Friend WithEvents GroupBox2 As System.Windows.Forms.GroupBox
    Friend WithEvents GroupBox3 As System.Windows.Forms.GroupBox
    Friend WithEvents nudLogFileRetentionDays As System.Windows.Forms.NumericUpDown
    Friend WithEvents Label3 As System.Windows.Forms.Label
    Friend WithEvents chkDetailedLogging As System.Windows.Forms.CheckBox
    Friend WithEvents btnOpenLogfileFolder As System.Windows.Forms.Button
    Friend WithEvents chkDebug As System.Windows.Forms.CheckBox
    Friend WithEvents UserManualPDFToolStripMenuItem As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents ToolStripSeparator2 As System.Windows.Forms.ToolStripSeparator
    Friend WithEvents ToolStripSeparator1 As System.Windows.Forms.ToolStripSeparator
    Friend WithEvents lblTileFolderStatus As System.Windows.Forms.Label
    Friend WithEvents btnRestoreDefaults As System.Windows.Forms.Button
    Friend WithEvents btnTestTileServer As System.Windows.Forms.Button
    Friend WithEvents txtFolderFormatExplained As System.Windows.Forms.TextBox
    Friend WithEvents txtZoomLevelsExplained As System.Windows.Forms.TextBox
    Friend WithEvents txtLogfilesExplained As System.Windows.Forms.TextBox
    Friend WithEvents MaintToolStripMenuItem As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents OptionsToolStripMenuItem As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents LanguageToolStripMenuItem As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents MapToolStripMenuItem As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents OpenLogfileFolderToolStripMenuItem As System.Windows.Forms.ToolStripMenuItem
End Class
