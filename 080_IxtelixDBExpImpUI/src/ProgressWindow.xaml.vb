' Code-behind for the progress window. Both the Cancel button and closing the window while the
' view model reports IsRunning ask the user to confirm before anything is cancelled.
Imports System.ComponentModel
Imports System.Windows

Partial Friend Class ProgressWindow
    Public Sub New()
        InitializeComponent()
    End Sub

    Private Sub cmdCancel_Click(sender As Object, e As RoutedEventArgs) Handles cmdCancel.Click
        If Not ConfirmCancel() Then Return

        Dim viewModel = TryCast(DataContext, ProgressDialogViewModel)
        viewModel?.Cancel()
    End Sub

    Private Sub ProgressWindow_Closing(sender As Object, e As CancelEventArgs) Handles Me.Closing
        Dim viewModel = TryCast(DataContext, ProgressDialogViewModel)
        If viewModel Is Nothing Then Return
        If Not viewModel.IsRunning Then Return
        ' No keeps the window open. Yes leaves e.Cancel False, and the Closing handler added later
        ' by WpfProgressDialogService then cancels the operation.
        e.Cancel = Not ConfirmCancel()
    End Sub

    Private Function ConfirmCancel() As Boolean
        ' No is the default button, so pressing Enter does not cancel by accident.
        Return MessageBox.Show(Me, GlobalStrings.MsgConfirmCancel, GlobalStrings.TitleConfirmCancel, MessageBoxButton.YesNo, MessageBoxImage.Warning, MessageBoxResult.No) = MessageBoxResult.Yes
    End Function

End Class
