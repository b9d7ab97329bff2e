''' <summary>
''' Lists run modes and license-read outcomes as Integer values, counting up from None at zero.
''' </summary>
Public Enum ExecutionMode As Integer
    None
    ErrorMode
    ReadOnlyMode
    NormalMode
    DemoMode
    ' Results of LicReaderManager.ReadLicense.
    Licensed
    InvalidLicenseFile
    LicenseExpired
    LicenseVersionExpired
End Enum
