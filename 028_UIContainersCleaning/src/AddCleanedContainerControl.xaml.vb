' Rejects typed text with any character outside 0-9, so only digits reach the input.
Imports System.Windows
Imports System.Text.RegularExpressions

Public Class AddCleanedContainerControl
    Private Sub NumberValidationTextBox(ByVal sender As Object, ByVal e As Input.TextCompositionEventArgs)
        Dim nonDigits As Regex = New Regex("[^0-9]")
        ' Handled = True discards the text, so "a" or "-" never arrives.
        e.Handled = nonDigits.IsMatch(e.Text)
    End Sub
End Class
