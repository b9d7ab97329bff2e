''' <summary>
''' Two modes stored as Integers; Read is 0, so it is the default value.
''' </summary>
Public Enum TempFileMode As Integer
    Read = 0
    Write = 1
End Enum
