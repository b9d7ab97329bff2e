' Updates a label with the description's character count against its limit, for example (40/255),
' on each text change.
Imports System.Windows.Controls

''' <summary>
''' Interaction logic for B_BlockToLangDetailsControl.xaml
''' </summary>
Partial Public Class B_BlockToLangDetailsControl
	Inherits UserControl

	Private Sub TextBox_TextChanged(sender As Object, e As TextChangedEventArgs)
		LbMaxLengthDesc.Content = $"({TxtDesc.Text.Length}/{TxtDesc.MaxLength})"
	End Sub

End Class
