''' <summary>
''' Names the steps of an update run, from initialization through download to starting the
''' installer.
''' </summary>
Public Enum UpdateStates
    Initialize
    SetAppPath
    DetermineVersion
    SetURL
    TestNetwork
    DownloadInfo
    DetermineInstaller
    UpgradeAvailable
    UserNotified
    UserAproved
    UpdateDownloaded
    DownloadInstaller
    InstallerDownloaded
    StartInstaller
End Enum
