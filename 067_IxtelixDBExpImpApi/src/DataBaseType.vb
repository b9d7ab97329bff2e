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
    ''' <summary>
    ''' An Obolus database, reached through the SQL Server client.
    ''' </summary>
    Obolus
End Enum
