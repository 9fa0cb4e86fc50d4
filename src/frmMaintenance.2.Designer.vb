<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class frmMaintenance
    Inherits System.Windows.Forms.Form

    'Das Formular überschreibt den Löschvorgang, um die Komponentenliste zu bereinigen.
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

    'Wird vom Windows Form-Designer benötigt.

    'Hinweis: Die folgende Prozedur ist für den Windows Form-Designer erforderlich.
    'Das Bearbeiten ist mit dem Windows Form-Designer möglich.  
    'Das Bearbeiten mit dem Code-Editor ist nicht möglich.
    <System.Diagnostics.DebuggerStepThrough()> _
    Private Sub InitializeComponent()
        Me.txtLatTopLeft = New System.Windows.Forms.TextBox
        Me.txtLatBottomRight = New System.Windows.Forms.TextBox
        Me.txtLonTopLeft = New System.Windows.Forms.TextBox
        Me.txtLonBottomRight = New System.Windows.Forms.TextBox
        Me.nudZoomMin = New System.Windows.Forms.NumericUpDown
        Me.nudZoomMax = New System.Windows.Forms.NumericUpDown
        Me.Label1 = New System.Windows.Forms.Label
        Me.Label2 = New System.Windows.Forms.Label
        Me.Label3 = New System.Windows.Forms.Label
        Me.Label4 = New System.Windows.Forms.Label
        Me.Label5 = New System.Windows.Forms.Label
        Me.Label6 = New System.Windows.Forms.Label
        Me.btnOK = New System.Windows.Forms.Button
        Me.txtStatus = New System.Windows.Forms.TextBox
        CType(Me.nudZoomMin, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.nudZoomMax, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.SuspendLayout()
        '
        'txtLatTopLeft
        '
        Me.txtLatTopLeft.Location = New System.Drawing.Point(136, 30)
        Me.txtLatTopLeft.Name = "txtLatTopLeft"
        Me.txtLatTopLeft.Size = New System.Drawing.Size(131, 20)
        Me.txtLatTopLeft.TabIndex = 0
        Me.txtLatTopLeft.Text = "53.66"
        '
        'txtLatBottomRight
        '
        Me.txtLatBottomRight.Location = New System.Drawing.Point(136, 82)
        Me.txtLatBottomRight.Name = "txtLatBottomRight"
        Me.txtLatBottomRight.Size = New System.Drawing.Size(131, 20)
        Me.txtLatBottomRight.TabIndex = 1
        '
        'txtLonTopLeft
        '
        Me.txtLonTopLeft.Location = New System.Drawing.Point(136, 56)
        Me.txtLonTopLeft.Name = "txtLonTopLeft"
        Me.txtLonTopLeft.Size = New System.Drawing.Size(131, 20)
        Me.txtLonTopLeft.TabIndex = 2
        '
        'txtLonBottomRight
        '
        Me.txtLonBottomRight.Location = New System.Drawing.Point(136, 108)
        Me.txtLonBottomRight.Name = "txtLonBottomRight"
        Me.txtLonBottomRight.Size = New System.Drawing.Size(131, 20)
        Me.txtLonBottomRight.TabIndex = 3
        '
        'nudZoomMin
        '
        Me.nudZoomMin.Location = New System.Drawing.Point(136, 149)
        Me.nudZoomMin.Name = "nudZoomMin"
        Me.nudZoomMin.Size = New System.Drawing.Size(84, 20)
        Me.nudZoomMin.TabIndex = 4
        '
        'nudZoomMax
        '
        Me.nudZoomMax.Location = New System.Drawing.Point(136, 188)
        Me.nudZoomMax.Name = "nudZoomMax"
        Me.nudZoomMax.Size = New System.Drawing.Size(84, 20)
        Me.nudZoomMax.TabIndex = 5
        '
        'Label1
        '
        Me.Label1.AutoSize = True
        Me.Label1.Location = New System.Drawing.Point(16, 34)
        Me.Label1.Name = "Label1"
        Me.Label1.Size = New System.Drawing.Size(62, 13)
        Me.Label1.TabIndex = 6
        Me.Label1.Text = "Lat TopLeft"
        '
        'Label2
        '
        Me.Label2.AutoSize = True
        Me.Label2.Location = New System.Drawing.Point(16, 59)
        Me.Label2.Name = "Label2"
        Me.Label2.Size = New System.Drawing.Size(65, 13)
        Me.Label2.TabIndex = 7
        Me.Label2.Text = "Lon TopLeft"
        '
        'Label3
        '
        Me.Label3.AutoSize = True
        Me.Label3.Location = New System.Drawing.Point(16, 85)
        Me.Label3.Name = "Label3"
        Me.Label3.Size = New System.Drawing.Size(83, 13)
        Me.Label3.TabIndex = 8
        Me.Label3.Text = "Lat BottomRight"
        '
        'Label4
        '
        Me.Label4.AutoSize = True
        Me.Label4.Location = New System.Drawing.Point(16, 111)
        Me.Label4.Name = "Label4"
        Me.Label4.Size = New System.Drawing.Size(86, 13)
        Me.Label4.TabIndex = 9
        Me.Label4.Text = "Lon BottomRight"
        '
        'Label5
        '
        Me.Label5.AutoSize = True
        Me.Label5.Location = New System.Drawing.Point(16, 151)
        Me.Label5.Name = "Label5"
        Me.Label5.Size = New System.Drawing.Size(39, 13)
        Me.Label5.TabIndex = 10
        Me.Label5.Text = "Label5"
        '
        'Label6
        '
        Me.Label6.AutoSize = True
        Me.Label6.Location = New System.Drawing.Point(16, 190)
        Me.Label6.Name = "Label6"
        Me.Label6.Size = New System.Drawing.Size(39, 13)
        Me.Label6.TabIndex = 11
        Me.Label6.Text = "Label6"
        '
        'btnOK
        '
        Me.btnOK.Location = New System.Drawing.Point(277, 303)
        Me.btnOK.Name = "btnOK"
        Me.btnOK.Size = New System.Drawing.Size(75, 23)
        Me.btnOK.TabIndex = 12
        Me.btnOK.Text = "Button1"
        Me.btnOK.UseVisualStyleBackColor = True
        '
        'txtStatus
        '
        Me.txtStatus.Location = New System.Drawing.Point(19, 225)
        Me.txtStatus.Multiline = True
        Me.txtStatus.Name = "txtStatus"
        Me.txtStatus.Size = New System.Drawing.Size(333, 72)
        Me.txtStatus.TabIndex = 13
        '
        'frmMaintenance
        '
        Me.AutoScaleDimensions = New System.Drawing.SizeF(6.0!, 13.0!)
        Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font
        Me.ClientSize = New System.Drawing.Size(364, 338)
        Me.Controls.Add(Me.txtStatus)
        Me.Controls.Add(Me.btnOK)
        Me.Controls.Add(Me.Label6)
        Me.Controls.Add(Me.Label5)
        Me.Controls.Add(Me.Label4)
        Me.Controls.Add(Me.Label3)
        Me.Controls.Add(Me.Label2)
        Me.Controls.Add(Me.Label1)
        Me.Controls.Add(Me.nudZoomMax)
        Me.Controls.Add(Me.nudZoomMin)
        Me.Controls.Add(Me.txtLonBottomRight)
        Me.Controls.Add(Me.txtLonTopLeft)
        Me.Controls.Add(Me.txtLatBottomRight)
        Me.Controls.Add(Me.txtLatTopLeft)
        Me.Name = "frmMaintenance"
        Me.Text = "frmMaintenance"
        CType(Me.nudZoomMin, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.nudZoomMax, System.ComponentModel.ISupportInitialize).EndInit()
        Me.ResumeLayout(False)
        Me.PerformLayout()

    End Sub
    Friend WithEvents btnOK As System.Windows.Forms.Button
End Class
