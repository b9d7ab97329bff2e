Imports Api.Address
Imports Api.Financial
Imports Api.Invoice

Namespace Global.Gallanix.Interface.Core

    ''' <summary>
    ''' Texts and codes that every accounting interface writes the same way.
    ''' </summary>
    Public Module Helpers

        ''' <summary>
        ''' The alternative tax code of the line's VAT code where one is set, else its tax code; empty
        ''' without a VAT code.
        ''' </summary>
        Public Function GetTaxCode(docDetail As DocDetail) As String
            If docDetail Is Nothing Then Throw New ArgumentNullException(NameOf(docDetail))
            Return GetTaxCode(TryCast(docDetail.VatCodeObj, Tax))
        End Function

        ''' <summary>
        ''' The same for the surcharge (isInvAdd) or the deduction of the invoice.
        ''' </summary>
        Public Function GetTaxCode(docHdr As DocHdr, isInvAdd As Boolean) As String
            If docHdr Is Nothing Then Throw New ArgumentNullException(NameOf(docHdr))
            Return GetTaxCode(TryCast(If(isInvAdd, docHdr.InvAddVatCodeObj, docHdr.InvDeductionVatCodeObj), Tax))
        End Function

        Private Function GetTaxCode(tax As Tax) As String
            If tax Is Nothing Then Return ""
            Return If(String.IsNullOrWhiteSpace(tax.AlterTaxCode), tax.TaxCode, tax.AlterTaxCode)
        End Function

        ''' <summary>
        ''' Invoice number and the name of the invoice address without quotes, at most maxLength
        ''' characters; oneLine writes the name on one line.
        ''' </summary>
        Public Function GetBucText(docHdr As DocHdr, maxLength As Integer, oneLine As Boolean) As String
            If docHdr Is Nothing Then Return ""
            Dim adr As Address = TryCast(docHdr.InvAddress, Address)
            If adr Is Nothing Then Return ""
            Return CheckBucTextLength(Trim(docHdr.InvNbr & " " & adr.GetFullName(oneLine).Replace("'", "").Replace("’", "").Replace("‘", "")), maxLength)
        End Function

        ''' <summary>
        ''' A text longer than maxLength is cut and ends with "...", so it keeps maxLength characters.
        ''' Blank text comes back unchanged.
        ''' </summary>
        Public Function CheckBucTextLength(text As String, maxLength As Integer) As String
            If String.IsNullOrWhiteSpace(text) OrElse text.Length <= maxLength Then Return text
            Return text.Substring(0, maxLength - 3) & "..."
        End Function

        ''' <summary>
        ''' A name longer than maxLength is cut to maxLength characters; Nothing becomes "".
        ''' </summary>
        Public Function CheckAddressNameLenght(name As String, maxLength As Integer) As String
            If name Is Nothing Then Return ""
            Return If(name.Length > maxLength, name.Substring(0, maxLength), name)
        End Function

    End Module

End Namespace
