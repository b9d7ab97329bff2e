Imports Api.Base
Imports Api.Financial
Imports Api.Parts
Imports Ixtelix.Core
Imports Ixtelix.Windows.Tools

''' <summary>
''' Line helpers of the documents: line totals, taking over part, container and manual-article
''' data, history copies of lines and the related parts of a container line.
''' </summary>
Module DocDetailExtensions

    ''' <summary>
    ''' Same reach as the header copy in DocHdrCopyExtensions: values are matched by property
    ''' name, only public ones are compared.
    ''' </summary>
    Private ReadOnly bindingFlagForCopy As Reflection.BindingFlags =
        Reflection.BindingFlags.Instance Or Reflection.BindingFlags.Public Or Reflection.BindingFlags.NonPublic
    Private ReadOnly bindingFlagForDiff As Reflection.BindingFlags =
        Reflection.BindingFlags.Instance Or Reflection.BindingFlags.Public

#Region "Calculation"

    ''' <summary>
    ''' Line totals of a priced line (article, manual article, container): units times price less
    ''' the discount, the VAT of the line's tax code on it, and the purchase total. Example: 3
    ''' units at 20.00 with a discount of 6.00 and 7.7 % give 54.00 and VAT 4.15. Text, title,
    ''' total and page lines keep their values; CalculateSum fills the total lines.
    ''' </summary>
    <Runtime.CompilerServices.Extension>
    Friend Sub CalculateHorizontal(docDetail As DocDetail)
        If docDetail Is Nothing Then Throw New ArgumentNullException(NameOf(docDetail))
        If Not docDetail.CanSetPrice Then Exit Sub

        With docDetail
            Dim tax As Tax = TryCast(.VatCodeObj, Tax)
            If tax IsNot Nothing Then .VatPct = tax.Pct
            .RetailPriceTot = (CDec(.PartUnits) * .RetailPrice - .DiscountAmt).SwissCommercialRound()
            .VatAmt = (.RetailPriceTot / 100D * CDec(.VatPct)).SwissCommercialRound()
            .PurchasePriceTot = (CDec(.PartUnits) * .PurchasePrice).SwissCommercialRound()
        End With
    End Sub

#End Region

#Region "Take over"

    ''' <summary>
    ''' Number, text, unit, VAT code, purchase price and accounts of the line's part. The sale
    ''' price is set by the pricing (GetPartDocDetailPrice).
    ''' </summary>
    <Runtime.CompilerServices.Extension>
    Friend Sub TakePartInfos(docDetail As DocDetail)
        If docDetail Is Nothing Then Throw New ArgumentNullException(NameOf(docDetail))
        Dim prt As Part = TryCast(docDetail.Part, Part)
        If prt Is Nothing Then Exit Sub

        With docDetail
            .ObjectNbr = prt.PartNr
            .PartName = prt.FullDescD.ToRtfText
            If prt.SalesUnit IsNot Nothing Then .UnitCode = CType(prt.SalesUnit, Unit).UCode
            If prt.TaxER IsNot Nothing Then .VatCode = prt.TaxER.TaxCode
            .PurchasePrice = prt.CpExcl
            TakeAccounts(docDetail, prt.IncomeAcc, prt.ExpenseAcc, prt.CostCenter, prt.ProfitCenter)
        End With
    End Sub

    ''' <summary>
    ''' Number, text, unit, VAT code and accounts of the line's container.
    ''' </summary>
    <Runtime.CompilerServices.Extension>
    Friend Sub TakeObjectItemInfos(docDetail As DocDetail)
        If docDetail Is Nothing Then Throw New ArgumentNullException(NameOf(docDetail))
        Dim objItm As ObjectItem = TryCast(docDetail.ObjectItem, ObjectItem)
        If objItm Is Nothing Then Exit Sub

        With docDetail
            .ObjectNbr = objItm.ObjectIDMan
            .PartName = objItm.DescD.ToRtfText
            If objItm.SalesUnit IsNot Nothing Then .UnitCode = objItm.SalesUnit.UCode
            If objItm.ObjectTax IsNot Nothing Then .VatCode = objItm.ObjectTax.TaxCode
            TakeAccounts(docDetail, objItm.IncomeAcc, objItm.ExpenseAcc, objItm.CostCenter, objItm.ProfitCenter)
        End With
    End Sub

    ''' <summary>
    ''' Defaults of the document's parameter set for a manual article: unit, VAT code and
    ''' accounts.
    ''' </summary>
    <Runtime.CompilerServices.Extension>
    Friend Sub TakeArticleManualInfos(docDetail As DocDetail)
        If docDetail Is Nothing Then Throw New ArgumentNullException(NameOf(docDetail))
        If docDetail.DocHdr Is Nothing OrElse docDetail.DocHdr.DocParam Is Nothing Then Exit Sub

        Dim docPrm As DocParam = docDetail.DocHdr.DocParam
        With docDetail
            If docPrm.DefManPartUnit IsNot Nothing Then .UnitCode = CType(docPrm.DefManPartUnit, Unit).UCode
            If docPrm.DefTax IsNot Nothing Then .VatCode = CType(docPrm.DefTax, Tax).TaxCode
            TakeAccounts(docDetail, docPrm.DefManPartIncomeAcc, docPrm.DefManPartExpensAcc, docPrm.DefManPartCostC, docPrm.DefManPartProfC)
        End With
    End Sub

    ''' <summary>
    ''' Account numbers of the given accounts; a missing account leaves the line's value.
    ''' </summary>
    Private Sub TakeAccounts(docDetail As DocDetail, incomeAcc As Object, expenseAcc As Object, costCenter As Object, profitCenter As Object)
        Dim account As Account = TryCast(incomeAcc, Account)
        If account IsNot Nothing Then docDetail.IncAccount = account.AccNbr
        account = TryCast(expenseAcc, Account)
        If account IsNot Nothing Then docDetail.ExpAccount = account.AccNbr
        account = TryCast(costCenter, Account)
        If account IsNot Nothing Then docDetail.CostCenter = account.AccNbr
        account = TryCast(profitCenter, Account)
        If account IsNot Nothing Then docDetail.ProfitCenter = account.AccNbr
    End Sub

    ''' <summary>
    ''' Short German name of a line type, shown in the line grid.
    ''' </summary>
    <Runtime.CompilerServices.Extension>
    Friend Function GetLineTypeShortName(lineType As LineType) As String
        Select Case lineType
            Case LineType.Text : Return "Text"
            Case LineType.Article : Return "Artikel"
            Case LineType.ArticleManual : Return "Manuell"
            Case LineType.Total : Return "Summe"
            Case LineType.Title : Return "Titel"
            Case LineType.PageBreak : Return "Umbruch"
            Case LineType.ObjectItem : Return "Behälter"
            Case Else : Return ""
        End Select
    End Function

#End Region

#Region "History"

    ''' <summary>
    ''' Copies the line into the lines of the history header, matching values by name.
    ''' </summary>
    <Runtime.CompilerServices.Extension>
    Friend Function CopyToHist(docDetail As DocDetail, docHdrHist As DocHdrHist) As DocDetailHist
        If docDetail Is Nothing Then Throw New ArgumentNullException(NameOf(docDetail))
        If docHdrHist Is Nothing Then Throw New ArgumentNullException(NameOf(docHdrHist))

        Dim histDetail As DocDetailHist = docHdrHist.DocDetailHists.AddNew
        For Each pi In docDetail.GetType.GetProperties(bindingFlagForCopy)
            Dim pHist = histDetail.GetType.GetProperty(pi.Name, bindingFlagForCopy)
            If pHist IsNot Nothing AndAlso pHist.CanWrite AndAlso pi.CanRead Then
                pHist.SetValue(histDetail, pi.GetValue(docDetail))
            End If
        Next
        Return histDetail
    End Function

    ''' <summary>
    ''' True when the history line stands at the same position and differs from the line in a
    ''' value that the history keeps. Lines at other positions are not compared (False).
    ''' </summary>
    <Runtime.CompilerServices.Extension>
    Friend Function FindDifference(docDetail As DocDetail, histDetail As DocDetailHist) As Boolean
        If docDetail Is Nothing Then Throw New ArgumentNullException(NameOf(docDetail))
        If histDetail Is Nothing Then Throw New ArgumentNullException(NameOf(histDetail))
        If docDetail.PosiSort <> histDetail.PosiSort Then Return False

        For Each pi In docDetail.GetType.GetProperties(bindingFlagForDiff)
            Dim pHist = histDetail.GetType.GetProperty(pi.Name, bindingFlagForDiff)
            If pHist IsNot Nothing AndAlso pHist.CanWrite AndAlso pi.CanRead Then
                If Not Object.Equals(pHist.GetValue(histDetail), pi.GetValue(docDetail)) Then Return True
            End If
        Next
        Return False
    End Function

    ''' <summary>
    ''' Adds a line built from the history line to the document. Part and container keys are set
    ''' first and the line type last, so the stored values win over what the keys would take over
    ''' and no price is looked up and no related part inserted again.
    ''' </summary>
    <Runtime.CompilerServices.Extension>
    Friend Function CopyFromHist(histDetail As DocDetailHist, docHdr As DocHdr) As DocDetail
        If histDetail Is Nothing Then Throw New ArgumentNullException(NameOf(histDetail))
        If docHdr Is Nothing Then Throw New ArgumentNullException(NameOf(docHdr))

        Dim docDetail As DocDetail = docHdr.DocDetails.AddNew
        docDetail.LineType = LineType.None
        Dim pis = histDetail.GetType.GetProperties(bindingFlagForCopy) _
                  .Where(Function(pi) pi.Name <> NameOf(DocDetail.LineType)) _
                  .OrderBy(Function(pi) If(pi.Name = NameOf(DocDetail.PartKey) OrElse pi.Name = NameOf(DocDetail.ObjectItemKey), 0, 1))
        For Each pi In pis
            Dim pDet = docDetail.GetType.GetProperty(pi.Name, bindingFlagForCopy)
            If pDet IsNot Nothing AndAlso pDet.CanWrite AndAlso pi.CanRead Then
                pDet.SetValue(docDetail, pi.GetValue(histDetail))
            End If
        Next
        docDetail.LineType = histDetail.LineType
        Return docDetail
    End Function

#End Region

#Region "Related parts"

    ''' <summary>
    ''' Inserts an article line for each part linked to the container of a container line,
    ''' directly below it and tied to the same container, so GetGroupOfRow keeps them together.
    ''' </summary>
    <Runtime.CompilerServices.Extension>
    Friend Sub InsertRelatedParts(docDetails As DocDetails, docDetail As DocDetail)
        If docDetails Is Nothing Then Throw New ArgumentNullException(NameOf(docDetails))
        If docDetail Is Nothing OrElse docDetail.LineType <> LineType.ObjectItem Then Exit Sub
        Dim objItm As ObjectItem = TryCast(docDetail.ObjectItem, ObjectItem)
        If objItm Is Nothing Then Exit Sub

        Dim relatedParts = objItm.ObjectItemsToParts.Where(Function(itm) itm.Part IsNot Nothing).ToList()
        If relatedParts.Count = 0 Then Exit Sub

        Dim posiSort As Integer = docDetail.PosiSort
        For Each itm In docDetails.Where(Function(det) det.PosiSort > posiSort).ToList()
            itm.PosiSort += relatedParts.Count
        Next
        For Each related In relatedParts
            posiSort += 1
            Dim newLine As DocDetail = docDetails.AddNew
            newLine.PosiSort = posiSort
            newLine.LineType = LineType.Article
            newLine.ObjectItemKey = objItm.Key
            newLine.PartKey = related.PartKey
        Next
        docDetails.Sort = NameOf(DocDetail.PosiSort)
        docDetails.RefreshPosiNbr()
    End Sub

    ''' <summary>
    ''' Removes the article lines that belong to a container line; the line itself stays.
    ''' </summary>
    <Runtime.CompilerServices.Extension>
    Friend Sub RemoveRelatedParts(docDetails As DocDetails, docDetail As DocDetail)
        If docDetails Is Nothing Then Throw New ArgumentNullException(NameOf(docDetails))
        If docDetail Is Nothing OrElse docDetail.LineType <> LineType.ObjectItem Then Exit Sub

        For Each row In docDetails.GetGroupOfRow(docDetail)
            If row IsNot docDetail Then docDetails.Remove(row)
        Next
    End Sub

#End Region

End Module
