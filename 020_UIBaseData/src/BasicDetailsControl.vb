' Base user control for detail views that declares Save and Changed events. Changed is raised when
' a letter or digit key is released, but not for Enter.
Imports System.Windows.Controls
Imports System.Windows.Input
Imports Ixtelix.Windows.Tools

Public Class BasicDetailsControl
	Inherits UserControl

	Public Delegate Sub SaveEventHandler()

	Public Event Save As SaveEventHandler

	Public Delegate Sub ChangedEventHandler()

	Public Event Changed As ChangedEventHandler


	Protected Overrides Sub OnKeyUp(e As System.Windows.Input.KeyEventArgs)

		If e.Key <> Key.Enter AndAlso UIHelper.IsLetterOrDigit(e.Key) Then RaiseEvent Changed()

		MyBase.OnKeyUp(e)

	End Sub

End Class
