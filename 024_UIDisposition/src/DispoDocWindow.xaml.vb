' Applies the size and position stored through the shared WinStateSaver when the window
' initializes, and records them when it closes.
Imports Ixtelix.Windows.Tools

Public Class DispoDocWindow
    Private Sub DispoDocWindow_Initialized(sender As Object, e As EventArgs) Handles Me.Initialized
        WinStateSaver.Current.GetWindowSizeAndPosition(Me)
    End Sub

    Private Sub DispoDocWindow_Closing(sender As Object, e As System.ComponentModel.CancelEventArgs) Handles Me.Closing
        WinStateSaver.Current.SetWindowSizeAndPosition(Me)
    End Sub
End Class
