' Attaches a numbers-only validation to the tbxReceived text box when the control loads.
Imports UI.Common

Public Class CalculationDetailsControl

    Private Sub CalculationDetailsControl_Loaded(sender As Object, e As Windows.RoutedEventArgs) Handles Me.Loaded
        TextBoxValidations.AssignValidation(Me.tbxReceived, TextBoxValidations.TxbValidationType.ValidateOnlyNumbersStr)
    End Sub

End Class
