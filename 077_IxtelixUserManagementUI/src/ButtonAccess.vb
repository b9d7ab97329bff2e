''' <summary>
''' Four states for whether an add button and a delete button are enabled.
''' </summary>
Public Enum ButtonAccess
    BothEnable

    DisableAddBtn

    DisableDeleteBtn

    BothDisable
End Enum
