Imports System.ComponentModel
Imports System.Windows

Public Class WeighingDataWindow
    Inherits Ixtelix.UserManagement.UI.UMWindowRights

    Private Sub WeighingDataWindow_Initialized(sender As Object, e As EventArgs) Handles Me.Initialized
        ' This window sets no Tag, so it carries no menu entry string.
        Ixtelix.Windows.Tools.WinStateSaver.Current.GetWindowSizeAndPosition(Me)
    End Sub

    Private Sub WeighingDataWindow_Closing(sender As Object, e As CancelEventArgs) Handles Me.Closing

        ' Saved before the view model is touched, so a missing DataContext does not skip it.
        Ixtelix.Windows.Tools.WinStateSaver.Current.SetWindowSizeAndPosition(Me)

        ' DataContext may be unset or of another type; then the button is left as it is.
        Dim browseWindowModel = TryCast(DataContext, CashDeskViewModel)
        If browseWindowModel IsNot Nothing Then
            'PlusButton in WeighingDataControl shall always be visible.
            'This causes the button to be invisible,
            'thus PlusButton has to be set Visible in Windowclosing or SelectedPart Interactor
            browseWindowModel.WeighingSearchPartBtnVisibility = Visibility.Collapsed
        End If

    End Sub

End Class
