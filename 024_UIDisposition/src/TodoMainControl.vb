Imports Ixtelix.Windows.Controls.Core

Public Class TodoMainControl
    Private ReadOnly Property TodoCreationViewModel() As TodoCreationViewModel
        Get
            Return TryCast(DataContext, TodoCreationViewModel)
        End Get
    End Property

    Private Sub TodoMainControl_CurrentChanged(sender As Object, e As System.Windows.RoutedEventArgs) Handles Me.CurrentChanged
        ctrlTodoCreation.tbxTodoText.Focus()
        ' The caret goes after the existing text, e.g. a 12-character text gets SelectionStart 12.
        ctrlTodoCreation.tbxTodoText.SelectionStart = ctrlTodoCreation.tbxTodoText.Text.Length
    End Sub

    Private Sub TodoMainControl_Loaded(sender As Object, e As System.Windows.RoutedEventArgs) Handles Me.Loaded
        ctrlTodoCreation.tbxTodoText.Focus()
        ctrlTodoCreation.tbxTodoText.SelectionStart = ctrlTodoCreation.tbxTodoText.Text.Length
    End Sub

    Private Sub TodoMainControl_ButtonClick(sender As Object, e As ButtonClickRoutedEventArgs) Handles Me.ButtonClick
        If Me.TodoCreationViewModel IsNot Nothing Then
            If e.Button = ButtonType.[New] Then
                ctrlTodoCreation.tbxTodoText.Focus()
            ElseIf e.Button = ButtonType.Delete Then
                ' Delete and Cancel both set skipMsg on the view model, while New only returns
                ' focus to the text box.
                Me.TodoCreationViewModel.skipMsg = True
            ElseIf e.Button = ButtonType.Cancel Then
                Me.TodoCreationViewModel.skipMsg = True
            End If
        End If
    End Sub

    Private Sub TodoMainControl_AfterRefreshData(sender As Object, e As System.Windows.RoutedEventArgs) Handles Me.AfterRefreshData
        If Me.TodoCreationViewModel IsNot Nothing Then Me.TodoCreationViewModel.AfterRefresh()
    End Sub
End Class
