' A window hosting the error-correction tasks view. It restores its saved size and position when
' initialized and tags itself with a menu identifier. When closing, it saves its size and position
' again and clears the selected task on its view model.
Imports System.ComponentModel
Imports Api.SQLiteDB
Imports Api.MobileSync
Imports Ixtelix.Windows.Controls
Imports Ixtelix.Windows.Tools
Imports Ixtelix.UserManagement.UI
Imports Ixtelix.ReportServer.UI
Imports UI.Common

<RptButtonsSupport(True, "ErrorCorrTasksWindowTitle", GetType(ResMngr))>
Public Class ErrorCorrectionTasksWindow
    Inherits UMWindowRights

    '----------------------------------------------------------------------
    Public Sub New()
        InitializeComponent()
    End Sub

    '----------------------------------------------------------------------
    Private Sub ErrorCorrectionTasksWindow_Initialized(sender As Object, e As EventArgs) Handles Me.Initialized
        ' To correctly save the window size/ position when closed 
        WinStateSaver.Current.GetWindowSizeAndPosition(Me)

        ' Tag holds a pipe-separated string: the fixed number 22, then the localized menu group
        ' text, then the menu item text.
        MyBase.Tag = String.Format("22|{0}|{1}", MenuStrings.MenuGrpContainerCleaning, MenuStrings.MenuItmErrorCorrectionTasks)
    End Sub

    '----------------------------------------------------------------------
    Private Sub ErrorCorrectionTasksWindow_Closing(sender As Object, e As CancelEventArgs) Handles Me.Closing
        WinStateSaver.Current.SetWindowSizeAndPosition(Me)

        ' TryCast gives Nothing when DataContext is unset or holds another type, and in that case
        ' clearing the selection is skipped.
        Dim vm = TryCast(DataContext, ErrorCorrectionTasksViewModel)

        If vm IsNot Nothing Then
            vm.SelectedTask = Nothing
        End If
    End Sub

End Class
