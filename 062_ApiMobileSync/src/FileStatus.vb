''' <summary>
''' Status values for a file, with separate general and access error states.
''' </summary>
Public Enum FileStatus
    [New]
    Imported
    [Error]
    Restored
    Created
    Archive
    InProcess
    Сompleted
    ErrorAccess
End Enum
