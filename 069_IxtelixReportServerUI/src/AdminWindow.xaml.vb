Imports System.Windows
Imports Ixtelix.ReportServer.Api

''' <summary>
''' Administration of the report server (DataContext: the ReportServerManager): the admin mode
''' that lets the tree edit reports, the report path, and the parameter types with the global
''' variables.
''' </summary>
Public Class AdminWindow

    Public Sub New()
        ThemeSelector.ApplyTheme(Me, ReportServerManager.StyleTemplateNr)
        InitializeComponent()
    End Sub

    Private Sub cmdParamTypes_Click(sender As Object, e As RoutedEventArgs) Handles cmdParamTypes.Click
        Dim manager = TryCast(DataContext, ReportServerManager)
        If manager Is Nothing Then Return
        Dim win As New RptParamTypesWindow With {.Owner = Me, .DataContext = manager.ParameterTypes}
        win.ShowDialog()
    End Sub

End Class
