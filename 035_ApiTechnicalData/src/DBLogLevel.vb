''' <summary>
''' Log levels stored for the database. ToDBLogLevel returns every member except None.
''' </summary>
Public Enum DBLogLevel
    None
    Trace
    Info
    Warning
    [Error]
    Fatal
    Debug
End Enum
