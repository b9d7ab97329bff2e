' Code-behind for the confirmation dialog shown before weighing data is deleted. Each button sets
' DialogResult, which ShowDialog returns to the caller, and then closes the dialog.
Imports System.Windows
Imports System.Windows.Controls
Imports Ixtelix.UserManagement.UI

''' <summary>
'''  Warnfenster beim Löschen von Wägedaten.
''' </summary>
Public Class WasteDataBulkDeleteWarningWindow
    Inherits UMWindowRights

    Public Sub New()
        InitializeComponent()
    End Sub

    Private Sub btnCancel_Click( sender As Object,  e As RoutedEventArgs) Handles btnCancel.Click
        DialogResult = False
        Close()
    End Sub

    Private Sub btnDelete_Click( sender As Object,  e As RoutedEventArgs) Handles btnDelete.Click
        DialogResult = True
        Close()
    End Sub
End Class
