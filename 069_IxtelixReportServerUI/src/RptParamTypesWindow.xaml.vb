' Window that sets the special icon when one is set. It restores its size and position on
' Initialized and saves them on Closing through WinStateSaver.
#Region " Imports "

Imports System.ComponentModel
Imports Ixtelix.Windows.Tools
Imports Ixtelix.ReportServer.Api

#End Region ' Imports

Friend Class RptParamTypesWindow

#Region " Constructors "

	Public Sub New()

           ' The theme comes first, so InitializeComponent builds the controls with it already
           ' applied.
           ThemeSelector.ApplyTheme(Me, ReportServerManager.StyleTemplateNr)

           ' This call is required by the designer.
           InitializeComponent()

		' Add any initialization after the InitializeComponent() call.

	End Sub

#End Region ' Constructors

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

#End Region ' Methods

End Class
