Imports System.Windows.Markup

Namespace Global.Ixtelix.Windows.Controls

    ''' <summary>
    ''' Text of a window or control by its localisation key. No translations ship with the program,
    ''' so the text is Default.
    ''' </summary>
    <MarkupExtensionReturnType(GetType(String))>
    Public Class TextLocalisation
        Inherits MarkupExtension

        Public Property Key As String

        Public Property [Default] As String

        Public Overrides Function ProvideValue(serviceProvider As IServiceProvider) As Object
            Return [Default]
        End Function

    End Class

End Namespace
