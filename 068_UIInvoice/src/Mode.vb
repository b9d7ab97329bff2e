''' <summary>
''' Two Integer-backed states that separate displaying from editing.
''' </summary>
Public Enum Mode As Integer
    Display = 0
    Editing = 1
End Enum
