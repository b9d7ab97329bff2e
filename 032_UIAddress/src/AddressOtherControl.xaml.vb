Imports System.Windows

Public Class AddressOtherControl

    ''' <summary>
    ''' Attached on Loaded, which WPF may raise more than once.
    ''' </summary>
    Private Sub AddressOtherControl_Loaded(sender As Object, e As RoutedEventArgs) Handles Me.Loaded
        Common.TextBoxValidations.AssignValidation(txtIndPricingAmt, Common.TextBoxValidations.TxbValidationType.ValidateOnlyNumbersSng)
        ' The percentage field uses the same number rule as the amount.
        Common.TextBoxValidations.AssignValidation(txtIndPricingPct, Common.TextBoxValidations.TxbValidationType.ValidateOnlyNumbersSng)
    End Sub

End Class
