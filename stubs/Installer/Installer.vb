' Plain stand-in for the maker's installer, which the update check downloads and starts with the
' program's path. It installs nothing: it appends one line, "installer ran with: <arguments>", the
' arguments as it received them separated by ", ", to installer_ran.txt in the temp folder, and ends.
Module Installer
    Sub Main(ByVal args As String())
        IO.File.AppendAllText(IO.Path.Combine(IO.Path.GetTempPath(), "installer_ran.txt"), "installer ran with: " & String.Join(", ", args) & vbLf)
    End Sub
End Module
