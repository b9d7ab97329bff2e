Imports System.Windows
Imports System.Windows.Markup

Namespace Global.Ixtelix.Windows.Controls

    ''' <summary>
    ''' Liefert den Text zum Schlüssel Key aus den Ressourcen der Anwendung, sonst Default.
    ''' </summary>
    Public Class TextLocalisation
        Inherits MarkupExtension

        Public Property Key As String
        Public Property [Default] As String

        Public Overrides Function ProvideValue(serviceProvider As IServiceProvider) As Object
            Dim text = If(Application.Current Is Nothing OrElse String.IsNullOrEmpty(Key), Nothing, TryCast(Application.Current.TryFindResource(Key), String))
            Return If(text, [Default])
        End Function

    End Class

End Namespace
