''' <summary>
''' Values start at 1, so an unset zero value matches no load type.
''' </summary>
Public Enum LoadType
    Overwrite = 1
    Update = 2
    Append = 3
    AddIfMissing = 4
End Enum
