' A window shell that only restores its saved size and position when initialized and stores them
' again when closing, both through WinStateSaver.Current.
Imports System.ComponentModel
Imports Ixtelix.UserManagement.UI
Imports Ixtelix.Windows.Tools

Public Class MobileDBViewerWindow
    Inherits UMWindowRights

    '----------------------------------------------------------------------
    Public Sub New()
        InitializeComponent()
    End Sub

    '----------------------------------------------------------------------
    Private Sub InvoiceBrowserWindow_Initialized(sender As Object, e As EventArgs) Handles Me.Initialized
        ' To correctly save the window size/ position when closed 
        WinStateSaver.Current.GetWindowSizeAndPosition(Me)
    End Sub

    '----------------------------------------------------------------------
    Private Sub MobileMonitorWindow_Closing(sender As Object, e As CancelEventArgs) Handles Me.Closing
        ' Nothing here cancels the close, so this runs on every close attempt and the last size
        ' and position are always stored.
        WinStateSaver.Current.SetWindowSizeAndPosition(Me)
    End Sub


End Class
