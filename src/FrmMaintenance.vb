''' <summary>
''' Seeds a map rectangle (top-left and bottom-right latitude/longitude) and a zoom range into the
''' form's inputs on load. On the button click it reads them back and passes them to FetchTiles.
''' </summary>
Public Class FrmMaintenance
    Dim dblLatTL As Double
    Dim dblLonTL As Double
    Dim dblLatBR As Double
    Dim dblLonBR As Double
    Dim ZoomMax As Integer
    Dim ZoomMin As Integer

    Private Sub BtnStartRefresh_Click(sender As Object, e As EventArgs) Handles BtnStartRefresh.Click
        ' The area and the zoom range are read back from the form, as the user set them.
        dblLatTL = TxtLatTopLeft.Text
        dblLonTL = TxtLonTopLeft.Text
        dblLatBR = TxtLatBottomRight.Text
        dblLonBR = TxtLonBottomRight.Text
        ZoomMin = NudZoomMin.Value
        ZoomMax = NudZoomMax.Value
        FetchTiles(dblLatTL, dblLonTL, dblLatBR, dblLonBR, ZoomMin, ZoomMax)
        ' This replaces the whole status text, and it is set only after FetchTiles has returned.
        TxtStatus.Text = vbCrLf & "Finished!"
    End Sub

    Private Sub FrmMaintenance_Load(sender As Object, e As EventArgs) Handles MyBase.Load
        dblLatTL = 53.66
        dblLonTL = 3.0
        dblLatBR = 50.25
        dblLonBR = 7.33
        ZoomMin = 7
        ' Min and max are both 7, so the form opens with a single zoom level.
        ZoomMax = 7

        TxtLatTopLeft.Text = dblLatTL
        TxtLonTopLeft.Text = dblLonTL
        TxtLatBottomRight.Text = dblLatBR
        TxtLonBottomRight.Text = dblLonBR
        ' Setting Value outside a NumericUpDown's Minimum–Maximum raises an exception, so 7 must
        ' lie within both controls' ranges.
        NudZoomMin.Value = ZoomMin
        NudZoomMax.Value = ZoomMax
    End Sub
End Class
