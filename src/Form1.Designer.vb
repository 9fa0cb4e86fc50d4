<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class Form1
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
    Me.lblStatusFetchTiles = New System.Windows.Forms.Label
    Me.Button1 = New System.Windows.Forms.Button
    Me.pboxMap = New System.Windows.Forms.PictureBox
    Me.nudZoom = New System.Windows.Forms.NumericUpDown
    Me.pboxTile = New System.Windows.Forms.PictureBox
    Me.txtTL_Lon = New System.Windows.Forms.TextBox
    Me.txtTL_Lat = New System.Windows.Forms.TextBox
    Me.txtBR_Lon = New System.Windows.Forms.TextBox
    Me.txtBR_Lat = New System.Windows.Forms.TextBox
    Me.Button2 = New System.Windows.Forms.Button
    Me.txtTileLat = New System.Windows.Forms.TextBox
    Me.txtTileLon = New System.Windows.Forms.TextBox
    Me.Label2 = New System.Windows.Forms.Label
    Me.Label3 = New System.Windows.Forms.Label
    Me.Label4 = New System.Windows.Forms.Label
    Me.lblTL_Lat = New System.Windows.Forms.Label
    Me.lblTL_Lon = New System.Windows.Forms.Label
    Me.Label7 = New System.Windows.Forms.Label
    Me.Label8 = New System.Windows.Forms.Label
    CType(Me.pboxMap, System.ComponentModel.ISupportInitialize).BeginInit()
    CType(Me.nudZoom, System.ComponentModel.ISupportInitialize).BeginInit()
    CType(Me.pboxTile, System.ComponentModel.ISupportInitialize).BeginInit()
    Me.SuspendLayout()
    '
    'lblStatusFetchTiles
    '
    Me.lblStatusFetchTiles.AutoSize = True
    Me.lblStatusFetchTiles.Location = New System.Drawing.Point(7, 660)
    Me.lblStatusFetchTiles.Name = "lblStatusFetchTiles"
    Me.lblStatusFetchTiles.Size = New System.Drawing.Size(107, 13)
    Me.lblStatusFetchTiles.TabIndex = 0
    Me.lblStatusFetchTiles.Text = "... status fetch tiles ..."
    '
    'Button1
    '
    Me.Button1.Location = New System.Drawing.Point(118, 392)
    Me.Button1.Name = "Button1"
    Me.Button1.Size = New System.Drawing.Size(67, 39)
    Me.Button1.TabIndex = 1
    Me.Button1.Text = "Fetch"
    Me.Button1.UseVisualStyleBackColor = True
    '
    'pboxMap
    '
    Me.pboxMap.Location = New System.Drawing.Point(303, 12)
    Me.pboxMap.Name = "pboxMap"
    Me.pboxMap.Size = New System.Drawing.Size(873, 827)
    Me.pboxMap.TabIndex = 2
    Me.pboxMap.TabStop = False
    '
    'nudZoom
    '
    Me.nudZoom.Location = New System.Drawing.Point(223, 366)
    Me.nudZoom.Maximum = New Decimal(New Integer() {19, 0, 0, 0})
    Me.nudZoom.Name = "nudZoom"
    Me.nudZoom.Size = New System.Drawing.Size(57, 20)
    Me.nudZoom.TabIndex = 3
    '
    'pboxTile
    '
    Me.pboxTile.Location = New System.Drawing.Point(24, 74)
    Me.pboxTile.Name = "pboxTile"
    Me.pboxTile.Size = New System.Drawing.Size(256, 256)
    Me.pboxTile.TabIndex = 4
    Me.pboxTile.TabStop = False
    '
    'txtTL_Lon
    '
    Me.txtTL_Lon.Location = New System.Drawing.Point(50, 473)
    Me.txtTL_Lon.Name = "txtTL_Lon"
    Me.txtTL_Lon.Size = New System.Drawing.Size(90, 20)
    Me.txtTL_Lon.TabIndex = 5
    '
    'txtTL_Lat
    '
    Me.txtTL_Lat.Location = New System.Drawing.Point(50, 499)
    Me.txtTL_Lat.Name = "txtTL_Lat"
    Me.txtTL_Lat.Size = New System.Drawing.Size(90, 20)
    Me.txtTL_Lat.TabIndex = 6
    '
    'txtBR_Lon
    '
    Me.txtBR_Lon.Location = New System.Drawing.Point(50, 573)
    Me.txtBR_Lon.Name = "txtBR_Lon"
    Me.txtBR_Lon.Size = New System.Drawing.Size(90, 20)
    Me.txtBR_Lon.TabIndex = 7
    '
    'txtBR_Lat
    '
    Me.txtBR_Lat.Location = New System.Drawing.Point(50, 547)
    Me.txtBR_Lat.Name = "txtBR_Lat"
    Me.txtBR_Lat.Size = New System.Drawing.Size(90, 20)
    Me.txtBR_Lat.TabIndex = 8
    '
    'Button2
    '
    Me.Button2.Location = New System.Drawing.Point(181, 554)
    Me.Button2.Name = "Button2"
    Me.Button2.Size = New System.Drawing.Size(99, 39)
    Me.Button2.TabIndex = 9
    Me.Button2.Text = "Fetch"
    Me.Button2.UseVisualStyleBackColor = True
    '
    'txtTileLat
    '
    Me.txtTileLat.Location = New System.Drawing.Point(24, 365)
    Me.txtTileLat.Name = "txtTileLat"
    Me.txtTileLat.Size = New System.Drawing.Size(73, 20)
    Me.txtTileLat.TabIndex = 10
    '
    'txtTileLon
    '
    Me.txtTileLon.Location = New System.Drawing.Point(118, 366)
    Me.txtTileLon.Name = "txtTileLon"
    Me.txtTileLon.Size = New System.Drawing.Size(73, 20)
    Me.txtTileLon.TabIndex = 11
    '
    'Label2
    '
    Me.Label2.AutoSize = True
    Me.Label2.Location = New System.Drawing.Point(21, 349)
    Me.Label2.Name = "Label2"
    Me.Label2.Size = New System.Drawing.Size(22, 13)
    Me.Label2.TabIndex = 12
    Me.Label2.Text = "Lat"
    '
    'Label3
    '
    Me.Label3.AutoSize = True
    Me.Label3.Location = New System.Drawing.Point(115, 349)
    Me.Label3.Name = "Label3"
    Me.Label3.Size = New System.Drawing.Size(25, 13)
    Me.Label3.TabIndex = 13
    Me.Label3.Text = "Lon"
    '
    'Label4
    '
    Me.Label4.AutoSize = True
    Me.Label4.Location = New System.Drawing.Point(220, 349)
    Me.Label4.Name = "Label4"
    Me.Label4.Size = New System.Drawing.Size(34, 13)
    Me.Label4.TabIndex = 14
    Me.Label4.Text = "Zoom"
    '
    'lblTL_Lat
    '
    Me.lblTL_Lat.AutoSize = True
    Me.lblTL_Lat.Location = New System.Drawing.Point(19, 499)
    Me.lblTL_Lat.Name = "lblTL_Lat"
    Me.lblTL_Lat.Size = New System.Drawing.Size(22, 13)
    Me.lblTL_Lat.TabIndex = 15
    Me.lblTL_Lat.Text = "Lat"
    '
    'lblTL_Lon
    '
    Me.lblTL_Lon.AutoSize = True
    Me.lblTL_Lon.Location = New System.Drawing.Point(19, 473)
    Me.lblTL_Lon.Name = "lblTL_Lon"
    Me.lblTL_Lon.Size = New System.Drawing.Size(25, 13)
    Me.lblTL_Lon.TabIndex = 16
    Me.lblTL_Lon.Text = "Lon"
    '
    'Label7
    '
    Me.Label7.AutoSize = True
    Me.Label7.Location = New System.Drawing.Point(19, 576)
    Me.Label7.Name = "Label7"
    Me.Label7.Size = New System.Drawing.Size(25, 13)
    Me.Label7.TabIndex = 17
    Me.Label7.Text = "Lon"
    '
    'Label8
    '
    Me.Label8.AutoSize = True
    Me.Label8.Location = New System.Drawing.Point(19, 550)
    Me.Label8.Name = "Label8"
    Me.Label8.Size = New System.Drawing.Size(22, 13)
    Me.Label8.TabIndex = 18
    Me.Label8.Text = "Lat"
    '
    'Form1
    '
    Me.AutoScaleDimensions = New System.Drawing.SizeF(6.0!, 13.0!)
    Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font
    Me.ClientSize = New System.Drawing.Size(1284, 851)
    Me.Controls.Add(Me.Label8)
    Me.Controls.Add(Me.Label7)
    Me.Controls.Add(Me.lblTL_Lon)
    Me.Controls.Add(Me.lblTL_Lat)
    Me.Controls.Add(Me.Label4)
    Me.Controls.Add(Me.Label3)
    Me.Controls.Add(Me.Label2)
    Me.Controls.Add(Me.txtTileLon)
    Me.Controls.Add(Me.txtTileLat)
    Me.Controls.Add(Me.Button2)
    Me.Controls.Add(Me.txtBR_Lat)
    Me.Controls.Add(Me.txtBR_Lon)
    Me.Controls.Add(Me.txtTL_Lat)
    Me.Controls.Add(Me.txtTL_Lon)
    Me.Controls.Add(Me.pboxTile)
    Me.Controls.Add(Me.nudZoom)
    Me.Controls.Add(Me.pboxMap)
    Me.Controls.Add(Me.Button1)
    Me.Controls.Add(Me.lblStatusFetchTiles)
    Me.Name = "Form1"
    Me.Text = "PA7RHMsvr tool"
    CType(Me.pboxMap, System.ComponentModel.ISupportInitialize).EndInit()
    CType(Me.nudZoom, System.ComponentModel.ISupportInitialize).EndInit()
    CType(Me.pboxTile, System.ComponentModel.ISupportInitialize).EndInit()
    Me.ResumeLayout(False)
    Me.PerformLayout()

  End Sub
  Friend WithEvents lblStatusFetchTiles As System.Windows.Forms.Label
  Friend WithEvents Button1 As System.Windows.Forms.Button
  Friend WithEvents pboxMap As System.Windows.Forms.PictureBox
  Friend WithEvents nudZoom As System.Windows.Forms.NumericUpDown
  Friend WithEvents pboxTile As System.Windows.Forms.PictureBox
  Friend WithEvents txtTL_Lon As System.Windows.Forms.TextBox
  Friend WithEvents txtTL_Lat As System.Windows.Forms.TextBox
  Friend WithEvents txtBR_Lon As System.Windows.Forms.TextBox
  Friend WithEvents txtBR_Lat As System.Windows.Forms.TextBox
  Friend WithEvents Button2 As System.Windows.Forms.Button
  Friend WithEvents txtTileLat As System.Windows.Forms.TextBox
  Friend WithEvents txtTileLon As System.Windows.Forms.TextBox
  Friend WithEvents Label2 As System.Windows.Forms.Label
  Friend WithEvents Label3 As System.Windows.Forms.Label
  Friend WithEvents Label4 As System.Windows.Forms.Label
  Friend WithEvents lblTL_Lat As System.Windows.Forms.Label
  Friend WithEvents lblTL_Lon As System.Windows.Forms.Label
  Friend WithEvents Label7 As System.Windows.Forms.Label
  Friend WithEvents Label8 As System.Windows.Forms.Label
End Class
