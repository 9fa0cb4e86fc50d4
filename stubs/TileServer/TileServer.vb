' Stand-in for the OpenStreetMap tile server, for tries and tests on this machine only.
' Usage: mono TileServer.exe <port>
' Listens on 127.0.0.1:<port> and answers GET .../{z}/{x}/{y}.png with a 256x256 PNG drawn from
' z, x and y (the tile's numbers on a colour computed from them), 404 for any other path.
' Every request line is printed on standard output.
Imports System.Net
Imports System.Net.Sockets
Imports System.Text.RegularExpressions

Module TileServer
    Sub Main(ByVal args As String())
        Dim listener As New TcpListener(IPAddress.Loopback, CInt(args(0)))
        listener.Start()
        Console.WriteLine("listening on http://127.0.0.1:" & args(0) & "/")
        Do
            Using client As TcpClient = listener.AcceptTcpClient()
                Try
                    Answer(client.GetStream())
                Catch ex As IOException
                    Console.WriteLine("error " & ex.Message)
                End Try
            End Using
        Loop
    End Sub

    Private Sub Answer(ByVal stream As NetworkStream)
        Dim reader As New StreamReader(stream)
        Dim strRequest As String = reader.ReadLine()
        Do While reader.ReadLine() <> ""
        Loop
        Console.WriteLine(strRequest)
        Dim parts As String() = (strRequest & "  ").Split(" "c)
        ' A proxy receives an absolute URL: keep only its path.
        Dim strPath As String = Regex.Replace(parts(1), "^https?://[^/]+", "")
        Dim m As Match = Regex.Match(strPath, "/(\d+)/(\d+)/(\d+)\.png$")
        If parts(0) = "GET" AndAlso m.Success Then
            Send(stream, "200 OK", "image/png", DrawTile(CInt(m.Groups(1).Value), CInt(m.Groups(2).Value), CInt(m.Groups(3).Value)))
        Else
            Send(stream, "404 Not Found", "text/plain", Text.Encoding.ASCII.GetBytes("not found"))
        End If
    End Sub

    Public Sub Send(ByVal stream As NetworkStream, ByVal strStatus As String, ByVal strType As String, ByVal body As Byte())
        Dim header As Byte() = Text.Encoding.ASCII.GetBytes("HTTP/1.0 " & strStatus & vbCrLf & "Content-Type: " & strType & vbCrLf & "Content-Length: " & body.Length & vbCrLf & "Connection: close" & vbCrLf & vbCrLf)
        stream.Write(header, 0, header.Length)
        stream.Write(body, 0, body.Length)
    End Sub

    Private Function DrawTile(ByVal z As Integer, ByVal x As Integer, ByVal y As Integer) As Byte()
        Using bmp As New Bitmap(256, 256), g As Graphics = Graphics.FromImage(bmp), ms As New MemoryStream()
            g.Clear(Color.FromArgb(100 + (x * 37 + z * 11) Mod 156, 100 + (y * 53 + z * 7) Mod 156, 100 + (x + y + z) * 29 Mod 156))
            g.DrawRectangle(Pens.Black, 0, 0, 255, 255)
            g.DrawString(z & "/" & x & "/" & y, New Font(FontFamily.GenericSansSerif, 14), Brushes.Black, 10, 10)
            bmp.Save(ms, Imaging.ImageFormat.Png)
            Return ms.ToArray()
        End Using
    End Function
End Module
