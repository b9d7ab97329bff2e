' Window code that restores the window's saved size and position when it is initialised and stores
' them again when it closes.
Imports System.ComponentModel
Imports System.Windows
Imports Ixtelix.UserManagement.UI
Imports Ixtelix.Windows.Tools


Partial Public Class ClientManagementWindow
    Inherits UMWindowRights

    Private Sub ClientManagementWindow_Initialized(sender As Object, e As EventArgs) Handles Me.Initialized
        WinStateSaver.Current.GetWindowSizeAndPosition(Me)
    End Sub

    Private Sub ClientManagementWindow_Closing(sender As Object, e As CancelEventArgs) Handles Me.Closing
        WinStateSaver.Current.SetWindowSizeAndPosition(Me)
    End Sub
End Class
