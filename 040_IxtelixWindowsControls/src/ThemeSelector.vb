Imports System.Runtime.CompilerServices
Imports System.Windows

''' <summary>
''' Gibt einem Element den Stil der gewählten Vorlage (Ixtelix.ReportServer.Api.TemplateName):
''' 0 Classic ist der Standardstil von WPF, 1 Modern lädt die Stile aus
''' Ixtelix.Windows.Styles.Modern.
''' </summary>
Public Module ThemeSelector

    Private Const ModernTemplate As Integer = 1

    <Extension()>
    Public Sub ApplyTheme(element As FrameworkElement, templateNr As Integer)
        If element Is Nothing OrElse templateNr <> ModernTemplate Then Return
        element.Resources.MergedDictionaries.Add(New ResourceDictionary With {
            .Source = New Uri("/Ixtelix.Windows.Styles.Modern;component/ModernResourceDictionary.xaml", UriKind.Relative)})
    End Sub

End Module
