''' <summary>
''' Integer identifiers with explicit values; None is zero, and the values leave gaps after 6, 11
''' and before 998.
''' </summary>
Friend Enum InternalId
    None = 0
    DeactivateScanEmptyCont = 1
    AllowOverwritingData = 2
    NoReplaceTimelimitLow = 3
    NoReplaceTimelimitHigh = 4
    ActivateLogFile = 5
    AllowDeleteScanId = 6

    DataImported = 10
    DataImportedDate = 11


    DeviceName = 999
    CompanyNr = 998
End Enum
