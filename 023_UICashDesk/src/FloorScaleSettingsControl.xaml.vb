''' <summary>
''' Code-behind class that adds no members of its own to its markup.
''' </summary>
Public Class FloorScaleSettingsControl

End Class
