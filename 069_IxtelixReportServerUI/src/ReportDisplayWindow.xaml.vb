Imports Ixtelix.Windows.Tools

Friend Class ReportDisplayWindow

#Region " Constructors "

	Public Sub New()
		' This call is required by the designer.
		InitializeComponent()
		' Add any initialization after the InitializeComponent() call.

	End Sub

#End Region ' Constructors

#Region " Methods "

	''' <summary>
	''' The shared icon replaces the default one only when it is set. Then the stored size and
	''' position are restored.
	''' </summary>
	Private Sub Window_Initialized(sender As Object, e As EventArgs) Handles Me.Initialized
		If WindowHelper.SpecialWindowIcon IsNot Nothing Then
			Me.Icon = WindowHelper.SpecialWindowIcon
		End If
		WinStateSaver.Current.GetWindowSizeAndPosition(Me)
	End Sub

	''' <summary>
	''' Size and position are written on every close.
	''' </summary>
	Private Sub Window_Closing(sender As Object, e As System.ComponentModel.CancelEventArgs) Handles Me.Closing
		WinStateSaver.Current.SetWindowSizeAndPosition(Me)
	End Sub

#End Region ' Methods

End Class
