''' <summary>
''' Defines which integrity checks should run during import.
''' </summary>
Public NotInheritable Class ImportIntegrityCheckOptions
    ''' <summary>
    ''' Gets or sets a value indicating whether untrusted constraints should be tolerated.
    ''' </summary>
    Public Property AllowUntrustedConstraints As Boolean

    ''' <summary>
    ''' Gets or sets a value indicating whether existing referential violations should be tolerated after the import.
    ''' </summary>
    Public Property AllowImportWithReferentialViolations As Boolean

    ''' <summary>
    ''' Gets or sets a value indicating whether constraints should be revalidated after the import.
    ''' </summary>
    Public Property RevalidateConstraintsAfterImport As Boolean
End Class
