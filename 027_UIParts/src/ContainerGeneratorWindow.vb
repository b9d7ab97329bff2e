' Restores the window's saved size and position when it is initialized, stores them again on
' closing, and sets a tag built from the balance menu group and container-number menu item
' strings.
Imports Ixtelix.Windows.Tools

Public Class ContainerGeneratorWindow

	Private Sub ContainerGeneratorWindow_Initialized(sender As Object, e As EventArgs) Handles Me.Initialized
		WinStateSaver.Current.GetWindowSizeAndPosition(Me)

		Me.Tag = String.Format("8|{0}|{1}", Common.MenuStrings.MenuGrpBalance, Common.MenuStrings.MenuItmGenContainerNr)
	End Sub

	Private Sub ContainerGeneratorWindow_Closing(sender As Object, e As ComponentModel.CancelEventArgs) Handles Me.Closing
		WinStateSaver.Current.SetWindowSizeAndPosition(Me)
	End Sub
End Class
