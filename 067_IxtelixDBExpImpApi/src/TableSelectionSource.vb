''' <summary>
''' Argument is the zero member and is the default source used by AddWhenNotExists.
''' </summary>
Friend Enum TableSelectionSource
    ''' <summary>
    ''' The table name was specified as argument
    ''' </summary>
    Argument
    ''' <summary>
    ''' The table name was specified within a parameter file.
    ''' This values should allow the console to merge commandline
    ''' and parameter file selections
    ''' </summary>
    ParameterFile
    ''' <summary>
    ''' The table is contained withing the current dump to import.
    ''' </summary>
    Dump
    ''' <summary>
    ''' The table exists only in the current database
    ''' </summary>
    Database
End Enum
