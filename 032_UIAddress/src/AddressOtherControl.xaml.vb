Imports System.Windows

Public Class AddressOtherControl

    ''' <summary>
    ''' Attached on Loaded, which WPF may raise more than once.
    ''' </summary>
    Private Sub AddressOtherControl_Loaded(sender As Object, e As RoutedEventArgs) Handles Me.Loaded
        Common.TextBoxValidations.AssignValidation(txtIndPricingAmt, Common.TextBoxValidations.TxbValidationType.Currency)
        ' The percentage field uses the same currency rule as the amount.
        Common.TextBoxValidations.AssignValidation(txtIndPricingPct, Common.TextBoxValidations.TxbValidationType.Currency)
    End Sub

End Class
