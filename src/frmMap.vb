' Shows a rendered map in a picture box and lets the user move around it: the pan buttons shift
' the view by a quarter of its span, the zoom buttons grow or shrink it, and a left-button drag
' picks a new area. The view is held in the shared corner values TL_Lat, TL_Lon, BR_Lat and
' BR_Lon. Each handler changes them, then calls UIView32_Map with the picture box size and
' MapFilename. It then reads that same file back into the picture box, so the render call must
' have finished writing it first. Load sets the corners, the picture size and MapFilename that
' every later handler relies on.
Imports System.IO
Imports System.Drawing
Imports OSM_Maptool.mod_AppConfig


Public Class frmMap


    Private CursorX1 As Integer
    Private CursorY1 As Integer
    Private CursorX2 As Integer
    Private CursorY2 As Integer
    Private blnMouseDown As Boolean

    Private pboxWidth As Integer
    Private pboxHeight As Integer
    Private MapFilename As String

    Private Sub pboxFinalMap_Click(ByVal sender As Object, ByVal e As System.EventArgs)

    End Sub

    ''' <summary>
    ''' Returns the live control height, not the pboxHeight field. The mouse handlers divide by it,
    ''' and because VB's / always works in Double, a zero height gives Infinity or NaN rather than
    ''' an exception.
    ''' </summary>
    Public Function get_pboxHeight() As Integer
        Return pboxFinalMap.Height

    End Function
    Public Function get_pboxWidth() As Integer
        Return pboxFinalMap.Width
    End Function

    Private Sub frmMap_KeyPress(ByVal sender As Object, ByVal e As System.Windows.Forms.KeyPressEventArgs) Handles Me.KeyPress
        ' Only echoes the key to debug output; no key changes the view.
        Debug.Print("Key pressed = " & e.KeyChar)
    End Sub

    Private Sub frmMap_Load(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Me.Load

        Me.Text = "User Map,  VELSAVIO OSM Mapserver"
        ToolStripStatusLabel2.Text = "...."

        ' Starting view. TL_Lat is above BR_Lat and TL_Lon is west of BR_Lon, so MouseMove takes
        ' the first longitude branch and the second latitude branch for these values.
        TL_Lat = 52.1387858074158
        TL_Lon = 4.63277387619019
        BR_Lat = 52.1025472003967
        BR_Lon = 4.72354688495398

        ' Fixed render size. It is passed to every UIView32_Map call and is the pixel count the
        ' mouse handlers divide the spans by.
        pboxFinalMap.Width = 1266
        pboxFinalMap.Height = 894
        ' Every render overwrites and then reloads this one file, so only one map image exists at
        ' a time.
        MapFilename = cThisApp.strAppDataPath & "\map.gif"
        Call init_app()   'initialisatie

    End Sub

    Private Sub pboxFinalMap_MouseDown(ByVal sender As System.Object, ByVal e As System.Windows.Forms.MouseEventArgs) Handles pboxFinalMap.MouseDown
        If e.Button = Windows.Forms.MouseButtons.Left Then
            ' MouseMove and MouseUp draw frames only while this is True, so a right-button press
            ' starts no rubber band and draws no frame.
            RubberBand.blnDragging = True
            ' Only the start point is stored here; MouseMove fills in the end point and the size
            ' as the drag goes on.
            RubberBand.X_start = e.X
            RubberBand.Y_start = e.Y
            ' No size until the mouse moves, so a click without a drag asks for no map.
            RubberBand.width = 0
            RubberBand.height = 0
            ' DrawReversibleFrame works in screen coordinates, so the rectangle in picture box
            ' pixels is converted first.
            RubberBandRectangle = pboxFinalMap.RectangleToScreen(New Drawing.Rectangle(RubberBand.x, RubberBand.y, RubberBand.width, RubberBand.height))
            System.Windows.Forms.ControlPaint.DrawReversibleFrame(RubberBandRectangle, Me.BackColor, FrameStyle.Dashed)
        End If

    End Sub

    Private Sub pboxFinalMap_MouseMove(ByVal sender As Object, ByVal e As System.Windows.Forms.MouseEventArgs) Handles pboxFinalMap.MouseMove

        Dim Lat, Lon As Double
        ' Degrees per pixel. For example, if Delta_Lon were 0.0908 across 1266 pixels, each pixel
        ' would be about 0.0000717 degrees, and x = 633 would add about 0.0454 to the western
        ' edge.
        Dim Delta_long As Double = Delta_Lon / get_pboxWidth()
        Dim Delta_latitude As Double = Delta_Lat / get_pboxHeight()

        If RubberBand.blnDragging Then
            ' Drawing the same reversible frame a second time restores the screen under it. This
            ' erases the previous frame before the new one is drawn, so only one frame shows
            ' during a drag.
            System.Windows.Forms.ControlPaint.DrawReversibleFrame(RubberBandRectangle, Me.BackColor, FrameStyle.Dashed)

            RubberBand.width = e.X - RubberBand.X_start
            RubberBand.height = e.Y - RubberBand.Y_start
            RubberBand.X_end = e.X
            RubberBand.Y_end = e.Y
            RubberBandRectangle = pboxFinalMap.RectangleToScreen(New Drawing.Rectangle(RubberBand.X_start, RubberBand.Y_start, RubberBand.width, RubberBand.height))
            System.Windows.Forms.ControlPaint.DrawReversibleFrame(RubberBandRectangle, Me.BackColor, FrameStyle.Dashed)
        End If

        If TL_Lon < BR_Lon Then
            Lon = TL_Lon + (e.X * Delta_long)
        Else
            Lon = BR_Lon + (get_pboxWidth() - e.X) * Delta_long
        End If
        ' With the starting corners TL_Lat is the larger value, so the else branch runs. At y = 0
        ' it gives BR_Lat + Delta_Lat, and at y = the picture height it gives BR_Lat, so the
        ' latitude falls as the mouse moves down.
        If TL_Lat < BR_Lat Then
            Lat = TL_Lat + (e.Y * Delta_latitude)
        Else
            Lat = BR_Lat + (get_pboxHeight() - e.Y) * Delta_latitude
        End If
        ToolStripStatusLabel1.Text = " Mouse Lon, Lat = " & Lon & ", " & Lat
    End Sub


    Private Sub pboxFinalMap_MouseUp(ByVal sender As Object, ByVal e As System.Windows.Forms.MouseEventArgs) Handles pboxFinalMap.MouseUp

        Dim TL_x As Integer
        Dim TL_y As Integer
        Dim BR_x As Integer
        Dim BR_y As Integer

        Dim Left_Top_Lon, Left_Top_Lat, Right_Bot_Lon, Right_Bot_Lat As Double

        Dim Delta_long As Double = Delta_Lon / get_pboxWidth()
        Dim Delta_latitude As Double = Delta_Lat / get_pboxHeight()

        Dim strs() As String
        Dim fs As FileStream

        If e.Button = Windows.Forms.MouseButtons.Right Then
        End If
        If e.Button = Windows.Forms.MouseButtons.Left Then
            RubberBand.blnDragging = False

            ' Erases the last frame MouseMove drew, leaving the map clean before the new image
            ' arrives.
            System.Windows.Forms.ControlPaint.DrawReversibleFrame(RubberBandRectangle, Me.BackColor, FrameStyle.Dashed)

            ' The size is end minus start, so only a drag down and to the right has a positive
            ' width and height and produces a new map.
            If RubberBand.width > 0 And RubberBand.height > 0 Then

                ' Orders the corners so TL_x and TL_y hold the smaller pixel values, whatever the
                ' drag direction.
                If RubberBand.X_start < RubberBand.X_end Then
                    TL_x = RubberBand.X_start
                    BR_x = RubberBand.X_end
                Else
                    TL_x = RubberBand.X_end
                    BR_x = RubberBand.X_start
                End If
                If RubberBand.Y_start < RubberBand.Y_end Then
                    TL_y = RubberBand.Y_start
                    BR_y = RubberBand.Y_end
                Else
                    TL_y = RubberBand.Y_end
                    BR_y = RubberBand.Y_start
                End If

                ' The new view's corners are worked out from the drag's start and end pixels,
                ' measured against the corners currently shown.
                Left_Top_Lon = map_X_to_Lon(TL_Lon, BR_Lon, RubberBand.X_start)
                Left_Top_Lat = map_Y_to_Lat(TL_Lat, BR_Lat, RubberBand.Y_start)
                Right_Bot_Lon = map_X_to_Lon(TL_Lon, BR_Lon, RubberBand.X_end)
                Right_Bot_Lat = map_Y_to_Lat(TL_Lat, BR_Lat, RubberBand.Y_end)


                Debug.Print("Mouse Up TL x1, y1  = " & RubberBand.X_start & ", " & RubberBand.Y_start & "     ,  RB x2, y2 =  " & RubberBand.X_end & ", " & RubberBand.Y_end)
                Debug.Print("        TL lon, lay= " & map_X_to_Lon(TL_Lon, BR_Lon, RubberBand.X_start) & ", " & map_Y_to_Lat(TL_Lat, BR_Lat, RubberBand.Y_start) & vbCrLf & "    , RB lon, lat = " & map_X_to_Lon(TL_Lon, BR_Lon, RubberBand.X_end) & ", " & map_Y_to_Lat(TL_Lat, BR_Lat, RubberBand.Y_end))

                strs = {"TL lon, lay= ", map_X_to_Lon(TL_Lon, BR_Lon, RubberBand.X_start), ", ", map_Y_to_Lat(TL_Lat, BR_Lat, RubberBand.Y_start), vbCrLf, "    , RB lon, lat = ", _
                                         map_X_to_Lon(TL_Lon, BR_Lon, RubberBand.X_end), ", ", map_Y_to_Lat(TL_Lat, BR_Lat, RubberBand.Y_end)}
                ' The message box is modal, so the new map is only rendered after the user closes
                ' it.
                MsgBox(String.Concat(strs), MsgBoxStyle.Information, "New map info")

                ' Renders the dragged area at the full picture box size.
                UIView32_Map(OSM_UIVIEW_MAPSERVER_VERSION, MapFilename, pboxFinalMap.Width, pboxFinalMap.Height, Left_Top_Lon, Left_Top_Lat, Right_Bot_Lon, Right_Bot_Lat, 0)
                fs = New FileStream(MapFilename, FileMode.Open, FileAccess.Read)
                pboxFinalMap.Image = New Bitmap(Image.FromStream(fs))
                fs.Close()

            End If

        End If
    End Sub


    Private Sub btnPanNorth_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnPanNorth.Click
        Dim fs As FileStream
        ' Disables the pan and zoom buttons and turns PictureBox1 orange-red while the render and
        ' reload run, so a second click cannot start an overlapping render.
        Call EnableControls(False)
        ' Both latitudes move by the same amount, so the span is kept and the view shifts by a
        ' quarter of Delta_Lat.
        TL_Lat = TL_Lat + (Delta_Lat / 4)
        TL_Lon = TL_Lon
        BR_Lat = BR_Lat + (Delta_Lat / 4)
        BR_Lon = BR_Lon
        UIView32_Map(OSM_UIVIEW_MAPSERVER_VERSION, MapFilename, pboxFinalMap.Width, pboxFinalMap.Height, TL_Lon, TL_Lat, BR_Lon, BR_Lat, 0)
        ' Loading through a FileStream that is then closed leaves map.gif unlocked, so the next
        ' render can overwrite it. Image.FromFile would hold the file until the image is disposed.
        ' A copy is shown, since an image from a stream needs the stream as long as it is used.
        fs = New FileStream(MapFilename, FileMode.Open, FileAccess.Read)
        pboxFinalMap.Image = New Bitmap(Image.FromStream(fs))
        fs.Close()
        Call EnableControls(True)

    End Sub

    Private Sub btnPanSouth_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnPanSouth.Click
        Dim fs As FileStream
        Call EnableControls(False)
        TL_Lat = TL_Lat - (Delta_Lat / 4)
        TL_Lon = TL_Lon
        BR_Lat = BR_Lat - (Delta_Lat / 4)
        BR_Lon = BR_Lon
        UIView32_Map(OSM_UIVIEW_MAPSERVER_VERSION, MapFilename, pboxFinalMap.Width, pboxFinalMap.Height, TL_Lon, TL_Lat, BR_Lon, BR_Lat, 0)
        fs = New FileStream(MapFilename, FileMode.Open, FileAccess.Read)
        pboxFinalMap.Image = New Bitmap(Image.FromStream(fs))
        fs.Close()
        Call EnableControls(True)
    End Sub

    Private Sub btnPanWest_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnPanWest.Click
        Dim fs As FileStream
        Call EnableControls(False)
        TL_Lat = TL_Lat
        ' Only the east and west pans pass the new longitudes through adjust_lon; the north and
        ' south pans use the latitudes unchanged.
        TL_Lon = adjust_lon(TL_Lon - (Delta_Lon / 4))
        BR_Lat = BR_Lat
        BR_Lon = adjust_lon(BR_Lon - (Delta_Lon / 4))
        UIView32_Map(OSM_UIVIEW_MAPSERVER_VERSION, MapFilename, pboxFinalMap.Width, pboxFinalMap.Height, TL_Lon, TL_Lat, BR_Lon, BR_Lat, 0)
        fs = New FileStream(MapFilename, FileMode.Open, FileAccess.Read)
        pboxFinalMap.Image = New Bitmap(Image.FromStream(fs))
        fs.Close()
        Call EnableControls(True)
    End Sub

    Private Sub btnPanEast_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnPanEast.Click
        Dim fs As FileStream
        Call EnableControls(False)
        TL_Lat = TL_Lat
        TL_Lon = adjust_lon(TL_Lon + (Delta_Lon / 4))
        BR_Lat = BR_Lat
        BR_Lon = adjust_lon(BR_Lon + (Delta_Lon / 4))
        UIView32_Map(OSM_UIVIEW_MAPSERVER_VERSION, MapFilename, pboxFinalMap.Width, pboxFinalMap.Height, TL_Lon, TL_Lat, BR_Lon, BR_Lat, 0)
        fs = New FileStream(MapFilename, FileMode.Open, FileAccess.Read)
        pboxFinalMap.Image = New Bitmap(Image.FromStream(fs))
        fs.Close()
        Call EnableControls(True)
    End Sub


    ''' <summary>
    ''' Re-renders the current corners without changing them, then calls UIView32_INF with the same
    ''' corners.
    ''' </summary>
    Private Sub Button3_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Button3.Click
        Dim fs As FileStream
        UIView32_Map(OSM_UIVIEW_MAPSERVER_VERSION, MapFilename, pboxFinalMap.Width, pboxFinalMap.Height, TL_Lon, TL_Lat, BR_Lon, BR_Lat, 0)
        fs = New FileStream(MapFilename, FileMode.Open, FileAccess.Read)
        pboxFinalMap.Image = New Bitmap(Image.FromStream(fs))
        fs.Close()
        ' This call takes latitude before longitude for each corner, while UIView32_Map takes
        ' longitude first.
        UIView32_INF("a.INF", "plaatje", TL_Lat, TL_Lon, BR_Lat, BR_Lon)
    End Sub

    Private Sub btnZoomOut_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnZoomOut.Click
        Dim fs As FileStream
        ' Each edge moves outward by half of Delta_Lat and Delta_Lon. If those equal the current
        ' spans, every span doubles; with the starting latitude span of about 0.0362, it grows to
        ' about 0.0725.
        TL_Lat = TL_Lat + (Delta_Lat / 2)
        TL_Lon = TL_Lon - (Delta_Lon / 2)
        BR_Lat = BR_Lat - (Delta_Lat / 2)
        BR_Lon = BR_Lon + (Delta_Lon / 2)
        UIView32_Map(OSM_UIVIEW_MAPSERVER_VERSION, MapFilename, pboxFinalMap.Width, pboxFinalMap.Height, TL_Lon, TL_Lat, BR_Lon, BR_Lat, 0)
        wait(200)
        fs = New FileStream(MapFilename, FileMode.Open, FileAccess.Read)
        pboxFinalMap.Image = New Bitmap(Image.FromStream(fs))
        fs.Close()
    End Sub

    Private Sub btnZoomIn_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnZoomIn.Click
        Dim fs As FileStream
        ' Each edge moves inward by a quarter of the deltas. If those equal the spans, the view
        ' keeps its centre and halves in each direction.
        TL_Lat = TL_Lat - (Delta_Lat / 4)
        TL_Lon = TL_Lon + (Delta_Lon / 4)
        BR_Lat = BR_Lat + (Delta_Lat / 4)
        BR_Lon = BR_Lon - (Delta_Lon / 4)
        UIView32_Map(OSM_UIVIEW_MAPSERVER_VERSION, MapFilename, pboxFinalMap.Width, pboxFinalMap.Height, TL_Lon, TL_Lat, BR_Lon, BR_Lat, 0)
        wait(200)
        fs = New FileStream(MapFilename, FileMode.Open, FileAccess.Read)
        pboxFinalMap.Image = New Bitmap(Image.FromStream(fs))
        fs.Close()
    End Sub

    Private Sub pboxFinalMap_Click_1(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles pboxFinalMap.Click

    End Sub
    ''' <summary>
    ''' Switches the six pan and zoom buttons together and shows the state on PictureBox1: light
    ''' green when the buttons are enabled, orange-red while they are disabled.
    ''' </summary>
    Public Sub EnableControls(ByVal blnEnable As Boolean)

        With Me
            If blnEnable = True Then
                .btnZoomIn.Enabled = True
                .btnZoomOut.Enabled = True
                .btnPanEast.Enabled = True
                .btnPanWest.Enabled = True
                .btnPanNorth.Enabled = True
                .btnPanSouth.Enabled = True
                .PictureBox1.BackColor = System.Drawing.Color.LightGreen
            Else
                .btnZoomIn.Enabled = False
                .btnZoomOut.Enabled = False
                .btnPanEast.Enabled = False
                .btnPanWest.Enabled = False
                .btnPanNorth.Enabled = False
                .btnPanSouth.Enabled = False
                .PictureBox1.BackColor = System.Drawing.Color.OrangeRed
            End If

        End With

    End Sub
End Class
