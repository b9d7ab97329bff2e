' Hosts the protocol list. It restores its size and position when it initializes and saves them
' when it unloads through WinStateSaver. The attribute enables report buttons, with the title
' taken from TechnicalDataStrings through ResMngr.
Imports Ixtelix.ReportServer.UI
Imports Ixtelix.UserManagement.UI
Imports UI.Common.SharedResources
Imports Ixtelix.Windows.Tools

<Ixtelix.ReportServer.UI.RptButtonsSupport(True, NameOf(TechnicalDataStrings.ProtocolWinTitle), GetType(ResMngr))>
Partial Public Class ProtocolWindow
    Inherits UMWindowRights

    Private Sub ProtocolWindow_Initialized(ByVal sender As Object, ByVal e As System.EventArgs) Handles Me.Initialized
        WinStateSaver.Current.GetWindowSizeAndPosition(Me)
        ' The Tag holds a pipe-separated string: a fixed leading value, then the localized menu
        ' group text, then the menu item text.
        Me.Tag = String.Format("34|{0}|{1}",
                               Common.MenuStrings.MenuGrpBasisData,
                               Common.MenuStrings.MenuItmProtocol)
    End Sub

    Private Sub ProtocolWindow_Unloaded(ByVal sender As Object, ByVal e As System.Windows.RoutedEventArgs) Handles Me.Unloaded
        WinStateSaver.Current.SetWindowSizeAndPosition(Me)
    End Sub

End Class
