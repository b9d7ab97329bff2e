''' <summary>
''' An empty code-behind class whose content comes entirely from its XAML markup.
''' </summary>
Public Class SettingsControl

End Class
