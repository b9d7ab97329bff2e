''' <summary>
''' Log categories: Gui and Data, with None meaning neither.
''' </summary>
Public Enum LogType
    None
    Gui
    [Data]
End Enum
