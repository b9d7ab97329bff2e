' Hosts the small cash desk window, bound to a CashDeskViewModel through its DataContext.
' Initialization restores the saved size and position. Closing saves them and hands the cancel
' arguments to CloseCashDesk. Loading closes the window immediately if the view model's cancelLoad
' flag is set.
Imports System.ComponentModel
Imports System.Windows

Public Class CashDeskWindowSmall
    Inherits Ixtelix.UserManagement.UI.UMWindowRights

    Public ReadOnly Property CashDeskViewModel As CashDeskViewModel
        Get
            Return TryCast(DataContext, CashDeskViewModel)
        End Get
    End Property

    Private Sub CashDeskWindowSmall_Initialized(sender As Object, e As EventArgs) Handles Me.Initialized

        Ixtelix.Windows.Tools.WinStateSaver.Current.GetWindowSizeAndPosition(Me)

        ' Same pipe-separated Tag layout as the full cash desk window, but numbered 17 with the
        ' small cash desk menu item.
        Tag = $"17|{Common.MenuStrings.MenuGrpCashAndWeighing}|{Common.MenuStrings.MenuItmCashDeskSmall}"

    End Sub

    Private Sub CashDeskWindowSmall_Closing(sender As Object, e As CancelEventArgs) Handles Me.Closing

        Ixtelix.Windows.Tools.WinStateSaver.Current.SetWindowSizeAndPosition(Me)

        'Closes Window when weighing is not OK or sets WeighingActive to true
        CashDeskViewModel?.CloseCashDesk(e)

    End Sub

    Private Sub CashDeskWindowSmall_Loaded(sender As Object, e As RoutedEventArgs) Handles Me.Loaded
        If CashDeskViewModel IsNot Nothing AndAlso CashDeskViewModel.cancelLoad Then

            Close()

        End If
    End Sub

End Class
