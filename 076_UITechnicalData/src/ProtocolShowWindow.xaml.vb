' Restores this window's saved size and position when it initializes and stores them again when it
' unloads, both through the shared WinStateSaver instance.
Imports Ixtelix.Windows.Tools
Imports Ixtelix.UserManagement.UI

Partial Public Class ProtocolShowWindow
    Inherits UMWindowRights

    Private Sub ProtocolShowWindow_Initialized(ByVal sender As Object, ByVal e As System.EventArgs) Handles Me.Initialized
        WinStateSaver.Current.GetWindowSizeAndPosition(Me)

    End Sub

    Private Sub ProtocolShowWindow_Unloaded(ByVal sender As Object, ByVal e As System.Windows.RoutedEventArgs) Handles Me.Unloaded
        WinStateSaver.Current.SetWindowSizeAndPosition(Me)

    End Sub

End Class
