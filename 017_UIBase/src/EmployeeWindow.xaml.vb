' Restores the window's saved size and position on initialization and stores them again on
' closing, and tags the window with a pipe-separated string built from the base-data and employee
' menu captions.
Imports System.Windows
Imports UI.Common
Imports Ixtelix.ReportServer.UI
Imports Ixtelix.UserManagement.UI
Imports Ixtelix.Windows.Tools

<RptButtonsSupport(True, "EmployeeWindowTitle", GetType(ResMngr))>
Public Class EmployeeWindow

	Private Sub EmployeeWindow_Initialized(sender As Object, e As EventArgs) Handles Me.Initialized
		WinStateSaver.Current.GetWindowSizeAndPosition(Me)
		Tag = String.Format("5|{0}|{1}", MenuStrings.MenuGrpBaseData, MenuStrings.MenuItmEmployee)
	End Sub

	Private Sub EmployeeWindow_Closing(sender As Object, e As System.ComponentModel.CancelEventArgs) Handles Me.Closing
		WinStateSaver.Current.SetWindowSizeAndPosition(Me)
	End Sub
End Class
