''' <summary>
''' The receipt notes of a cash or weighing device (settings tab).
''' </summary>
Public Class NotesControl

End Class
