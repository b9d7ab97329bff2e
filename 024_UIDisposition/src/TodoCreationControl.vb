Imports System.ComponentModel
Imports System.Windows.Data
Imports Api.CrmDms
Imports Ixtelix.Data
Imports Ixtelix.Windows.Controls
Imports Ixtelix.Windows.Tools

Public Class TodoCreationControl
    Private ReadOnly Property TodoCreationViewModel() As TodoCreationViewModel
        Get
            Return TryCast(DataContext, TodoCreationViewModel)
        End Get
    End Property

    Private Sub TodoCreationControl_Initialized(sender As Object, e As EventArgs) Handles Me.Initialized
        AddHandler CType(Me.Resources.Item("FilteredNotePrios"), CollectionViewSource).Filter, AddressOf Me.NotePrios_Filter
    End Sub

    Private Sub iscNotePrioKey_BrowserOpening(sender As System.Object, e As System.Windows.RoutedEventArgs) Handles iscNotePrioKey.BrowserOpening
        If Me.TodoCreationViewModel IsNot Nothing AndAlso Me.TodoCreationViewModel.CurrentTodoNote IsNot Nothing Then
            ' With unsaved changes on the current note, skipMsg is set before the browser opens;
            ' the view model decides what that flag suppresses.
            If Me.TodoCreationViewModel.CurrentTodoNote.HasChanges Then Me.TodoCreationViewModel.skipMsg = True
            AddHandler CType(Me.Resources.Item("FilteredNotePrios"), CollectionViewSource).Filter, AddressOf Me.NotePrios_Filter
        End If
    End Sub

    Private Sub iscTodoTypeKey_BrowserOpening(sender As System.Object, e As System.Windows.RoutedEventArgs) Handles iscTodoTypeKey.BrowserOpening
        If Me.TodoCreationViewModel IsNot Nothing AndAlso Me.TodoCreationViewModel.CurrentTodoNote IsNot Nothing Then
            If Me.TodoCreationViewModel.CurrentTodoNote.HasChanges Then Me.TodoCreationViewModel.skipMsg = True
        End If
    End Sub

    Private Sub NotePrios_Filter(sender As Object, e As FilterEventArgs)
        Dim notePrio As NotePrio
        notePrio = TryCast(e.Item, NotePrio)
        If notePrio IsNot Nothing Then
            ' Keeps priorities marked Note or Both; a null NoteOrCrm is compared as the enum's
            ' default value, and items that are not NotePrio are rejected.
            e.Accepted = notePrio.NoteOrCrm.GetValueOrDefault = PriorityType.Note OrElse notePrio.NoteOrCrm.GetValueOrDefault = PriorityType.Both
        Else
            e.Accepted = False
        End If
    End Sub
End Class
