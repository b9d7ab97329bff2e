''' <summary>
''' File kinds known here. SQLite is the only one besides None.
''' </summary>
Public Enum FileType
    None
    SQLite
End Enum
