' Window that restores its saved size and position when initialized and stores them again while
' closing, using the shared WinStateSaver.
Imports Gallanix.Dal
Imports System.Windows
Imports Ixtelix.UserManagement
Imports Ixtelix.Windows.Tools

Public Class ImportExportWindow

	Public Sub New()
		InitializeComponent()
	End Sub

	Private Sub ErrorCorrectionTasksWindow_Initialized(sender As Object, e As EventArgs) Handles Me.Initialized

		WinStateSaver.Current.GetWindowSizeAndPosition(Me)


	End Sub

	Private Sub ErrorCorrectionTasksWindow_Closing(sender As Object, e As ComponentModel.CancelEventArgs) Handles Me.Closing

		WinStateSaver.Current.SetWindowSizeAndPosition(Me)

	End Sub

End Class
