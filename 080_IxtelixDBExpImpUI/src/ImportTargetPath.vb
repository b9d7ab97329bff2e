''' <summary>
''' One target of an import (the database or a folder of additional content).
''' </summary>
Public NotInheritable Class ImportTargetPath
    Public Property DisplayName As String
    Public Property TargetPath As String
End Class
