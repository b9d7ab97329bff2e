''' <summary>
''' Two update modes: update only, or update and also add.
''' </summary>
Public Enum UpdateMode
    UpdateOnly
    UpdateAndAdd
End Enum
