' When a `Parameter` becomes the DataContext, its SQL text is shown, and the grid is filled from
' the parameter's items source. If that query fails, the grid is emptied and the error message is
' shown instead.
Imports System.Windows
Imports System.Windows.Controls
Imports Ixtelix.ReportServer.Api

Partial Class SqlStatementControl
    Sub New()
        ThemeSelector.ApplyTheme(Me, ReportServerManager.StyleTemplateNr)
        InitializeComponent()
    End Sub

    ''' <summary>
    ''' A DataContext that is Nothing or not a `Parameter` leaves the previous statement, results
    ''' and error text on screen.
    ''' </summary>
    Private Sub SqlStatementControl_DataContextChanged(sender As Object, e As System.Windows.DependencyPropertyChangedEventArgs) Handles Me.DataContextChanged
        Dim param = TryCast(e.NewValue, Parameter)
        If param IsNot Nothing Then
            Dim sqlstring = param.CreateSqlString(True)
            txtSqlStatement.Text = sqlstring
            ' The error text is reset for each parameter because the catch block appends to it
            ' with &=.
            tbErrorInfo.Text = ""
            tbErrorInfo.Visibility = Visibility.Collapsed
            Try
                dgSqlResult.ItemsSource = param.GetItemsSource.DefaultView
            Catch ex As Exception
                ' Clearing the grid keeps the previous parameter's rows from showing next to the
                ' new error.
                dgSqlResult.ItemsSource = Nothing
                tbErrorInfo.Visibility = Visibility.Visible
                ' The inner exception's message is shown as the SQL error when present.
                If ex.InnerException IsNot Nothing Then
                    tbErrorInfo.Text &= "Es ist folgender SQL Fehler aufgetreten:" & vbNewLine
                    tbErrorInfo.Text &= ex.InnerException.Message
                Else
                    tbErrorInfo.Text &= ex.Message
                End If
            End Try

        End If
    End Sub
End Class
