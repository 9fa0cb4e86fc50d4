''' <summary>
''' Buttons drive the map display: one shows a tile from typed coordinates and zoom, and the other
''' stores typed corner coordinates in shared variables, builds a map and then opens the map form.
''' </summary>
Public Class Form1
  Dim strOutputFilename As String = ""

  Private Sub Form1_Load(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles MyBase.Load

  End Sub


  Private Sub Button1_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Button1.Click

    display_tile(txtTileLat.Text, txtTileLon.Text, nudZoom.Value)

  End Sub


  Private Sub Button2_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Button2.Click

    TL_Lat = txtTL_Lat.Text
    TL_Lon = txtTL_Lon.Text

    BR_Lat = txtBR_Lat.Text
    BR_Lon = txtBR_Lon.Text

    ' Taking the absolute value keeps the latitude span positive whichever corner is further
    ' north; for example, 51.5 and 51.3 give 0.2.
    Delta_Lat = Math.Abs(TL_Lat - BR_Lat)

    UIView32_Map("2.0.0", "a.gif", 400, 600, TL_Lon, TL_Lat, BR_Lon, BR_Lat, 0)

    frmMap.Show()

  End Sub
End Class
