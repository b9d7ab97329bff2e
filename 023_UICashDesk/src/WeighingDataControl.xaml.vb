' Resets the receipt-number input when loaded, then on keypad or keyboard Enter asks the cash desk
' view model to read weighing data, passing the hosting window.
Imports System.Windows
Imports System.Windows.Controls
Imports System.Windows.Input
Imports Ixtelix.Windows.Tools
Public Class WeighingDataControl

    Dim _cashDeskViewModel As CashDeskViewModel

    Public ReadOnly Property CashDeskViewModel As CashDeskViewModel
        Get
            If _cashDeskViewModel Is Nothing Then
                ' Cached on first success; a DataContext that is not a CashDeskViewModel yields
                ' Nothing, and the cast is retried on the next access.
                _cashDeskViewModel = TryCast(DataContext, CashDeskViewModel)
            End If
            Return _cashDeskViewModel
        End Get
    End Property

    Private Sub WeighingDataControl_Loaded(sender As Object, e As RoutedEventArgs) Handles Me.Loaded

        txbReceiptNumber.Text = 0
        Me.CashDeskViewModel.FlatbedScale = Nothing
        ' Focusing and selecting all lets typing replace the zero at once.
        txbReceiptNumber.Focus()
        Keyboard.Focus(txbReceiptNumber)
        txbReceiptNumber.SelectAll()
    End Sub

    Private Sub EnterKeyHandling()
        ' Nothing is read unless the entered weighing number is above zero.
        If Me.CashDeskViewModel.WeighingNbrEntered > 0 Then
            Dim win = UIHelper.GetWindow(Me)
            Me.CashDeskViewModel.ReadWeighingData(win)
        End If
    End Sub

    Private Sub KeypadControl_EnterKeyClicked(sender As Object, e As EventArgs) Handles KeypadControl.EnterKeyClicked
        EnterKeyHandling()
    End Sub

    Private Sub WeighingDataControl_KeyDown(sender As Object, e As KeyEventArgs)
        If e.Key = Key.Return Then
            EnterKeyHandling()
        End If
    End Sub
End Class
