Option Strict Off
Option Explicit On
Module modUIView32

    Public strLatLongMapError As String

    ''' <summary>
    ''' Each half goes to dblLat or dblLong by its N/S/E/W letter, so the halves may come in either
    ''' order. Without a comma both stay unchanged and False is returned; otherwise the result is
    ''' that of the second half.
    ''' </summary>
    Public Function LatLongString2Double(ByVal strInput As String, ByRef dblLat As Double, _
    ByRef dblLong As Double) As Boolean
        'The string should be
        'N011.59.00, E098.59.00 - N012.00.00, E099.00.00

        Dim Index As Integer
        ' Two characters for ", "; reset to 1 below when only a bare comma is found.
        Dim intSepLen As Integer = 2
        Dim strLeft As String
        Dim dblL As Double
        Dim blnLong As Boolean

        LatLongString2Double = False

        'Look for seperator
        'Is it space comma space
        Index = InStr(strInput, ", ")
        If Index = 0 Then
            'Try comma
            Index = InStr(strInput, ",")
            intSepLen = 1
        End If

        If Index > 0 Then

            Dim strRight As String

            strLeft = Left(strInput, Index - 1)

            LatLongString2Double = MakeLatLong(dblL, strLeft, blnLong)
            If blnLong Then
                dblLong = dblL
            Else
                dblLat = dblL
            End If

            ' Takes everything after the separator: in "11.59.00N, 098.59.00E", Index 10 and
            ' intSepLen 2 give Mid(s, 12, 10) = "098.59.00E".
            strRight = Mid(strInput, Index + intSepLen, Len(strInput) - Index - intSepLen + 1)

            LatLongString2Double = MakeLatLong(dblL, strRight, blnLong)
            If blnLong Then
                dblLong = dblL
            Else
                dblLat = dblL
            End If
        End If

    End Function

    ''' <summary>
    ''' Writes two "lat, lon" lines, top-left then bottom-right, then the title cut to 30 characters
    ''' and a banner. Returns False when the write fails; the error only reaches the debug output.
    ''' </summary>
    Public Function UIView32_INF(ByVal strFileName As String, ByVal Title As String, ByVal TL_lat As Double, ByVal TL_Lon As Double, ByVal BR_Lat As Double, ByVal BR_Lon As Double) As Boolean
        Dim sngL As Single
        Dim strC As String = ""
        Dim strOut As String

        'LAT
        sngL = CSng(TL_lat * 60)
        MakeLatLongString(sngL, strC, False)
        strOut = strC

        'LON
        sngL = CSng(TL_Lon * 60)
        MakeLatLongString(sngL, strC, True)
        strOut = strOut & ", " & strC

        'LAT
        sngL = CSng(BR_Lat * 60)
        MakeLatLongString(sngL, strC, False)
        strOut = strOut & vbNewLine & strC
        'LON
        sngL = CSng(BR_Lon * 60)
        MakeLatLongString(sngL, strC, True)
        strOut = strOut & ", " & strC

        strOut = strOut & vbNewLine & Microsoft.VisualBasic.Left(Title, 30)

        strOut = strOut & vbNewLine & "----------------------------------------------------------"
        strOut = strOut & vbNewLine & "created by OSM_Maptool on " & System.DateTime.Now
        strOut = strOut & vbNewLine & "----------------------------------------------------------"

        Try
            Dim fs As System.IO.FileStream

            ' FileMode.Create overwrites an existing file of the same name.
            fs = New System.IO.FileStream(strFileName, System.IO.FileMode.Create, System.IO.FileAccess.ReadWrite, System.IO.FileShare.None)
            Dim sWriter As New System.IO.StreamWriter(fs)

            sWriter.WriteLine(strOut)

            sWriter.Close()
            fs.Close()

        Catch ex As Exception
            Debug.Print(" INF error " & ex.Message)
            Return False
        End Try

        Return True

    End Function

    ''' <summary>
    ''' sngL is in minutes and the letter goes last: 719 minutes of latitude gives "11.59.00N", the
    ''' form MakeLatLong reads.
    ''' </summary>
    Private Sub MakeLatLongString(ByVal sngL As Single, ByRef strL As String, ByVal blnLong As Boolean)

        Dim intD As Integer
        Dim imask As String
        Dim strCard As String

        If blnLong Then
            imask = "000"
            If sngL < 0 Then
                strCard = "W"
            Else
                strCard = "E"
            End If
        Else
            imask = "00"
            If sngL < 0 Then
                strCard = "S"
            Else
                strCard = "N"
            End If
        End If

        ' Rounded to the hundredths written, then split: 3119.9994 minutes gives 52 degrees and 0
        ' minutes, 3119.7 gives 51 degrees and 59.70.
        sngL = Math.Round(Math.Abs(sngL), 2)
        intD = CInt(Int(sngL / 60))
        sngL = sngL - (intD * 60)
        strL = Format(intD, imask) & "." & Format(sngL, "00.00") & strCard

        ' Format writes the culture's decimal separator; this puts a dot in that place so the file
        ' reads the same under comma locales.
        Mid(strL, Len(strL) - 3) = "."

    End Sub


    ''' <summary>
    ''' Reads "DD.MM.mmX" for latitude or "DDD.MM.mmX" for longitude, X being N, S, E or W. dblL is
    ''' set even when a check fails, so callers must test the result. A missing dot returns False at
    ''' once; non-numeric fields make CInt throw instead of returning False.
    ''' </summary>
    Public Function MakeLatLong(ByRef dblL As Double, ByVal strL As String, _
        ByRef blnLong As Boolean) As Boolean

        Dim intD As Integer
        Dim intM As Integer
        Dim intMD As Integer
        Dim intS As Integer
        Dim intP As Integer
        Dim strD As String
        Dim strMD As String

        'Return True
        MakeLatLong = True

        'Extract degrees and minutes
        intP = InStr(1, strL, ".")
        If intP = 0 Then Return False
        strD = Microsoft.VisualBasic.Left(strL, intP - 1)
        strMD = Mid(strL, intP + 1, Len(strL) - intP - 1)

        'Extract decimal minutes
        blnLong = False
        intS = InStr(strMD, ".")
        If intS = 0 Then Return False

        Select Case Microsoft.VisualBasic.Right(strL, 1)

            Case "N", "S"

                ' Only the first two degree characters are read for latitude.
                intD = CInt(Mid(strD, 1, 2))
                intM = CInt(Mid(strMD, 1, intS - 1))
                intMD = CInt(Mid(strMD, intS + 1, Len(strMD) - intS))
                If Not (intD >= -90 And intD <= 90) Then
                    MakeLatLong = False
                    strLatLongMapError = "Error is NS degrees"
                End If

            Case "E", "W"

                intD = CInt(Mid(strD, 1, 3))
                intM = CInt(Mid(strMD, 1, intS - 1))
                intMD = CInt(Mid(strMD, intS + 1, Len(strMD) - intS))

                If Not (intD >= -180 And intD <= 180) Then
                    MakeLatLong = False
                    strLatLongMapError = "Error is EW degrees" & strD
                End If

            Case Else

                MakeLatLong = False
                strLatLongMapError = "Error is : EW or  NS not found" & strD

        End Select

        ' A later failed check overwrites the message of an earlier one, and the message is not
        ' cleared on success.
        If Not (intM >= 0 And intM < 60) Then
            MakeLatLong = False
            strLatLongMapError = "Error is minutes" & strMD
        End If

        If Not (intMD >= 0) Then
            MakeLatLong = False
            strLatLongMapError = "Error is decimal minutes" & strMD
        End If

        ' The part after the second dot counts hundredths of a minute, so it needs two digits:
        ' "11.59.50N" gives 11 + 59/60 + 50/6000 ≈ 11.9917.
        dblL = intD + (intM / 60) + (intMD / 6000)

        'Test on W,E,N,S
        Select Case Microsoft.VisualBasic.Right(strL, 1)
            Case "N"
                'OK
            Case "S"
                dblL = dblL * -1
            Case "E"
                blnLong = True
            Case "W"
                blnLong = True
                dblL = dblL * -1
            Case Else
                'Dont know what to do here
        End Select

    End Function


End Module
