''' <summary>
''' Declares no members, so the class adds no behavior or state here.
''' </summary>
Public Class ImportExportControl

End Class
