''' <summary>
''' Loads translation files with the .lf extension from the language folder beside the executable
''' and turns keys into display text. The constructor scans that folder through get_languages, which
''' calls read_languageFile once per file to fill one Languages entry with the file's name, author
''' and version. Every read also replaces the shared Translation table, so the table holds whichever
''' file was read last until the language property loads the chosen file again. translate2 and
''' get_translate look keys up in that table and expand {CRLF} tokens. On a bad, missing or empty
''' key they record a message, raise the error count and append a line to a daily log file in the
''' temp folder through Log. Callers can reset the count with translate_start before a batch and
''' read translate_errors and logfilename afterwards.
''' </summary>
Public Class clsLanguage

    ''' <summary>
    ''' One entry per language file found: the name from its DEF= line, the file path, the number
    ''' from its VER= line and the text of its TRANSLATOR= line.
    ''' </summary>
    Private Structure LanguagesType
        Dim Name As String
        Dim Filename As String
        Dim Version As Integer
        Dim Author As String
    End Structure

    ''' <summary>
    ''' One key/text pair from a language file line such as MENU0001=File, split at the first equals
    ''' sign.
    ''' </summary>
    Private Structure TranslateType
        Dim ItemName As String
        Dim Text As String
    End Structure


    Enum LangCodes
        Dutch
        English
    End Enum
    Public LangCode As Integer
    ''' <summary>
    ''' get_languages fills this so that the last slot is always left empty. With two files the
    ''' indices run from 0 to 2, and only entries 0 and 1 hold data, which is why the loops below
    ''' stop at UBound - 1.
    ''' </summary>
    Private Languages() As LanguagesType
    ''' <summary>
    ''' Holds the pairs of one file at a time. Each read_languageFile call replaces it, and lookups
    ''' scan it from index 0 and take the first matching key.
    ''' </summary>
    Private Translation() As TranslateType


    '+++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++
    '+ clsLanguage.vb
    '+ handles multiple languages for application. Translations are in language files
    '+++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++


    '********************************************************************************************************************
    '*  private resources
    '********************************************************************************************************************
    Private c_strCurrentLanguage As String        ' current language
    Private c_strTranslators As String            ' string containing a list of all translators
    Private c_intMinimumVersion As Integer        ' minimum lang file version an app needs to run
    Private c_LogfileName As String                ' filename of logfile
    Private c_LogText As String
    Private c_LogSeverity As String
    Private c_LogFirstEntry As Boolean = True
    ''' <summary>
    ''' Counts every invalid key and every missing or empty lookup since the last translate_start;
    ''' nothing else resets it.
    ''' </summary>
    Private c_NumTranslateErrors As Integer
    Private c_MenuForm As Control

    Public WriteOnly Property MenuFormControl As Control
        'name of menu form, so I can find and translate things like menuitem picturebox
        Set(value As Control)
            c_MenuForm = value
        End Set
    End Property
    ''' <summary>
    ''' Call this before a batch of translations so that translate_errors and translate_errormessage
    ''' reflect only that batch.
    ''' </summary>
    Public Sub translate_start()
        ' reset error message
        c_LogText = ""
        c_NumTranslateErrors = 0
    End Sub
    Public ReadOnly Property translate_errormessage As String
        ' return errormessage
        Get
            ' Log empties c_LogText after writing its line, so this is normally blank after an
            ' error unless writing the log file failed.
            translate_errormessage = c_LogText
        End Get
    End Property
    Public ReadOnly Property translate_errors As Integer
        '-- checks if there has been an error. If ther are errors, ask user to send a copy of the translation log (english version)
        '-- to the author
        Get
            translate_errors = c_NumTranslateErrors
        End Get
    End Property

    Private Sub get_languages()
        '-- scans current directory for language files
        '-- ask routine "read language file" to get language name
        '-- check versionnumbers
        Dim ix As Integer              ' counter
        Dim intAantal As Integer    ' number of languages
        Dim strResult As String     ' result of reading language definition
        Dim strtemp As String       ' second result


        ' With no .lf files, Languages keeps its single empty slot and the minimum version stays
        ' 9999.
        Dim strLangDir As String = Application.StartupPath & "\language"
        strtemp = Dir(strLangDir & "\*.lf")
        Do While strtemp <> ""
            ' The array grows by one before each read, and the slot that was last gets filled. For
            ' the first file UBound is 0, the array becomes 0..1, and the file fills index 0,
            ' which keeps one spare slot at the end.
            intAantal = UBound(Languages)
            ReDim Preserve Languages(intAantal + 1)
            ' Each read also overwrites Translation, so after the scan the table holds the keys of
            ' the file Dir returned last.
            strResult = read_languageFile(strLangDir & "\" & strtemp, intAantal)
            strtemp = Dir()
        Loop

        ' check for version numbers
        For ix = 0 To UBound(Languages) - 1
        Next

        '-- get minimum version number
        c_intMinimumVersion = 9999
        ' Takes the smallest VER= value over the filled slots, so versions 3 and 5 give 3. A file
        ' without a VER= line keeps Version at 0 and so gives 0.
        For ix = 0 To UBound(Languages) - 1
            If Languages(ix).Version < c_intMinimumVersion Then c_intMinimumVersion = Languages(ix).Version
        Next
    End Sub
    ''' <summary>
    ''' Reads the file line by line into the Languages entry at intLang and into a fresh Translation
    ''' table. The caller must have sized Languages so that intLang is a valid index.
    ''' </summary>
    Public Function read_languageFile(strFile As String, intLang As Integer) As String
        ' read language value file of a language
        Dim bCurrentLanguageNotYetFound As Boolean = False
        Dim bTranslatorNotYetFound As Boolean = False
        Dim bVersionNotYetFound As Boolean = False
        Dim Bom1 As Byte
        Dim Bom2 As Byte

        Dim fp As Integer
        Dim strLine As String
        Dim strEcho As String
        Dim strResult As String = ""
        Dim Sr As System.IO.StreamReader
        Dim strKeyname As String
        Dim strValue As String
        Dim intPos As Integer

        Dim intTeller As Long
        Dim intCounter As Integer

        ' Starts from a one-element table. The first key line redims to index 0 and overwrites
        ' this empty slot, so the table ends with one entry per key line, or with only this empty
        ' entry if the file has none.
        Translation = New TranslateType(0) {}
        fp = FreeFile()
        Sr = New System.IO.StreamReader(strFile)
        strEcho = ""
        intTeller = 1
        intCounter = 0       ' valid record in translation file found
        Do Until Sr.EndOfStream
            strLine = Sr.ReadLine

            ' check for unicode bom
            If Len(strLine) > 2 Then
                Bom1 = Asc(Mid(strLine, 1, 1))
                Bom2 = Asc(Mid(strLine, 2, 1))
                If Bom1 = 255 And Bom2 = 254 Then
                    Debug.Print("Unicode herkent")
                    strLine = Mid(strLine, 3, Len(strLine) - 2)
                End If
            End If

            Dim bIsComment As Boolean
            Dim bIsEmpty As Boolean
            Dim bIsLang As Boolean
            Dim bIsTranslator As Boolean
            Dim bIsVersion As Boolean
            bIsComment = False
            bIsEmpty = False
            bVersionNotYetFound = False
            bIsLang = False
            bIsVersion = False
            bIsTranslator = False
            ' Lines starting with a semicolon and empty lines are skipped, and neither becomes a
            ' translation entry.
            If Mid(strLine, 1, 1) = ";" Then
                bIsComment = True
            ElseIf Len(strLine) = 0 Then
                bIsEmpty = True
            End If
            If Not bIsComment And Not bIsEmpty Then
                ' check if current keyword is not in this file (used to check if any of the keywords are in this one, so it is used as a different language file
                If bCurrentLanguageNotYetFound = False Then
                    ' Only the first DEF= line sets the name and file path. A later DEF= line
                    ' falls through and, since it contains an equals sign, is stored as an
                    ' ordinary entry with the key DEF.
                    If Mid(strLine, 1, 4) = "DEF=" Then
                        strResult = Mid(strLine, 5, Len(strLine) - 4)
                        Debug.Print("lang = " & strResult)
                        Languages(intLang).Filename = strFile
                        Languages(intLang).Name = strResult
                        bCurrentLanguageNotYetFound = True
                        bIsLang = True
                    End If
                End If
                If bTranslatorNotYetFound = False Then
                    Dim strKeyword As String = "TRANSLATOR="
                    If Mid(strLine, 1, Len(strKeyword)) = strKeyword Then
                        strValue = Mid(strLine, Len(strKeyword) + 1, Len(strLine) - Len(strKeyword))
                        Debug.Print("Translator = " & strValue)
                        Languages(intLang).Author = strValue
                        bTranslatorNotYetFound = True
                        bIsTranslator = True
                    End If
                End If
                If bVersionNotYetFound = False Then
                    ' bVersionNotYetFound is set back to False at the top of each line, so every
                    ' VER= line is read and the last one decides Version. Name is copied again
                    ' from strResult, which is still empty if no DEF= line came earlier.
                    If Mid(strLine, 1, 4) = "VER=" Then
                        strValue = Mid(strLine, 5, Len(strLine) - 4)
                        Debug.Print("version = " & strValue)
                        Languages(intLang).Version = Val(strValue)
                        Languages(intLang).Name = strResult
                        bVersionNotYetFound = True
                        bIsVersion = True
                    End If
                End If


                ' Any other line is split at its first equals sign. TEXT0002=a=b gives the key
                ' TEXT0002 and the text a=b, and a line without an equals sign is dropped.
                If Not (bIsLang Or bIsVersion Or bIsTranslator) Then
                    ' append item to list
                    intPos = InStr(strLine, "=")
                    If intPos > 0 Then
                        strKeyname = Mid(strLine, 1, intPos - 1)
                        strValue = Mid(strLine, intPos + 1, Len(strLine) - intPos)
                        ' The table grows by one per key line. Duplicate keys are all kept, but
                        ' lookups only ever find the first one.
                        ReDim Preserve Translation(intCounter)
                        With Translation(intCounter)
                            .ItemName = strKeyname
                            .Text = strValue
                        End With
                        intCounter += 1
                    End If
                End If
            End If
            Console.WriteLine(CStr(intTeller) & ": " & strEcho)
            intTeller += 1
        Loop
        Sr.Close()
        Return "abc"

    End Function
    Public ReadOnly Property LanguageList() As String
        ' returns list of languages (for in menu's, csv)
        Get
            Dim ix As Integer
            Dim strResult As String = ""
            ' Joins the names of the filled slots with commas and then trims the final comma, so
            ' Dutch and English give Dutch,English; with no files the result is empty.
            If Not Languages Is Nothing Then
                For ix = 0 To UBound(Languages) - 1
                    strResult = strResult & Languages(ix).Name & ","
                Next
            End If
            If strResult.Length > 0 Then strResult = Left(strResult, strResult.Length - 1)
            LanguageList = strResult
        End Get
    End Property

    Public ReadOnly Property DefaultLanguage As String
        ' returns the default language
        Get
            Dim strResult As String = ""
            ' The first file Dir returned is the default; with no files this reads the unset spare
            ' slot.
            If Not Languages Is Nothing Then strResult = Languages(0).Name
            DefaultLanguage = strResult
        End Get
    End Property

    Public Property language() As String
        Get
            language = c_strCurrentLanguage
        End Get
        Set(value As String)
            ' selects the language
            Dim bLangFound As Boolean = False
            Dim ix As Integer
            ' Compares exactly against the DEF= names. Exit For keeps ix on the match for the
            ' reload below.
            For ix = 0 To UBound(Languages) - 1
                If value = Languages(ix).Name Then
                    bLangFound = True
                    Exit For
                End If
            Next
            If bLangFound Then
                c_strCurrentLanguage = value
                ' Rereading the chosen file refreshes its Languages entry and replaces Translation
                ' with its keys, which is what makes later lookups return the new language.
                read_languageFile(Languages(ix).Filename, ix)
            Else
                ' For an unknown name, the current language and the table stay as they were.
                MsgBox("can not locate language file for language " & value & ".", MsgBoxStyle.Critical, Application.ProductName)
            End If
        End Set
    End Property

    Public ReadOnly Property logfilename() As String
        Get
            logfilename = c_LogfileName
        End Get
    End Property

    Public ReadOnly Property translators() As String
        ' show who is in the authors file
        Get
            Dim ix As Integer
            ' Rebuilt on every read as one "Name by Author" line per file, joined with CRLF.
            c_strTranslators = ""
            For ix = 0 To UBound(Languages) - 1
                If c_strTranslators = "" Then
                    c_strTranslators = c_strTranslators & Languages(ix).Name & " by " & Languages(ix).Author
                Else
                    c_strTranslators = c_strTranslators & vbCrLf & Languages(ix).Name & " by " & Languages(ix).Author
                End If
            Next

            translators = c_strTranslators
        End Get
    End Property

    Public ReadOnly Property MinimumVersion As Integer
        ' show minimum versionnumber of languagefiles for program
        Get
            MinimumVersion = c_intMinimumVersion
        End Get
    End Property

    Public ReadOnly Property translate2(strKey As String, Optional Val1 As String = "", Optional Val2 As String = "") As String
        ' return the value of translation key
        Get
            Dim bError As Boolean = False
            Dim ix As Integer
            Dim strDescr As String
            Dim strLoc As String
            Dim strResult As String = "*" & strKey & "*"
            Dim intPos As Integer
            Dim intLocation As Integer = -1
            ' Keys shorter than four characters are rejected without a search; unlike
            ' get_translate, the prefix itself is not checked.
            If strKey.Length < 4 Then
                c_LogText = "Invalid translation key used: [" & strKey & "], use one of MENUnnnn, ITEMnnnn, or TEXTnnnn "
                c_LogSeverity = "E"
                c_NumTranslateErrors += 1
                bError = True
            ElseIf Translation IsNot Nothing Then
                ' do not process an empty table or no proper keyname
                For ix = 0 To UBound(Translation)
                    If Translation(ix).ItemName = strKey Then
                        strResult = Translation(ix).Text
                        intLocation = ix
                        Exit For
                    End If
                Next
            End If
            ' A missing key keeps the starred result, such as *TEXT0099*. A key found with empty
            ' text is replaced by a hint string and logged with severity I. Both cases count as
            ' errors and both write a log line.
            If intLocation = -1 And Not bError Then
                c_LogText = "Key not found: [" & strKey & "]"
                c_LogSeverity = "E"
                c_NumTranslateErrors += 1
                bError = True
            ElseIf strResult = "" Then
                strResult = "* " & get_hints_value(strKey)
                strDescr = get_hints_description(strKey)
                strLoc = get_hints_location(strKey)
                c_LogText = "Define key " & strKey & ", location : " & strLoc & ", description " & strDescr & ", default value = " & strResult
                c_LogSeverity = "I"
                bError = True
                c_NumTranslateErrors += 1
            End If
            If bError Then Log()

            ' replace \r\n with real linefeeds
            intPos = InStr(1, strResult, "{CRLF}")
            Do Until intPos = 0
                strResult = Mid(strResult, 1, intPos - 1) & vbCrLf & Mid(strResult, intPos + 6, Len(strResult) - (intPos + 5))
                intPos = InStr(1, strResult, "{CRLF}")
            Loop

            ' replace placeholders
            intPos = InStr(1, strResult, "{VAL1}")
            If intPos > 0 Then strResult = Mid(strResult, 1, intPos - 1) & Val1 & Mid(strResult, intPos + 6, Len(strResult) - (intPos + 5))
            intPos = InStr(1, strResult, "{VAL2}")
            If intPos > 0 Then strResult = Mid(strResult, 1, intPos - 1) & Val2 & Mid(strResult, intPos + 6, Len(strResult) - (intPos + 5))
            Return strResult
        End Get
    End Property
    ''' <summary>
    ''' Does the same lookup as translate2 with different rules: the default result is ---, the key
    ''' must start with MENU, ITEM or TEXT, and only {CRLF} is expanded, with no placeholders.
    ''' </summary>
    Public Function get_translate(strKey As String) As String
        Dim bError As Boolean = False
        Dim ix As Integer
        Dim strDescr As String
        Dim strLoc As String
        Dim item, strResult As String
        strResult = "---"
        Dim intPos As Integer
        Dim intLocation As Integer = -1

        If strKey.Length < 4 Then
            c_LogText = "Invalid translation key used: [" & strKey & "], use one of MENUnnnn, ITEMnnnn, or TEXTnnnn "
            c_LogSeverity = "E"
            c_NumTranslateErrors += 1
            bError = True
        End If
        If Not bError Then
            ' do not process an empty table or no proper keyname
            item = Left(strKey, 4)
            Select Case item
                Case "MENU", "ITEM", "TEXT"
                    If Translation Is Nothing Then
                        ' no items yet -  do nothing
                    Else
                        For ix = 0 To UBound(Translation)
                            If Translation(ix).ItemName = strKey Then
                                strResult = Translation(ix).Text
                                intLocation = ix
                                Exit For
                            End If
                        Next
                    End If
                    ' A missing key returns ---. An empty text returns a hint prefixed with an
                    ' asterisk and is logged with severity I.
                    If intLocation = -1 Then
                        c_LogText = "Key not found: [" & strKey & "]"
                        c_LogSeverity = "E"
                        c_NumTranslateErrors += 1
                        bError = True
                    ElseIf strResult = "" Then
                        strResult = "* " & get_hints_value(strKey)
                        strDescr = get_hints_description(strKey)
                        strLoc = get_hints_location(strKey)
                        c_LogText = "Define key " & strKey & ", location : " & strLoc & ", description " & strDescr & ", default value = " & strResult
                        c_LogSeverity = "I"
                        bError = True
                        c_NumTranslateErrors += 1
                    End If
                Case Else
                    c_LogText = "Invalid translation key used: [" & strKey & "], use one of MENUnnnn, ITEMnnnn, or TEXTnnnn "
                    c_LogSeverity = "E"
                    c_NumTranslateErrors += 1
                    bError = True
            End Select
        End If
        If bError Then Log()

        ' replace \r\n with real linefeeds
        intPos = InStr(1, strResult, "{CRLF}")
        Do Until intPos = 0
            strResult = Mid(strResult, 1, intPos - 1) & vbCrLf & Mid(strResult, intPos + 6, Len(strResult) - (intPos + 5))
            intPos = InStr(1, strResult, "{CRLF}")
        Loop
        Return strResult
    End Function
    ''' <summary>
    ''' The three hint helpers only build a fixed sentence around the key, which feeds the result
    ''' and the log message for empty entries.
    ''' </summary>
    Private Function get_hints_description(strKey As String) As String
        ' returns description of key
        Return ("description on key " & strKey)
    End Function
    Private Function get_hints_location(strKey As String) As String
        ' returns locations of keys
        Return "location of on key " & strKey
    End Function

    Private Function get_hints_value(strKey As String) As String
        ' returns hint value of key
        Return "hint on key " & strKey
    End Function


    ''' <summary>
    ''' Appends one line built from c_LogSeverity and c_LogText to a file in the temp folder. The
    ''' file name starts with the current date in yyyyMMdd form, so each day gets a new file.
    ''' </summary>
    Public Sub Log()
        ' show changes in errorlog
        Dim bCreate As Boolean = False
        Dim strLine, strHeader As String
        Dim strAppName As String = Application.ProductName

        c_LogfileName = My.Computer.FileSystem.SpecialDirectories.Temp & "\" & DateTime.Now.ToString("yyyyMMdd") & "_" & Application.ProductName & "_translation_logfile.txt"
        ' A new file gets a header block above its first line.
        If Not My.Computer.FileSystem.FileExists(c_LogfileName) Then
            ' if logfile not yet in existence, prepare header
            bCreate = True
        End If
        strLine = TimeStamp() & " - " & c_LogSeverity & " - " & c_LogText
        If bCreate Then
            strHeader = "###########################################################################" & vbCrLf & "# logfile of app " & cThisApp.strTitle & "# logfile started at " & TimeStamp() & vbCrLf & "###########################################################################"
            strLine = strHeader & vbCrLf & strLine
        End If
        If c_LogFirstEntry Then
            c_LogText = "Start of program"
            c_LogSeverity = "I"
            c_LogFirstEntry = False
        End If
        ' add to logfile
        Try
            Dim fs As System.IO.StreamWriter
            ' The True argument opens the file for appending. Any exception is swallowed, and in
            ' that case c_LogText is not cleared.
            fs = New System.IO.StreamWriter(c_LogfileName, True)
            fs.WriteLine(strLine)
            fs.Flush()
            fs.Close()
            c_LogText = ""    ' flush buffer
        Catch ex As Exception
        Finally
        End Try
    End Sub
    Private Function TimeStamp() As String
        TimeStamp = System.DateTime.Now.ToString("yyyy-MM-dd HH:mm:ss")
    End Function

    ''' <summary>
    ''' Languages must hold its single empty slot before get_languages runs, since the scan sizes
    ''' the array from UBound.
    ''' </summary>
    Public Sub New()
        ' get all language files and add to list
        ReDim Languages(0)
        c_strTranslators = ""
        get_languages()

    End Sub
End Class
