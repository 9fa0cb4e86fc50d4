' Loads translation text for a Windows Forms program from ".lf" files in a language folder and
' applies it to strings, controls and menu items. Get_languages reads every file once to collect
' each language's name, file path, translator and version. ReadLanguage or the Language setter
' then reloads the chosen file into the shared Translation array, which every lookup reads.
' Lookups count usage per key, add to an error counter, and append messages to a daily log file in
' the temp folder. Placeholders such as {CRLF}, {VAL1}, {text} and {[single,multiple]} are filled
' into the looked-up text.
Option Strict On
Imports System.IO
Imports System
Public Class ClsLanguage
    ''' <summary>
    ''' One entry per language file found, plus one empty slot at the end left by the grow-then-fill
    ''' loop in Get_languages, which is why the loops over it stop at UBound - 1.
    ''' </summary>
    Private languages() As LanguagesType
    ''' <summary>
    ''' Key/text pairs of the file read last; Read_languageFile empties it on each call, so
    ''' switching language replaces every entry and resets every usage count.
    ''' </summary>
    Private Translation() As TranslateType
    Private c_AppIniFile As String
    Private c_LanguageFolder As String
    Private c_AppForm As Form
    Public LangCode As Integer
    Private c_CurrentLanguage As String
    Private c_Translators As String
    ''' <summary>
    ''' Lowest VER= value over all listed files, starting from the 9999 sentinel in Get_languages;
    ''' it is never set if no file was found.
    ''' </summary>
    Private c_intMinimumVersion As Integer
    Private c_LogfileName As String          ' logical path and name of applogfile
    Private c_LogText As String              ' last message placed upon log
    Private c_LogSeverity As String          ' last log message severity
    ''' <summary>
    ''' Lets Log mark its first call of the run with a "Start of program" message.
    ''' </summary>
    Private c_LogFirstEntry As Boolean = True  ' is this the first time a log entry occurs
    ''' <summary>
    ''' Running error count, raised by each failed or empty lookup and cleared by Translate_start.
    ''' </summary>
    Private c_NumErrors As Integer
    Private c_MenuForm As System.Windows.Forms.Control
    ''' <summary>
    ''' Only the constructors set this; it is False when the folder holds no .lf file.
    ''' </summary>
    Private ReadOnly c_Status As Boolean = True
    ''' <summary>
    ''' Order matters here: the language list must exist before the last used language can be
    ''' checked against it, and that name must be known before its file is read and written back as
    ''' the last used one.
    ''' </summary>
    Public Sub New(ByVal AppName As String, ByVal IniFile As String, ByVal LanguageFolder As String)
        'Initialize for checking language files
        '----------------------------------------------
        'Read list of languages 
        'Get default language if it exists (if not use first found)
        c_AppIniFile = IniFile
        c_LanguageFolder = LanguageFolder
        ReDim languages(0)
        c_Translators = ""

        ' If no file is found, the constructor stops early, so no current language is chosen and
        ' Translation is never filled.
        If Get_languages() Then
            c_Status = True
        Else
            c_Status = False

            Return
        End If
        ' Falls back to the first listed language when the ini value is missing or names no listed
        ' file.
        GetLastUsedLanguage()
        ReadLanguage(c_CurrentLanguage)
        SaveLastUsedLanguage()
    End Sub
    ''' <summary>
    ''' Lists the .lf files in the language folder beside the program; the language is chosen later.
    ''' </summary>
    Public Sub New()
        ' Unlike the other constructor, this one does not pick or load a language; Translation
        ' holds whatever the last file read by Get_languages left in it until the Language
        ' property is set.
        ReDim languages(0)
        c_Translators = ""
        c_LanguageFolder = Application.StartupPath & "\language"
        c_Status = Get_languages()
    End Sub
    Public ReadOnly Property Status As Boolean
        Get
            Return c_Status
        End Get
    End Property
    Public WriteOnly Property MenuFormControl As Control
        Set(value As Control)
            c_MenuForm = value
        End Set
    End Property
    ''' <summary>
    ''' Call before a batch of translations so that Translate_errors and Translate_errormessage
    ''' reflect only that batch.
    ''' </summary>
    Public Sub Translate_start()
        ' reset errormessage
        c_LogText = ""
        c_NumErrors = 0
    End Sub
    ''' <summary>
    ''' Log clears c_LogText after every successful write, so this text stays set only if writing
    ''' the log failed or nothing was logged since Translate_start.
    ''' </summary>
    Public ReadOnly Property Translate_errormessage() As String
        Get
            Return c_LogText

        End Get
    End Property
    Public ReadOnly Property Translate_errors() As Integer
        Get
            Return c_NumErrors

        End Get
    End Property
    ''' <summary>
    ''' Reads the name from section "Language", key "LastUsed" of the ini file given to the
    ''' constructor.
    ''' </summary>
    Public Sub GetLastUsedLanguage()
        Dim oIniFile As New IniFile(c_AppIniFile)
        Dim strTemp As String = ""
        Dim LastUsed As String

        ' check if last language is present in language list
        LastUsed = oIniFile.GetString("Language", "LastUsed", "")

        If languages IsNot Nothing Then
            ' Stops at UBound - 1 to skip the empty trailing slot of languages.
            For i As Integer = 0 To UBound(languages) - 1
                If LastUsed = languages(i).Name Then
                    strTemp = LastUsed
                    Exit For
                End If
            Next
        End If
        ' check list for validity
        If strTemp <> "" Then
            c_CurrentLanguage = strTemp
            Return
        End If
        ' Assumes at least one language was listed; with none, languages(0) is the empty slot and
        ' its Name is not set.
        c_CurrentLanguage = languages(0).Name


    End Sub
    Public Sub SaveLastUsedLanguage()
        ' Writes to the ini path held by cThisApp, not to c_AppIniFile.
        Dim oIniFile As New IniFile(cThisApp.strIniFilePath)
        oIniFile.WriteString("Language", "LastUsed", c_CurrentLanguage)
    End Sub
    ''' <summary>
    ''' Returns False if no "*.lf" file exists in c_LanguageFolder; otherwise fills languages and
    ''' computes the minimum version.
    ''' </summary>
    Private Function Get_languages() As Boolean
        Dim result As Boolean = True
        Dim Filename As String
        Dim strPath As String
        Dim intUB As Integer

        strPath = c_LanguageFolder         'set appropriate path 
        ' Dir with a pattern starts a new search; each later Dir() call with no argument returns
        ' the next match and "" when none are left.
        Filename = Dir(strPath & "\" & "*.lf")
        If Filename = "" Then
            result = False
            GoTo exit_point
        End If
        While Filename <> ""
            ' The array grows by one before each file, and the file is read into the old upper
            ' bound, so with 2 files languages ends up with 3 slots: indexes 0 and 1 filled, index
            ' 2 empty.
            intUB = Microsoft.VisualBasic.UBound(languages)
            ReDim Preserve languages(intUB + 1)

            Read_languageFile(strPath & "\" & Filename, intUB)
            Filename = Dir()
        End While
        ' Example: files with VER=3 and VER=5 leave c_intMinimumVersion at 3.
        c_intMinimumVersion = 9999

        For i As Integer = 0 To UBound(languages) - 1
            If languages(i).Version < c_intMinimumVersion Then c_intMinimumVersion = languages(i).Version

        Next
exit_point:
        Return result
    End Function
    ''' <summary>
    ''' Reads the file of every listed language whose name equals Language; always returns True,
    ''' even when no name matches.
    ''' </summary>
    Public Function ReadLanguage(ByVal Language As String) As Boolean
        Dim Result As Boolean = True
        ' loop through available language files

        For i As Integer = 0 To UBound(languages) - 1
            If languages(i).Name = Language Then
                Read_languageFile(languages(i).Filename, i)
            End If
        Next


        Return Result
    End Function
    ''' <summary>
    ''' Parses one file line by line: the first DEF= line sets the language name and file path, the
    ''' first TRANSLATOR= line sets the author, VER= sets the version, and any other line containing
    ''' "=" becomes a translation entry.
    ''' </summary>
    Public Function Read_languageFile(ByVal strFile As String,
                               ByVal intLang As Integer) As Boolean
        'read language file, set language name, translators and version 
        'read actual translation lines

        Dim result As Boolean = True
        Dim strLine As String
        Dim FoundDEF As Boolean = False
        Dim FoundTRANSLATOR As Boolean = False
        Dim FoundVER As Boolean = False

        Dim EmptyLine As Boolean
        Dim DefLine, TranslatorLine, VerLine As Boolean
        Dim NotOtherLine As Boolean
        Dim varName, defvalue As String
        Dim strLanguage As String = ""
        Dim intCount As Integer
        ' Translation is cleared here, so only the last file read keeps its entries.
        ReDim Translation(0)
        Dim SR As New StreamReader(strFile)
        Dim TranslatorKey As String
        intCount = 0
        Dim Tempstr As String
        While Not SR.EndOfStream
            strLine = SR.ReadLine
            ' Only lines longer than two characters are checked, because the Mid calls below read
            ' the first two characters.
            If Len(strLine) > 2 Then
                Dim B1, B2 As Byte
                B1 = CByte(Asc(Mid(strLine, 1, 1)))
                B2 = CByte(Asc(Mid(strLine, 2, 1)))
                ' If the first two characters have codes FF and FE, the line is taken to start
                ' with a byte order mark, and both are cut off before parsing.
                If B1 = &HFF And B2 = &HFE Then
                    strLine = Mid(strLine, 3, Len(strLine) - 2)

                End If
            End If
            ' These flags are reset for each line; FoundDEF and FoundTRANSLATOR are not reset, so
            ' only their first lines are taken as header lines.
            NotOtherLine = False
            EmptyLine = False
            FoundVER = False
            DefLine = False
            VerLine = False
            TranslatorLine = False
            ' comment line check
            If Mid(strLine, 1, 1) = ";" Then
                NotOtherLine = True
            ElseIf Len(strLine) = 0 Then
                ' empty line check
                EmptyLine = True
            End If
            ' define line check
            If Not NotOtherLine And Not EmptyLine Then
                ' After the first DEF= line, any later DEF= line is no longer a header and falls
                ' through to become a translation entry named "DEF".
                If Not FoundDEF Then
                    If Mid(strLine, 1, 4) = "DEF=" Then
                        strLanguage = Mid(strLine, 5, Len(strLine) - 4)
                        languages(intLang).Filename = strFile
                        languages(intLang).Name = strLanguage
                        FoundDEF = True
                        DefLine = True
                    End If

                End If
                ' translator line check
                ' TRANSLATOR=    <actual translator list>
                If Not FoundTRANSLATOR Then
                    TranslatorKey = "TRANSLATOR="
                    If Microsoft.VisualBasic.Mid(strLine, 1, Len(TranslatorKey)) = TranslatorKey Then
                        Tempstr = Microsoft.VisualBasic.Mid(strLine, Len(TranslatorKey) + 1, Len(strLine) - Len(TranslatorKey))
                        languages(intLang).Author = Tempstr
                        FoundTRANSLATOR = True
                        TranslatorLine = True
                    End If

                End If
                ' FoundVER was reset for this line, so every VER= line is handled and the last one
                ' sets the version.
                If Not FoundVER Then
                    If Microsoft.VisualBasic.Mid(strLine, 1, 4) = "VER=" Then
                        Dim strVersion As String
                        strVersion = Mid(strLine, 5, Len(strLine) - 4)
                        ' Val reads the leading digits, so "VER=12abc" gives 12 and a non-numeric
                        ' value gives 0.
                        languages(intLang).Version = CInt(Val(strVersion))
                        ' Uses the name from the DEF= line read so far; if VER= comes first, this
                        ' is still "", and the later DEF= line overwrites it.
                        languages(intLang).Name = strLanguage
                        FoundVER = True
                        VerLine = True
                    End If
                End If

                ' Only lines that set none of the three header flags on this pass are treated as
                ' translation text.
                If DefLine = False Then
                    If VerLine = False Then
                        ' not a known line, 
                        'should be part of a translate process
                        If TranslatorLine = False Then

                            Dim equalpos As Integer
                            ' Splits at the first "=", so the text may itself contain "=" signs; a
                            ' line with no "=" is ignored.
                            equalpos = InStr(strLine, "=")
                            If equalpos > 0 Then
                                varName = Microsoft.VisualBasic.Mid(strLine, 1, equalpos - 1)
                                defvalue = Microsoft.VisualBasic.Mid(strLine, equalpos + 1, Microsoft.VisualBasic.Len(strLine) - equalpos)
                                ' Example: "MENU0001=&File" gives equalpos 9, ItemName "MENU0001"
                                ' and Text "&File" (the 5 characters after position 9 of a
                                ' 14-character line).
                                ReDim Preserve Translation(intCount)
                                With Translation(intCount)
                                    .ItemName = varName
                                    .Text = defvalue
                                    .Usage = 0
                                End With
                                intCount = intCount + 1
                            End If
                        End If
                    End If
                End If
            End If
        End While
        SR.Close()
        Return result
    End Function
    ''' <summary>
    ''' Joins language names with commas, e.g. "English,Dutch"; it is "" when no language was found.
    ''' </summary>
    Public ReadOnly Property LanguageList() As String
        Get
            Dim tempstr As String = ""

            If languages IsNot Nothing Then
                For i As Integer = 0 To UBound(languages) - 1

                    tempstr = tempstr & languages(i).Name & ","
                Next
            End If
            ' Removes the trailing comma added after the last name.
            If tempstr.Length > 1 Then tempstr = Microsoft.VisualBasic.Left(tempstr, tempstr.Length - 1)
            Return tempstr
        End Get
    End Property
    ''' <summary>
    ''' The first listed language, which is also the fallback in GetLastUsedLanguage.
    ''' </summary>
    Public ReadOnly Property DefaultLanguage() As String
        Get
            Dim strResult As String = ""
            If languages IsNot Nothing Then
                strResult = languages(0).Name

            End If
            Return strResult
        End Get
    End Property
    Public Property Language() As String
        Get
            Return c_CurrentLanguage

        End Get

        Set(ByVal Value As String)
            Dim i As Integer
            Dim Lang As Boolean = False
            ' When a match is found, Exit For leaves i at its index, which the reload below uses.
            For i = 0 To UBound(languages) - 1
                If Value = languages(i).Name Then
                    Lang = True
                    Exit For
                End If
            Next
            If Lang Then
                c_CurrentLanguage = Value
                SaveLastUsedLanguage()

                ' Reloading replaces all translation entries and resets their usage counts.
                Read_languageFile(languages(i).Filename, i)

            Else
                ' The name is not listed: the current language and the loaded translations stay as
                ' they were.
                MsgBox("can not locate language file for language " & Value & ".", MsgBoxStyle.Critical, "strAppName")
                Exit Property
            End If


        End Set
    End Property
    Public ReadOnly Property Logfilename As String
        Get
            Return c_LogfileName
        End Get
    End Property

    ''' <summary>
    ''' One "Name by Author" line per listed language, joined with CRLF; the text is rebuilt on
    ''' every read.
    ''' </summary>
    Public ReadOnly Property Translators() As String
        Get
            c_Translators = ""
            For i As Integer = 0 To UBound(languages) - 1
                If c_Translators = "" Then
                    c_Translators = c_Translators & languages(i).Name & " by " & languages(i).Author
                Else
                    c_Translators = c_Translators & vbCrLf & languages(i).Name & " by " & languages(i).Author
                End If

            Next
            Return c_Translators
        End Get
    End Property
    ''' <summary>
    ''' Linear search that also counts the hit, so ReportUsage can find keys that are never
    ''' requested; returns -1 when the key is absent.
    ''' </summary>
    Private Function LookupKey(Key As String) As Integer
        Dim intResult As Integer = -1

        For i As Integer = 0 To UBound(Translation)
            If Translation(i).ItemName = Key Then
                intResult = i
                Translation(i).Usage += 1
                Exit For
            End If
        Next
        Return intResult
    End Function
    ''' <summary>
    ''' Meaningful after the program has gone through its translations, since usage counts start at
    ''' 0 each time a file is read.
    ''' </summary>
    Public Sub ReportUsage()
        ' list any non-used translate strings
        For i As Integer = 0 To Microsoft.VisualBasic.UBound(Translation)
            If Translation(i).Usage = 0 Then
                Log("W", "Unused key " & Translation(i).ItemName)
            End If
        Next i
    End Sub
    Public ReadOnly Property MinimumVersion() As Integer
        Get
            Return c_intMinimumVersion

        End Get
    End Property
    ''' <summary>
    ''' Default property, so obj("KEY") calls it; unlike Translate, it searches Translation itself
    ''' rather than through LookupKey, and it fills only the first {VAL1} and the first {VAL2}.
    ''' </summary>
    Default Public ReadOnly Property Translate2(strKey As String,
                                        Optional ByVal Val1 As String = "",
                                        Optional ByVal Val2 As String = "") As String

        Get
            Dim Key As String
            Dim blnWriteLog As Boolean = False

            ' A key that is not found is returned wrapped in asterisks, e.g. "*ITEM0001*", so it
            ' stands out on screen.
            Key = "*" & strKey & "*"
            Dim KeyFound As Integer = -1
            Dim Desc As String
            Dim Hint As String
            Dim intLow As Integer
            Dim strTemp As String

            ' lengtcheck key value (4 minimum length)
            If strKey.Length < 4 Then
                ' invalid key value
                c_LogText = "Invalid translation key used: [" & strKey & "], use one of MENUnnnn, ITEMnnnn, or TEXTnnnn "
                c_LogSeverity = "E"
                ' KeyFound stays -1 on this path, so the key-not-found branch below also runs and
                ' replaces this message and adds a second error.
                blnWriteLog = True
                c_NumErrors += 1
            Else

                ' for now we use string keys as ITEMx_ where x is a numer for key distinction purposes
                ' valid key value 
                For i As Integer = 0 To UBound(Translation)
                    If Translation(i).ItemName = strKey Then
                        Key = (Translation(i).Text)
                        KeyFound = i
                        Translation(i).Usage += 1
                        Exit For
                    End If
                Next
            End If

            ' Loops over the whole array up to UBound, because Translation has no empty trailing
            ' slot once it has entries.
            If KeyFound = -1 Then
                c_LogText = "Key not found: [" & strKey & "]"
                c_LogSeverity = "E"
                blnWriteLog = True
                c_NumErrors += 1
            Else
                ' A key defined with empty text is shown as "* hint on key KEY" and logged at
                ' severity "I" with the location and description built from the key.
                If Key = "" Then
                    Key = "* " & Get_hints_value(strKey)
                    Hint = Get_hints_description(strKey)
                    Desc = Get_hints_location(strKey)
                    c_LogText = "Define key " & strKey & ", location : " & Desc & ", description " & Hint & ", default value = " & Key
                    c_LogSeverity = "I"
                    blnWriteLog = True
                    c_NumErrors += 1
                End If

            End If

            If blnWriteLog Then
                Log(c_LogSeverity, c_LogText)

            End If

            ' process {CRLF} switch, 
            intLow = InStr(1, Key, "{CRLF}")
            ' Each pass replaces the first {CRLF} left: "A{CRLF}B" gives intLow 2, "A" plus CRLF,
            ' then the 1 character after position 7, "B".
            Do While intLow > 0

                strTemp = Mid(Key, 1, intLow - 1) & vbCrLf
                strTemp = strTemp & Mid(Key, intLow + 6, Len(Key) - (intLow + 5))
                Key = strTemp
                intLow = InStr(1, Key, "{CRLF}")

            Loop

            ' first instances of val1 or val2

            ' process {Val1} switch 
            intLow = InStr(1, Key, "{VAL1}")
            ' Only the first {VAL1} is filled in; any later ones stay in the text.
            If intLow > 0 Then

                strTemp = Mid(Key, 1, intLow - 1)
                strTemp = strTemp & Val1 & Mid(Key, intLow + 6, Len(Key) - (intLow + 5))
                Key = strTemp
            End If
            ' process {Val2} switch 
            intLow = InStr(1, Key, "{VAL2}")
            If intLow > 0 Then

                strTemp = Mid(Key, 1, intLow - 1)
                strTemp = strTemp & Val2 & Mid(Key, intLow + 6, Len(Key) - (intLow + 5))
                Key = strTemp
            End If

            Return Key
        End Get
    End Property
    ''' <summary>
    ''' Looks up "Control_" plus the control's Name and sets its Text only when the stored text is
    ''' not empty; a missing or empty key is logged as an error, naming the parent control.
    ''' </summary>
    Public Sub Translate_control(control As Control)

        ' we use itemnumber construction as control related translation
        Dim strKey As String
        Dim KeyFound As Integer = -1
        Dim blnWriteLog As Boolean = False


        ' Example: a control named btnOk is looked up as "Control_btnOk".
        strKey = "Control_" & control.Name

        If Translation IsNot Nothing Then

            KeyFound = LookupKey(strKey)

        End If

        If KeyFound = -1 Then
            c_LogText = "Key not found: [" & strKey & "] " & control.Parent.ToString
            c_LogSeverity = "E"
            blnWriteLog = True
            c_NumErrors += 1
        Else
            ' Empty text is not applied, so the control keeps the text set in the designer.
            If Translation(KeyFound).Text <> "" Then
                control.Text = Translation(KeyFound).Text

            Else
                c_LogText = "Key is empty : [" & strKey & "]  " & control.Parent.ToString
                c_LogSeverity = "E"
                blnWriteLog = True
                c_NumErrors += 1
            End If

        End If

        If blnWriteLog Then
            Log(c_LogSeverity, c_LogText)

        End If
    End Sub
    ''' <summary>
    ''' Same as Translate_control but for menu items, with the "Menu_" prefix and the name of the
    ''' strip that currently holds the item in the log message.
    ''' </summary>
    Public Sub Translate_menuitem(control As ToolStripMenuItem)
        ' we use itemnumber construction as control related translation
        Dim strKey As String
        Dim KeyFound As Integer = -1
        Dim blnWriteLog As Boolean = False


        strKey = "Menu_" & control.Name
        If Translation IsNot Nothing Then

            KeyFound = LookupKey(strKey)

        End If

        If KeyFound = -1 Then
            ' The message names the item's current parent strip, read through GetCurrentParent.
            c_LogText = "Key not found: [" & strKey & "] " & control.GetCurrentParent.Name
            c_LogSeverity = "E"
            blnWriteLog = True
            c_NumErrors += 1
        Else
            If Translation(KeyFound).Text <> "" Then
                control.Text = Translation(KeyFound).Text
            Else
                c_LogText = "Key is empty : [" & strKey & "] " & control.GetCurrentParent.Name
                c_LogSeverity = "E"
                blnWriteLog = True
                c_NumErrors += 1
            End If

        End If

        If blnWriteLog Then
            Log(c_LogSeverity, c_LogText)

        End If
    End Sub
    ''' <summary>
    ''' Main lookup: a missing key comes back as "?KEY", and an empty one as a hint; {CRLF} and
    ''' every {text}, {text2} and {text3} are filled in, and a numeric Text1 also picks singular or
    ''' plural forms.
    ''' </summary>
    Public ReadOnly Property Translate(strKey As String,
                                      Optional ByVal Text1 As String = "",
                                      Optional ByVal Text2 As String = "",
                                      Optional ByVal Text3 As String = "") As String
        Get
            Dim Key As String
            Dim blnWriteLog As Boolean = False


            Dim KeyFound As Integer = -1
            Dim Desc As String
            Dim Hint As String
            Dim intLow As Integer
            Dim strTemp As String


            ' If no file has been read, Translation is Nothing, KeyFound stays -1, and the lookup
            ' counts as not found.
            If Translation IsNot Nothing Then
                KeyFound = LookupKey(strKey)

                If KeyFound = -1 Then
                    Key = "?" & strKey
                Else
                    Key = Translation(KeyFound).Text
                End If
            End If

            If KeyFound = -1 Then
                c_LogText = "Key not found: [" & strKey & "]"
                c_LogSeverity = "E"
                blnWriteLog = True
                c_NumErrors += 1
            Else
                ' A key defined with empty text is logged at severity "I" and returned as "* hint
                ' on key KEY".
                If Key = "" Then
                    Key = "* " & Get_hints_value(strKey)
                    Hint = Get_hints_description(strKey)
                    Desc = Get_hints_location(strKey)
                    c_LogText = "Define key " & strKey & ", location : " & Desc & ", description " & Hint & ", default value = " & Key
                    c_LogSeverity = "I"
                    blnWriteLog = True
                    c_NumErrors += 1
                End If

            End If

            If blnWriteLog Then
                Log(c_LogSeverity, c_LogText)

            End If

            ' process {CRLF} switch, 
            intLow = InStr(1, Key, "{CRLF}")
            Do While intLow > 0

                strTemp = Mid(Key, 1, intLow - 1) & vbCrLf
                strTemp = strTemp & Mid(Key, intLow + 6, Len(Key) - (intLow + 5))
                Key = strTemp
                intLow = InStr(1, Key, "{CRLF}")

            Loop
            ' process {text} switch 
            If Text1 <> "" Then
                ' A placeholder is replaced only when its argument is not empty; otherwise
                ' "{text}" stays in the result.
                intLow = InStr(1, Key, "{text}")

                Do While intLow > 0

                    strTemp = Mid(Key, 1, intLow - 1)
                    strTemp = strTemp & Text1 & Mid(Key, intLow + 6, Len(Key) - (intLow + 5))
                    Key = strTemp
                    intLow = InStr(1, Key, "{text}")

                Loop
            End If
            ' process {text2} switch 
            If Text2 <> "" Then
                intLow = InStr(1, Key, "{text2}")

                Do While intLow > 0

                    strTemp = Mid(Key, 1, intLow - 1)
                    ' "{text2}" is 7 characters long, so the text after it starts at intLow + 7.
                    strTemp = strTemp & Text2 & Mid(Key, intLow + 7, Len(Key) - (intLow + 6))
                    Key = strTemp
                    intLow = InStr(1, Key, "{text2}")

                Loop
            End If
            ' process {text3} switch 
            If Text3 <> "" Then
                intLow = InStr(1, Key, "{text3}")

                Do While intLow > 0

                    strTemp = Mid(Key, 1, intLow - 1)
                    strTemp = strTemp & Text3 & Mid(Key, intLow + 7, Len(Key) - (intLow + 6))
                    Key = strTemp
                    intLow = InStr(1, Key, "{text3}")

                Loop
            End If

            ' process multiple text 
            If IsNumeric(Text1) Then
                ' Runs after the {text} fill-in, so Text1 can fill a number and also pick the word
                ' form, e.g. "{text} {[file,files]}" with "3" gives "3 files".
                Key = TextMultiples(Key, Text1)
            End If
            Return Key

        End Get

    End Property
    ''' <summary>
    ''' Replaces each "{[single,multiple]}" group with its first part when Value converts to 1 and
    ''' with its second part otherwise, so 0 and 2 both pick the plural.
    ''' </summary>
    Private Function TextMultiples(Text As String, Value As String) As String
        Dim Start As Integer
        Dim Ende As Integer

        Dim Temp As String = ""
        If IsNumeric(Value) Then
            Temp = Text
            Start = Strings.InStr(1, Temp, "{[")
            Ende = Strings.InStr(1, Temp, "]}")
            ' A "]}" before the first "{[" (or a "{[" with no "]}" after it) is logged as an
            ' error, and the text is returned unchanged.
            If Start > Ende Then
                c_NumErrors += 1
                Log("E", "Invalid {[single,multiple]} found : " & Text)
                Return Text
            End If

            ' Repeats until no ordered "{[" ... "]}" pair remains, so several groups in one text
            ' are each replaced.
            While Start > 0 And Ende > 0 And Start < Ende
                Dim parts() As String
                ' Takes the text between the brackets, e.g. "file,files"; anything other than
                ' exactly one comma inside it is rejected below.
                parts = Mid(Temp, Start + 2, Ende - Start - 2).Split(CChar(","))
                If parts.Count <> 2 Then
                    c_NumErrors += 1
                    Log("E", "Invalid {[single,multiple]} found : " & Text)
                    Return Text
                Else
                    Dim Replacement As String
                    ' CInt rounds, so "1.4" counts as singular and "1.6" as plural.
                    If CInt(Value) = 1 Then
                        Replacement = parts(0)
                    Else
                        Replacement = parts(1)
                    End If
                    ' Example: in "3 {[file,files]}", Start 3 and Ende 15 keep "3 ", insert
                    ' "files" and add the rest after position 16, which is "", giving "3 files".
                    Temp = Mid(Temp, 1, Start - 1) & Replacement & Mid(Temp, Ende + 2, Len(Temp) - (Ende - 2))
                    Start = Strings.InStr(1, Temp, "{[")
                    Ende = Strings.InStr(1, Temp, "]}")

                End If


            End While
        End If
        Return Temp


    End Function
    Private Function Get_hints_description(strKey As String) As String

        Return "description on key " & strKey
    End Function
    Private Function Get_hints_location(strKey As String) As String
        Return "location of on key " & strKey
    End Function
    Private Function Get_hints_value(strKey As String) As String
        Return "hint on key " & strKey

    End Function
    ''' <summary>
    ''' Appends one line, "timestamp - severity - message", to a log file in the user's temp folder;
    ''' a new file is started each day, and write errors are ignored.
    ''' </summary>
    Public Sub Log(ByVal Severity As String,
                  ByVal Message As String)
        Dim Fsnew As Boolean = False
        Dim ProdName As String
        Dim strMessage As String

        ProdName = Application.ProductName
        ' The file name is built from the product name and today's date, e.g.
        ' "App_20240101_language_translation_logfile.txt" in the temp folder.
        c_LogfileName = My.Computer.FileSystem.SpecialDirectories.Temp & "\"
        c_LogfileName &= Application.ProductName & "_" & Date.Now.ToString("yyyyMMdd") & "_language_translation_logfile.txt"

        If My.Computer.FileSystem.FileExists(c_LogfileName) = False Then
            Fsnew = True
        End If
        strMessage = TimeStamp() & " - " & Severity & " - " & Message
        ' A file that does not exist yet gets a banner with the app title and start time before
        ' the first message.
        If Fsnew Then strMessage =
                "###########################################################################" & vbCrLf &
                "# logfile of app " & cThisApp.strTitle & vbCrLf &
                "# logfile started at " & TimeStamp() & vbCrLf &
                "###########################################################################" & vbCrLf &
                strMessage

        ' Only the first call of the run sets this start message; on a successful write it is
        ' cleared at once.
        If Me.c_LogFirstEntry Then
            c_LogText = "Start of program"
            c_LogSeverity = "I"
            Me.c_LogFirstEntry = False
        End If
        Try
            Dim objStream As New StreamWriter(c_LogfileName, True)
            objStream.WriteLine(strMessage)
            objStream.Flush()
            objStream.Close()
            ' c_LogText is cleared after each successful write, so Translate_errormessage is
            ' usually "" once a message has been logged.
            c_LogText = ""
        Catch ex As Exception

        End Try

    End Sub
    ''' <summary>
    ''' Returns the current local time as "yyyy-MM-dd HH:mm:ss", the format used in every log line
    ''' and in the banner.
    ''' </summary>
    Private Function TimeStamp() As String
        'sets "yyyy-MM-dd HH:mm:ss" time stamp 
        TimeStamp = DateTime.Now.ToString("yyyy-MM-dd HH:mm:ss")
    End Function
    ''' <summary>
    ''' English follows Dutch and so has the value 1.
    ''' </summary>
    Public Enum LangCodes
        Dutch = 0
        English
    End Enum
    ''' <summary>
    ''' One language file's header data: Name from DEF=, Filename from its path, Version from VER=,
    ''' Author from TRANSLATOR=.
    ''' </summary>
    Private Structure LanguagesType
        Public Name As String
        Public Filename As String
        Public Version As Integer
        Public Author As String
    End Structure
    ''' <summary>
    ''' One translation line: ItemName and Text are the parts before and after the first "=", and
    ''' Usage counts lookups since the file was read.
    ''' </summary>
    Private Structure TranslateType
        Public ItemName As String
        Public Text As String
        Public Usage As Integer
    End Structure

End Class
