''' <summary>
''' Written to the EntryType of each audit row by CreateLCProofEntry.
''' </summary>
Public Enum EntryType
    None = 0
    Normal = 1
    Info = 2
    Warning = 3
    [Error] = 4
    Refresh = 5
End Enum
