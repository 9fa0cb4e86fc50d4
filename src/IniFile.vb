''' <summary>
''' Reads and writes a Windows INI file: [Section] and Key=Value lines, ; comments. Section and key
''' names match without regard to case. A missing file, section or key gives the default; a write
''' creates what is missing or replaces the value, and keeps every other line.
''' </summary>
Public Class IniFile
    Private ReadOnly c_FileName As String

    Public Sub New(ByVal FileName As String)
        c_FileName = FileName
    End Sub

    Private Function ReadLines() As List(Of String)
        If IO.File.Exists(c_FileName) Then Return New List(Of String)(IO.File.ReadAllLines(c_FileName))
        Return New List(Of String)
    End Function

    ''' <summary>
    ''' Returns the line of the key, or -1. SectionEnd is the line after the section's last entry,
    ''' or -1 when the section is missing.
    ''' </summary>
    Private Function FindKey(ByVal Lines As List(Of String), ByVal Section As String, ByVal Key As String, ByRef SectionEnd As Integer) As Integer
        Dim blnInSection As Boolean = False
        SectionEnd = -1
        For i As Integer = 0 To Lines.Count - 1
            Dim strLine As String = Lines(i).Trim()
            If strLine.StartsWith("[") AndAlso strLine.EndsWith("]") Then
                blnInSection = String.Equals(strLine.Substring(1, strLine.Length - 2).Trim(), Section, StringComparison.OrdinalIgnoreCase)
                If blnInSection Then SectionEnd = i + 1
            ElseIf blnInSection AndAlso strLine <> "" AndAlso Not strLine.StartsWith(";") Then
                SectionEnd = i + 1
                Dim intPos As Integer = strLine.IndexOf("=")
                If intPos > 0 AndAlso String.Equals(strLine.Substring(0, intPos).Trim(), Key, StringComparison.OrdinalIgnoreCase) Then Return i
            End If
        Next
        Return -1
    End Function

    Public Function GetString(ByVal Section As String, ByVal Key As String, ByVal DefaultValue As String) As String
        Dim Lines As List(Of String) = ReadLines()
        Dim intSectionEnd As Integer
        Dim intLine As Integer = FindKey(Lines, Section, Key, intSectionEnd)
        If intLine < 0 Then Return DefaultValue
        Return Lines(intLine).Substring(Lines(intLine).IndexOf("=") + 1).Trim()
    End Function

    Public Function GetInteger(ByVal Section As String, ByVal Key As String, ByVal DefaultValue As Integer) As Integer
        Dim intValue As Integer
        If Integer.TryParse(GetString(Section, Key, ""), intValue) Then Return intValue
        Return DefaultValue
    End Function

    Public Function GetBoolean(ByVal Section As String, ByVal Key As String, ByVal DefaultValue As Boolean) As Boolean
        Dim strValue As String = GetString(Section, Key, "")
        Dim blnValue As Boolean
        Dim intValue As Integer
        If Boolean.TryParse(strValue, blnValue) Then Return blnValue
        If Integer.TryParse(strValue, intValue) Then Return intValue <> 0
        Return DefaultValue
    End Function

    Public Sub WriteString(ByVal Section As String, ByVal Key As String, ByVal Value As String)
        Dim Lines As List(Of String) = ReadLines()
        Dim intSectionEnd As Integer
        Dim intLine As Integer = FindKey(Lines, Section, Key, intSectionEnd)
        If intLine >= 0 Then
            Lines(intLine) = Key & "=" & Value
        ElseIf intSectionEnd >= 0 Then
            Lines.Insert(intSectionEnd, Key & "=" & Value)
        Else
            Lines.Add("[" & Section & "]")
            Lines.Add(Key & "=" & Value)
        End If
        IO.File.WriteAllLines(c_FileName, Lines)
    End Sub

    Public Sub WriteInteger(ByVal Section As String, ByVal Key As String, ByVal Value As Integer)
        WriteString(Section, Key, CStr(Value))
    End Sub

    Public Sub WriteBoolean(ByVal Section As String, ByVal Key As String, ByVal Value As Boolean)
        WriteString(Section, Key, CStr(Value))
    End Sub
End Class
