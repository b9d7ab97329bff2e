' Restores this window's size and position on Initialized and stores them on Closing through the
' shared WinStateSaver.
Imports System.ComponentModel
Imports Ixtelix.Windows.Tools


<Ixtelix.ReportServer.UI.RptButtonsSupport(True, "InvoiceBrowserWindowTitle", GetType(ResMngr))>
Public Class InvoiceBrowserWindow
    Inherits Ixtelix.UserManagement.UI.UMWindowRights


    Private Sub InvoiceBrowserWindow_Closing(sender As Object, e As CancelEventArgs) Handles Me.Closing
        WinStateSaver.Current.SetWindowSizeAndPosition(Me)
    End Sub

    Private Sub InvoiceBrowserWindow_Initialized(sender As Object, e As EventArgs) Handles Me.Initialized
        WinStateSaver.Current.GetWindowSizeAndPosition(Me)
        ' Tag holds a fixed number and two menu captions separated by pipes.
        Me.Tag = $"11|{Common.MenuStrings.MenuItmInvoiceGrp}|{Common.MenuStrings.MenuItmInvoiceBrowser}"
    End Sub

End Class
