' Enables entry of the received amount and moves keyboard focus to that text box in the checkout
' register of the same tab when the pay-cash button is clicked.
Imports System.Windows.Controls
Imports Ixtelix.Windows.Tools

Partial Public Class ManagementControl
#Region "Properties"
    Private ReadOnly Property CashDeskViewModel() As CashDeskViewModel
        Get
            Return TryCast(DataContext, CashDeskViewModel)
        End Get
    End Property
#End Region

#Region "Methods"
    Private Sub btnPayCash_Click(sender As Object, e As System.Windows.RoutedEventArgs) Handles btnPayCash.Click
        If CashDeskViewModel IsNot Nothing Then
            'set focus to unterfassungsfeld abgenommenen betrag
            Dim tabItemCtrl As TabItem = UIHelper.TryFindParent(Of TabItem)(Me)
            If tabItemCtrl IsNot Nothing Then
                ' Walks by XAML name from the enclosing TabItem through two nested user controls.
                ' Each name must exist there with the cast type.
                Dim tbx As TextBox = DirectCast(DirectCast(DirectCast(tabItemCtrl.FindName("ctrlCheckoutRegister"), UserControl).FindName("CalculationDetailsCtrl"), UserControl).FindName("tbxReceived"), TextBox)
                CashDeskViewModel.IsEnterReceivedAmtEnabled = True
                tbx.Focus()
                System.Windows.Input.Keyboard.Focus(tbx)
            End If
        End If
    End Sub
#End Region

End Class
