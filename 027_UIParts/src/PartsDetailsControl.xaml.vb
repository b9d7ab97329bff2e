' Code-behind for a part details view. It limits the unit volume box to single-precision numbers,
' puts focus on the part number box when the view loads or its bound data changes, and shows a
' notice when a part marked valid for the cash register has no end price.
Imports System.Windows
Imports System.Windows.Controls
Imports Api.Parts
Imports Ixtelix.Windows.Tools
Imports UI.Common

Partial Public Class PartsDetailsControl

    Private Sub PartsDetailsControl_Initialized(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Me.Initialized
        TextBoxValidations.AssignValidation(txtUnitVol, TextBoxValidations.TxbValidationType.ValidateOnlyNumbersSng)
    End Sub

    Private Sub PartsDetailsControl_DataContextChanged(sender As Object, e As System.Windows.DependencyPropertyChangedEventArgs) Handles Me.DataContextChanged
        ' Each newly bound part starts editing at the part number.
        txtPartnummer.Focus()
    End Sub

    Private Sub chbCashRegisterValid_Click(sender As Object, e As System.Windows.RoutedEventArgs) Handles chbCashRegisterValid.Click
        Dim selectedPart = TryCast(DataContext, Part)
        ' Only a bound Part with CashRegisterValid set and EndPriceExcl equal to 0 gets the
        ' notice; any other DataContext is skipped.
        If selectedPart IsNot Nothing AndAlso selectedPart.CashRegisterValid = True AndAlso selectedPart.EndPriceExcl = 0D Then
            MessageBox.Show(PartsStrings.MsgTextPartNoPriceDefined, UIHelper.GetWindowTitle(Me), MessageBoxButton.OK, MessageBoxImage.Information)
        End If
    End Sub

    Private Sub txtUnitVol_GotFocus(sender As Object, e As RoutedEventArgs) Handles txtUnitVol.GotFocus
        ' Shifts the caret one character right of where focus placed it.
        TryCast(sender, TextBox).CaretIndex += 1
    End Sub

    Private Sub PartsDetailsControl_Loaded(sender As Object, e As RoutedEventArgs) Handles Me.Loaded
        txtPartnummer.Focus()
    End Sub
End Class
