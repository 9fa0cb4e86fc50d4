' Stand-in for the OpenStreetMap tile server and for the maker's download site, for tries and
' tests on this machine only. Usage: mono TileServer.exe <port> [site folder]
' Listens on 127.0.0.1:<port> and answers GET .../{z}/{x}/{y}.png with the file at that path in
' the site folder if there is one (a test's blocking reply, say), else with a 256x256 PNG drawn from
' z, x and y (the tile's numbers on a colour computed from them), GET .../<name> with the file of
' that name in the site folder (default: beside this program, where update_info3.txt and the
' installer stand-in are), a request for another host (as a proxy receives it) with a short page,
' and 404 for anything else. Every request line is printed on standard output.
Imports System.Net
Imports System.Net.Sockets
Imports System.Text.RegularExpressions

Module TileServer
    Private SiteFolder As String = AppDomain.CurrentDomain.BaseDirectory

    Sub Main(ByVal args As String())
        If args.Length > 1 Then SiteFolder = args(1)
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
        Dim strFile As String = Path.Combine(SiteFolder, Path.GetFileName(strPath))
        Dim strTile As String = Path.Combine(SiteFolder, strPath.TrimStart("/"c))
        If parts(0) <> "GET" Then
            Send(stream, "404 Not Found", "text/plain", Text.Encoding.ASCII.GetBytes("not found"))
        ElseIf m.Success AndAlso File.Exists(strTile) Then
            Send(stream, "200 OK", "image/png", File.ReadAllBytes(strTile))
        ElseIf m.Success Then
            Send(stream, "200 OK", "image/png", DrawTile(CInt(m.Groups(1).Value), CInt(m.Groups(2).Value), CInt(m.Groups(3).Value)))
        ElseIf File.Exists(strFile) Then
            Send(stream, "200 OK", "application/octet-stream", File.ReadAllBytes(strFile))
        ElseIf Regex.IsMatch(parts(1), "^https?://") AndAlso Not Regex.IsMatch(parts(1), "^https?://(127\.0\.0\.1|localhost)[:/]") Then
            Send(stream, "200 OK", "text/html", Text.Encoding.ASCII.GetBytes("<html><body>stand-in page</body></html>"))
        Else
            Send(stream, "404 Not Found", "text/plain", Text.Encoding.ASCII.GetBytes("not found"))
        End If
    End Sub

    Private Sub Send(ByVal stream As NetworkStream, ByVal strStatus As String, ByVal strType As String, ByVal body As Byte())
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
