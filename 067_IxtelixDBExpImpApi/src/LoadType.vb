''' <summary>
''' Values start at 1, so an unset zero value matches no load type.
''' </summary>
Public Enum LoadType
    Overwrite = 1
    Update = 2
    Append = 3
    AddIfMissing = 4
    ''' <summary>
    ''' Loads a table only while it holds no rows; a table with rows is left as it is.
    ''' </summary>
    OnlyIfTableIsEmpty = 5
    ' Names the callers use for the load types above.
    Replace = Overwrite
    UpdateInsert = Update
    Insert = AddIfMissing
    InsertOnly = AddIfMissing
    Create = AddIfMissing
End Enum
