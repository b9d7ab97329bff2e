''' <summary>
''' None is the zero default and names no database kind.
''' </summary>
Public Enum DataBaseType
    None
    MSSqlServer
    Sybase
    Postgress
    ''' <summary>
    ''' Any other database, reached through an ODBC driver.
    ''' </summary>
    Odbc
End Enum
