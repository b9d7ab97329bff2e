' Scrolls each newly selected row into view and commits a pending row edit when the grid unloads.
Imports System.Windows
Imports System.Windows.Controls

Class TourMngmntDGControl

    Private Sub dgObjectItems_SelectionChanged(sender As Object, e As SelectionChangedEventArgs) Handles dgObjectItems.SelectionChanged
        Dim dg As DataGrid = TryCast(sender, DataGrid)
        If IsNothing(dg) = False Then
            If Not (dg.SelectedItem Is Nothing) Then
                dg.ScrollIntoView(dg.SelectedItem)
            End If
        End If
    End Sub

    Private Sub dgObjectItems_Unloaded(sender As Object, e As RoutedEventArgs) Handles dgObjectItems.Unloaded
        ' Exact type compare: a DataGrid subclass as source skips the commit; passing True also
        ' leaves edit mode.
        If e.OriginalSource.GetType Is GetType(DataGrid) Then
            DirectCast(sender, DataGrid).CommitEdit(DataGridEditingUnit.Row, True)
        End If
    End Sub

End Class
