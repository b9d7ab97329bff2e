Imports Api.Financial
Imports Api.Invoice

Public Module ProffixExtensions


    ''' <summary>
    ''' Gets the details with amounts.
    ''' </summary>
    ''' <param name="docHdr">The document header.</param>
    ''' <returns></returns>
    ''' <exception cref="ArgumentNullException">docHdr</exception>
    <Extension()>
    Public Function GetDetailsWithAmount(docHdr As DocHdr) As List(Of DocDetail)

        If docHdr Is Nothing Then
            Throw New ArgumentNullException(NameOf(docHdr))
        End If

        ' Callers always get a list, never Nothing.
        If docHdr.DocDetails.Count = 0 Then
            Return New List(Of DocDetail)
        End If

        ' Only lines that accept a price and have a nonzero total are kept. Negative totals count,
        ' so a total of -5 is kept and 0 is dropped.
        Return docHdr.DocDetails.Where(Function(itm) itm.CanSetPrice AndAlso itm.RetailPriceTot <> 0D).ToList()

    End Function


    ''' <summary>
    ''' Determines whether the document header has not any detail.
    ''' </summary>
    ''' <param name="docHdr">The document header.</param>
    ''' <returns>
    ''' <c>true</c> if the document header has not any detail; otherwise, <c>false</c>.
    ''' </returns>
    ''' <exception cref="ArgumentNullException">docHdr</exception>
    <Extension()>
    Public Function HasNoDetails(docHdr As DocHdr) As Boolean

        If docHdr Is Nothing Then
            Throw New ArgumentNullException(NameOf(docHdr))
        End If

        Dim details = GetDetailsWithAmount(docHdr)
        ' A document whose lines all total zero counts as having no details.
        Return details.Count = 0

    End Function


    ''' <summary>
    ''' Determines whether the document header has missing account number in details.
    ''' </summary>
    ''' <param name="docHdr">The document header.</param>
    ''' <returns>
    ''' <c>true</c> if the document header has missing account number in details; otherwise, <c>false</c>.
    ''' </returns>
    ''' <exception cref="ArgumentNullException">docHdr</exception>
    <Extension()>
    Public Function HasMissingAccountNumber(docHdr As DocHdr) As Boolean

        If docHdr Is Nothing Then
            Throw New ArgumentNullException(NameOf(docHdr))
        End If

        Dim details = GetDetailsWithAmount(docHdr)
        ' Blank or whitespace-only income accounts count as missing. Lines without an amount are
        ' never checked.
        Dim res = details.Where(Function(itm) String.IsNullOrWhiteSpace(itm.IncAccount))
        Return res.Count <> 0

    End Function


    ''' <summary>
    ''' Gets the deduction add credit account.
    ''' </summary>
    ''' <param name="docHdr">The document header.</param>
    ''' <param name="isAdd">if set to <c>true</c> [is add].</param>
    ''' <returns></returns>
    ''' <exception cref="ArgumentNullException">docHdr</exception>
    <Extension()>
    Public Function GetDeductionAddCreditAcc(docHdr As DocHdr, isAdd As Boolean) As String

        If docHdr Is Nothing Then
            Throw New ArgumentNullException(NameOf(docHdr))
        End If

        Dim deductionAcc As Account = Nothing

        If isAdd Then
            If docHdr.InvAdd Is Nothing Then
                If docHdr.DocParam IsNot Nothing Then
                    If docHdr.DocParam.DefAddIncome IsNot Nothing Then
                        ' TryCast yields Nothing when the default is not an Account, which ends in
                        ' an empty result.
                        deductionAcc = TryCast(docHdr.DocParam.DefAddIncome, Account)
                    End If
                End If
            Else
                ' The invoice's own surcharge takes priority over the default. If its account is
                ' not an Account, the result is empty and the default is not tried.
                deductionAcc = TryCast(docHdr.InvAdd.AddAcc, Account)
            End If
        Else
            If docHdr.InvDeduction Is Nothing Then
                If docHdr.DocParam IsNot Nothing Then
                    If docHdr.DocParam.DefDeducExpense IsNot Nothing Then
                        deductionAcc = TryCast(docHdr.DocParam.DefDeducExpense, Account)
                    End If
                End If
            Else
                ' The invoice's own deduction takes priority over the default expense account in
                ' the same way.
                deductionAcc = TryCast(docHdr.InvDeduction.DeductionAcc, Account)
            End If
        End If

        If deductionAcc Is Nothing Then
            ' A missing account gives "" rather than Nothing.
            Return ""
        Else
            Return deductionAcc.AccNbr
        End If

    End Function


    ''' <summary>
    ''' Gets the deduction add cost center.
    ''' </summary>
    ''' <param name="docHdr">The document header.</param>
    ''' <returns></returns>
    ''' <exception cref="ArgumentNullException">docHdr</exception>
    Public Function GetDeductionAddCostCenter(docHdr As DocHdr) As String

        If docHdr Is Nothing Then
            Throw New ArgumentNullException(NameOf(docHdr))
        End If

        Dim deductionAcc As Account = Nothing

        If docHdr.InvAdd Is Nothing Then
            If docHdr.DocParam IsNot Nothing Then
                If docHdr.DocParam.DefAddDeducCostC IsNot Nothing Then
                    deductionAcc = TryCast(docHdr.DocParam.DefAddDeducCostC, Account)
                End If
            End If
        End If

        If deductionAcc Is Nothing Then
            Return ""
        Else
            Return deductionAcc.AccNbr
        End If

    End Function

End Module
