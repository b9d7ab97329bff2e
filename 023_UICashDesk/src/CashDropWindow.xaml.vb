' Hosts a window bound to a CashDropViewModel through its DataContext. Initialization restores the
' saved size and position and sets a pipe-separated Tag numbered 18. Closing saves them and passes
' the cancel arguments to CloseCashDrop. No load-time check closes this window early.
Imports System.ComponentModel

Public Class CashDropWindow
    Inherits Ixtelix.UserManagement.UI.UMWindowRights

    Public ReadOnly Property CashDropViewModel As CashDropViewModel
        Get
            Return TryCast(DataContext, CashDropViewModel)
        End Get
    End Property

    Private Sub CashDropWindow_Closing(sender As Object, e As CancelEventArgs) Handles Me.Closing

        Ixtelix.Windows.Tools.WinStateSaver.Current.SetWindowSizeAndPosition(Me)

        'Closes Window when weighing is not OK or sets WeighingActive to true
        CashDropViewModel?.CloseCashDrop(e)

    End Sub

    Private Sub CashDropWindow_Initialized(sender As Object, e As EventArgs) Handles Me.Initialized

        Ixtelix.Windows.Tools.WinStateSaver.Current.GetWindowSizeAndPosition(Me)

        Tag = $"18|{Common.MenuStrings.MenuGrpCashAndWeighing}|{Common.MenuStrings.MenuItmCashDrop}"

    End Sub

End Class
