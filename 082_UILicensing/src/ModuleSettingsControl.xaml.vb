''' <summary>
''' Code-behind class for a control; it declares no members of its own.
''' </summary>
Public Class ModuleSettingsControl
#Region "Constructor"

#End Region
End Class
