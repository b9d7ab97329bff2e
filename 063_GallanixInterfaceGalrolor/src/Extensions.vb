' Turns an invoice document header and its detail lines into pipe-separated text records: a "0"
' header line, "2" address lines, "1" posting lines and a "9" footer. GetDetailsWithAmount is the
' shared filter; HasNoDetails, HasMissingAccountNumber and GetInvDetails all build on it.
' GetInvDetails condenses the priced details, plus any surcharge and deduction, into numbered
' credit lines whose total is forced to match the header total. Each such line is then written by
' ToNspCreditPostingLine, next to one ToNspDebitPostingLine for the whole document. The account,
' cost centre, tax code and text helpers fall back to an empty string instead of throwing when a
' lookup object is missing or has the wrong type.
Imports Api.Address
Imports Api.Financial
Imports Api.Invoice
Imports Gallanix.Interface.Core

Friend Module Extensions

    ''' <summary>
    ''' Keeps only details that can carry a price and have a nonzero total, so zero-value lines
    ''' never produce postings. An empty detail collection returns a new empty list.
    ''' </summary>
    Friend Function GetDetailsWithAmount(docHdr As DocHdr) As List(Of DocDetail)
        If docHdr Is Nothing Then Throw New ArgumentNullException(NameOf(docHdr))

        If docHdr.DocDetails.Count = 0 Then Return New List(Of DocDetail)

        Return (From itm In docHdr.DocDetails Where itm.CanSetPrice AndAlso itm.RetailPriceTot <> 0).ToList
    End Function

    Friend Function HasNoDetails(docHdr As DocHdr) As Boolean
        If docHdr Is Nothing Then Throw New ArgumentNullException(NameOf(docHdr))

        Return GetDetailsWithAmount(docHdr).Count = 0
    End Function

    ''' <summary>
    ''' True when any priced detail has a blank income account. Unpriced details are ignored even if
    ''' their account is empty.
    ''' </summary>
    Friend Function HasMissingAccountNumber(docHdr As DocHdr) As Boolean
        If docHdr Is Nothing Then Throw New ArgumentNullException(NameOf(docHdr))

        Dim details As List(Of DocDetail) = GetDetailsWithAmount(docHdr)
        Return (From itm In details Where String.IsNullOrWhiteSpace(itm.IncAccount)).Count <> 0
    End Function

    ''' <summary>
    ''' Numbers start at 1 and run on through the surcharge and deduction lines. With two detail
    ''' groups plus a deduction, the lines are numbered 1, 2 and 3.
    ''' </summary>
    Friend Function GetInvDetails(docHdr As DocHdr) As List(Of InvDet)
        If docHdr Is Nothing Then Throw New ArgumentNullException(NameOf(docHdr))

        Dim details As List(Of DocDetail) = GetDetailsWithAmount(docHdr)
        ' Details that share VAT code, income account, cost center and profit center collapse into
        ' one line. The profit center only splits groups; it is not copied onto the line.
        Dim itmGroups As List(Of IEnumerable(Of DocDetail)) = (From itm In details Group By itm.VatCode, itm.IncAccount, itm.CostCenter, itm.ProfitCenter Into itmGroup = Group Select itmGroup).ToList
        Dim retVal As New List(Of InvDet)

        Dim counter As Integer
        For Each itms In itmGroups
            If itms.Count > 0 Then
                counter += 1

                ' The group's first item supplies the tax code, account and cost centre, which is
                ' valid because every item in the group has the same grouped keys.
                Dim tmpInvDet As New InvDet With {.InvDate = docHdr.InvDate.GetValueOrDefault,
                                                  .Number = counter,
                                                  .TaxCode = GetTaxCode(itms(0)),
                                                  .CreditAccount = itms(0).IncAccount,
                                                  .CostCentre = itms(0).CostCenter}

                ' Each amount is rounded to 2 places before it is summed. Any cent drift this
                ' causes against the header is corrected after all lines exist.
                For Each itm In itms
                    tmpInvDet.BaseAmount += Math.Round(itm.RetailPriceTot, 2)
                    tmpInvDet.TaxBaseAmount += Math.Round(itm.VatAmt, 2)
                    tmpInvDet.BaseAmountIncl += Math.Round(itm.RetailPriceTot, 2) + Math.Round(itm.VatAmt, 2)
                Next

                ' Forces the tax to the opposite sign of the base, or zero. Base 100.00 with VAT
                ' 7.70 gives tax -7.70; base -100.00 with VAT -7.70 gives tax +7.70. With a zero
                ' base, the tax is made non-positive.
                If tmpInvDet.BaseAmount < 0 Then
                    If tmpInvDet.TaxBaseAmount < 0 Then tmpInvDet.TaxBaseAmount *= -1
                ElseIf tmpInvDet.TaxBaseAmount > 0 Then
                    tmpInvDet.TaxBaseAmount *= -1
                End If

                tmpInvDet.Amount = tmpInvDet.BaseAmount
                tmpInvDet.TaxAmount = tmpInvDet.TaxBaseAmount
                tmpInvDet.AmountIncl = tmpInvDet.BaseAmountIncl

                retVal.Add(tmpInvDet)
            End If
        Next

        ' A surcharge becomes its own line, using the surcharge VAT code and account and its own
        ' text, shortened to the posting text limit.
        If docHdr.InvAddAmt <> 0 Then
            counter += 1

            Dim tmpInvDet As New InvDet With {.InvDate = docHdr.InvDate.GetValueOrDefault,
                                              .Number = counter,
                                              .TaxCode = GetTaxCode(docHdr, True),
                                              .CreditAccount = GetDeductionAddCreditAcc(docHdr, True),
                                              .CostCentre = GetDeductionAddCostCenter(docHdr),
                                              .BaseAmount = Math.Round(docHdr.InvAddAmt, 2),
                                              .TaxBaseAmount = Math.Round(docHdr.InvAddVatAmt, 2),
                                              .BaseAmountIncl = Math.Round(docHdr.InvAddAmt, 2) + Math.Round(docHdr.InvAddVatAmt, 2),
                                              .Text = CheckBucTextLength(docHdr.InvAddText)}

            If tmpInvDet.BaseAmount < 0 Then
                If tmpInvDet.TaxBaseAmount < 0 Then tmpInvDet.TaxBaseAmount *= -1
            ElseIf tmpInvDet.TaxBaseAmount > 0 Then
                tmpInvDet.TaxBaseAmount *= -1
            End If

            tmpInvDet.Amount = tmpInvDet.BaseAmount
            tmpInvDet.TaxAmount = tmpInvDet.TaxBaseAmount
            tmpInvDet.AmountIncl = tmpInvDet.BaseAmountIncl

            retVal.Add(tmpInvDet)
        End If

        ' The deduction amount is negated, so a positive deduction of 20.00 with VAT 1.54 gives
        ' base -20.00 and incl -21.54. The sign rule below then turns the tax to +1.54.
        If docHdr.InvDeductionAmt <> 0 Then
            counter += 1

            Dim tmpInvDet As New InvDet With {.InvDate = docHdr.InvDate.GetValueOrDefault,
                                              .Number = counter,
                                              .TaxCode = GetTaxCode(docHdr, False),
                                              .CreditAccount = GetDeductionAddCreditAcc(docHdr, False),
                                              .CostCentre = GetDeductionAddCostCenter(docHdr),
                                              .BaseAmount = Math.Round(docHdr.InvDeductionAmt, 2) * -1,
                                              .TaxBaseAmount = Math.Round(docHdr.InvDeductionVatAmt, 2),
                                              .BaseAmountIncl = (Math.Round(docHdr.InvDeductionAmt, 2) + Math.Round(docHdr.InvDeductionVatAmt, 2)) * -1,
                                              .Text = CheckBucTextLength(docHdr.InvDeductionText)}

            If tmpInvDet.BaseAmount < 0 Then
                If tmpInvDet.TaxBaseAmount < 0 Then tmpInvDet.TaxBaseAmount *= -1
            ElseIf tmpInvDet.TaxBaseAmount > 0 Then
                tmpInvDet.TaxBaseAmount *= -1
            End If

            tmpInvDet.Amount = tmpInvDet.BaseAmount
            tmpInvDet.TaxAmount = tmpInvDet.TaxBaseAmount
            tmpInvDet.AmountIncl = tmpInvDet.BaseAmountIncl

            retVal.Add(tmpInvDet)
        End If

        ' The rounded line totals can miss the header total by a few cents. The difference goes to
        ' the line with the largest incl amount, and nowhere else.
        Dim tmpSum As Decimal = (From itm In retVal Select itm.BaseAmountIncl).Sum
        Dim maxItm As InvDet = (From itm In retVal Order By itm.BaseAmountIncl Descending).FirstOrDefault

        If maxItm IsNot Nothing Then
            ' Example: header 100.00, lines sum 99.99, diff 0.01. The largest line's incl gains
            ' 0.01, and its tax, stored with the opposite sign, moves by -0.01, so the magnitudes
            ' grow together.
            Dim diff As Decimal = docHdr.AmountIncl - tmpSum
            maxItm.TaxBaseAmount -= diff
            maxItm.BaseAmountIncl += diff

            maxItm.TaxAmount = maxItm.TaxBaseAmount
            maxItm.AmountIncl = maxItm.BaseAmountIncl
        End If

        Return retVal
    End Function

    ''' <summary>
    ''' An explicit surcharge or deduction account wins. Only when that object is absent is the
    ''' DocParam default used. A non-Account value or a missing default yields "".
    ''' </summary>
    Friend Function GetDeductionAddCreditAcc(docHdr As DocHdr, isAdd As Boolean) As String
        If docHdr Is Nothing Then Throw New ArgumentNullException(NameOf(docHdr))

        Dim retVal As String
        Dim tmpAcc As Account = Nothing

        If isAdd Then
            If docHdr.InvAdd Is Nothing Then
                If docHdr.DocParam IsNot Nothing AndAlso docHdr.DocParam.DefAddIncome IsNot Nothing Then
                    tmpAcc = TryCast(docHdr.DocParam.DefAddIncome, Account)
                End If
            Else
                tmpAcc = TryCast(docHdr.InvAdd.AddAcc, Account)
            End If
        Else
            If docHdr.InvDeduction Is Nothing Then
                If docHdr.DocParam IsNot Nothing AndAlso docHdr.DocParam.DefDeducExpense IsNot Nothing Then
                    tmpAcc = TryCast(docHdr.DocParam.DefDeducExpense, Account)
                End If
            Else
                tmpAcc = TryCast(docHdr.InvDeduction.DeductionAcc, Account)
            End If
        End If

        If tmpAcc Is Nothing Then
            retVal = ""
        Else
            retVal = tmpAcc.AccNbr
        End If

        Return retVal
    End Function

    ''' <summary>
    ''' Uses the DocParam default cost centre only when there is no surcharge object, whether the
    ''' line is a surcharge or a deduction.
    ''' </summary>
    Private Function GetDeductionAddCostCenter(docHdr As DocHdr) As String
        If docHdr Is Nothing Then Throw New ArgumentNullException(NameOf(docHdr))

        Dim retVal As String
        Dim tmpAcc As Account = Nothing

        If docHdr.InvAdd Is Nothing AndAlso docHdr.DocParam IsNot Nothing AndAlso docHdr.DocParam.DefAddDeducCostC IsNot Nothing Then
            tmpAcc = TryCast(docHdr.DocParam.DefAddDeducCostC, Account)
        End If

        If tmpAcc Is Nothing Then
            retVal = ""
        Else
            retVal = tmpAcc.AccNbr
        End If

        Return retVal
    End Function

    ''' <summary>
    ''' A non-blank alternative tax code takes precedence over the regular code. A missing or
    ''' non-Tax VAT object yields "".
    ''' </summary>
    Private Function GetTaxCode(docDetail As DocDetail) As String
        If docDetail Is Nothing Then Throw New ArgumentNullException(NameOf(docDetail))

        Dim retVal As String
        Dim tmpTaxCode As Tax = TryCast(docDetail.VatCodeObj, Tax)

        If tmpTaxCode Is Nothing Then
            retVal = ""
        ElseIf String.IsNullOrWhiteSpace(tmpTaxCode.AlterTaxCode) Then
            retVal = tmpTaxCode.TaxCode
        Else
            retVal = tmpTaxCode.AlterTaxCode
        End If

        Return retVal
    End Function

    ''' <summary>
    ''' Uses the same precedence as the detail overload, applied to the header's surcharge or
    ''' deduction VAT object.
    ''' </summary>
    Private Function GetTaxCode(docHdr As DocHdr, isInvAdd As Boolean) As String
        If docHdr Is Nothing Then Throw New ArgumentNullException(NameOf(docHdr))

        Dim retVal As String
        Dim tmpTaxCode As Tax

        If isInvAdd Then
            tmpTaxCode = TryCast(docHdr.InvAddVatCodeObj, Tax)

            If tmpTaxCode Is Nothing Then
                retVal = ""
            ElseIf String.IsNullOrWhiteSpace(tmpTaxCode.AlterTaxCode) Then
                retVal = tmpTaxCode.TaxCode
            Else
                retVal = tmpTaxCode.AlterTaxCode
            End If
        Else
            tmpTaxCode = TryCast(docHdr.InvDeductionVatCodeObj, Tax)

            If tmpTaxCode Is Nothing Then
                retVal = ""
            ElseIf String.IsNullOrWhiteSpace(tmpTaxCode.AlterTaxCode) Then
                retVal = tmpTaxCode.TaxCode
            Else
                retVal = tmpTaxCode.AlterTaxCode
            End If
        End If

        Return retVal
    End Function

    ''' <summary>
    ''' Builds "&lt;invoice number&gt; &lt;full name&gt;" with straight and curly apostrophes
    ''' removed. Trim drops the leading space when the invoice number is empty, and the result is
    ''' capped by CheckBucTextLength.
    ''' </summary>
    Friend Function GetBucText(docHdr As DocHdr) As String
        If docHdr Is Nothing Then
            Return ""
        End If

        If docHdr.InvAddress Is Nothing Then
            Return ""
        Else
            With CType(docHdr.InvAddress, Address)
                Return CheckBucTextLength(Trim(docHdr.InvNbr & " " & .GetFullName(True).Replace("'", "").Replace("’", "").Replace("‘", "")))
            End With
        End If
    End Function

    ''' <summary>
    ''' Text longer than 57 characters is cut to 57 and gets "...", giving at most 60 characters.
    ''' Null or whitespace input is returned unchanged.
    ''' </summary>
    Friend Function CheckBucTextLength(text As String) As String
        If String.IsNullOrWhiteSpace(text) Then Return text

        If text.Length > 57 Then
            Return text.Substring(0, 57) & "..."
        Else
            Return text
        End If
    End Function

    ''' <summary>
    ''' Produces e.g. "0|05.03.24|1430|&lt;user&gt;" from the local clock and the Windows user name.
    ''' </summary>
    Friend Function CreateHeaderLine() As String
        Dim stamp As Date = Date.Now
        Return String.Join("|", New String() {"0", stamp.ToString("dd.MM.yy"), stamp.ToString("HHmm"), Environment.UserName})
    End Function

    ''' <summary>
    ''' Fills 52 fields; slots not set here stay Nothing, which String.Join writes as empty. The
    ''' line therefore always has 51 separators.
    ''' </summary>
    Friend Function ToNspAddressLine(adr As Address, useStreet As Boolean) As String
        If adr Is Nothing Then Throw New ArgumentNullException(NameOf(adr))

        Dim addressLine(51) As String
        addressLine(0) = "2"
        addressLine(1) = "1"
        addressLine(2) = ""
        addressLine(3) = adr.CustNrRewe
        addressLine(4) = ""
        addressLine(5) = ""
        addressLine(6) = ""
        addressLine(7) = ""
        addressLine(8) = Trim(adr.GetFullName(True).Replace("'", "").Replace("’", "").Replace("‘", ""))
        addressLine(9) = ""
        addressLine(10) = ""
        addressLine(11) = ""
        ' One address per call carries either the street or the PO box, chosen by the caller.
        addressLine(12) = If(useStreet, adr.Street, adr.POBox)
        addressLine(13) = ""
        addressLine(14) = adr.Zip
        addressLine(15) = adr.Place

        Return String.Join("|", addressLine)
    End Function

    ''' <summary>
    ''' Writes one posting for the whole document against the debtor. A negative total switches the
    ''' posting type to "3" and moves the amount into field 29 with flag "TRUE".
    ''' </summary>
    Friend Function ToNspDebitPostingLine(docHdr As DocHdr, debtorAccount As String, costCenter As String) As String
        If docHdr Is Nothing Then Throw New ArgumentNullException(NameOf(docHdr))

        Dim invAddress As Address = CType(docHdr.InvAddress, Address)
        Dim isCreditBooking As Boolean = docHdr.AmountIncl < 0
        Dim postType As String = If(isCreditBooking, "3", "2")
        Dim invAmount As Decimal = docHdr.AmountIncl
        GetInvDetails(docHdr)
        Dim postDate As Date = docHdr.InvDate.GetValueOrDefault
        Dim dueDate As Date = docHdr.InvDate.GetValueOrDefault

        ' 66 fields; fields left unassigned, such as 3, 7 and 9, become empty columns.
        Dim postingLine(65) As String
        postingLine(0) = "1"
        postingLine(1) = postType
        postingLine(2) = docHdr.InvNbr 'Belegnummer
        postingLine(4) = postDate.ToString("dd.MM.yyyy") 'Buchungsdatum
        postingLine(5) = dueDate.ToString("dd.MM.yyyy") 'Verfalltag
        postingLine(6) = "1"
        postingLine(8) = invAddress.CustNrRewe 'Debitor
        postingLine(11) = GetBucText(docHdr) 'Buchungstext
        postingLine(14) = costCenter 'Kst/Projekt
        If isCreditBooking Then
            ' The amount keeps its own sign. With "#0.00", -50 is written as "-50.00", using the
            ' current culture's decimal separator.
            postingLine(29) = invAmount.ToString("#0.00") 'Betrag Haben
            postingLine(31) = "TRUE"
        Else
            postingLine(30) = invAmount.ToString("#0.00") 'Betrag Soll
            postingLine(31) = "FALSE"
        End If
        postingLine(64) = docHdr.VESRCode

        Return String.Join("|", postingLine)
    End Function

    ''' <summary>
    ''' Writes one credit line per InvDet. The debit or credit choice follows the sign of the header
    ''' total, not of the line.
    ''' </summary>
    Friend Function ToNspCreditPostingLine(invDet As InvDet, docHdr As DocHdr, costCenter As String) As String
        If invDet Is Nothing Then Throw New ArgumentNullException(NameOf(invDet))
        If docHdr Is Nothing Then Throw New ArgumentNullException(NameOf(docHdr))

        Dim isCreditBooking As Boolean = docHdr.AmountIncl < 0
        Dim postType As String = If(isCreditBooking, "3", "2")
        ' Negates the line total, so on a normal invoice, line incl 107.70 is written as "-107.70"
        ' in field 30.
        Dim invAmount As Decimal = invDet.AmountIncl * -1
        Dim postDate As Date = docHdr.InvDate.GetValueOrDefault
        Dim dueDate As Date = docHdr.InvDate.GetValueOrDefault
        ' Surcharge and deduction lines carry their own text. Grouped detail lines have none and
        ' fall back to the document text.
        Dim bucText As String = If(String.IsNullOrWhiteSpace(invDet.Text), GetBucText(docHdr), invDet.Text)

        Dim postingLine(37) As String
        postingLine(0) = "1"
        postingLine(1) = postType
        postingLine(2) = docHdr.InvNbr 'Belegnummer
        postingLine(4) = postDate.ToString("dd.MM.yyyy") 'Buchungsdatum
        postingLine(5) = dueDate.ToString("dd.MM.yyyy") 'Verfalltag
        postingLine(6) = "0"
        postingLine(7) = invDet.CreditAccount 'GL Konto
        postingLine(11) = bucText 'Buchungstext
        ' The line's own cost centre wins; the caller's value only fills blanks.
        postingLine(14) = If(String.IsNullOrWhiteSpace(invDet.CostCentre), costCenter, invDet.CostCentre) 'Kst/Projekt
        If isCreditBooking Then
            postingLine(29) = invAmount.ToString("#0.00") 'Betrag Haben
            postingLine(31) = "TRUE"
        Else
            postingLine(30) = invAmount.ToString("#0.00") 'Betrag Soll
            postingLine(31) = "FALSE"
        End If

        Return String.Join("|", postingLine)
    End Function

    ''' <summary>
    ''' Closes the file with "9|&lt;count&gt;|&lt;total&gt;". The caller supplies both values, and
    ''' they are not checked against the lines written.
    ''' </summary>
    Friend Function CreateFooterLine(postingCount As Integer, totalDebitAmount As Decimal) As String
        Return String.Join("|", New String() {"9", postingCount.ToString, totalDebitAmount.ToString("#0.00")})
    End Function

End Module
