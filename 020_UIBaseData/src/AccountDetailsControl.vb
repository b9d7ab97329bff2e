''' <summary>
''' Updates a counter label with the account note's length against its limit, e.g. "(12/200)".
''' </summary>
Public Class AccountDetailsControl

	Private Sub TextBox_TextChanged(ByVal sender As System.Object, ByVal e As System.Windows.Controls.TextChangedEventArgs)
		LbMaxLengthAccnote.Content = String.Format("({0}/{1})", TxtAccnote.Text.Length, TxtAccnote.MaxLength)
	End Sub
End Class
