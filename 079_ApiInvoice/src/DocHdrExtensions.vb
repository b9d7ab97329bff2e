' Extension methods that fill and recalculate invoice header (DocHdr) data. The copy helpers take
' the language, texts, dispatch mail and defaults from the invoice address, DocParam and DocType
' onto the header; the Reset/Remove functions find linked records by the header's number, unlink
' them and save them. CalculateSum walks the detail lines in order, builds nested group totals and
' per-tax-code totals, then applies the deduction and the addition before writing up to three VAT
' slots and the amounts onto the header. A module-level flag keeps CalculateSum from running while
' another run is still in progress.
Imports System.Collections.ObjectModel
Imports Api.Base
Imports Api.Financial
Imports Ixtelix.Core

Module DocHdrExtensions

#Region "Methods"

	<Runtime.CompilerServices.Extension>
	Friend Function GetNumber(ByVal docHdr As DocHdr) As String
		' Returns the invoice number when it holds any non-blank text, otherwise the document
		' number, so callers get one identifier either way.
		If (docHdr Is Nothing) Then Throw New ArgumentNullException(NameOf(docHdr))

		If (Not String.IsNullOrWhiteSpace(docHdr.InvNbr)) Then Return docHdr.InvNbr
		Return docHdr.DocNr
	End Function

	<Runtime.CompilerServices.Extension>
	Friend Sub CalculatePayTerm(ByVal docHdr As DocHdr)
		If (docHdr Is Nothing) Then Throw New ArgumentNullException(NameOf(docHdr))

		Dim payTerm As PaymentTerm = TryCast(docHdr.PaymentTerm, Financial.PaymentTerm)
		If (payTerm IsNot Nothing) Then
			' The value date is the invoice date plus the cash-net days. A missing day count adds
			' 0 days, and a missing invoice date starts from the default Date value.
			docHdr.ValueDate = DateAdd(DateInterval.Day, payTerm.CashNetDays.GetValueOrDefault(), docHdr.InvDate.GetValueOrDefault())
		End If
	End Sub

	''' <summary>
	''' Übernimmt die Sprache aus einem Invoice Adress Datensatzt in die Rechnungs (Doc) Kopfdaten.
	''' </summary>
	<Runtime.CompilerServices.Extension>
	Friend Sub TakeLanguageFromInvAdr(ByVal docHdr As DocHdr)
		If (docHdr Is Nothing) Then Throw New ArgumentNullException(NameOf(docHdr))

		' The address is used only when InvAddress is an Address.Address instance; otherwise the
		' header is left unchanged.
		Dim invAdr As Address.Address = TryCast(docHdr.InvAddress, Address.Address)
		If (invAdr IsNot Nothing) Then
			Dim language As LangCode = invAdr.Language
			' An address without a language leaves the header's existing LanguageCode in place.
			If (language IsNot Nothing) Then docHdr.LanguageCode = language.Code
		End If
	End Sub

	''' <summary>
	''' Übernimmt die Header- und Footertexte aus einem Invoice Adress Datensatz in die Rechnungs (Doc) Kopfdaten.
	''' </summary>
	<Runtime.CompilerServices.Extension>
	Friend Sub TakeTextsFromInvAdr(ByVal docHdr As DocHdr)
		If (docHdr Is Nothing) Then Throw New ArgumentNullException(NameOf(docHdr))

		Dim invAdr As Address.Address = TryCast(docHdr.InvAddress, Address.Address)
		If (invAdr IsNot Nothing) Then
			' Each text slot is filled only when the address has non-blank text and the header
			' slot is still blank. Values already entered on the header always win, and of the
			' header and DocParam text helpers, whichever runs first takes the empty slots.
			If (invAdr.InvTxtTopActive) Then
				If (Not String.IsNullOrWhiteSpace(invAdr.GetHeaderText1()) AndAlso String.IsNullOrWhiteSpace(docHdr.IndInvoiceTxtxT1)) Then docHdr.IndInvoiceTxtxT1 = invAdr.GetHeaderText1()
				If (Not String.IsNullOrWhiteSpace(invAdr.GetHeaderText2()) AndAlso String.IsNullOrWhiteSpace(docHdr.IndInvoiceTxtxT2)) Then docHdr.IndInvoiceTxtxT2 = invAdr.GetHeaderText2()
			End If
			' Footer texts follow the same fill-if-empty rule but are gated by their own
			' InvTxtBelowActive flag, independent of the header-text flag.
			If (invAdr.InvTxtBelowActive) Then
				If (Not String.IsNullOrWhiteSpace(invAdr.GetFooterText1()) AndAlso String.IsNullOrWhiteSpace(docHdr.IndInvoiceTxtxB1)) Then docHdr.IndInvoiceTxtxB1 = invAdr.GetFooterText1()
				If (Not String.IsNullOrWhiteSpace(invAdr.GetFooterText2()) AndAlso String.IsNullOrWhiteSpace(docHdr.IndInvoiceTxtxB2)) Then docHdr.IndInvoiceTxtxB2 = invAdr.GetFooterText2()
			End If
		End If
	End Sub

	''' <summary>
	''' Übernimmt die Header- und Footertexte aus dem DocParam in die Rechnungs (Doc) Kopfdaten.
	''' </summary>
	<Runtime.CompilerServices.Extension>
	Friend Sub TakeTextsFromDocParam(ByVal docHdr As DocHdr)
		If (docHdr Is Nothing) Then Throw New ArgumentNullException(NameOf(docHdr))

		Dim docParam As DocParam = docHdr.DocParam
		If (docParam IsNot Nothing) Then
			' Each of the four slots is copied on its own, so a DocParam with only footer texts
			' still fills the footers and leaves header texts alone.
			If (Not String.IsNullOrWhiteSpace(docParam.GetHeaderText1()) AndAlso String.IsNullOrWhiteSpace(docHdr.IndInvoiceTxtxT1)) Then docHdr.IndInvoiceTxtxT1 = docParam.GetHeaderText1()
			If (Not String.IsNullOrWhiteSpace(docParam.GetHeaderText2()) AndAlso String.IsNullOrWhiteSpace(docHdr.IndInvoiceTxtxT2)) Then docHdr.IndInvoiceTxtxT2 = docParam.GetHeaderText2()
			If (Not String.IsNullOrWhiteSpace(docParam.GetFooterText1()) AndAlso String.IsNullOrWhiteSpace(docHdr.IndInvoiceTxtxB1)) Then docHdr.IndInvoiceTxtxB1 = docParam.GetFooterText1()
			If (Not String.IsNullOrWhiteSpace(docParam.GetFooterText2()) AndAlso String.IsNullOrWhiteSpace(docHdr.IndInvoiceTxtxB2)) Then docHdr.IndInvoiceTxtxB2 = docParam.GetFooterText2()
		End If
	End Sub

	''' <summary>
	''' Übernimmt Versand Infos von der Invoice Adresse in den Invoice Header.
	''' </summary>
	<Runtime.CompilerServices.Extension>
	Friend Sub TakeEMailFromInvAdress(ByVal docHdr As DocHdr)
		If (docHdr Is Nothing) Then Throw New ArgumentNullException(NameOf(docHdr))

		Dim invAdr As Address.Address = TryCast(docHdr.InvAddress, Address.Address)
		If (invAdr IsNot Nothing) Then
			' Unlike the text helpers, these two values are overwritten unconditionally, even when
			' the address holds empty values.
			docHdr.InvoiceDispatchMail = invAdr.BillingPathMail
			docHdr.InvoiceMailAdress = invAdr.InvMailAdresse
		End If
	End Sub

	''' <summary>
	''' Übernimmt default Werte vom Belegtyp.
	''' </summary>
	<Runtime.CompilerServices.Extension>
	Friend Sub TakeValuesFromDocType(ByVal docHdr As DocHdr)
		If (docHdr Is Nothing) Then Throw New ArgumentNullException(NameOf(docHdr))

		If (docHdr.DocType IsNot Nothing) Then
			' Settle is copied only when a DocType is set; otherwise the header keeps its current
			' value.
			docHdr.Settle = docHdr.DocType.Settle
		End If
	End Sub

	''' <summary>
	''' Übernimmt Zu- und Abschlag aus dem Belegparameter.
	''' </summary>
	<Runtime.CompilerServices.Extension>
	Friend Sub TakeAdditionsAndDeductions(ByVal docHdr As DocHdr, docParam As DocParam)
		If (docHdr Is Nothing) Then Throw New ArgumentNullException(NameOf(docHdr))
		If (docParam Is Nothing) Then Throw New ArgumentNullException(NameOf(docParam))

		' The deduction text is read from InvDeduction after the key is assigned; when no
		' deduction record is present, the previous text stays on the header.
		docHdr.InvDeductionKey = docParam.InvDeductionKey
		If (docHdr.InvDeduction IsNot Nothing) Then
			docHdr.InvDeductionText = docHdr.InvDeduction.DeductionTextD
		End If
		docHdr.InvAddKey = docParam.InvAdditionKey
		If (docHdr.InvAdd IsNot Nothing) Then
			docHdr.InvAddText = docHdr.InvAdd.AddTextD
		End If
	End Sub

	''' <summary>
	''' Update der Infos für Ausgabe der Dokumente im Doc sind in der IdentReport.
	''' </summary>
	<Runtime.CompilerServices.Extension>
	Friend Sub UpdateReportServerVariables(ByVal docHdr As DocHdr)
		' Publishes the current document key, document number and invoice run number as report
		' server variables, so reports run afterwards see this document.
		With docHdr.Manager.Application.ReportServer
			.Variables.Update(Ixtelix.ReportServer.Api.RptVariables.ActDocument, docHdr.Key)
			.Variables.Update(Ixtelix.ReportServer.Api.RptVariables.ActInvNumber, docHdr.DocNr)
			.Variables.Update(Ixtelix.ReportServer.Api.RptVariables.ActInvRunNumber, docHdr.InvoiceRunNbr)
		End With
	End Sub

	''' <summary>
	''' Speichert die aktuell verwendeten Belegnummern in die DocParam Tabelle. Es muss reloaded werden, da dort ja noch
	''' ein paar Nummern gelöscht werden, beispielsweise alle anderen Nummer ausser die Ident Nummer bei eine Duplikation.
	''' </summary>
	<System.Runtime.CompilerServices.Extension>
	Public Sub SaveCurrentUsedNumbers(ByVal docHdr As DocHdr)
		If (docHdr Is Nothing) Then Throw New ArgumentNullException(NameOf(docHdr))

		' Each number is stored under its own DocSearchBy kind, so document, invoice and
		' accounting numbers are tracked separately in DocParam.
		If (docHdr.DocParam IsNot Nothing) Then docHdr.DocParam.SaveCurrentUsedNumber(DocSearchBy.DocNbr, docHdr.DocNr)
		If (docHdr.DocParam IsNot Nothing) Then docHdr.DocParam.SaveCurrentUsedNumber(DocSearchBy.InvNbr, docHdr.InvNbr)
		If (docHdr.DocParam IsNot Nothing) Then docHdr.DocParam.SaveCurrentUsedNumber(DocSearchBy.AccNbr, docHdr.AccNbr)
	End Sub

	''' <summary>
	''' Überprüft ob die Nummern, welche hier verwendet werden, in der DocParam Tabelle noch immer vorhanden sind.
	''' </summary>
	<System.Runtime.CompilerServices.Extension>
	Public Sub CheckActualNumbers(ByVal DocHdr As DocHdr, Optional ByVal resetList As Boolean = False)
		If (docHdr Is Nothing) Then Throw New ArgumentNullException(NameOf(docHdr))

		' Does nothing when the header has no DocParam; resetList is passed through unchanged.
		If (docHdr.DocParam IsNot Nothing) Then docHdr.DocParam.CheckActualNumbers(resetList)
	End Sub

	<Runtime.CompilerServices.Extension>
	Friend Function RemoveInstallFeeCharged(ByVal docHdr As DocHdr) As Boolean
		If (docHdr Is Nothing) Then Throw New ArgumentNullException(NameOf(docHdr))

		' The filter matches object items by the header's number from GetNumber, with single
		' quotes doubled so a number containing a quote stays inside the string literal.
		Dim sql As String = "[IdentDocHdrNbr] = '" & Replace(GetNumber(docHdr), "'", "''") & "'"
		Using objectItems As New Parts.ObjectItems(docHdr.Manager.Application.PartsManager, sql, "")
			objectItems.Requery()
			' Each matched item loses its charged flag and its link to this document, and all
			' items are saved together; the result is the Save outcome. When nothing matches, the
			' function reports True.
			If (objectItems.Count > 0) Then
				For Each objectItem As Parts.ObjectItem In objectItems
					objectItem.IdentPriceCharged = False
					objectItem.IdentDocHdrNbr = Nothing
				Next
				Return (objectItems.Save(False))
			End If
		End Using
		Return (True)
	End Function

	<Runtime.CompilerServices.Extension>
	Friend Function ResetInvoicedCleaneds(ByVal docHdr As DocHdr) As Boolean
		If (docHdr Is Nothing) Then Throw New ArgumentNullException(NameOf(docHdr))

		' Same unlink pattern as RemoveInstallFeeCharged, applied to cleaning records whose
		' InvoiceNbr equals the header's number.
		Dim sql As String = "[InvoiceNbr] = '" & Replace(GetNumber(docHdr), "'", "''") & "'"
		Using cleaneds As New ContainersCleaning.Cleaneds(CType(docHdr.Manager.Application.ContainersCleaningManager, ContainersCleaning.ContainersCleaningManager), sql, "")
			cleaneds.Requery()
			If (cleaneds.Count > 0) Then
				For Each cleaned As ContainersCleaning.Cleaned In cleaneds
					' Run number, invoiced flag, invoice number and closed flag are all cleared so
					' the record counts as not yet invoiced.
					cleaned.InvoiceRunNbr = Nothing
					cleaned.Invoiced = False
					cleaned.InvoiceNbr = Nothing
					cleaned.Closed = False
				Next
				Return (cleaneds.Save(False))
			End If
		End Using
		Return (True)
	End Function

	<Runtime.CompilerServices.Extension>
	Friend Function ResetInvoicedWasteDatas(ByVal docHdr As DocHdr) As Boolean
		If (docHdr Is Nothing) Then Throw New ArgumentNullException(NameOf(docHdr))

		' Same reset as ResetInvoicedCleaneds, applied to waste data records in the balance
		' manager.
		Dim sql As String = "[InvoiceNbr] = '" & Replace(GetNumber(docHdr), "'", "''") & "'"
		Using wasteDatas As New Balance.WasteDatas(docHdr.Manager.Application.BalanceManager, sql, "")
			wasteDatas.Requery()
			If (wasteDatas.Count > 0) Then
				For Each wasteData As Balance.WasteData In wasteDatas
					wasteData.InvoiceRunNbr = Nothing
					wasteData.Invoiced = False
					wasteData.InvoiceNbr = Nothing
					wasteData.Closed = False
				Next
				Return (wasteDatas.Save(False))
			End If
		End Using
		Return (True)
	End Function

#End Region

#Region "Private Calculation Methods"

	''' <summary>
	''' Module-level, so the flag is shared by every CalculateSum call in the process, not held per
	''' document.
	''' </summary>
	Private _calcInProgress As Boolean

	Friend Property CalcInProgress() As Boolean
		Get
			Return (_calcInProgress)
		End Get
		Set(value As Boolean)
			_calcInProgress = value
		End Set
	End Property

	<Runtime.CompilerServices.Extension>
	Friend Sub RecalculateEverything(ByVal docHdr As DocHdr)
		' Recalculates each line horizontally and saves it before summing, so CalculateSum reads
		' the updated line totals; the header is saved last.
		If (docHdr Is Nothing) Then Throw New ArgumentNullException(NameOf(docHdr))

		For Each docDtl As DocDetail In docHdr.DocDetails
			docDtl.CalculateHorizontal()
			docDtl.Save(False)
		Next
		CalculateSum(docHdr)
		docHdr.Save(False)
	End Sub

	<Runtime.CompilerServices.Extension>
	Friend Sub CalculateSum(ByVal docHdr As DocHdr)
		If (docHdr Is Nothing) Then Throw New ArgumentNullException(NameOf(docHdr))
		' A document being deleted loses its lines one by one; it has no sums to keep.
		If (docHdr.IsDeleted) Then Exit Sub

		' Vat Infos aufbereiten...
		Dim vatInfoList As Dictionary(Of Integer, VatInfo) = CreateVatList()

		' With no lines, the amounts are zeroed and the three VAT slots are cleared through the
		' default VatInfo values, so old VAT figures do not remain.
		If (docHdr.DocDetails.Count = 0) Then
			docHdr.AmountExcl = 0
			docHdr.AmountIncl = 0
			SetVatProps(docHdr, vatInfoList)
			Exit Sub
		End If

		' While a calculation runs, any further call skips the whole sum; the Finally clause
		' clears the flag even if an exception escapes.
		If Not (CalcInProgress) Then
			CalcInProgress = True
			Try
			Dim groupTotals As New Dictionary(Of Integer, Decimal)
			Dim groupTotalsUnits As New Dictionary(Of Integer, Decimal)
			Dim docTotals As New DocTotals
			Dim groupCount As Integer = 0
			Dim lastTotalNr As Integer = 0
			' Title lines open a nested group level and Total lines close one. Example: Title,
			' Article 100, Article 50, Total, Article 20. The Title raises groupCount to 1, both
			' articles add to levels 0 and 1 (150 each), the Total receives 150, resets level 1
			' and drops to 0, and the last article brings level 0 to 170.
			For Each docDtl As DocDetail In docHdr.DocDetails
				Select Case docDtl.LineType

					Case LineType.Article, LineType.ArticleManual, LineType.ObjectItem
						' Article-type lines are also merged into per-tax-code totals, which later
						' give the VAT slots.
						docTotals.AddUpdate(New DocTotal() With {.SumPartUnits = docDtl.PartUnits, .TaxCode = docDtl.VatCode, .TaxPct = docDtl.VatPct, .SumTaxAmount = docDtl.VatAmt, .SumRetailPrice = docDtl.RetailPriceTot})
						AddAmtToGroupTotal(groupTotals, groupCount, docDtl.RetailPriceTot)
						AddAmtToGroupTotal(groupTotalsUnits, groupCount, docDtl.PartUnits)

					Case LineType.Title
						groupCount += 1

					Case LineType.Total
						lastTotalNr += 1
						' A Total line with no open Title is left untouched and does not change
						' the counter.
						If (groupCount > 0) Then
							docDtl.RetailPriceTot = GetGroupTotal(groupTotals, groupCount)
							ResetGroupTotal(groupTotals, groupCount)
							' The units total is kept as Decimal in the dictionary and converted
							' to Single only when written back to the line.
							docDtl.PartUnits = CType(GetGroupTotal(groupTotalsUnits, groupCount), Single)
							ResetGroupTotal(groupTotalsUnits, groupCount)
							groupCount -= 1
						End If
				End Select
			Next
			' Level 0 is never reset, so it holds the sum of all article lines regardless of
			' titles and totals. If the document has no article lines, the dictionary stays
			' empty and AmountExcl is set to 0.
			docHdr.AmountExcl = If(groupTotals.Count > 0, groupTotals(0), Decimal.Zero)

			' The deduction runs before the addition; both base their percentages on AmountExcl as
			' set above and add their own entries to docTotals.
			CalcDeduction(docHdr, docTotals)
			CalcInvAdd(docHdr, docTotals)

			Dim vatInfoPos As Integer = 0
			' Only the first three tax-code totals, in the order they were first added, fill VAT
			' slots 1 to 3; the loop stops after the third.
			For Each docTot As DocTotal In docTotals
				Select Case vatInfoPos
					Case 0
						vatInfoList(1).Code = docTot.TaxCode
						vatInfoList(1).Pct = docTot.TaxPct
						vatInfoList(1).Amount = docTot.SumTaxAmount
						vatInfoList(1).AmountBase = docTot.SumRetailPrice
					Case 1
						vatInfoList(2).Code = docTot.TaxCode
						vatInfoList(2).Pct = docTot.TaxPct
						vatInfoList(2).Amount = docTot.SumTaxAmount
						vatInfoList(2).AmountBase = docTot.SumRetailPrice
					Case 2
						vatInfoList(3).Code = docTot.TaxCode
						vatInfoList(3).Pct = docTot.TaxPct
						vatInfoList(3).Amount = docTot.SumTaxAmount
						vatInfoList(3).AmountBase = docTot.SumRetailPrice
				End Select
				vatInfoPos += 1
				If (vatInfoPos > 2) Then Exit For
			Next

			docTotals.GetTotalVatAmt()
			docTotals.GetTotalAmt()

			SetVatProps(docHdr, vatInfoList)
			' AmountIncl is formed after SetVatProps, from the header's AmountExclTot and
			' VatTotal, and is rounded with SwissCommercialRound.
			docHdr.AmountIncl = (docHdr.AmountExclTot + docHdr.VatTotal).SwissCommercialRound()

			Finally
			CalcInProgress = False
			End Try
		End If
	End Sub

	''' <summary>
	''' Adds the amount to every level from 0 up to totNr, creating missing levels, so outer groups
	''' and the level-0 grand total include every nested line.
	''' </summary>
	Private Sub AddAmtToGroupTotal(ByVal groupTotals As Dictionary(Of Integer, Decimal), ByVal totNr As Integer, ByVal amount As Decimal)
		If (groupTotals Is Nothing) Then Throw New ArgumentNullException(NameOf(groupTotals))

		Try
			For groupTotalNr As Integer = 0 To totNr
				If Not (groupTotals.ContainsKey(groupTotalNr)) Then
					groupTotals.Add(groupTotalNr, amount)
				Else
					groupTotals(groupTotalNr) += amount
				End If
			Next
		Catch ex As Exception
			Throw
		End Try
	End Sub

	''' <summary>
	''' A level that was never created counts as 0.
	''' </summary>
	Private Function GetGroupTotal(ByVal groupTotals As Dictionary(Of Integer, Decimal), ByVal totNr As Integer) As Decimal
		If (groupTotals Is Nothing) Then Throw New ArgumentNullException(NameOf(groupTotals))

		Try
			If (groupTotals.ContainsKey(totNr)) Then
				Return (groupTotals(totNr))
			Else
				Return (0)
			End If
		Catch ex As Exception
			Throw
		End Try
	End Function

	''' <summary>
	''' Only the level's value is set to zero; the entry stays, so the next group at the same depth
	''' starts again from 0.
	''' </summary>
	Private Sub ResetGroupTotal(ByVal groupTotals As Dictionary(Of Integer, Decimal), ByVal totNr As Integer)
		If (groupTotals Is Nothing) Then Throw New ArgumentNullException(NameOf(groupTotals))

		If (groupTotals.ContainsKey(totNr)) Then
			groupTotals(totNr) = Decimal.Zero
		End If
	End Sub

	''' <summary>
	''' The tax comes from the header's own addition or deduction record when one is present,
	''' otherwise from the DocParam tax. Without either, the result carries no tax code and a 0
	''' percentage, so no VAT arises from it.
	''' </summary>
	Private Function GetDeductionAddTaxInfos(ByVal docHdr As DocHdr, isAdd As Boolean) As DocTotal
		If (docHdr Is Nothing) Then Throw New ArgumentNullException(NameOf(docHdr))

		Dim docTotal As DocTotal
		Dim tax As Tax = Nothing
		If (isAdd) Then
			If (docHdr.InvAdd Is Nothing) Then
				' InvAdd entries will primarily be taken from the (possibly newly 
				' assigned) DocParam Additions - only then will it be created manually based on 
				' the DocParam Additon Key! Since this won't be updated in the DocParam Table, we check this 
				' table accordingly!
				If (docHdr.DocParam IsNot Nothing AndAlso docHdr.DocParam.InvAddTax IsNot Nothing) Then
					tax = docHdr.DocParam.InvAddTax
				End If
			Else
				tax = docHdr.InvAdd.Tax
			End If
		Else
			If (docHdr.InvDeduction Is Nothing) Then
				' InvDeduction entries will primarily be taken from the (possibly newly 
				' assigned) DocParam Deductions - only then will it be created manually based on 
				' the DocParam Deducition Key! Since this won't be updated in the DocParam Table, we check this 
				' table accordingly!
				If (docHdr.DocParam IsNot Nothing AndAlso docHdr.DocParam.InvDeductionTax IsNot Nothing) Then
					tax = docHdr.DocParam.InvDeductionTax
				End If
			Else
				tax = docHdr.InvDeduction.Tax
			End If
		End If
		If (tax Is Nothing) Then
			docTotal = New DocTotal
		Else
			docTotal = New DocTotal() With {.TaxCode = tax.TaxCode, .TaxPct = tax.Pct}
		End If

		Return (docTotal)
	End Function

	Private Sub CalcDeduction(ByVal docHdr As DocHdr, ByVal docTotals As DocTotals)
		If (docHdr Is Nothing) Then Throw New ArgumentNullException(NameOf(docHdr))
		If (docTotals Is Nothing) Then Throw New ArgumentNullException(NameOf(docTotals))

		Dim docTotal As DocTotal = GetDeductionAddTaxInfos(docHdr, False)
		Dim deductionAmt As Decimal

		' Without a deduction key, a manually entered percentage drives the amount, e.g.
		' AmountExcl 200 at 5 gives 10 before SwissCommercialRound. A 0 percentage clears all
		' deduction fields and adds nothing to docTotals.
		If (docHdr.InvDeductionKey.GetValueOrDefault() = Guid.Empty) Then
			If (docHdr.InvDeductionPct = 0) Then
				docHdr.InvDeductionAmt = 0
				docHdr.InvDeductionPct = 0
				docHdr.InvDeductionVatCode = ""
				docHdr.InvDeductionVatAmt = 0
				Exit Sub
			End If
			deductionAmt = (docHdr.AmountExcl / 100 * CDec(docHdr.InvDeductionPct)).SwissCommercialRound()

		Else
			' A key whose record is not available clears the deduction the same way as having no
			' deduction at all.
			If (docHdr.InvDeduction Is Nothing) Then
				docHdr.InvDeductionAmt = 0
				docHdr.InvDeductionPct = 0
				docHdr.InvDeductionVatCode = ""
				docHdr.InvDeductionVatAmt = 0
				Exit Sub
			End If
			' DeductionType 1 treats DeductionAmt as a percentage. Any other type treats it as a
			' fixed amount and derives the percentage, e.g. 10 on AmountExcl 200 gives 5; a zero
			' AmountExcl yields 0 to avoid dividing by zero.
			If (docHdr.InvDeduction.DeductionType = 1) Then ' %
				docHdr.InvDeductionPct = docHdr.InvDeduction.DeductionAmt
				deductionAmt = (docHdr.AmountExcl / 100 * docHdr.InvDeduction.DeductionAmt).SwissCommercialRound()
			Else
				deductionAmt = docHdr.InvDeduction.DeductionAmt
				If (docHdr.AmountExcl = 0) Then
					docHdr.InvDeductionPct = 0
				Else
					docHdr.InvDeductionPct = (deductionAmt / docHdr.AmountExcl * 100)
				End If
			End If
		End If
		' The deduction enters the tax totals as negative price and negative VAT, e.g. 10 at 7.7
		' gives -0.77, while the header stores the amount and the VAT as positive values.
		docTotal.SumRetailPrice = deductionAmt * -1
		docTotal.SumTaxAmount = Math.Round(deductionAmt / 100 * CDec(docTotal.TaxPct), 2) * -1

		docHdr.InvDeductionAmt = deductionAmt
		docHdr.InvDeductionVatCode = docTotal.TaxCode
		docHdr.InvDeductionVatAmt = docTotal.SumTaxAmount * -1

		docTotals.AddUpdate(docTotal)
	End Sub

	Private Sub CalcInvAdd(ByVal docHdr As DocHdr, ByVal docTotals As DocTotals)
		If (docHdr Is Nothing) Then Throw New ArgumentNullException(NameOf(docHdr))
		If (docTotals Is Nothing) Then Throw New ArgumentNullException(NameOf(docTotals))

		Dim docTotal As DocTotal = GetDeductionAddTaxInfos(docHdr, True)
		Dim addAmt As Decimal

		' Mirrors CalcDeduction, but the addition keeps a positive sign in both the tax totals and
		' the header fields.
		If (docHdr.InvAddKey.GetValueOrDefault() = Guid.Empty) Then
			If (docHdr.InvAddPct = 0) Then
				docHdr.InvAddAmt = 0
				docHdr.InvAddPct = 0
				docHdr.InvAddVatCode = ""
				docHdr.InvAddVatAmt = 0
				Exit Sub
			End If
			addAmt = (docHdr.AmountExcl / 100 * CDec(docHdr.InvAddPct)).SwissCommercialRound()

		Else
			If (docHdr.InvAdd Is Nothing) Then
				docHdr.InvAddAmt = 0
				docHdr.InvAddPct = 0
				docHdr.InvAddVatCode = ""
				docHdr.InvAddVatAmt = 0
				Exit Sub
			End If
			' AddType 1 reads AddAmt as a percentage of AmountExcl; otherwise AddAmt is a fixed
			' amount and the percentage is derived from it, with 0 when AmountExcl is 0.
			If (docHdr.InvAdd.AddType = 1) Then ' %
				docHdr.InvAddPct = docHdr.InvAdd.AddAmt
				addAmt = (docHdr.AmountExcl / 100 * docHdr.InvAdd.AddAmt).SwissCommercialRound()
			Else
				addAmt = docHdr.InvAdd.AddAmt
				If (docHdr.AmountExcl = 0) Then
					docHdr.InvAddPct = 0
				Else
					docHdr.InvAddPct = (addAmt / docHdr.AmountExcl * 100)
				End If
			End If
		End If

		docTotal.SumRetailPrice = addAmt
		' The addition's VAT is its amount times the tax percentage, rounded to two decimals.
		docTotal.SumTaxAmount = Math.Round(docTotal.SumRetailPrice / 100 * CDec(docTotal.TaxPct), 2)

		docHdr.InvAddAmt = addAmt
		docHdr.InvAddVatCode = docTotal.TaxCode
		docHdr.InvAddVatAmt = docTotal.SumTaxAmount

		docTotals.AddUpdate(docTotal)
	End Sub

	''' <summary>
	''' Copies all three slots every time, so unused slots overwrite older header VAT data with an
	''' empty code and zeros.
	''' </summary>
	Private Sub SetVatProps(ByVal docHdr As DocHdr, ByVal vatInfoList As Dictionary(Of Integer, VatInfo))
		If (docHdr Is Nothing) Then Throw New ArgumentNullException(NameOf(docHdr))

		docHdr.VatCode1 = vatInfoList(1).Code
		docHdr.VatPct1 = vatInfoList(1).Pct
		docHdr.VatAmount1 = vatInfoList(1).Amount
		docHdr.VatAmount1Base = vatInfoList(1).AmountBase

		docHdr.VatCode2 = vatInfoList(2).Code
		docHdr.VatPct2 = vatInfoList(2).Pct
		docHdr.VatAmount2 = vatInfoList(2).Amount
		docHdr.VatAmount2Base = vatInfoList(2).AmountBase

		docHdr.VatCode3 = vatInfoList(3).Code
		docHdr.VatPct3 = vatInfoList(3).Pct
		docHdr.VatAmount3 = vatInfoList(3).Amount
		docHdr.VatAmount3Base = vatInfoList(3).AmountBase
	End Sub

	''' <summary>
	''' Keys 1 to 3 match the three VAT slot groups on the header; no other keys are used.
	''' </summary>
	Private Function CreateVatList() As Dictionary(Of Integer, VatInfo)
		Return (New Dictionary(Of Integer, VatInfo) From {
				{1, New VatInfo},
				{2, New VatInfo},
				{3, New VatInfo}})
	End Function


	Private Function GetTotalAmtExcl(ByVal docHdr As DocHdr) As Decimal
		If docHdr Is Nothing Then Throw New ArgumentNullException(NameOf(docHdr))

		' Sums line totals only for Article, ArticleManual and ObjectItem lines, as selected by
		' CalcLineTypes.
		Return ((From itm As DocDetail In docHdr.DocDetails Where CalcLineTypes(itm.LineType) Select itm.RetailPriceTot).Sum)
	End Function

	Private Function GetTotalVatAmt(ByVal docHdr As DocHdr) As Decimal
		If docHdr Is Nothing Then Throw New ArgumentNullException(NameOf(docHdr))

		' Sums line VAT over the same article-type lines as GetTotalAmtExcl.
		Return ((From itm As DocDetail In docHdr.DocDetails Where CalcLineTypes(itm.LineType) Select itm.VatAmt).Sum)
	End Function

	Private Function CalcLineTypes(ByVal lineType As LineType) As Boolean
		Select Case lineType
			Case LineType.Article, LineType.ArticleManual, LineType.ObjectItem
				Return (True)
		End Select
		Return (False)
	End Function

	''' <summary>
	''' The defaults set in the constructor are what clear a header VAT slot when no tax total fills
	''' it.
	''' </summary>
	Private Class VatInfo
		Public Sub New()
			Code = ""
			Pct = 0
			Amount = 0
			AmountBase = 0
		End Sub

		Public Property Code As String
		Public Property Pct As Single
		Public Property Amount As Decimal
		Public Property AmountBase As Decimal
	End Class

	''' <summary>
	''' One entry per tax code, holding running sums of tax, price and units for that code.
	''' </summary>
	Private Class DocTotal
		Public Property TaxCode As String
		Public Property TaxPct As Single
		Public Property SumTaxAmount As Decimal
		Public Property SumPartUnits As Single
		Public Property SumRetailPrice As Decimal
	End Class

	Private Class DocTotals
		Inherits Collection(Of DocTotal)

		''' <summary>
		''' Entries with a matching tax code are merged into the existing entry, so insertion order
		''' decides which VAT slot a code gets. The first object passed for a code is stored itself
		''' and later merges change it.
		''' </summary>
		Overloads Sub AddUpdate(ByVal docTot As DocTotal)
			If (docTot Is Nothing) Then Throw New ArgumentNullException(NameOf(docTot))

			Dim docTotal As DocTotal = FindByTaxCode(docTot.TaxCode)
			If (docTotal Is Nothing) Then
				Add(docTot)
			Else
				docTotal.SumTaxAmount += docTot.SumTaxAmount
				docTotal.SumRetailPrice += docTot.SumRetailPrice
				docTotal.SumPartUnits += docTot.SumPartUnits
			End If
		End Sub

		Public Function FindByTaxCode(taxCode As String) As DocTotal
			If (Me.Count = 0) Then Return (Nothing)

			' Tax codes are compared ignoring case under the current culture, so codes that differ
			' only in case share one total.
			Return ((From itm As DocTotal In Me Where String.Equals(itm.TaxCode, taxCode, StringComparison.CurrentCultureIgnoreCase)).FirstOrDefault)
		End Function

		Public Function GetTotalVatAmt() As Decimal
			If (Me.Count = 0) Then Return (0)
			Return ((From itm As DocTotal In Me Select itm.SumTaxAmount).Sum)
		End Function

		Public Function GetTotalAmt() As Decimal
			If (Me.Count = 0) Then Return (0)
			Return ((From itm As DocTotal In Me Select itm.SumRetailPrice).Sum)
		End Function

		Public Function GetTotalPartUnits() As Single
			If (Me.Count = 0) Then Return (0)
			Return ((From itm As DocTotal In Me Select itm.SumPartUnits).Sum)
		End Function
	End Class

#End Region

End Module
