''' <summary>
''' Declares the export settings control class, which has no members of its own.
''' </summary>
Public Class ExportSettingsControl
End Class
