<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class FrmMaintenance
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
        Me.TxtLatTopLeft = New System.Windows.Forms.TextBox()
        Me.TxtLonTopLeft = New System.Windows.Forms.TextBox()
        Me.TxtLatBottomRight = New System.Windows.Forms.TextBox()
        Me.TxtLonBottomRight = New System.Windows.Forms.TextBox()
        Me.Label1 = New System.Windows.Forms.Label()
        Me.Label2 = New System.Windows.Forms.Label()
        Me.Label3 = New System.Windows.Forms.Label()
        Me.Label4 = New System.Windows.Forms.Label()
        Me.NudZoomMin = New System.Windows.Forms.NumericUpDown()
        Me.NudZoomMax = New System.Windows.Forms.NumericUpDown()
        Me.Label5 = New System.Windows.Forms.Label()
        Me.Label6 = New System.Windows.Forms.Label()
        Me.BtnStartRefresh = New System.Windows.Forms.Button()
        Me.TxtTileInfo = New System.Windows.Forms.TextBox()
        Me.TxtStatus = New System.Windows.Forms.TextBox()
        CType(Me.NudZoomMin, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.NudZoomMax, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.SuspendLayout()
        '
        'TxtLatTopLeft
        '
        Me.TxtLatTopLeft.Location = New System.Drawing.Point(115, 19)
        Me.TxtLatTopLeft.Name = "TxtLatTopLeft"
        Me.TxtLatTopLeft.Size = New System.Drawing.Size(82, 20)
        Me.TxtLatTopLeft.TabIndex = 0
        '
        'TxtLonTopLeft
        '
        Me.TxtLonTopLeft.Location = New System.Drawing.Point(115, 45)
        Me.TxtLonTopLeft.Name = "TxtLonTopLeft"
        Me.TxtLonTopLeft.Size = New System.Drawing.Size(82, 20)
        Me.TxtLonTopLeft.TabIndex = 1
        '
        'TxtLatBottomRight
        '
        Me.TxtLatBottomRight.Location = New System.Drawing.Point(188, 85)
        Me.TxtLatBottomRight.Name = "TxtLatBottomRight"
        Me.TxtLatBottomRight.Size = New System.Drawing.Size(84, 20)
        Me.TxtLatBottomRight.TabIndex = 2
        '
        'TxtLonBottomRight
        '
        Me.TxtLonBottomRight.Location = New System.Drawing.Point(188, 111)
        Me.TxtLonBottomRight.Name = "TxtLonBottomRight"
        Me.TxtLonBottomRight.Size = New System.Drawing.Size(84, 20)
        Me.TxtLonBottomRight.TabIndex = 3
        '
        'Label1
        '
        Me.Label1.AutoSize = True
        Me.Label1.Location = New System.Drawing.Point(6, 22)
        Me.Label1.Name = "Label1"
        Me.Label1.Size = New System.Drawing.Size(88, 13)
        Me.Label1.TabIndex = 4
        Me.Label1.Text = "Top Left Latitude"
        '
        'Label2
        '
        Me.Label2.AutoSize = True
        Me.Label2.Location = New System.Drawing.Point(12, 48)
        Me.Label2.Name = "Label2"
        Me.Label2.Size = New System.Drawing.Size(97, 13)
        Me.Label2.TabIndex = 5
        Me.Label2.Text = "Top Left Longitude"
        '
        'Label3
        '
        Me.Label3.AutoSize = True
        Me.Label3.Location = New System.Drawing.Point(51, 88)
        Me.Label3.Name = "Label3"
        Me.Label3.Size = New System.Drawing.Size(109, 13)
        Me.Label3.TabIndex = 6
        Me.Label3.Text = "Bottom Right Latitude"
        '
        'Label4
        '
        Me.Label4.AutoSize = True
        Me.Label4.Location = New System.Drawing.Point(51, 114)
        Me.Label4.Name = "Label4"
        Me.Label4.Size = New System.Drawing.Size(118, 13)
        Me.Label4.TabIndex = 7
        Me.Label4.Text = "Bottom Right Longitude"
        '
        'NudZoomMin
        '
        Me.NudZoomMin.Location = New System.Drawing.Point(115, 157)
        Me.NudZoomMin.Name = "NudZoomMin"
        Me.NudZoomMin.Size = New System.Drawing.Size(140, 20)
        Me.NudZoomMin.TabIndex = 8
        '
        'NudZoomMax
        '
        Me.NudZoomMax.Location = New System.Drawing.Point(115, 183)
        Me.NudZoomMax.Name = "NudZoomMax"
        Me.NudZoomMax.Size = New System.Drawing.Size(140, 20)
        Me.NudZoomMax.TabIndex = 9
        '
        'Label5
        '
        Me.Label5.AutoSize = True
        Me.Label5.Location = New System.Drawing.Point(12, 159)
        Me.Label5.Name = "Label5"
        Me.Label5.Size = New System.Drawing.Size(54, 13)
        Me.Label5.TabIndex = 10
        Me.Label5.Text = "Zoom Min"
        '
        'Label6
        '
        Me.Label6.AutoSize = True
        Me.Label6.Location = New System.Drawing.Point(12, 185)
        Me.Label6.Name = "Label6"
        Me.Label6.Size = New System.Drawing.Size(57, 13)
        Me.Label6.TabIndex = 11
        Me.Label6.Text = "Zoom Max"
        '
        'BtnStartRefresh
        '
        Me.BtnStartRefresh.Location = New System.Drawing.Point(140, 316)
        Me.BtnStartRefresh.Name = "BtnStartRefresh"
        Me.BtnStartRefresh.Size = New System.Drawing.Size(132, 20)
        Me.BtnStartRefresh.TabIndex = 12
        Me.BtnStartRefresh.Text = "Start Refresh"
        Me.BtnStartRefresh.UseVisualStyleBackColor = True
        '
        'TxtTileInfo
        '
        Me.TxtTileInfo.Location = New System.Drawing.Point(18, 227)
        Me.TxtTileInfo.Name = "TxtTileInfo"
        Me.TxtTileInfo.Size = New System.Drawing.Size(236, 20)
        Me.TxtTileInfo.TabIndex = 13
        '
        'TxtStatus
        '
        Me.TxtStatus.Location = New System.Drawing.Point(18, 253)
        Me.TxtStatus.Multiline = True
        Me.TxtStatus.Name = "TxtStatus"
        Me.TxtStatus.Size = New System.Drawing.Size(236, 57)
        Me.TxtStatus.TabIndex = 14
        '
        'FrmMaintenance
        '
        Me.AutoScaleDimensions = New System.Drawing.SizeF(6.0!, 13.0!)
        Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font
        Me.ClientSize = New System.Drawing.Size(284, 348)
        Me.Controls.Add(Me.TxtStatus)
        Me.Controls.Add(Me.TxtTileInfo)
        Me.Controls.Add(Me.BtnStartRefresh)
        Me.Controls.Add(Me.Label6)
        Me.Controls.Add(Me.Label5)
        Me.Controls.Add(Me.NudZoomMax)
        Me.Controls.Add(Me.NudZoomMin)
        Me.Controls.Add(Me.Label4)
        Me.Controls.Add(Me.Label3)
        Me.Controls.Add(Me.Label2)
        Me.Controls.Add(Me.Label1)
        Me.Controls.Add(Me.TxtLonBottomRight)
        Me.Controls.Add(Me.TxtLatBottomRight)
        Me.Controls.Add(Me.TxtLonTopLeft)
        Me.Controls.Add(Me.TxtLatTopLeft)
        Me.Name = "FrmMaintenance"
        Me.Text = "FrmMaintenance"
        CType(Me.NudZoomMin, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.NudZoomMax, System.ComponentModel.ISupportInitialize).EndInit()
        Me.ResumeLayout(False)
        Me.PerformLayout()

    End Sub
    Friend WithEvents TxtLatTopLeft As TextBox
    Friend WithEvents TxtLonTopLeft As TextBox
    Friend WithEvents TxtLatBottomRight As TextBox
    Friend WithEvents TxtLonBottomRight As TextBox
    Friend WithEvents Label1 As Label
    Friend WithEvents Label2 As Label
    Friend WithEvents Label3 As Label
    Friend WithEvents Label4 As Label
    Friend WithEvents NudZoomMin As NumericUpDown
    Friend WithEvents NudZoomMax As NumericUpDown
    Friend WithEvents Label5 As Label
    Friend WithEvents Label6 As Label
    Friend WithEvents BtnStartRefresh As Button
    Friend WithEvents TxtTileInfo As TextBox
    Friend WithEvents TxtStatus As TextBox
End Class
