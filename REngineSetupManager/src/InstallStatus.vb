''' <summary>
''' Outcome of one GacFileList.xml entry, recorded by GacManager in GACFile.GACStatus.
''' </summary>
Public Enum InstallStatus
    Unknown
    Installed
    FailedInstall
    Uninstalled
End Enum
