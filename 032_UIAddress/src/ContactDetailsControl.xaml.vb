' Code-behind for a contact details view that sets the bound Contact's invoice and location flags
' when their check boxes are checked.
Imports System.Windows.Controls
Imports Api.Address

Public Class ContactDetailsControl
    Private ReadOnly Property CurrContact As Contact
        Get
            ' TryCast yields Nothing when DataContext is unset or not a Contact, which the
            ' handlers below test for.
            Return TryCast(Me.DataContext, Contact)
        End Get
    End Property

    Private Sub chkIsInvoiceContact_Checked(sender As Object, e As Windows.RoutedEventArgs) Handles chkIsInvoiceContact.Checked
        If CurrContact IsNot Nothing Then
            CurrContact.IsInvoiceContact = True
        End If
    End Sub

    Private Sub chkIsLocationContact_Checked(sender As Object, e As Windows.RoutedEventArgs) Handles chkIsLocationContact.Checked
        If CurrContact IsNot Nothing Then
            CurrContact.IsLocationContact = True
        End If
    End Sub
End Class
