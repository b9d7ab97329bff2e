Imports Ixtelix.Windows.Tools

Friend Class ReportDefinitionWindow

#Region " Constructors "

	Public Sub New()
		' This call is required by the designer.
		InitializeComponent()
		' Add any initialization after the InitializeComponent() call.

	End Sub

#End Region ' Constructors

	''' <summary>
	''' Uses the shared icon when one is set, then restores the stored size and position.
	''' </summary>
	Private Sub Window_Initialized(sender As Object, e As EventArgs) Handles Me.Initialized
		If WindowHelper.SpecialWindowIcon IsNot Nothing Then
			Me.Icon = WindowHelper.SpecialWindowIcon
		End If
		WinStateSaver.Current.GetWindowSizeAndPosition(Me)
	End Sub

	''' <summary>
	''' Stores size and position as the window closes. Window_Initialized reads them back.
	''' </summary>
	Private Sub Window_Closing(sender As Object, e As System.ComponentModel.CancelEventArgs) Handles Me.Closing
		WinStateSaver.Current.SetWindowSizeAndPosition(Me)
	End Sub
End Class
