' Restores the window's saved size and position on Initialized and saves them again on Closing,
' both through the shared WinStateSaver instance.
Imports System.ComponentModel
Imports System.Windows
Imports Ixtelix.UserManagement.Api
Imports Ixtelix.Windows.Controls.Core
Imports Ixtelix.Windows.Tools

<Ixtelix.ReportServer.UI.RptButtonsSupport(True, "DocParamWindowTitle", GetType(ResMngr))>
Public Class DocParamWindow
    Inherits Ixtelix.UserManagement.UI.UMWindowRights


    Private Sub InvoiceParameterWindow_Closing(sender As Object, e As System.ComponentModel.CancelEventArgs) Handles Me.Closing
        WinStateSaver.Current.SetWindowSizeAndPosition(Me)
    End Sub

    Private Sub InvoiceParameterWindow_Initialized(sender As Object, e As EventArgs) Handles Me.Initialized
        WinStateSaver.Current.GetWindowSizeAndPosition(Me)
        ' Tag is a pipe-separated string made of a fixed number and two menu captions.
        Me.Tag = $"14|{Common.MenuStrings.MenuItmInvoiceGrp}|{Common.MenuStrings.MenuItmInvoiceParam}"
    End Sub

End Class
