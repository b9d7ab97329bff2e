''' <summary>
''' None is the zero default and names no database kind.
''' </summary>
Public Enum DataBaseType
    None
    MSSqlServer
    Sybase
    Postgress
End Enum
