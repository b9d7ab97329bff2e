Imports System.Windows
Imports System.Windows.Controls

''' <summary>
''' Interaction logic for ObjectItemsMainControl.xaml
''' </summary>
Partial Public Class ObjectItemsMainControl


	Private Sub BcWasteData_Loaded(sender As Object, e As RoutedEventArgs) Handles bcWasteData.Loaded

		bcWasteData.SearchPanel.Visibility = Visibility.Collapsed

	End Sub

	Private Sub tcObjectItems_SelectionChanged(sender As Object, e As SelectionChangedEventArgs) Handles tcObjectItems.SelectionChanged

		' Index 5 is the Parts tab, the sixth TabItem in the XAML; reordering tabs breaks this
		' check.
		If tcObjectItems.SelectedIndex = 5 Then
			'wanted the main control view type notification
			'without saved_changed notification
			IsViewOnly = True
			Return
		End If

		' Every other tab turns view-only mode back off.
		IsViewOnly = False

	End Sub

End Class
