''' <summary>
''' Hidden is 0, the default value of an unset AccessType.
''' </summary>
Public Enum AccessType

    Hidden = 0
    Edit = 1
    ViewOnly = 2

End Enum
