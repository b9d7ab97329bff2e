' Keeps a label showing the note's typed length over its MaxLength, refreshed on every text
' change.
Imports System.Windows.Controls

Public Class DispoOrderTypeDetailsControl
    Private Sub TextBox_TextChanged(ByVal sender As Object, ByVal e As TextChangedEventArgs)
        LbMaxLengthNote.Content = $"({txtNote.Text.Length}/{txtNote.MaxLength})"
    End Sub
End Class
