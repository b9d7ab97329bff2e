' Code-behind for the import window. It keeps the window's size and position across sessions
' through the shared window-state saver, and on initialization it tags itself with its menu group
' and menu item.
Imports System.ComponentModel
Imports Ixtelix.ReportServer.UI
Imports Ixtelix.UserManagement.UI
Imports Ixtelix.Windows.Tools
Imports UI.Common

''' <summary>
''' Importfenster
''' </summary>
<RptButtonsSupport(True, NameOf(BalanceStrings.ImportWindowTitle), GetType(ResMngr))>
Public Class ImportWindow
    Inherits UMWindowRights

    Public Sub New()
        InitializeComponent()
    End Sub

    Private Sub ImportWindow_Closing( sender As Object,  e As CancelEventArgs) Handles Me.Closing
        WinStateSaver.Current.SetWindowSizeAndPosition(Me)
    End Sub

    Private Sub ImportWindow_Initialized( sender As Object,  e As EventArgs) Handles Me.Initialized
        WinStateSaver.Current.GetWindowSizeAndPosition(Me)
        ' The tag is a pipe-separated string: the fixed value 10, then the balance menu group
        ' text, then the import-data menu item text, taken from the menu string resources.
        Tag = String.Format("10|{0}|{1}", MenuStrings.MenuGrpBalance, MenuStrings.MenuItmImportData)
    End Sub

End Class
