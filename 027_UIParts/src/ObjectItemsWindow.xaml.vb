' Code-behind for the object items window: on initialization it sets a tag from the base-data menu
' group and objects menu item strings and restores the saved size and position, then stores them
' again on closing.
Imports Ixtelix.Windows.Controls.Core
Imports Ixtelix.Windows.Tools
Imports Ixtelix.Data.Windows.Tools

Imports System.ComponentModel
Imports Ixtelix.ReportServer.UI

<RptButtonsSupportAttribute(True, "ObjectItemsWindowTitle", GetType(ResMngr))>
Public Class ObjectItemsWindow


    Private Sub ObjectItemsWindow_Initialized(sender As Object, e As System.EventArgs) Handles Me.Initialized
        Me.Tag = String.Format("3|{0}|{1}", Common.MenuStrings.MenuGrpBaseData, Common.MenuStrings.MenuItmObjects)

        WinStateSaver.Current.GetWindowSizeAndPosition(Me)
    End Sub

    Private Sub ObjectItemsWindow_Closing(sender As Object, e As CancelEventArgs) Handles Me.Closing
        WinStateSaver.Current.SetWindowSizeAndPosition(Me)
    End Sub


End Class
