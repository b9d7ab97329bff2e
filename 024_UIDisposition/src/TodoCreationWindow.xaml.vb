Imports Ixtelix.Data.Windows.Tools
Imports Ixtelix.UserManagement.UI
Imports System.ComponentModel
Imports Ixtelix.Windows.Tools

Public Class TodoCreationWindow
  Inherits UMWindowRights


  Public Sub New()
    MyBase.New()
    Me.InitializeComponent()
  End Sub

  Private ReadOnly Property TodoCreationViewModel As TodoCreationViewModel
    Get
      Return TryCast(DataContext, TodoCreationViewModel)
    End Get
  End Property
  Private Sub TodoCreationWindow_Initialized(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Me.Initialized
    WinStateSaver.Current.GetWindowSizeAndPosition(Me)
  End Sub

  Private Sub TodoCreationWindow_Closing(ByVal sender As System.Object, ByVal e As System.ComponentModel.CancelEventArgs) Handles Me.Closing
    WinStateSaver.Current.SetWindowSizeAndPosition(Me)
    If TodoCreationViewModel Is Nothing Then
      Return
    End If
    If TodoCreationViewModel.CurrentTodoNote Is Nothing Then
      Return
    End If

    If Not TodoCreationViewModel.CurrentTodoNote.HasChanges Then
      Return
    End If

    ' With skipMsg set, a Deactivated raised after closing starts no save of the pending changes.
    TodoCreationViewModel.skipMsg = True
    Return
  End Sub

  Private Sub TodoCreationWindow_Deactivated(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Me.Deactivated
    If TodoCreationViewModel Is Nothing Then
      Return
    End If
    If TodoCreationViewModel.CurrentTodoNote Is Nothing Then
      Return
    End If

    If Not TodoCreationViewModel.CurrentTodoNote.HasChanges Then
      Return
    End If

    ' Returns early when Closing or a save already in progress has set the flag.
    If TodoCreationViewModel.skipMsg Then Return

    Me.Activate()
    ' Setting the flag before the save makes any Deactivated raised during the save return early.
    TodoCreationViewModel.skipMsg = True

    ' wenn es also ein neuen Satz ist und wir hier speichern, wird ein skipmsg auch zurück auf false gesetzt!
    Dim successfullSaved = DataUIHelper.TrySave(TodoCreationViewModel.CurrentTodoNote, UIHelper.GetWindowTitle(Me), False, False, False)


    If Not successfullSaved Then
      Me.Activate()
    End If

    ' The flag is cleared after the save, whatever its result, so a later deactivation can save
    ' again.
    TodoCreationViewModel.skipMsg = False
    Return

  End Sub

  Private Sub TodoCreationWindow_Activated(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Me.Activated
    ' Re-enables saving on deactivation each time the window gains focus.
    TodoCreationViewModel.skipMsg = False
  End Sub
End Class
