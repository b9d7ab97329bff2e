' Code-behind for the pricing window, marked with RptButtonsSupport using a title resource key and
' ResMngr. It reads and writes its size and position through WinStateSaver.
Imports Ixtelix.Windows.Tools
Imports Ixtelix.UserManagement.UI
Imports Ixtelix.ReportServer.UI
<RptButtonsSupport(True, "PricingWindowTitle", GetType(ResMngr))>
Public Class PricingWindow

    Private Sub PricingWindow_Initialized(sender As Object, e As EventArgs) Handles Me.Initialized
        WinStateSaver.Current.GetWindowSizeAndPosition(Me)

        ' Tag is a pipe-separated string made of the constant 4, then the menu group and menu item
        ' texts.
        Me.Tag = String.Format("4|{0}|{1}", Common.MenuStrings.MenuGrpBaseData, Common.MenuStrings.MenuItmPrices)
    End Sub

    Private Sub PricingWindow_Closing(sender As Object, e As System.ComponentModel.CancelEventArgs) Handles Me.Closing
        WinStateSaver.Current.SetWindowSizeAndPosition(Me)
    End Sub
End Class
