' Restores the window's saved size and position on initialization and saves them on closing,
' through the shared WinStateSaver instance.
Imports Ixtelix.UserManagement.UI
Imports Ixtelix.Windows.Tools
Imports System.ComponentModel

Public Class VatConverterWindow
    Inherits UMWindowRights

    Private Sub VatConverterWindow_Initialized(sender As Object, e As EventArgs) Handles Me.Initialized
        ' Applied during Initialized, so the saved geometry takes effect before the window is
        ' first shown.
        WinStateSaver.Current.GetWindowSizeAndPosition(Me)

    End Sub

    Private Sub VatConverterWindow_Closing(sender As Object, e As CancelEventArgs) Handles Me.Closing
        WinStateSaver.Current.SetWindowSizeAndPosition(Me)
    End Sub

End Class
