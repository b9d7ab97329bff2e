Imports System.Windows.Controls
Imports Ixtelix.Windows.Controls

Public Class CashDropJournalsControl
    Public ReadOnly Property CashDropViewModel As CashDropViewModel
        Get
            Return TryCast(DataContext, CashDropViewModel)
        End Get
    End Property

    Private Sub dgJournalized_AutoGeneratingColumn(sender As Object, e As DataGridAutoGeneratingColumnEventArgs) Handles dgJournalized.AutoGeneratingColumn
        If e.PropertyName <> "JournalizeDate" Then Return
        ' Copied dates read as day.month.year hour:minute, and the quoted separators stay literal
        ' in any culture.
        e.Column.ClipboardContentBinding.StringFormat = "dd'.'MM'.'yyyy HH':'mm"
    End Sub
End Class
