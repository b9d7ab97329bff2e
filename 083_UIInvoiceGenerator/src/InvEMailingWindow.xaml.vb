' Code-behind for the invoice e-mailing window. Its attribute enables report buttons with a
' localized title, and the shared WinStateSaver restores its size and position on initialization.
Imports Ixtelix.ReportServer.UI
Imports Ixtelix.UserManagement.UI
Imports Ixtelix.Windows.Tools

<RptButtonsSupport(True, NameOf(InvoiceGeneratorStrings.InvEMailingWindowTitle), GetType(ResMngr))>
Partial Public Class InvEMailingWindow
    Inherits UMWindowRights

#Region "Window Events"

    Private Sub InvoiceParameterWindow_Initialized(sender As Object, e As EventArgs) Handles Me.Initialized

        WinStateSaver.Current.GetWindowSizeAndPosition(Me)

    End Sub

#End Region

End Class
