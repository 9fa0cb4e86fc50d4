<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class frmMap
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
        Dim resources As System.ComponentModel.ComponentResourceManager = New System.ComponentModel.ComponentResourceManager(GetType(frmMap))
        Me.StatusStrip1 = New System.Windows.Forms.StatusStrip
        Me.ToolStripStatusLabel1 = New System.Windows.Forms.ToolStripStatusLabel
        Me.ToolStripDropDownButton1 = New System.Windows.Forms.ToolStripDropDownButton
        Me.ToolStripStatusLabel2 = New System.Windows.Forms.ToolStripStatusLabel
        Me.SplitContainer1 = New System.Windows.Forms.SplitContainer
        Me.Button3 = New System.Windows.Forms.Button
        Me.btnPanSouth = New System.Windows.Forms.Button
        Me.btnPanNorth = New System.Windows.Forms.Button
        Me.btnPanEast = New System.Windows.Forms.Button
        Me.btnPanWest = New System.Windows.Forms.Button
        Me.lblZoomValue = New System.Windows.Forms.Label
        Me.btnZoomIn = New System.Windows.Forms.Button
        Me.btnZoomOut = New System.Windows.Forms.Button
        Me.pboxFinalMap = New System.Windows.Forms.PictureBox
        Me.PictureBox1 = New System.Windows.Forms.PictureBox
        Me.StatusStrip1.SuspendLayout()
        Me.SplitContainer1.Panel1.SuspendLayout()
        Me.SplitContainer1.Panel2.SuspendLayout()
        Me.SplitContainer1.SuspendLayout()
        CType(Me.pboxFinalMap, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.PictureBox1, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.SuspendLayout()
        '
        'StatusStrip1
        '
        Me.StatusStrip1.Items.AddRange(New System.Windows.Forms.ToolStripItem() {Me.ToolStripStatusLabel1, Me.ToolStripDropDownButton1, Me.ToolStripStatusLabel2})
        Me.StatusStrip1.Location = New System.Drawing.Point(0, 507)
        Me.StatusStrip1.Name = "StatusStrip1"
        Me.StatusStrip1.Size = New System.Drawing.Size(519, 22)
        Me.StatusStrip1.TabIndex = 1
        Me.StatusStrip1.Text = "StatusStrip1"
        '
        'ToolStripStatusLabel1
        '
        Me.ToolStripStatusLabel1.Name = "ToolStripStatusLabel1"
        Me.ToolStripStatusLabel1.Size = New System.Drawing.Size(111, 17)
        Me.ToolStripStatusLabel1.Text = "ToolStripStatusLabel1"
        '
        'ToolStripDropDownButton1
        '
        Me.ToolStripDropDownButton1.DisplayStyle = System.Windows.Forms.ToolStripItemDisplayStyle.Image
        Me.ToolStripDropDownButton1.Image = CType(resources.GetObject("ToolStripDropDownButton1.Image"), System.Drawing.Image)
        Me.ToolStripDropDownButton1.ImageTransparentColor = System.Drawing.Color.Magenta
        Me.ToolStripDropDownButton1.Name = "ToolStripDropDownButton1"
        Me.ToolStripDropDownButton1.Size = New System.Drawing.Size(29, 20)
        Me.ToolStripDropDownButton1.Text = "ToolStripDropDownButton1"
        '
        'ToolStripStatusLabel2
        '
        Me.ToolStripStatusLabel2.Name = "ToolStripStatusLabel2"
        Me.ToolStripStatusLabel2.Size = New System.Drawing.Size(364, 17)
        Me.ToolStripStatusLabel2.Spring = True
        Me.ToolStripStatusLabel2.Text = "ToolStripStatusLabel2"
        Me.ToolStripStatusLabel2.TextAlign = System.Drawing.ContentAlignment.MiddleRight
        '
        'SplitContainer1
        '
        Me.SplitContainer1.Dock = System.Windows.Forms.DockStyle.Fill
        Me.SplitContainer1.Location = New System.Drawing.Point(0, 0)
        Me.SplitContainer1.Name = "SplitContainer1"
        '
        'SplitContainer1.Panel1
        '
        Me.SplitContainer1.Panel1.Controls.Add(Me.PictureBox1)
        Me.SplitContainer1.Panel1.Controls.Add(Me.Button3)
        Me.SplitContainer1.Panel1.Controls.Add(Me.btnPanSouth)
        Me.SplitContainer1.Panel1.Controls.Add(Me.btnPanNorth)
        Me.SplitContainer1.Panel1.Controls.Add(Me.btnPanEast)
        Me.SplitContainer1.Panel1.Controls.Add(Me.btnPanWest)
        Me.SplitContainer1.Panel1.Controls.Add(Me.lblZoomValue)
        Me.SplitContainer1.Panel1.Controls.Add(Me.btnZoomIn)
        Me.SplitContainer1.Panel1.Controls.Add(Me.btnZoomOut)
        '
        'SplitContainer1.Panel2
        '
        Me.SplitContainer1.Panel2.Controls.Add(Me.pboxFinalMap)
        Me.SplitContainer1.Size = New System.Drawing.Size(519, 507)
        Me.SplitContainer1.SplitterDistance = 66
        Me.SplitContainer1.TabIndex = 3
        '
        'Button3
        '
        Me.Button3.Location = New System.Drawing.Point(9, 242)
        Me.Button3.Name = "Button3"
        Me.Button3.Size = New System.Drawing.Size(19, 262)
        Me.Button3.TabIndex = 7
        Me.Button3.Text = "Create      Map" & Global.Microsoft.VisualBasic.ChrW(13) & "         "
        Me.Button3.UseVisualStyleBackColor = True
        '
        'btnPanSouth
        '
        Me.btnPanSouth.Location = New System.Drawing.Point(6, 211)
        Me.btnPanSouth.Name = "btnPanSouth"
        Me.btnPanSouth.Size = New System.Drawing.Size(19, 25)
        Me.btnPanSouth.TabIndex = 6
        Me.btnPanSouth.Text = "V"
        Me.btnPanSouth.UseVisualStyleBackColor = True
        '
        'btnPanNorth
        '
        Me.btnPanNorth.Location = New System.Drawing.Point(7, 122)
        Me.btnPanNorth.Name = "btnPanNorth"
        Me.btnPanNorth.Size = New System.Drawing.Size(19, 25)
        Me.btnPanNorth.TabIndex = 5
        Me.btnPanNorth.Text = "^"
        Me.btnPanNorth.UseVisualStyleBackColor = True
        '
        'btnPanEast
        '
        Me.btnPanEast.Location = New System.Drawing.Point(6, 180)
        Me.btnPanEast.Name = "btnPanEast"
        Me.btnPanEast.Size = New System.Drawing.Size(19, 25)
        Me.btnPanEast.TabIndex = 4
        Me.btnPanEast.Text = ">"
        Me.btnPanEast.UseVisualStyleBackColor = True
        '
        'btnPanWest
        '
        Me.btnPanWest.Location = New System.Drawing.Point(6, 149)
        Me.btnPanWest.Name = "btnPanWest"
        Me.btnPanWest.Size = New System.Drawing.Size(19, 25)
        Me.btnPanWest.TabIndex = 3
        Me.btnPanWest.Text = "<"
        Me.btnPanWest.UseVisualStyleBackColor = True
        '
        'lblZoomValue
        '
        Me.lblZoomValue.AutoSize = True
        Me.lblZoomValue.Location = New System.Drawing.Point(3, 106)
        Me.lblZoomValue.Name = "lblZoomValue"
        Me.lblZoomValue.Size = New System.Drawing.Size(23, 13)
        Me.lblZoomValue.TabIndex = 2
        Me.lblZoomValue.Text = "Z:0"
        '
        'btnZoomIn
        '
        Me.btnZoomIn.Location = New System.Drawing.Point(3, 46)
        Me.btnZoomIn.Name = "btnZoomIn"
        Me.btnZoomIn.Size = New System.Drawing.Size(18, 28)
        Me.btnZoomIn.TabIndex = 1
        Me.btnZoomIn.Text = "+"
        Me.btnZoomIn.UseVisualStyleBackColor = True
        '
        'btnZoomOut
        '
        Me.btnZoomOut.Location = New System.Drawing.Point(3, 12)
        Me.btnZoomOut.Name = "btnZoomOut"
        Me.btnZoomOut.Size = New System.Drawing.Size(18, 28)
        Me.btnZoomOut.TabIndex = 0
        Me.btnZoomOut.Text = "-"
        Me.btnZoomOut.UseVisualStyleBackColor = True
        '
        'pboxFinalMap
        '
        Me.pboxFinalMap.Dock = System.Windows.Forms.DockStyle.Fill
        Me.pboxFinalMap.Location = New System.Drawing.Point(0, 0)
        Me.pboxFinalMap.Name = "pboxFinalMap"
        Me.pboxFinalMap.Size = New System.Drawing.Size(449, 507)
        Me.pboxFinalMap.TabIndex = 0
        Me.pboxFinalMap.TabStop = False
        '
        'PictureBox1
        '
        Me.PictureBox1.Location = New System.Drawing.Point(32, 11)
        Me.PictureBox1.Name = "PictureBox1"
        Me.PictureBox1.Size = New System.Drawing.Size(24, 28)
        Me.PictureBox1.TabIndex = 8
        Me.PictureBox1.TabStop = False
        '
        'frmMap
        '
        Me.AutoScaleDimensions = New System.Drawing.SizeF(6.0!, 13.0!)
        Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font
        Me.ClientSize = New System.Drawing.Size(519, 529)
        Me.Controls.Add(Me.SplitContainer1)
        Me.Controls.Add(Me.StatusStrip1)
        Me.Name = "frmMap"
        Me.Text = "frmMap"
        Me.StatusStrip1.ResumeLayout(False)
        Me.StatusStrip1.PerformLayout()
        Me.SplitContainer1.Panel1.ResumeLayout(False)
        Me.SplitContainer1.Panel1.PerformLayout()
        Me.SplitContainer1.Panel2.ResumeLayout(False)
        Me.SplitContainer1.ResumeLayout(False)
        CType(Me.pboxFinalMap, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.PictureBox1, System.ComponentModel.ISupportInitialize).EndInit()
        Me.ResumeLayout(False)
        Me.PerformLayout()

    End Sub
    Friend WithEvents StatusStrip1 As System.Windows.Forms.StatusStrip
    Friend WithEvents ToolStripStatusLabel1 As System.Windows.Forms.ToolStripStatusLabel
    Friend WithEvents ToolStripStatusLabel2 As System.Windows.Forms.ToolStripStatusLabel
    Friend WithEvents SplitContainer1 As System.Windows.Forms.SplitContainer
    Friend WithEvents pboxFinalMap As System.Windows.Forms.PictureBox
    Friend WithEvents btnZoomIn As System.Windows.Forms.Button
    Friend WithEvents btnZoomOut As System.Windows.Forms.Button
    Friend WithEvents lblZoomValue As System.Windows.Forms.Label
    Friend WithEvents btnPanSouth As System.Windows.Forms.Button
    Friend WithEvents btnPanNorth As System.Windows.Forms.Button
    Friend WithEvents btnPanEast As System.Windows.Forms.Button
    Friend WithEvents btnPanWest As System.Windows.Forms.Button
    Friend WithEvents ToolStripDropDownButton1 As System.Windows.Forms.ToolStripDropDownButton
    Friend WithEvents Button3 As System.Windows.Forms.Button
    Friend WithEvents PictureBox1 As System.Windows.Forms.PictureBox
End Class
