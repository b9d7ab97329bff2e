' Collects a cash drop. Each denomination button passes its caption to
' CashDropViewModel.AddCurrency, and the currency text boxes accept only digits and show "0" when
' emptied.
Imports System.Windows.Controls
Imports System.Windows.Input
Imports System.Windows

Public Class NotesAndCoinsControl

    Private ReadOnly Property CashDropViewModel() As CashDropViewModel
        Get
            Return TryCast(DataContext, CashDropViewModel)
        End Get
    End Property

    Private Sub Button_Click(sender As Object, e As RoutedEventArgs)
        If CashDropViewModel IsNot Nothing Then
            Dim btn As Button = TryCast(sender, Button)
            If btn IsNot Nothing Then
                CashDropViewModel.AddCurrency(btn.Content.ToString)
            End If
        End If
    End Sub

    Private Sub CurrencyTextBox_PreviewTextInput(sender As Object, e As TextCompositionEventArgs)
        Dim numberRegex = New System.Text.RegularExpressions.Regex("[^0-9]+")
        ' Input containing any non-digit is marked handled, so it never reaches the box.
        e.Handled = numberRegex.IsMatch(e.Text)
    End Sub

    Private Sub CurrencyTextBox_TextChanged(sender As Object, e As TextChangedEventArgs)
        Dim tbx = TryCast(sender, TextBox)
        ' Selecting the restored "0" lets the next digit typed replace it rather than append to
        ' it.
        If tbx IsNot Nothing AndAlso tbx.Text = "" Then
            tbx.Text = "0"
            tbx.SelectAll()
        End If
    End Sub
End Class
