' Checks an invoice's priced lines and converts invoices and addresses into XML elements whose
' records all carry mode="SAVE". The invoice ToXElement builds the header, embeds the payment-term
' element and then appends one LineItem per InvDet returned by GetInvDetails. GetInvDetails groups
' priced details by VAT code, income account, cost centre and profit centre. It then adds optional
' surcharge and deduction lines and pushes any rounding difference onto the largest line, so the
' line total matches AmountIncl. GetDetailsWithAmount is the shared filter behind the checks and
' the line building, and no state is kept between calls.
Imports Ixtelix.Core
Imports Ixtelix.Core.Extensions
Imports Ixtelix.Windows.Controls
Imports System.Windows
Imports [Interface].Core
Imports Ixtelix.Data.DataSet
Imports System.Xml.Serialization

Imports Gallanix.Interface.Core
Imports Tasks = Ixtelix.Tasks



Friend Module Extensions

#Region " Invoice "

#Region " Checks "

    ''' <summary>
    ''' Keeps only details that CanSetPrice and have a nonzero RetailPriceTot, always returning a
    ''' new list, so text or zero-priced lines never reach the checks or the export.
    ''' </summary>
    Private Function GetDetailsWithAmount(docHdr As Api.Invoice.DocHdr) As List(Of Api.Invoice.DocDetail)

        If docHdr Is Nothing Then Throw New ArgumentNullException("docHdr")

        If docHdr.DocDetails.Count = 0 Then Return New List(Of Api.Invoice.DocDetail)
        Return docHdr.DocDetails.Where(Function(itm As Api.Invoice.DocDetail) itm.CanSetPrice AndAlso itm.RetailPriceTot <> 0).ToList

    End Function

    ''' <summary>
    ''' True when no detail passes the price filter, e.g. an invoice whose lines are all
    ''' zero-priced.
    ''' </summary>
    Friend Function HasNoDetails(docHdr As Api.Invoice.DocHdr) As Boolean

        If docHdr Is Nothing Then Throw New ArgumentNullException("docHdr")

        Return GetDetailsWithAmount(docHdr).Count = 0

    End Function

    Friend Function HasMissingAccountNumber(docHdr As Api.Invoice.DocHdr) As Boolean

        If docHdr Is Nothing Then Throw New ArgumentNullException("docHdr")

        ' Only priced lines are tested, so a zero-priced line with a blank IncAccount does not
        ' count, while a whitespace-only account counts as missing.
        Return GetDetailsWithAmount(docHdr).Where(Function(itm As Api.Invoice.DocDetail) String.IsNullOrWhiteSpace(itm.IncAccount)).Count <> 0
    End Function

#End Region

#Region " XML Export "

    Friend Function ToXElement(docHdr As Api.Invoice.DocHdr) As XElement
        If docHdr Is Nothing Then Throw New ArgumentNullException("docHdr")

        Dim address As Api.Address.Address = docHdr.InvAddress
        Dim Doc As XElement
        Dim invDetails As List(Of InvDet)

        ' A missing InvDate becomes the Date default and is written as "0001-01-01". The "#0.00"
        ' format has no thousands separator, so 1234.5 gives "1234.50", using the current
        ' culture's decimal separator.
        Doc = <Document mode="SAVE">
                      <DocumentCode>R</DocumentCode>
                      <CustomerNumber><%= address.AutoAdressNbr %></CustomerNumber>
                      <Number><%= docHdr.InvNbr %></Number>
                      <Text><%= Helpers.GetBucText(docHdr, 60, False) %></Text>
                      <AccountReceivableDate><%= docHdr.InvDate.GetValueOrDefault().Date.ToString("yyyy-MM-dd") %></AccountReceivableDate>
                      <Currency>CHF</Currency>
                      <Amount><%= docHdr.AmountIncl.ToString("#0.00") %></Amount>
                      <KeyAmount><%= docHdr.AmountIncl.ToString("#0.00") %></KeyAmount>
                      <ReminderProcedure>NORM</ReminderProcedure>
                      <PaymentOrderProcedure>30</PaymentOrderProcedure>
                      <PaymentReferenceLineType>QR</PaymentReferenceLineType>
                      <PaymentReferenceLine><%= docHdr.VESRCode %></PaymentReferenceLine>
                      <InvoiceAddress><%= address.AutoAdressNbr %></InvoiceAddress>
                      <ReminderAddress><%= address.AutoAdressNbr %></ReminderAddress>
                      <NoTax>False</NoTax>
                      <%= ToXElement(docHdr.PaymentTermObj, docHdr.VESRCode) %>
                  </Document>

        ' Line items are added after the PaymentTerm child, so they follow all header fields in
        ' the document.
        invDetails = GetInvDetails(docHdr)
        For Each itm As InvDet In invDetails
            Doc.Add(ToXElement(itm))
        Next

        Return Doc

    End Function

    Private Function ToXElement(invDet As InvDet) As XElement
        If invDet Is Nothing Then Throw New ArgumentNullException("docDet")
        ' Amount and KeyAmount, and TaxAmount and KeyTaxAmount, read separate properties, but
        ' GetInvDetails sets each pair to the same value.
        Return <LineItem mode="SAVE">
                       <Number><%= invDet.Number %></Number>
                       <Amount><%= invDet.AmountIncl.ToString("#0.00") %></Amount>
                       <KeyAmount><%= invDet.BaseAmountIncl.ToString("#0.00") %></KeyAmount>
                       <CreditAccount><%= invDet.CreditAccount %></CreditAccount>
                       <TaxMethod>1</TaxMethod>
                       <TaxCode><%= invDet.TaxCode %></TaxCode>
                       <TaxIncluded>2</TaxIncluded>
                       <TaxDateValidFrom><%= invDet.InvDate.ToString("yyyy-MM-dd") %></TaxDateValidFrom>
                       <TaxAmount><%= invDet.TaxAmount.ToString("#0.00") %></TaxAmount>
                       <KeyTaxAmount><%= invDet.TaxBaseAmount.ToString("#0.00") %></KeyTaxAmount>
                       <Text><%= invDet.Text %></Text>
                       <CreditCostCentre1><%= invDet.CostCentre %></CreditCostCentre1>
                   </LineItem>

    End Function

    ''' <summary>
    ''' Without a payment term, fixed defaults are written: number 1 and 30 days. Otherwise the
    ''' number is the AlternativeName when it is not blank, else the Name, and the deadline is
    ''' CashNetDays.
    ''' </summary>
    Private Function ToXElement(paymentTerm As Api.Financial.PaymentTerm, vesrCode As String) As XElement

        If paymentTerm Is Nothing Then
            Return <PaymentTerm mode="SAVE">
                           <Number>1</Number>
                           <Type>0</Type>
                           <CopyFromTable>False</CopyFromTable>
                           <DeadlineInDays>30</DeadlineInDays>
                           <PaymentReferenceLine><%= vesrCode %></PaymentReferenceLine>
                       </PaymentTerm>
        Else
            Dim paymentTermText As String

            If String.IsNullOrWhiteSpace(paymentTerm.AlternativeName) Then
                paymentTermText = paymentTerm.Name
            Else
                paymentTermText = paymentTerm.AlternativeName
            End If

            Return <PaymentTerm mode="SAVE">
                           <Number><%= paymentTermText %></Number>
                           <Type>0</Type>
                           <CopyFromTable>False</CopyFromTable>
                           <DeadlineInDays><%= paymentTerm.CashNetDays %></DeadlineInDays>
                           <PaymentReferenceLine><%= vesrCode %></PaymentReferenceLine>
                       </PaymentTerm>
        End If

    End Function

    Friend Function GetInvDetails(docHdr As Api.Invoice.DocHdr) As List(Of InvDet)

        If docHdr Is Nothing Then Throw New ArgumentNullException("docHdr")

        Dim docDetailsWithAmount As List(Of Api.Invoice.DocDetail) = GetDetailsWithAmount(docHdr)

        ' The anonymous key uses Key fields, so details are grouped only when all four values
        ' match. Groups keep the order in which each key first occurs. ProfitCenter is part of the
        ' key but is not copied to InvDet, so two groups that differ only by profit centre become
        ' two lines with the same account and cost centre.
        Dim grouped As IEnumerable(Of IEnumerable(Of Api.Invoice.DocDetail)) = docDetailsWithAmount.GroupBy(Function(itm As Api.Invoice.DocDetail) New With {Key itm.VatCode, Key itm.IncAccount, Key itm.CostCenter, Key itm.ProfitCenter}, Function(itm As Api.Invoice.DocDetail) itm, Function(itmGroup, itmList) New With {.VatCode = itmGroup.VatCode, .IncAccount = itmGroup.IncAccount, .CostCenter = itmGroup.CostCenter, .ProfitCenter = itmGroup.ProfitCenter, .itmGroup = itmList}).Select(Function(itm) itm.itmGroup)

        Dim locDetails As List(Of IEnumerable(Of Api.Invoice.DocDetail)) = grouped.ToList
        Dim locInvDetails As New List(Of InvDet)

        Dim nbr As Integer
        Dim invSum As Decimal
        Dim maxCorAmount As InvDet

        For Each group In locDetails
            If group.Count > 0 Then
                ' nbr is raised only for emitted lines and carries on into the surcharge and
                ' deduction lines, so line numbers run 1, 2, 3 without gaps.
                nbr += 1
                ' The grouped fields are the same for every item in the group, so the account and
                ' cost centre of the first item stand for the whole group.
                Dim invDet As New InvDet With {.InvDate = docHdr.InvDate.GetValueOrDefault(), .Number = nbr, .TaxCode = Helpers.GetTaxCode(group(0)), .CreditAccount = group(0).IncAccount, .CostCentre = group(0).CostCenter}
                For Each itm In group
                    ' Each value is rounded before summing, and Math.Round rounds to even by
                    ' default. For example, two items of 10.005 each round to 10.00, giving 20.00
                    ' rather than 20.01.
                    invDet.BaseAmount += Math.Round(itm.RetailPriceTot, 2)
                    invDet.TaxBaseAmount += Math.Round(itm.VatAmt, 2)
                    ' The inclusive amount is summed before the sign rule below, so it keeps the
                    ' VAT with its original sign.
                    invDet.BaseAmountIncl += Math.Round(itm.RetailPriceTot, 2) + Math.Round(itm.VatAmt, 2)
                Next
                ' Forces tax to the opposite sign of the net amount. Net 100 with VAT 8.10 gives
                ' TaxBaseAmount -8.10, while BaseAmountIncl stays 108.10.
                If invDet.BaseAmount < 0 Then
                    If invDet.TaxBaseAmount < 0 Then
                        invDet.TaxBaseAmount *= -1
                    End If
                Else
                    If invDet.TaxBaseAmount > 0 Then
                        invDet.TaxBaseAmount *= -1
                    End If
                End If
                ' The reported values start as copies of the base values; only the correction step
                ' below may change the line again.
                invDet.Amount = invDet.BaseAmount
                invDet.TaxAmount = invDet.TaxBaseAmount
                invDet.AmountIncl = invDet.BaseAmountIncl
                locInvDetails.Add(invDet)
            End If
        Next

        ' A surcharge line is emitted only for a nonzero InvAddAmt and is numbered after the
        ' grouped lines.
        If docHdr.InvAddAmt <> 0 Then
            nbr += 1
            Dim invDet As New InvDet With {.InvDate = docHdr.InvDate.GetValueOrDefault(), .Number = nbr, .TaxCode = Helpers.GetTaxCode(docHdr, True), .CreditAccount = GetDeductionAddCreditAcc(docHdr, True), .CostCentre = GetDeductionAddCostCenter(docHdr)}
            invDet.BaseAmount = Math.Round(docHdr.InvAddAmt, 2)
            invDet.TaxBaseAmount = Math.Round(docHdr.InvAddVatAmt, 2)
            invDet.BaseAmountIncl = Math.Round(docHdr.InvAddAmt, 2) + Math.Round(docHdr.InvAddVatAmt, 2)
            invDet.Text = Helpers.CheckBucTextLength(docHdr.InvAddText, 60)
            With invDet
                If .BaseAmount < 0 Then
                    If .TaxBaseAmount < 0 Then
                        .TaxBaseAmount *= -1
                    End If
                Else
                    If .TaxBaseAmount > 0 Then
                        .TaxBaseAmount *= -1
                    End If
                End If
                .Amount = .BaseAmount
                .TaxAmount = .TaxBaseAmount
                .AmountIncl = .BaseAmountIncl
            End With
            locInvDetails.Add(invDet)
        End If

        If docHdr.InvDeductionAmt <> 0 Then
            nbr += 1
            Dim invDet As New InvDet With {.InvDate = docHdr.InvDate.GetValueOrDefault(), .Number = nbr, .TaxCode = Helpers.GetTaxCode(docHdr, False), .CreditAccount = GetDeductionAddCreditAcc(docHdr, False), .CostCentre = GetDeductionAddCostCenter(docHdr)}
            ' Net and inclusive amounts are negated, but the VAT is not. Deduction 50 with VAT
            ' 4.05 gives BaseAmount -50 and BaseAmountIncl -54.05, and TaxBaseAmount stays 4.05
            ' because the net amount is negative.
            invDet.BaseAmount = Math.Round(docHdr.InvDeductionAmt, 2) * -1
            invDet.TaxBaseAmount = Math.Round(docHdr.InvDeductionVatAmt, 2)
            invDet.BaseAmountIncl = (Math.Round(docHdr.InvDeductionAmt, 2) + Math.Round(docHdr.InvDeductionVatAmt, 2)) * -1
            invDet.Text = Helpers.CheckBucTextLength(docHdr.InvDeductionText, 60)
            With invDet
                If .BaseAmount < 0 Then
                    If .TaxBaseAmount < 0 Then
                        .TaxBaseAmount *= -1
                    End If
                Else
                    If .TaxBaseAmount > 0 Then
                        .TaxBaseAmount *= -1
                    End If
                End If
                .Amount = .BaseAmount
                .TaxAmount = .TaxBaseAmount
                .AmountIncl = .BaseAmountIncl
            End With
            locInvDetails.Add(invDet)
        End If

        ' Because each item was rounded separately, the line sum can drift from AmountIncl. The
        ' difference goes onto the line with the largest inclusive amount, and the first such line
        ' is taken on a tie.
        invSum = locInvDetails.Sum(Function(itm As InvDet) itm.BaseAmountIncl)
        maxCorAmount = locInvDetails.OrderByDescending(Function(itm As InvDet) itm.BaseAmountIncl).FirstOrDefault

        If Not maxCorAmount Is Nothing Then
            ' Example: AmountIncl 216.21 and line sum 216.20 give diff 0.01. The largest line's
            ' inclusive amount rises by 0.01 and its tax moves from -8.10 to -8.11. When there are
            ' no lines, nothing is corrected and the list is empty.
            Dim diffAmount As Decimal = docHdr.AmountIncl - invSum
            maxCorAmount.TaxBaseAmount -= diffAmount
            maxCorAmount.BaseAmountIncl += diffAmount
            maxCorAmount.TaxAmount = maxCorAmount.TaxBaseAmount
            maxCorAmount.AmountIncl = maxCorAmount.BaseAmountIncl
        End If

        Return locInvDetails

    End Function

    ''' <summary>
    ''' isAdd chooses between the surcharge and deduction accounts. An explicit InvAdd or
    ''' InvDeduction takes precedence, and the DocParam default is used only when that object is
    ''' absent. If the chosen value is not an Account, the result is "" without falling back to the
    ''' default.
    ''' </summary>
    Friend Function GetDeductionAddCreditAcc(docHdr As Api.Invoice.DocHdr, isAdd As Boolean) As String

        If docHdr Is Nothing Then Throw New ArgumentNullException("docHdr")
        Dim acc As Api.Financial.Account = Nothing

        If isAdd Then
            If docHdr.InvAdd Is Nothing Then
                If Not docHdr.DocParam Is Nothing AndAlso Not docHdr.DocParam.DefAddIncome Is Nothing Then
                    acc = TryCast(docHdr.DocParam.DefAddIncome, Api.Financial.Account)
                End If
            Else
                acc = TryCast(docHdr.InvAdd.AddAcc, Api.Financial.Account)
            End If
        Else
            If docHdr.InvDeduction Is Nothing Then
                If Not docHdr.DocParam Is Nothing AndAlso Not docHdr.DocParam.DefDeducExpense Is Nothing Then
                    acc = TryCast(docHdr.DocParam.DefDeducExpense, Api.Financial.Account)
                End If
            Else
                acc = TryCast(docHdr.InvDeduction.DeductionAcc, Api.Financial.Account)
            End If
        End If

        If acc Is Nothing Then
            Return ""
        End If

        Return acc.AccNbr

    End Function

    ''' <summary>
    ''' The cost centre comes only from the DocParam default and only when InvAdd is Nothing. The
    ''' same value is used for both surcharge and deduction lines, so a present InvAdd yields "" for
    ''' the deduction line too.
    ''' </summary>
    Private Function GetDeductionAddCostCenter(docHdr As Api.Invoice.DocHdr) As String

        If docHdr Is Nothing Then Throw New ArgumentNullException("docHdr")

        Dim acc As Api.Financial.Account = Nothing

        If docHdr.InvAdd Is Nothing Then
            If docHdr.DocParam IsNot Nothing Then
                If docHdr.DocParam.DefAddDeducCostC IsNot Nothing Then
                    acc = TryCast(docHdr.DocParam.DefAddDeducCostC, Api.Financial.Account)
                End If
            End If
        End If

        If acc Is Nothing Then
            Return ""
        Else
            Return acc.AccNbr
        End If

    End Function

    ''' <summary>
    ''' Builds a customer record whose customer and address numbers are both AutoAdressNbr, with
    ''' fixed currency, payment-term and tax settings.
    ''' </summary>
    Friend Function ToXElement(adr As Api.Address.Address, adrDate As Date) As XElement

        If adr Is Nothing Then Throw New ArgumentNullException("adr")

        Dim countryCode As String
        Dim country As Api.Financial.Country = TryCast(adr.Country, Api.Financial.Country)

        ' When Country is not a Country object, "CH" is written instead of an ISO2 code.
        If country Is Nothing Then
            countryCode = "CH"
        Else
            countryCode = country.Iso2
        End If

        ' The integer 3 is converted implicitly to the string "3". It is replaced only when the
        ' invoice contact has a salutation with a nonblank ExternalCode.
        Dim salutNbr As String = 3

        If Not adr.InvContact Is Nothing Then
            If Not adr.InvContact.SalutCode Is Nothing Then
                If Not String.IsNullOrWhiteSpace(adr.InvContact.SalutCode.ExternalCode) Then
                    salutNbr = adr.InvContact.SalutCode.ExternalCode
                End If
            End If
        End If

        ' The email is written only when IsEMailStringValid accepts it, otherwise the element is
        ' empty. adrDate is formatted as yyyy-MM-dd for AddressValidAsOf.
        Dim xAdr = <Customer mode="SAVE">
                           <CustomerNumber><%= adr.AutoAdressNbr.ToString %></CustomerNumber>
                           <CodeName></CodeName>
                           <PaymentTermNumber>2</PaymentTermNumber>
                           <MultipleCurrenciesActive>true</MultipleCurrenciesActive>
                           <DefaultCurrency>CHF</DefaultCurrency>
                           <ContinueOnError>false</ContinueOnError>
                           <AddressData mode="SAVE">
                               <AddressNumber><%= adr.AutoAdressNbr.ToString %></AddressNumber>
                               <Name><%= adr.GetFullName(False) %></Name>
                               <Street><%= adr.Street %></Street>
                               <Country><%= countryCode %></Country>
                               <ZIP><%= adr.Zip %></ZIP>
                               <City><%= adr.Place %></City>
                               <SalutationNumber><%= salutNbr %></SalutationNumber>
                               <Website><%= adr.WebSite %></Website>
                               <Email><%= IIf(adr.Email.IsEMailStringValid, adr.Email, "") %></Email>
                               <SubjectType>2</SubjectType>
                               <AddressValidAsOf><%= adrDate.ToString("yyyy-MM-dd") %></AddressValidAsOf>
                           </AddressData>
                           <CurrencyData mode="SAVE">
                               <Currency>CHF</Currency>
                               <TaxCode>311</TaxCode>
                           </CurrencyData>
                       </Customer>

        Return xAdr

    End Function

#End Region

#End Region

End Module
