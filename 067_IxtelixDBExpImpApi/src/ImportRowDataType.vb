''' <summary>
''' Type if row data
''' </summary>
Friend Enum ImportRowDataType
    ''' <summary>
    ''' Contains data rows of the table
    ''' </summary>
    Binary
    ''' <summary>
    ''' Contains keys of referenced records in the target DB system
    ''' </summary>
    Keys
    ''' <summary>
    ''' Contains data rows of the table
    ''' </summary>
    DataRows
End Enum
