''' <summary>
''' Hidden is 0, the default value of an unset AccessType.
''' </summary>
Public Enum AccessType

    Hidden = 0
    Edit = 1
    ViewOnly = 2
    ''' <summary>No access chosen yet (no window or tab selected in the rights screen).</summary>
    Disabled = -1
    ''' <summary>No access level belongs to the row (058 Company as IUMRow).</summary>
    None = -2

End Enum
