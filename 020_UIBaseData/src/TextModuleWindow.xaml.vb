' Dialog that lets the user pick a text block and returns its RTF text in Result. Window size and
' position are restored on initialization and stored on closing. Enter or a grid double-click
' confirms with DialogResult True. Escape clears the current block and cancels.
Imports System.Windows
Imports System.Windows.Input
Imports Ixtelix.Windows.Tools
Imports Api.Base

Public Class TextModuleWindow

	Public Property SearchText As String = String.Empty

	Public ReadOnly Property TextBlocks As TextBlocks
		Get
			Return DataContext
		End Get
	End Property

	Public Property Result As String = String.Empty

	Private Sub TextModuleWindow_Loaded(sender As System.Object, e As System.Windows.RoutedEventArgs) Handles Me.Loaded


		' The search box is seeded only when the grid exists. With zero blocks, both buttons are
		' disabled.
		If TextModuleControl.dgvTextBlocks IsNot Nothing Then
			TextModuleControl.tbxSearch.Text = SearchText

			If TextModuleControl.TextBlocks.Count = 0 Then

				btnClose.IsEnabled = False
				btnSelect.IsEnabled = False
			End If
		End If


	End Sub

	Private Sub TextModuleWindow_Closing(sender As Object, e As System.ComponentModel.CancelEventArgs) Handles Me.Closing

		WinStateSaver.Current.SetWindowSizeAndPosition(Me)

	End Sub

	Private Sub TextModuleWindow_Initialized(sender As Object, e As System.EventArgs) Handles Me.Initialized

		WinStateSaver.Current.GetWindowSizeAndPosition(Me)

	End Sub

	Private Sub CancelOrExit()

		TextModuleControl.CurrentTextBlock = Nothing
		DialogResult = False
		Close()
	End Sub

	Private Sub SaveAndExit()
		Result = TextModuleControl.TxtTBDesc.RtfText
		DialogResult = True
		Close()
	End Sub

	Private Sub TextModuleWindow_PreviewKeyDown(sender As Object, e As KeyEventArgs) Handles Me.PreviewKeyDown
		Select Case e.Key
			Case Key.Enter
				' Enter confirms only when neither the editor nor the search box has focus.
				If TextModuleControl.TxtTBDesc.IsFocused = False And TextModuleControl.tbxSearch.IsFocused = False Then
					SaveAndExit()
				End If

				' In the search box, Enter moves focus to a non-empty grid and is swallowed.
				If TextModuleControl.tbxSearch.IsFocused Then
					If TextModuleControl.dgvTextBlocks.Items.Count <> 0 Then
						TextModuleControl.dgvTextBlocks.Focus()
					End If
					e.Handled = True
				End If
			Case Key.Escape
				CancelOrExit()

		End Select
	End Sub

	Private Sub TextModuleControl_DGMouseDoubleClick() Handles TextModuleControl.DGMouseDoubleClick
		SaveAndExit()
	End Sub
End Class
