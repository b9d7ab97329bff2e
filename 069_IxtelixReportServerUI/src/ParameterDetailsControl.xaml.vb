Imports System.Windows
Imports Ixtelix.ReportServer.Api
Friend Class ParameterDetailsControl
    Public Sub New()
        ThemeSelector.ApplyTheme(Me, ReportServerManager.StyleTemplateNr)
        ' Dieser Aufruf ist für den Designer erforderlich.
        InitializeComponent()
    End Sub

    Private ReadOnly Property Parameter As Parameter
        Get
            Return TryCast(DataContext, Parameter)
        End Get
    End Property

    Private Sub cmdSqlTest_Click(sender As Object, e As RoutedEventArgs) Handles cmdSqlTest.Click
        Dim win As New SqlStatementWindow
        ' The window gets this same Parameter reference, not a copy, so its edits apply here; it
        ' is Nothing if the DataContext is not a Parameter.
        win.DataContext = Parameter
        win.ShowDialog()
    End Sub

End Class
