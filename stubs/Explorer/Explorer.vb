' Plain stand-in for Windows Explorer, which the program starts as "explorer.exe <folder>" to open
' its log folder: it prints the folder given and the names of the files in it, and ends.
Module Explorer
    Sub Main(ByVal args As String())
        Console.WriteLine("explorer: " & args(0))
        For Each strFile As String In IO.Directory.GetFiles(args(0))
            Console.WriteLine(IO.Path.GetFileName(strFile))
        Next
    End Sub
End Module
