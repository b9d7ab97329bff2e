' Parameter dialog that hosts ctrlReportParameter and passes on its init error flag. It restores
' and saves its placement through WinStateSaver and brings itself to the front once loaded.
Imports System.Windows
Imports Ixtelix.Windows.Tools

Friend Class ReportParameterWindow

#Region " Constructors "

	Public Sub New()
		' This call is required by the designer.
		InitializeComponent()
		' Add any initialization after the InitializeComponent() call.

	End Sub

#End Region ' Constructors

#Region " Properties "

	''' <summary>
	''' Read straight from the hosted control; the window keeps no state of its own.
	''' </summary>
	Friend ReadOnly Property HasInitError As Boolean
		Get
			Return Me.ctrlReportParameter.HasInitError
		End Get
	End Property

#End Region ' Properties

#Region " Methods "

	Private Sub Window_Initialized(sender As Object, e As EventArgs) Handles Me.Initialized
		If WindowHelper.SpecialWindowIcon IsNot Nothing Then
			Me.Icon = WindowHelper.SpecialWindowIcon
		End If
		WinStateSaver.Current.GetWindowSizeAndPosition(Me)
	End Sub

	Private Sub Window_Closing(sender As Object, e As System.ComponentModel.CancelEventArgs) Handles Me.Closing
		WinStateSaver.Current.SetWindowSizeAndPosition(Me)
	End Sub

	Private Sub ReportParameterWindow_Loaded(sender As Object, e As RoutedEventArgs) Handles Me.Loaded
		' Activate, then Focus, so the window is in front and holds keyboard focus.
		Me.Activate()
		Me.Focus()
	End Sub

#End Region ' Methods

End Class
