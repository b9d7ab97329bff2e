''' <summary>
''' Four value kinds, with Boolean and Date bracketed because they are Visual Basic keywords.
''' </summary>
Friend Enum SettingDataType
    Text
    [Boolean]
    Number
    [Date]
End Enum
