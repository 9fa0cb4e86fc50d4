''' <summary>
''' On load, initializes the app, logs the tile server and folder, and sets the window title, then
''' ends the program when command-line validation returns true or otherwise hides itself and opens
''' the configuration form.
''' </summary>
Public Class frmCommandLine
    Private Sub frmCommandLine_Load(ByVal sender As Object, ByVal e As System.EventArgs) Handles MyBase.Load

        init_app()
        Log("App Init completed", "I", 3)
        Log("Using OSM Server : " & OSM_settings.OSM_URL, "I", 1)
        Log("Using OSM Folder : " & OSM_settings.OSM_LocalPath, "I", 1)

        tile_zoom_leadingzero()

        Me.Text = cThisApp.strTitle

        ' End stops the whole process at once, so no form is shown when validation returns true.
        If validate_commandline() Then
            End
        Else
            Log(" no commandline parameterss, starting Config Panel", "I", 1)
            Me.Hide()
            frmConfig.Show()
        End If

    End Sub

    Private Sub tmrCheckUpdate_Tick(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles tmrCheckUpdate.Tick
    End Sub
End Class
