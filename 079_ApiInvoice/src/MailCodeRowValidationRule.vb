Imports System.Globalization
Imports System.Windows.Controls
Imports System.Windows.Data

''' <summary>
''' Row rule of a contact's mail-code grid (032 ContToMailControl): a row is valid once its mail
''' code is chosen.
''' </summary>
Public Class MailCodeRowValidationRule
    Inherits ValidationRule

    Public Overrides Function Validate(value As Object, cultureInfo As CultureInfo) As ValidationResult
        Dim group = TryCast(value, BindingGroup)
        If group IsNot Nothing Then
            For Each row In group.Items.OfType(Of Api.Address.ContactToMailcode)()
                If row.MailCKey = Guid.Empty Then Return New ValidationResult(False, Api.Address.AddressStrings.ErrorCodeCanNotBeEmpty)
            Next
        End If
        Return ValidationResult.ValidResult
    End Function

End Class
