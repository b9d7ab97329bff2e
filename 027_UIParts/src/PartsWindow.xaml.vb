' Code-behind for the parts window: on initialization it sets a tag built from the base-data menu
' group and parts menu item strings and restores the saved size and position; closing stores them
' again.
Imports Ixtelix.Windows.Tools
Imports Ixtelix.Data.Windows.Tools

Imports System.ComponentModel
Imports Ixtelix.ReportServer.UI

<RptButtonsSupportAttribute(True, "PartsWindowTitle", GetType(ResMngr))>
Public Class PartsWindow

	Private Sub PartsWindow_Initialized(sender As Object, e As System.EventArgs) Handles Me.Initialized
		Me.Tag = String.Format("2|{0}|{1}", Common.MenuStrings.MenuGrpBaseData, Common.MenuStrings.MenuItmParts)
		WinStateSaver.Current.GetWindowSizeAndPosition(Me)
	End Sub

	Private Sub PartsWindow_Closing(sender As Object, e As CancelEventArgs) Handles Me.Closing
		WinStateSaver.Current.SetWindowSizeAndPosition(Me)
	End Sub

End Class
