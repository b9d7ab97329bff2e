' Prices an invoice line (DocDetail) of article or object-item type by trying three sources in
' order: price lists linked to the invoice address, the price list configured on the header's
' DocParam, and finally the price stored on the part or object item itself. The first source that
' yields a PriceListDet is applied through SetPriceFromPriceListDet, which dispatches on line type
' to copy VAT code, retail price and unit count onto the line. Price list lookups share one chain:
' GetPriceLists narrows an address's lists by type and date, GetPriceListDet walks lists in order,
' and GetPriceListDets picks details by part or object-item key within their validity window. An
' address manager is cached in a module-level field on the first address lookup.
Imports System.Windows
Imports Api.Address
Imports Api.Base
Imports Api.Financial
Imports Api.Parts
Imports Api.Pricing

Friend Module DocDetailPricingExtensions
    ''' <summary>
    ''' Module-level cache shared by every caller; filled lazily from the first DocDetail that
    ''' reaches the address lookup and never reset afterwards.
    ''' </summary>
    Private _AdrMngr As AddressManager

    Private ReadOnly Property AdrMngr() As AddressManager
        Get
            Return _AdrMngr
        End Get
    End Property

#Region "Parts"

    ''' <summary>
    ''' Sets the DocDetail price
    ''' </summary>
    ''' <param name="docDetail">The InvDoc document.</param>
    ''' <remarks>
    ''' This function tries to determine the correct price. 
    ''' First we try if the address has a price, if not we try if there is a global price.
    ''' If we have no price until now we use the price from the part itself.
    ''' </remarks>
    <Runtime.CompilerServices.Extension>
    Friend Sub GetPartDocDetailPrice(docDetail As DocDetail)
        ' Any exception inside, including argument checks thrown by the lookup helpers, is
        ' rethrown as InvalidOperationException with the original as inner exception, so callers
        ' see one exception type.
        Try
            If docDetail Is Nothing Then Return
            If docDetail.DocHdr Is Nothing Then Return
            ' Only article lines are priced here; object-item lines go through
            ' GetObjectItemDocDetailPrice, and other line types are left untouched.
            If docDetail.LineType <> LineType.Article Then Return

            Dim prcLstDet As PriceListDet
            ' When InvDate has no value this yields the default Date, which every lookup helper
            ' rejects with ArgumentException; as soon as an address or DocParam lookup runs, that
            ' ends in the wrapped exception rather than a fallback to the part price.
            Dim invDate As Date = docDetail.DocHdr.InvDate.GetValueOrDefault
            If docDetail.Part Is Nothing Then Return

            Dim priceListType As PLType = PLType.Article

            ' Try using address prices

            Dim invAddress As Api.Address.Address = TryCast(docDetail.DocHdr.InvAddress, Api.Address.Address)

            ' Address price lists take priority: if one of them has a valid detail for this part,
            ' the DocParam list and the part's own price are never consulted.
            If invAddress IsNot Nothing Then
                prcLstDet = GetDocDetailPriceListDetFromAdr(docDetail, invAddress, priceListType, invDate)

                If prcLstDet IsNot Nothing Then
                    SetPriceFromPriceListDet(docDetail, prcLstDet)

                    Exit Sub
                End If
            End If

            ' Try it with doc param
            If docDetail.DocHdr.DocParam IsNot Nothing Then
                ' Second source is the DocParam's parts price list; it only counts when that list
                ' is of article type.
                prcLstDet = GetPartPriceFromDocParam(docDetail, docDetail.DocHdr.DocParam, priceListType, invDate)

                If prcLstDet IsNot Nothing Then
                    SetPriceFromPriceListDet(docDetail, prcLstDet)

                    Exit Sub
                End If
            End If

            'we have the latest price from the Parts table
            If docDetail.Part IsNot Nothing AndAlso (TryCast(docDetail.Part, Part)).EndPriceExcl <> 0 Then
                'we have to use it
                SetPriceFromPart(docDetail)

                Exit Sub
            End If

            ' Reached when no price list matched and the part's EndPriceExcl is zero, so a zero
            ' part price is treated the same as no price; the line's price fields are not changed
            ' on this path.
            ShowError("Kein Preis für diesen Artikel gefunden!", "Price For Article Missing")
            Exit Sub
        Catch ex As Exception
            Throw New InvalidOperationException("Fehler beim suchen des Preises für den Behälter.", ex)
        End Try
    End Sub

#End Region

#Region "Object Items"

    ''' <summary>
    ''' Sets the DocDetail price
    ''' </summary>
    ''' <param name="docDetail">The InvDoc document.</param>
    ''' <remarks>
    ''' This function tries to determine the correct price. 
    ''' First we try if the address has a price, if not we try if there is a global price.
    ''' If we have no price until now we use the price from the object item itself.
    ''' </remarks>
    <Runtime.CompilerServices.Extension>
    Friend Sub GetObjectItemDocDetailPrice(docDetail As DocDetail)
        Try
            If docDetail Is Nothing Then Return
            If docDetail.DocHdr Is Nothing Then Return
            ' Counterpart of the article path for object-item lines, with the same three sources
            ' in the same order.
            If docDetail.LineType <> LineType.ObjectItem Then Return

            Dim prcLstDet As PriceListDet
            Dim invDate As Date = docDetail.DocHdr.InvDate.GetValueOrDefault
            If docDetail.ObjectItem Is Nothing Then Return

            Dim priceListType As PLType = PLType.ObjectItem

            ' Try using address prices

            Dim invAddress As Api.Address.Address = TryCast(docDetail.DocHdr.InvAddress, Api.Address.Address)

            If invAddress IsNot Nothing Then
                prcLstDet = GetDocDetailPriceListDetFromAdr(docDetail, invAddress, priceListType, invDate)

                If prcLstDet IsNot Nothing Then
                    SetPriceFromPriceListDet(docDetail, prcLstDet)

                    Exit Sub
                End If
            End If

            ' Try it with doc param
            If docDetail.DocHdr.DocParam IsNot Nothing Then
                ' Object items use the recycle-fee price list from DocParam, not the parts list;
                ' on a hit that lookup also overwrites the line's UnitCode.
                prcLstDet = GetObjectItemPriceFromDocParam(docDetail, docDetail.DocHdr.DocParam, priceListType, invDate)

                If prcLstDet IsNot Nothing Then
                    SetPriceFromPriceListDet(docDetail, prcLstDet)

                    Exit Sub
                End If
            End If

            'we have the latest price from the ObjectItems table
            If docDetail.ObjectItem IsNot Nothing AndAlso (TryCast(docDetail.ObjectItem, ObjectItem)).ObjectPrice <> 0 Then
                'we have to use it
                SetPriceFromObjectItem(docDetail)

                Exit Sub
            End If

            ' Reached when no price list matched and ObjectPrice is zero; as with parts, a zero
            ' price counts as no price.
            ShowError("Kein Preis für diesen Behälter gefunden!", "Price For Container Missing")
            Exit Sub
        Catch ex As Exception
            Throw New InvalidOperationException("Fehler beim suchen des Preises für den Behälter.", ex)
        End Try
    End Sub

    ''' <summary>
    ''' Fallback pricing from the object item itself: sets RetailPrice to ObjectPrice and the VAT
    ''' code from ObjectTax when present; unlike SetPriceFromPart it leaves PartUnits, UnitCode and
    ''' PurchasePrice unchanged.
    ''' </summary>
    Friend Sub SetPriceFromObjectItem(docDetail As DocDetail)
        If docDetail Is Nothing Then Return
        If docDetail.DocHdr Is Nothing Then Return

        If docDetail.ObjectItem Is Nothing Then Return

        Dim objItm = DirectCast(docDetail.ObjectItem, ObjectItem)

        docDetail.RetailPrice = objItm.ObjectPrice

        If objItm.ObjectTax IsNot Nothing Then
            docDetail.VatCode = objItm.ObjectTax.TaxCode
        End If
    End Sub

    ''' <summary>
    ''' Fallback pricing from the part record: copies unit volume, end price excluding tax and cost
    ''' price onto the line; unit code and VAT code are only overwritten when the part has a sales
    ''' unit or tax.
    ''' </summary>
    Friend Sub SetPriceFromPart(docDetail As DocDetail)
        If docDetail Is Nothing Then Return
        If docDetail.DocHdr Is Nothing Then Return

        If docDetail.Part Is Nothing Then Return

        Dim prt As Part = DirectCast(docDetail.Part, Part)

        docDetail.PartUnits = prt.UnitVol

        If prt.SalesUnit IsNot Nothing Then
            docDetail.UnitCode = DirectCast(prt.SalesUnit, Unit).UCode
        End If

        docDetail.RetailPrice = prt.EndPriceExcl

        If prt.TaxER IsNot Nothing Then
            docDetail.VatCode = prt.TaxER.TaxCode
        End If
        docDetail.PurchasePrice = prt.CpExcl
    End Sub

    ''' <summary>
    ''' Returns the matching detail from DocParam.PartsPriceList, or Nothing when DocParam has no
    ''' parts list, the list is of another type, or no detail for the part is valid on invDate.
    ''' </summary>
    Private Function GetPartPriceFromDocParam(
        docDetail As DocDetail, docParam As DocParam,
        plType As PLType, invDate As Date) As PriceListDet

        Try
            If docDetail Is Nothing Then Throw New ArgumentNullException(NameOf(docDetail))
            If docParam Is Nothing Then Throw New ArgumentNullException(NameOf(docParam))
            ' Comparing a Date with Nothing tests for the default Date value, so an unset invoice
            ' date is rejected here.
            If invDate = Nothing Then Throw New ArgumentException(NameOf(invDate))

            Dim prcLst As PriceList = Nothing

            If docParam.PartsPriceList Is Nothing Then Return Nothing

            prcLst = DirectCast(docParam.PartsPriceList, PriceList)

            If prcLst.PLType <> plType Then Return Nothing

            Return GetPriceListDet(prcLst, docDetail, invDate)
        Catch ex As Exception
            Throw New InvalidOperationException("Fehler beim suchen des Preises für den Behälter.", ex)
        End Try
    End Function

    ''' <summary>
    ''' Only applies when DocParam.RecycleFee is set; uses RecycleFeePriceList and, on a hit, also
    ''' sets the line's UnitCode from RecycleFeeUnit.
    ''' </summary>
    Private Function GetObjectItemPriceFromDocParam(
        docDetail As DocDetail, docParam As DocParam,
        plType As PLType, invDate As Date) As PriceListDet

        Try
            If docDetail Is Nothing Then Throw New ArgumentNullException(NameOf(docDetail))
            If docParam Is Nothing Then Throw New ArgumentNullException(NameOf(docParam))
            If invDate = Nothing Then Throw New ArgumentException(NameOf(invDate))

            Dim prcLst As PriceList = Nothing
            Dim recycleUnit As Unit = Nothing
            Dim prcLstDet As PriceListDet = Nothing

            If docParam.RecycleFee = False Then Return Nothing

            ' DirectCast of a null reference yields Nothing, which the check below turns into a
            ' plain miss.
            prcLst = DirectCast(docParam.RecycleFeePriceList, PriceList)
            recycleUnit = TryCast(docParam.RecycleFeeUnit, Unit)

            If prcLst Is Nothing Then Return Nothing
            If prcLst.PLType <> plType Then Return Nothing

            prcLstDet = GetPriceListDet(prcLst, docDetail, invDate)

            If prcLstDet Is Nothing Then Return Nothing

            ' UnitCode is changed only after a detail is found, so a miss leaves the line's unit
            ' untouched for the object-item fallback.
            If recycleUnit IsNot Nothing Then
                docDetail.UnitCode = recycleUnit.UCode
            End If

            Return prcLstDet
        Catch ex As Exception
            Throw New InvalidOperationException("Fehler beim suchen des Preises für den Behälter.", ex)
        End Try
    End Function

#End Region

    ''' <summary>
    ''' Resolves the address's active, date-valid price lists of the requested type and returns the
    ''' first detail found across them in list order, or Nothing.
    ''' </summary>
    Private Function GetDocDetailPriceListDetFromAdr(
        docDetail As DocDetail, adr As Api.Address.Address,
        plType As PLType, invDate As Date) As PriceListDet

        Try
            If docDetail Is Nothing Then Throw New ArgumentNullException(NameOf(docDetail))
            If adr Is Nothing Then Throw New ArgumentNullException(NameOf(adr))
            If invDate = Nothing Then Throw New ArgumentException(NameOf(invDate))

            ' The first call fills the shared cache from the line's application; later calls reuse
            ' it even for lines belonging to a different manager.
            If _AdrMngr Is Nothing Then
                _AdrMngr = TryCast(docDetail.Manager.Application.AddressManager, Api.Address.AddressManager)
            End If

            ' Thrown inside the Try, so the caller receives it wrapped in an
            ' InvalidOperationException, and the calling entry point wraps it once more.
            If AdrMngr Is Nothing Then Throw New InvalidOperationException("Address Manager not Found")

            Dim priceLists = GetPriceLists(adr, plType, invDate)

            If priceLists IsNot Nothing AndAlso priceLists.Count > 0 Then
                Return GetPriceListDet(priceLists, docDetail, invDate)
            End If
        Catch ex As Exception
            Throw New InvalidOperationException("Fehler beim lesen der Preisinfos aus der Preisliste.", ex)
        End Try

        Return Nothing
    End Function

    ''' <summary>
    ''' Dispatches on LineType; for any type other than Article or ObjectItem nothing is written.
    ''' </summary>
    Friend Sub SetPriceFromPriceListDet(docDetail As DocDetail, priceListDet As PriceListDet)
        If docDetail Is Nothing Then Throw New ArgumentNullException(NameOf(docDetail))
        If priceListDet Is Nothing Then Throw New ArgumentNullException(NameOf(priceListDet))

        Select Case docDetail.LineType
            Case LineType.Article
                SetPartPriceFromPriceListDet(docDetail, priceListDet)

            Case LineType.ObjectItem
                SetObjectItemPriceFromPriceListDet(docDetail, priceListDet)
        End Select
    End Sub

    ''' <summary>
    ''' Applies a price list detail to an object-item line. DocHdr is read without a check, so
    ''' callers must guarantee it is set; both Get*DocDetailPrice entry points check it first.
    ''' </summary>
    Friend Sub SetObjectItemPriceFromPriceListDet(docDetail As DocDetail, priceListDet As PriceListDet)
        If docDetail Is Nothing Then Throw New ArgumentNullException(NameOf(docDetail))
        If priceListDet Is Nothing Then Throw New ArgumentNullException(NameOf(priceListDet))

        Dim docPrm As DocParam = docDetail.DocHdr.DocParam
        Dim vatCode As Tax = Nothing

        ' VAT priority: the detail's Price1VAT, then the object item's ObjectTax, then
        ' DocParam.DefTax; if all three are missing the line keeps its previous VatCode.
        If priceListDet.Price1VAT IsNot Nothing Then vatCode = CType(priceListDet.Price1VAT, Tax)

        If vatCode Is Nothing AndAlso docDetail.ObjectItem IsNot Nothing AndAlso TypeOf docDetail.ObjectItem Is ObjectItem Then
            vatCode = CType(docDetail.ObjectItem, ObjectItem).ObjectTax
        End If

        If vatCode IsNot Nothing Then
            'Vat from priceListDet Object Item Has priority
            docDetail.VatCode = vatCode.TaxCode
        Else
            'if no vat code in priceListDet Object Item lets use the vat from docParam Default
            If docPrm IsNot Nothing AndAlso docPrm.DefTax IsNot Nothing Then
                'Vat from docParam default
                docDetail.VatCode = CType(docPrm.DefTax, Tax).TaxCode
            End If
        End If

        docDetail.RetailPrice = priceListDet.Price1

        ' PartUnits becomes 0 when the detail has WeightOne set and 1 otherwise, replacing
        ' whatever unit count the line had.
        If priceListDet.WeightOne Then
            docDetail.PartUnits = 0
        Else
            docDetail.PartUnits = 1
        End If
    End Sub

    ''' <summary>
    ''' Same rules as SetObjectItemPriceFromPriceListDet, except that the second VAT source is the
    ''' part's TaxER.
    ''' </summary>
    Friend Sub SetPartPriceFromPriceListDet(docDetail As DocDetail, priceListDet As PriceListDet)
        If docDetail Is Nothing Then Throw New ArgumentNullException(NameOf(docDetail))
        If priceListDet Is Nothing Then Throw New ArgumentNullException(NameOf(priceListDet))

        Dim docPrm As DocParam = docDetail.DocHdr.DocParam
        Dim vatCode As Tax = Nothing

        If priceListDet.Price1VAT IsNot Nothing Then vatCode = CType(priceListDet.Price1VAT, Tax)

        If vatCode Is Nothing AndAlso docDetail.Part IsNot Nothing AndAlso TypeOf docDetail.Part Is Part Then
            vatCode = (TryCast(docDetail.Part, Part)).TaxER
        End If

        If vatCode IsNot Nothing Then
            'Vat from priceListDet part has priority
            docDetail.VatCode = vatCode.TaxCode
        Else
            'if no vat code in priceListDet Part lets use the vat from docParam Default
            If docPrm IsNot Nothing AndAlso docPrm.DefTax IsNot Nothing Then
                'Vat from docParam default
                docDetail.VatCode = CType(docPrm.DefTax, Tax).TaxCode
            End If
        End If

        docDetail.RetailPrice = priceListDet.Price1

        If priceListDet.WeightOne Then
            docDetail.PartUnits = 0
        Else
            docDetail.PartUnits = 1
        End If
    End Sub

    ''' <summary>
    ''' Returns the address's price lists that are linked through an active entry, have the
    ''' requested PLType and cover invDate, in AdrToPriceLists order; returns Nothing instead of an
    ''' empty list when none qualify.
    ''' </summary>
    Friend Function GetPriceLists(
        adr As Api.Address.Address, plType As PLType, invDate As Date) As List(Of PriceList)

        If adr Is Nothing Then Throw New ArgumentNullException(NameOf(adr))
        If invDate = Nothing Then Throw New ArgumentException(NameOf(invDate))

        If adr.AdrToPriceLists.Count = 0 Then Return Nothing

        ' Links with no PriceList are dropped before the type is compared, and the selected items
        ' keep the link order that later decides which list wins.
        Dim qry1 = adr.AdrToPriceLists.Where(
            Function(itm) itm.IsActive _
                AndAlso itm.PriceList IsNot Nothing _
                AndAlso (TryCast(itm.PriceList, PriceList)).PLType = plType).Select(Function(itm) TryCast(itm.PriceList, PriceList)).ToList

        If qry1.Count = 0 Then Return Nothing

        ' Both bounds are inclusive: a list whose ValidFrom and ValidTo both equal invDate still
        ' matches, while one whose ValidTo is a day earlier does not.
        Dim qry2 = qry1.Where(
            Function(itm) itm.ValidFrom <= invDate _
                AndAlso itm.ValidTo >= invDate).ToList

        If qry2 IsNot Nothing AndAlso qry2.Count > 0 Then
            Return qry2
        Else
            Return Nothing
        End If
    End Function

    ''' <summary>
    ''' Walks the lists in order and returns the first detail found, so when two linked lists both
    ''' price the item, the earlier link wins.
    ''' </summary>
    Friend Function GetPriceListDet(
        priceLists As List(Of PriceList), docDetail As DocDetail, invDate As Date) As PriceListDet

        If priceLists Is Nothing Then Throw New ArgumentNullException(NameOf(priceLists))
        If docDetail Is Nothing Then Throw New ArgumentNullException(NameOf(docDetail))
        If invDate = Nothing Then Throw New ArgumentException(NameOf(invDate))

        If priceLists.Count = 0 Then Return Nothing

        For Each prcLst In priceLists
            Dim prcLstDet = GetPriceListDet(prcLst, docDetail, invDate)

            If prcLstDet IsNot Nothing Then
                Return prcLstDet
            End If
        Next

        Return Nothing
    End Function

    ''' <summary>
    ''' When several details of one list are valid on invDate, FirstOrDefault picks the first in
    ''' PriceListDets order; no further ranking is applied.
    ''' </summary>
    Friend Function GetPriceListDet(
        priceList As PriceList, docDetail As DocDetail, invDate As Date) As PriceListDet

        If priceList Is Nothing Then Throw New ArgumentNullException(NameOf(priceList))
        If docDetail Is Nothing Then Throw New ArgumentNullException(NameOf(docDetail))
        If invDate = Nothing Then Throw New ArgumentException(NameOf(invDate))

        Dim prcLstDets As List(Of PriceListDet) = GetPriceListDets(priceList, docDetail, invDate)

        If prcLstDets IsNot Nothing Then
            Return prcLstDets.FirstOrDefault
        Else
            Return Nothing
        End If
    End Function

    ''' <summary>
    ''' Chooses the key to match by the list's own PLType rather than the line's type; lists of
    ''' other types and lists with no details return Nothing.
    ''' </summary>
    Private Function GetPriceListDets(
    priceList As PriceList, docDetail As DocDetail, invDate As Date) As List(Of PriceListDet)

        If priceList Is Nothing Then Throw New ArgumentNullException(NameOf(priceList))
        If docDetail Is Nothing Then Throw New ArgumentNullException(NameOf(docDetail))
        If invDate = Nothing Then Throw New ArgumentException(NameOf(invDate))

        If priceList.PriceListDets.Count = 0 Then Return Nothing

        Select Case priceList.PLType
            Case PLType.ObjectItem
                Return GetPriceListDetsByObjItm(priceList, docDetail, invDate)

            Case PLType.Article
                Return GetPriceListDetsByPart(priceList, docDetail, invDate)

            Case Else
                Return Nothing
        End Select
    End Function

    Private Function GetPriceListDetsByObjItm(
        priceList As PriceList, docDetail As DocDetail, invDate As Date) As List(Of PriceListDet)

        If priceList Is Nothing Then Throw New ArgumentNullException(NameOf(priceList))
        If docDetail Is Nothing Then Throw New ArgumentNullException("invGenRecord")
        If invDate = Nothing Then Throw New ArgumentException(NameOf(invDate))

        ' Early exit when the list has no detail for this object item at all; the query below then
        ' applies the validity window.
        If priceList.PriceListDets.Where(Function(itm) itm.ObjectItemKey = docDetail.ObjectItemKey).Count = 0 Then Return Nothing

        ' Example: for an object item with one detail valid in the first half of a year and
        ' another in the second half, an invoice date in the second half returns only the second
        ' detail.
        Dim qryPrcLstDet = priceList.PriceListDets.Where(
            Function(itm) itm.ObjectItemKey = docDetail.ObjectItemKey _
                AndAlso itm.ValidFrom <= invDate _
                AndAlso itm.ValidTo >= invDate).ToList

        ' An empty result is turned into Nothing so callers only need a null check.
        If qryPrcLstDet Is Nothing OrElse qryPrcLstDet.Count = 0 Then Return Nothing

        Return qryPrcLstDet
    End Function

    ''' <summary>
    ''' Article counterpart of GetPriceListDetsByObjItm, matching on PartKey with the same inclusive
    ''' date window.
    ''' </summary>
    Private Function GetPriceListDetsByPart(
        priceList As PriceList, docDetail As DocDetail, invDate As Date) As List(Of PriceListDet)

        If priceList Is Nothing Then Throw New ArgumentNullException(NameOf(priceList))
        If docDetail Is Nothing Then Throw New ArgumentNullException("invGenRecord")
        If invDate = Nothing Then Throw New ArgumentException(NameOf(invDate))

        If priceList.PriceListDets.Where(Function(itm) itm.PartKey = docDetail.PartKey).Count = 0 Then Return Nothing

        Dim qryPrcLstDet = priceList.PriceListDets.Where(
            Function(itm) itm.PartKey = docDetail.PartKey _
                AndAlso itm.ValidFrom <= invDate _
                AndAlso itm.ValidTo >= invDate).ToList

        If qryPrcLstDet Is Nothing OrElse qryPrcLstDet.Count = 0 Then Return Nothing

        Return qryPrcLstDet
    End Function

End Module
