Namespace Global.Gallanix.Interface.Core

    ''' <summary>
    ''' One credit line of an invoice export: the invoice lines of one account, tax code and cost
    ''' centre summed up, or the surcharge or deduction of the invoice. The Base amounts are in the
    ''' base currency, the others in the invoice currency.
    ''' </summary>
    Public Class InvDet
        Public Property InvDate As Date
        Public Property Number As Integer
        Public Property TaxCode As String
        Public Property CreditAccount As String
        Public Property CostCentre As String
        Public Property Text As String
        Public Property BaseAmount As Decimal
        Public Property TaxBaseAmount As Decimal
        Public Property BaseAmountIncl As Decimal
        Public Property Amount As Decimal
        Public Property TaxAmount As Decimal
        Public Property AmountIncl As Decimal
    End Class

End Namespace
