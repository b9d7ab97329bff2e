''' <summary>
''' Defines which integrity checks should run during export.
''' </summary>
Public NotInheritable Class ExportIntegrityCheckOptions
    ''' <summary>
    ''' Gets or sets a value indicating whether untrusted foreign keys should be reported.
    ''' </summary>
    Public Property CheckForeignKeyTrust As Boolean

    ''' <summary>
    ''' Gets or sets a value indicating whether disabled foreign keys should be reported.
    ''' </summary>
    Public Property CheckDisabledForeignKeys As Boolean

    ''' <summary>
    ''' Gets or sets a value indicating whether existing referential violations should block the export.
    ''' </summary>
    Public Property CheckExistingForeignKeyViolations As Boolean

    ''' <summary>
    ''' Gets or sets a value indicating whether warnings should be treated as errors.
    ''' </summary>
    Public Property TreatWarningsAsErrors As Boolean
End Class
