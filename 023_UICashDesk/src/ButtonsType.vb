''' <summary>
''' Two button kinds, Address and Part, stored as Integer values 0 and 1.
''' </summary>
Public Enum ButtonsType As Integer
    Address = 0
    Part = 1
End Enum
