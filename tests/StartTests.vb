''' <summary>
''' Starts the program with an empty command line and, ten seconds later, checks that it is still
''' running, that today's new log text shows the Config Panel starting, and that no translation log
''' file appeared.
''' </summary>
Public Class StartTests
    <Fact>
    Public Sub StartWithoutCommandLineShowsTranslatedSettingsPanelAndKeepsRunning()
        Dim strLangLog As String = "/tmp/OSM_Maptool_" & Date.Now.ToString("yyyyMMdd") & "_language_translation_logfile.txt"
        File.Delete(strLangLog)
        ' Only log text after this length is searched, so lines from earlier runs on the same day
        ' can't pass the check.
        Dim intLogLength As Integer = TodaysLog().Length
        Dim p As Process = StartProgram("")
        Try
            ' The update timer fires after 5 s; the program must still run after it.
            Threading.Thread.Sleep(10000)
            Assert.False(p.HasExited, "the program ended")
            Assert.Contains("starting Config Panel", TodaysLog().Substring(intLogLength))
            Assert.False(File.Exists(strLangLog), "translation errors were logged")
        Finally
            EndProgram(p)
        End Try
    End Sub
End Class
