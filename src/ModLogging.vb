''' <summary>
''' Writes timestamped lines to one text log per day in cThisApp's log folder, and moves old .txt
''' files in that folder to the Recycle Bin. Log filters lines by level and adds a header when the
''' day's file is new. Text that Log fails to write is kept in a module buffer, and the next
''' successful write puts it first.
''' </summary>
Module ModLogging
    Private strLogBuffer As String = ""
    Public Sub purge_old_logfiles()
        Dim dir As String = cThisApp.strLogFileFolder
        Try
            Dim d As New IO.DirectoryInfo(dir)
            Dim file As IO.FileInfo
            For Each file In d.GetFiles()

                ' Days counts whole days only, so with a retention of 30 a file that is 30 days
                ' and 23 hours old gives 30 and is kept.
                If file.Extension.Equals(".txt") AndAlso (Now - file.CreationTime).Days > cThisApp.LogfileRetentionDays Then
                    ' Logged at level 3, so this line appears only when detailed logging is on.
                    Log("Purging logfile older then " & CStr(cThisApp.LogfileRetentionDays) & " days to Recycle Bin : " & file.FullName, "I", 3)


                    Try
                        My.Computer.FileSystem.DeleteFile(file.FullName, FileIO.UIOption.OnlyErrorDialogs, FileIO.RecycleOption.SendToRecycleBin, FileIO.UICancelOption.ThrowException)
                    Catch ex As Exception
                        Log("error deleting logfile : " & ex.Message, "E", 1)
                    End Try


                End If

            Next
        Catch ex As Exception
            ' A folder that cannot be listed is reported only to debug output, not to the log.
            Debug.Print("error purge " & ex.Message)

        End Try

    End Sub
    Public Sub Log(ByVal strEventText As String, _
                   Optional ByVal strSeverity As String = "I", _
                   Optional ByVal intLogLevel As Integer = 1)

        ' E error
        ' W warning
        ' I info

        ' intLogLevel  ' 1 worst        do not suppress
        ' intLogLevel  ' 2 less worst   for detailed logging only
        ' intLogLevel  ' 3 irrelevant   for detailed logging only
        Dim newfile As Boolean = False


        Dim LogText As String
        ' Levels 2 and 3 are written only when detailed logging is on; level 1 always passes.
        If intLogLevel > 1 And Not cThisApp.DetailedLogging Then
            Exit Sub
        End If

        ' Recomputed on every call, so a run that crosses midnight moves on to the next day's
        ' file.
        cThisApp.strLogFileName = cThisApp.strLogFileFolder & "\" & Date.Now.ToString("yyyyMMdd") & "_" & cThisApp.strApplication & ".txt"

        If Not My.Computer.FileSystem.FileExists(cThisApp.strLogFileName) Then newfile = True

        LogText = TimeStamp() & " - " & strSeverity & " : " & strEventText
        If newfile Then
            Dim Logheader As String

            Logheader = "###########################################################################" & vbNewLine & _
            "# logfile of app " & cThisApp.strTitle & vbNewLine & _
                         "# logfile started at " & TimeStamp() & vbNewLine & _
            "# OS :" & GetOSName() & ", " & GetOSVersion() & vbNewLine & _
                         "# Regional Settings : " & get_regionalsettings() & vbNewLine & _
            "###########################################################################"
            LogText = Logheader & vbNewLine & LogText
        End If

        '--------------------
        ' got earlier logs ?
        If strLogBuffer <> "" Then
            ' save first
            LogText = "# buffered text>>>" & vbNewLine & strLogBuffer & vbNewLine & "# <<<buffered text" & vbNewLine & LogText
            strLogBuffer = ""
        End If

        Try
            Dim sw As System.IO.StreamWriter
            sw = New System.IO.StreamWriter(cThisApp.strLogFileName, True)
            sw.WriteLine(LogText)
            sw.Flush()
            sw.Close()

        Catch ex As Exception       ' whatever error popped up, buffer the lines
            ' The whole unwritten text, header included, waits here for the next call that can
            ' write.
            strLogBuffer = strLogBuffer & LogText

        End Try

    End Sub

    Public Function TimeStamp() As String
        ' 24-hour clock with milliseconds, so the stamps of one file sort as text in time order.
        Return (System.DateTime.Now.ToString("yyyy-MM-dd HH:mm:ss.fff"))
    End Function
End Module
