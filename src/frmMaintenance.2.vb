''' <summary>
''' Holds a latitude/longitude bounding box and a zoom range for fetching tiles. Load fills the
''' controls with the defaults, and OK reads the controls back into the fields before passing them
''' to FetchTiles.
''' </summary>
Public Class frmMaintenance

    Private dblLatTL As Double
    Private dblLonTL As Double
    Private dblLatBR As Double
    Private dblLonBR As Double

    Private ZoomMax As Integer
    Private ZoomMin As Integer

    Private Sub frmMaintenance_Load(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles MyBase.Load

        ' The top-left corner lies north-west of the bottom-right one: latitude 53.66 is above
        ' 50.25 and longitude 3.0 is below 7.33.
        dblLatTL = 53.66
        dblLonTL = 3.0
        dblLatBR = 50.25
        dblLonBR = 7.33

        ' Setting the minimum and maximum to 14 gives a single zoom level.
        ZoomMin = 14
        ZoomMax = 14

        txtLatTopLeft.Text = dblLatTL
        txtLonTopLeft.Text = dblLonTL
        txtLatBottomRight.Text = dblLatBR
        txtLonBottomRight.Text = dblLonBR
        nudZoomMin.Value = ZoomMin
        nudZoomMax.Value = ZoomMax

    End Sub

    Private Sub btnOK_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnOK.Click

        ' Uses the values in the text boxes and zoom controls, as the user set them.
        dblLatTL = txtLatTopLeft.Text
        ' The Text-to-Double assignments convert implicitly, so non-numeric text throws before
        ' FetchTiles runs.
        dblLonTL = txtLonTopLeft.Text
        dblLatBR = txtLatBottomRight.Text
        dblLonBR = txtLonBottomRight.Text
        ZoomMin = nudZoomMin.Value
        ZoomMax = nudZoomMax.Value
        ' The arguments go in corner order (top-left latitude and longitude, then bottom-right),
        ' followed by the minimum and maximum zoom.
        Call FetchTiles(dblLatTL, dblLonTL, dblLatBR, dblLonBR, ZoomMin, ZoomMax)

    End Sub
End Class
