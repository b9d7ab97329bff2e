Imports System.ComponentModel
Imports System.Windows.Threading

Public Class TodoNotesVisualizerControl
    Private ReadOnly Property ViewModel() As TodoNotesVisualizerViewModel
        Get
            Return TryCast(DataContext, TodoNotesVisualizerViewModel)
        End Get
    End Property

    Private Sub TodoNote_PreviewMouseDoubleClick(sender As System.Object, e As System.Windows.Input.MouseButtonEventArgs)
        If Me.ViewModel IsNot Nothing Then
            ' Marking the preview event handled keeps the double-click from reaching inner
            ' controls; without a view model it passes on unchanged.
            e.Handled = True
            Me.ViewModel.OnTodoNoteDoubleClick()
        End If
    End Sub
End Class
