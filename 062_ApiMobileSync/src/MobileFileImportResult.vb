''' <summary>
''' The results of MobileMonitorManager.ImportMobileFileAsync.
''' </summary>
Public Enum MobileFileImportResult
    Imported = 0
    FileNotDb3 = 1
    NoDataName = 2
    NoDataFound = 3
    ErrorOnImport = 4
End Enum

''' <summary>
''' The results of MobileMonitorManager.CopyToDeviceAsync for one file.
''' </summary>
Public Enum CopyToDev
    Copied = 0
    NoDevFound = 1
    IncorrectDestFolder = 2
    CheckOtherFiles = 3
    NoSrcFile = 4
    ErrorOnCopy = 5
End Enum
