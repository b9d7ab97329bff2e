' Code-behind for the group details panel: it puts focus on the group name box once loaded and
' strips anything but digits from numeric text boxes as they change.
Imports System.Windows
Imports System.Windows.Controls

Public Class GroupDetailsControl

  Private Sub GroupDetailsControl_Loaded(sender As Object, e As RoutedEventArgs) Handles Me.Loaded
    tbGroupName.Focus()
  End Sub

  Private Sub NumericTextBox_TextChanged(ByVal sender As System.Object, ByVal e As System.Windows.Controls.TextChangedEventArgs)
    Dim sd As TextBox = TryCast(sender, TextBox)
    If sd.Text = "" OrElse sd.Text = Nothing Then
      sd.Text = Nothing
      Return
    End If
    ' Assigning the cleaned text raises TextChanged again, and that pass matches and stops. For
    ' example, "12a3" becomes "123".
    If Not System.Text.RegularExpressions.Regex.IsMatch(sd.Text, "^[0-9]*$") Then
      sd.Text = System.Text.RegularExpressions.Regex.Replace(sd.Text, "[^0-9]", "")
    End If
  End Sub

End Class
