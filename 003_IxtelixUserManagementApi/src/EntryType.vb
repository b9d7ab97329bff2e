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
    ''' <summary>Sign-on of a user to the program (006 at start-up).</summary>
    AppLogon = 6
    ''' <summary>Sign-off when the main window closes (006).</summary>
    ApplicationClose = 7
End Enum
