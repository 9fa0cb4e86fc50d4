' Draws a grid with one cell per map tile inside a fixed latitude/longitude rectangle, coloured by
' whether a tile file exists and whether it is older than the configured expiration. On load the
' form maximizes, sizes the picture box, and calls teken for each zoom level in the range. teken
' turns the corners into tile indices through modOSM, colours each cell from get_tile_status, and
' repaints after each column.
Imports System.IO

Public Class frmTiles
    Dim Count As Integer = 3
    Dim x0 As Single = 17
    Dim x1 As Single = 235
    Dim y0 As Single = 81
    Dim y1 As Single = 154
    Dim rectangle1 As Rectangle = New Rectangle()
    Dim rectX1 As Integer
    Dim rectY1 As Integer
    Dim rectX2 As Integer
    Dim rectY2 As Integer
    Dim dblLatTL As Double
    Dim dblLonTL As Double
    Dim dblLatBR As Double
    Dim dblLonBR As Double
    Dim ZoomMax As Integer
    Dim ZoomMin As Integer

    Private Sub frmTiles_Load(sender As Object, e As EventArgs) Handles MyBase.Load
        rectX1 = 0
        rectY1 = 0
        rectX2 = 100
        rectY2 = 100

        dblLatTL = 53.66
        dblLonTL = 3.0
        dblLatBR = 50.25
        dblLonBR = 7.33

        ' Min equals max, so only zoom 14 is drawn.
        ZoomMin = 14
        ZoomMax = 14

        Me.WindowState = FormWindowState.Maximized

        PictureBox1.Top = 10
        PictureBox1.Left = 10
        PictureBox1.Width = Width - 60
        PictureBox1.Height = Height - 70
        Refresh()

        Dim intZoom As Integer

        ' Each call draws on a new bitmap and assigns it to the picture box, so only the last zoom
        ' level stays visible.
        For intZoom = ZoomMin To ZoomMax
            teken(PictureBox1, dblLatTL, dblLonTL, dblLatBR, dblLonBR, intZoom)
        Next
    End Sub

    Sub teken(ByVal pc As PictureBox, lat_tl As Double, lon_tl As Double, lat_br As Double, lon_br As Double, Zoom As Integer)
        Dim xtile_tl, ytile_tl, xtile_br, ytile_br As Integer
        Dim ix, iy As Integer
        Dim dx, dy As Integer
        Dim b As Pen

        Dim B1 As Bitmap = New Bitmap(pc.Width, pc.Height)
        Dim G1 As Graphics = Graphics.FromImage(B1)

        xtile_tl = modOSM.tilex(lon_tl, Zoom)
        ytile_tl = modOSM.tiley(lat_tl, Zoom)
        xtile_br = modOSM.tilex(lon_br, Zoom)
        ytile_br = modOSM.tiley(lat_br, Zoom)

        ' Whole pixels per tile, for every tile from the first to the last corner tile, so the grid
        ' fits the picture; e.g. 998 pixels over 100 tiles gives 9.
        dx = (pc.Width - 2) \ (xtile_br - xtile_tl + 1)
        dy = (pc.Height - 2) \ (ytile_br - ytile_tl + 1)

        ' These loops run only when the bottom-right tile indices are not below the top-left ones.
        For ix = xtile_tl To xtile_br
            For iy = ytile_tl To ytile_br
                ' Status 0 (no file) is red, 1 (fresh) is green and 2 (expired) is black.
                ' get_tile_status returns only these three, so blue is not reached from it.
                Select Case get_tile_status(ix, iy, Zoom)
                    Case 0
                        b = Pens.Red
                    Case 1
                        b = Pens.Green
                    Case 2
                        b = Pens.Black
                    Case Else
                        b = Pens.Blue
                End Select

                ' Cells start 1 pixel in and are 2 pixels narrower than the step, which leaves a
                ' gap. With dx 9, the fourth column starts at x 28 and is 7 wide.
                rectangle1.X = (ix - xtile_tl) * dx + 1
                rectangle1.Y = (iy - ytile_tl) * dy + 1
                rectangle1.Width = Math.Abs(dx) - 2
                rectangle1.Height = Math.Abs(dy) - 2
                Try
                    G1.DrawRectangle(b, rectangle1)
                Catch ex1 As Exception
                End Try

                Application.DoEvents()
            Next iy

            ' The bitmap is reassigned and repainted after each column, so the grid grows column
            ' by column while DoEvents keeps the window responsive.
            pc.Image = B1
            Application.DoEvents()
            Refresh()
            Application.DoEvents()
        Next ix

        pc.Image = B1
        G1.Dispose()
        Refresh()

    End Sub

    Function get_tile_status(xtile As Integer, ytile As Integer, Zoom As Integer) As Integer
        Dim itile_status As Integer
        If File.Exists(modOSM.tile_Path(xtile, ytile, Zoom, True)) Then
            Dim FInfo As FileInfo = New FileInfo(modOSM.tile_Path(xtile, ytile, Zoom, True))
            ' Age comes from the creation time, counted in whole days, and must exceed the limit.
            ' With a limit of 30, a file 30.9 days old counts as 30 and stays fresh.
            If (Now() - FInfo.CreationTime).Days > mod_AppConfig.OSM_settings.expiration_days Then
                itile_status = 2
            Else
                itile_status = 1
            End If
        Else
            itile_status = 0
        End If
        get_tile_status = itile_status
    End Function
End Class
