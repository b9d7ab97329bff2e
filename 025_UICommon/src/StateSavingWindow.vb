' A base window that calls WinStateSaver.Current.GetWindowSizeAndPosition when initialized and
' SetWindowSizeAndPosition when closing. Windows derived from it get this pairing without writing
' their own handlers.
Imports System.Windows
Imports Ixtelix.Windows.Tools

Public Class StateSavingWindow
  Inherits Window

  '-------------------------------------------------------------------
  Public Sub New()
  End Sub

  '--------------------------------------------------------------
  Private Sub StateSavingWindow_Initialized(sender As Object, e As EventArgs) Handles Me.Initialized

    WinStateSaver.Current.GetWindowSizeAndPosition(Me)

  End Sub

  '--------------------------------------------------------------
  Private Sub StateSavingWindow_Closing(sender As Object, e As System.ComponentModel.CancelEventArgs) Handles Me.Closing

    WinStateSaver.Current.SetWindowSizeAndPosition(Me)

  End Sub

End Class
