' A WPF control for a Parameter's detail settings. When bound, it lists the database tables and
' fills the value and sorting combo boxes with the columns of the detail's table. Those column
' lists are rebuilt when focus leaves the table box. A button opens an SQL statement window
' modally on the same Parameter.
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

    ''' <summary>The tables of the report data database, and the columns of the chosen one.</summary>
    Private Sub ParameterDetailsControl_DataContextChanged(sender As Object, e As DependencyPropertyChangedEventArgs) Handles Me.DataContextChanged
        ' Both the Parameter and its ParameterDetail are required; otherwise not even the table
        ' list is loaded.
        If Parameter Is Nothing OrElse Parameter.ParameterDetail Is Nothing Then Return
        cbxTables.ItemsSource = Parameter.Manager.GetDBTables()
        ShowColumns()
    End Sub

    Private Sub cbxTables_LostFocus(sender As Object, e As RoutedEventArgs) Handles cbxTables.LostFocus
        ' Columns are recomputed only when focus leaves the table box, not on every selection
        ' change.
        ShowColumns()
    End Sub

    Private Sub ShowColumns()
        If Parameter Is Nothing OrElse Parameter.ParameterDetail Is Nothing Then Return
        ' A single column list feeds both the value and the sorting combo boxes.
        Dim columns = Parameter.Manager.GetDBColumns(Parameter.ParameterDetail.DetTable)
        cbxValue.ItemsSource = columns
        cbxSorting.ItemsSource = columns
    End Sub

    Private Sub cmdSqlTest_Click(sender As Object, e As RoutedEventArgs) Handles cmdSqlTest.Click
        Dim win As New SqlStatementWindow
        win.DataContext = Parameter
        ' ShowDialog blocks until the SQL window is closed.
        win.ShowDialog()
    End Sub

End Class
