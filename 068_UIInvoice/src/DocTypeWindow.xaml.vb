' Loads the window's stored geometry when it is initialized and writes it back when it closes,
' using WinStateSaver.Current.
Imports System.ComponentModel
Imports Ixtelix.Windows.Tools

<Ixtelix.ReportServer.UI.RptButtonsSupport(True, "DocTypeWindowTitle", GetType(ResMngr))>
Public Class DocTypeWindow
    Inherits Ixtelix.UserManagement.UI.UMWindowRights

    Private Sub DocTypeWindow_Closing(sender As Object, e As CancelEventArgs) Handles Me.Closing
        WinStateSaver.Current.SetWindowSizeAndPosition(Me)
    End Sub

    Private Sub DocTypeWindow_Initialized(sender As Object, e As EventArgs) Handles Me.Initialized
        WinStateSaver.Current.GetWindowSizeAndPosition(Me)
        ' Tag joins a fixed number and two menu captions with pipes.
        Me.Tag = $"15|{Common.MenuStrings.MenuItmInvoiceGrp}|{Common.MenuStrings.MenuItmDefineDocType}"
    End Sub

End Class
