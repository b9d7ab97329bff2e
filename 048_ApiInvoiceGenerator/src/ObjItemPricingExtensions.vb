' Works out invoice line details for a container record, as a DocDetailsInfo or Nothing, in three
' kinds: installation fee, docking fee and the regular waste or recycling price. The public
' extensions take an InvGenRecord and the InvoiceRunManager that supplies the run type and
' DocParam. The docking and regular price lookups try price lists on the location address first,
' then on the invoice address, then the DocParam settings, and fill missing tax, unit or text from
' fallbacks. Address and DocParam lookups share one price-list-detail step that logs when nothing
' matches. Each method rethrows failures as InvalidOperationException wrapping the cause, so
' nested calls give chains of wrapped exceptions.
Imports Ixtelix.Core.Logging
Imports Ixtelix.Data
Imports Api.Address
Imports Api.Base
Imports Api.Financial
Imports Api.Parts
Imports Api.Pricing
Imports Api.TechnicalData

Friend Module ObjItemPricingExtensions

	''' <summary>
	''' Address manager cached at module level, so it is shared by every call. It is filled lazily
	''' by GetObjectItemPriceFromAdr from the first object item's application and is never reset
	''' afterwards.
	''' </summary>
	Private _AdrMngr As AddressManager

	''' <summary>
	''' Führt die übergebene Funktion auf dem UI-Befehlsthread aus.
	''' </summary>
	''' <remarks>
	''' Die Logik versucht, den Dispatcher des aktuellen Anwendungsobjekts zu ermitteln. Wenn kein Dispatcher gefunden
	''' wird <see langword="null"/> oder der Aufruf erfolgt bereits auf dem UI-Befehlsthread, wird die Funktion synchron und sofort
	''' ausgeführt. Andernfalls wird der Aufruf gemäß den Richtlinien für die Threadsicherheit von WPF an den Dispatcher-Thread
	''' des aktuellen <see cref="System.Windows.Application"/>-Objekts gesendet.
	''' </remarks>
	''' <typeparam name="TResult">
	''' Der Typ des zurückgegebenen Funktionsergebnisses.
	''' </typeparam>
	''' <param name="pricingFunction">
	''' Die Preisfindungsfunktion, die im Kontext des UI-Threads ausgeführt wird.
	''' </param>
	''' <returns>
	''' Gibt das von <see cref="Func{TResult}"/> zurückgegebene Ergebnis zurück.
	''' </returns>
	<System.Runtime.CompilerServices.Extension>
	Friend Function ExecutePricingOnApplicationDispatcher(Of TResult)(pricingFunction As Func(Of TResult)) As TResult

		If (pricingFunction Is Nothing) Then Throw New ArgumentNullException(NameOf(pricingFunction))

		' Application.Current is Nothing when no WPF application object exists, for example in a
		' non-UI host, and the null-conditional makes that the direct-call case. When Invoke is
		' used, the calling thread blocks until the function has run on the UI thread, and the
		' result comes back to the caller.
		Dim applicationDispatcher As System.Windows.Threading.Dispatcher = System.Windows.Application.Current?.Dispatcher

		If (applicationDispatcher Is Nothing OrElse applicationDispatcher.CheckAccess()) Then
			' Direct invocation if no dispatcher available or already on the correct thread
			Return pricingFunction()
		Else
			' Safely invoke on the UI dispatcher thread if different thread
			Return applicationDispatcher.Invoke(pricingFunction)
		End If

	End Function

	''' <summary>
	''' Shared logger owned by InvoiceRunManager, used by every method here for trace, warning and
	''' error output.
	''' </summary>
	Private ReadOnly Property Log As Api.TechnicalData.DBLogger
		Get
			Return InvoiceRunManager.Log
		End Get
	End Property

	Private ReadOnly Property AdrMngr As AddressManager
		Get
			Return _AdrMngr
		End Get
	End Property

	''' <summary>
	''' Builds the installation fee line in two layers. DocParam values are applied first, then
	''' object item values overwrite them wherever the item has its own pricing enabled and
	''' non-empty values. For example, with the big flag set, DocParam InstFeeBig 50 and item
	''' IdentPriceBig 0, the price stays 50; with IdentPriceBig 30, it becomes 30. Returns Nothing
	''' when the run does not charge installation fees or the item is marked as already charged.
	''' </summary>
	<Runtime.CompilerServices.Extension()>
	Friend Function GetInstallFee(ByVal invGenRecord As InvGenRecord, ByVal invRunMngr As InvoiceRunManager) As DocDetailsInfo

		Try

			If (invGenRecord Is Nothing) Then Throw New ArgumentNullException(NameOf(invGenRecord))
			If (invRunMngr Is Nothing) Then Throw New ArgumentNullException(NameOf(invRunMngr))
			If (invGenRecord.ObjectItem Is Nothing) Then Throw New ArgumentException(InvoiceGeneratorStrings.ArgExNoObjItemFound, NameOf(invGenRecord))

			If Not invRunMngr.DocParam.InstallationFee Then Return Nothing
			If (invGenRecord.ObjectItem.IdentPriceCharged) Then Return Nothing

			' The language code chooses which description text is taken from text blocks in both
			' layers.
			Dim adrLangCode As String = invGenRecord.InvoiceAdr.GetAdrLangCode()

			Dim docDetInfo As New DocDetailsInfo

			' The order matters: the object item call runs second so its text, tax and price win
			' over the DocParam defaults.
			TakeInstallFeeFromDocParam(docDetInfo, invRunMngr.DocParam, invGenRecord.ObjectItem.IdentBigSmall, adrLangCode)
			TakeInstallFeeFromObjItem(docDetInfo, invGenRecord.ObjectItem, adrLangCode)

			' A zero price is only logged, not rejected, so a zero-priced line is still returned
			' to the caller.
			If (docDetInfo.Price = Decimal.Zero) Then

				Log.ErrorFormat(InvoiceGeneratorStrings.LogErrorNoInstallFeeFound, invGenRecord.ObjectItem, invGenRecord.Location)

			End If

			If (invGenRecord.ObjectItem IsNot Nothing) Then docDetInfo.ObjItmStr = invGenRecord.ObjectItem.ToString

			Return docDetInfo

		Catch ex As Exception

			' The argument checks above run inside the Try, so a null argument also reaches the
			' caller as an InvalidOperationException whose inner exception is the
			' ArgumentNullException.
			Throw New InvalidOperationException("Fehler beim suchen der Montagegebühren für den Behälter.", ex)

		End Try

	End Function

	''' <summary>
	''' Applies item-specific installation pricing only when IdentPricing is set. Each value is
	''' overwritten only when present, and the price only when non-zero, so a missing value keeps
	''' whatever the DocParam layer already set. No unit is taken from the item.
	''' </summary>
	Private Sub TakeInstallFeeFromObjItem(ByVal docDetInfo As DocDetailsInfo, ByVal objectItem As ObjectItem, ByVal langCode As String)

		If (docDetInfo Is Nothing) Then Throw New ArgumentNullException(NameOf(docDetInfo))
		If (objectItem Is Nothing) Then Throw New ArgumentNullException(NameOf(objectItem))

		If Not objectItem.IdentPricing Then Return

		If (objectItem.IdentTextCode IsNot Nothing) Then

			docDetInfo.Text = CType(objectItem.IdentTextCode, TextBlock).GetTBDescByLanguage(langCode)

		End If

		If (objectItem.IdentTax IsNot Nothing) Then

			docDetInfo.Tax = CType(objectItem.IdentTax, Tax)

		End If

		' IdentBigSmall chooses between the big and small price, mirroring the isIdentBig choice
		' in the DocParam layer.
		If objectItem.IdentBigSmall Then

			If (objectItem.IdentPriceBig <> Decimal.Zero) Then

				docDetInfo.Price = objectItem.IdentPriceBig

			End If

		Else

			If (objectItem.IdentPriceSmall <> Decimal.Zero) Then

				docDetInfo.Price = objectItem.IdentPriceSmall

			End If

		End If

	End Sub

	''' <summary>
	''' Sets the base installation fee text, unit, tax and price from DocParam. A price of zero is
	''' skipped, leaving Price at its default, which GetInstallFee then logs as not found.
	''' </summary>
	Private Sub TakeInstallFeeFromDocParam(ByVal docDetInfo As DocDetailsInfo, ByVal docParam As DocParam, ByVal isIdentBig As Boolean, ByVal langCode As String)

		If (docDetInfo Is Nothing) Then Throw New ArgumentNullException(NameOf(docDetInfo))
		If (docParam Is Nothing) Then Throw New ArgumentNullException(NameOf(docParam))

		If (docParam.InstFeeTextCode IsNot Nothing) Then

			docDetInfo.Text = CType(docParam.InstFeeTextCode, TextBlock).GetTBDescByLanguage(langCode)

		End If

		If (docParam.InstFeeUnit IsNot Nothing) Then

			docDetInfo.Unit = CType(docParam.InstFeeUnit, Unit)

		End If

		If (docParam.InstFeeVAT IsNot Nothing) Then

			docDetInfo.Tax = CType(docParam.InstFeeVAT, Tax)

		End If

		If isIdentBig Then

			If (docParam.InstFeeBig <> Decimal.Zero) Then

				docDetInfo.Price = docParam.InstFeeBig

			End If

		Else

			If (docParam.InstFeeSmall <> Decimal.Zero) Then

				docDetInfo.Price = docParam.InstFeeSmall

			End If

		End If

	End Sub

	''' <summary>
	''' Resolves the docking fee in the order location address, invoice address, then DocParam; the
	''' first non-Nothing result wins. Results from an address are completed with DocParam's default
	''' tax and docking unit when they lack them. The DocParam result only gets the tax default
	''' here, because its unit is already filled inside GetDockingPriceFromDocParam. Can return
	''' Nothing when DocParam has no docking price.
	''' </summary>
	<Runtime.CompilerServices.Extension()>
	Friend Function GetDockingPrice(ByVal invGenRecord As InvGenRecord, ByVal invRunMngr As InvoiceRunManager) As DocDetailsInfo

		Try

			If (invGenRecord Is Nothing) Then Throw New ArgumentNullException(NameOf(invGenRecord))
			If (invRunMngr Is Nothing) Then Throw New ArgumentNullException(NameOf(invRunMngr))
			If (invGenRecord.ObjectItem Is Nothing) Then Throw New ArgumentException(InvoiceGeneratorStrings.ArgExNoObjItemFound, "invGenRecord.ObjectItem")

			Dim adrLangCode As String = invGenRecord.InvoiceAdr.GetAdrLangCode()

			Dim docDetInfo As DocDetailsInfo

			If (invGenRecord.Location IsNot Nothing) Then

				docDetInfo = GetObjectItemPriceFromAdr(invGenRecord, invGenRecord.Location, PLType.Docking, invRunMngr.InvoiceRunType, adrLangCode, PriceListFrom.Address)

				If (docDetInfo IsNot Nothing) Then

					' TryCast leaves Tax as Nothing if DefTax is of another type, whereas the
					' CType on the unit line throws, and that error ends up wrapped by the Catch.
					If (docDetInfo.Tax Is Nothing) AndAlso (invRunMngr.DocParam IsNot Nothing) Then docDetInfo.Tax = TryCast(invRunMngr.DocParam.DefTax, Tax)
					If (docDetInfo.Unit Is Nothing) AndAlso (invRunMngr.DocParam IsNot Nothing) Then docDetInfo.Unit = CType(invRunMngr.DocParam.DockFeeUnit, Unit)

					If (invGenRecord.ObjectItem IsNot Nothing) Then docDetInfo.ObjItmStr = invGenRecord.ObjectItem.ToString

					Return docDetInfo

				End If

			End If

			If (invGenRecord.InvoiceAdr IsNot Nothing) Then

				docDetInfo = GetObjectItemPriceFromAdr(invGenRecord, invGenRecord.InvoiceAdr, PLType.Docking, invRunMngr.InvoiceRunType, adrLangCode, PriceListFrom.InvoiceAddress)

				If (docDetInfo IsNot Nothing) Then

					If (docDetInfo.Tax Is Nothing) AndAlso (invRunMngr.DocParam IsNot Nothing) Then docDetInfo.Tax = TryCast(invRunMngr.DocParam.DefTax, Tax)
					If (docDetInfo.Unit Is Nothing) AndAlso (invRunMngr.DocParam IsNot Nothing) Then docDetInfo.Unit = CType(invRunMngr.DocParam.DockFeeUnit, Unit)

					If (invGenRecord.ObjectItem IsNot Nothing) Then docDetInfo.ObjItmStr = invGenRecord.ObjectItem.ToString

					Return docDetInfo

				End If

			End If

			' Reached only when neither address gave a price. A Nothing DocParam raises
			' ArgumentNullException inside this call, which ends up wrapped in two
			' InvalidOperationExceptions.
			docDetInfo = GetDockingPriceFromDocParam(invGenRecord, invRunMngr.DocParam, invRunMngr.InvoiceRunType, adrLangCode)

			If (docDetInfo IsNot Nothing) Then

				If (docDetInfo.Tax Is Nothing) AndAlso (invRunMngr.DocParam IsNot Nothing) Then docDetInfo.Tax = TryCast(invRunMngr.DocParam.DefTax, Tax)
				If (invGenRecord.ObjectItem IsNot Nothing) Then docDetInfo.ObjItmStr = invGenRecord.ObjectItem.ToString

			End If

			Return docDetInfo

		Catch ex As Exception

			Throw New InvalidOperationException("Fehler beim suchen der Andockgebühren für den Behälter.", ex)

		End Try

	End Function

	''' <summary>
	''' Docking fee from DocParam settings. Requires a set DetailDate, because price list details
	''' are chosen for the record's date.
	''' </summary>
	Private Function GetDockingPriceFromDocParam(ByVal invGenRecord As InvGenRecord, ByVal docParam As DocParam, ByVal invoiceRunType As InvoiceRunType, ByVal langCode As String) As DocDetailsInfo

		Try
			If (invGenRecord Is Nothing) Then Throw New ArgumentNullException(NameOf(invGenRecord))
			If (docParam Is Nothing) Then Throw New ArgumentNullException(NameOf(docParam))
			If (invGenRecord.ObjectItem Is Nothing) Then Throw New ArgumentException(InvoiceGeneratorStrings.ArgExNoObjItemFound, "invGenRecord.ObjectItem")
			If (invGenRecord.DetailDate = Date.MinValue) Then Throw New ArgumentException(InvoiceGeneratorStrings.ArgExNoDate, "invGenRecord.DetailDate")

			' When the docking fee is switched off, only a warning is logged and the method falls
			' through to Return Nothing.
			If docParam.DockingFee Then

				' DockingFeeStd means a fixed amount. Otherwise a price list is required, and
				' pricing by object size throws because it is not supported.
				If Not docParam.DockingFeeStd Then

					If (docParam.DockFeePriceList Is Nothing) Then

						Throw New InvalidOperationException(String.Format(InvoiceGeneratorStrings.InvOpExNoDockingPriceListFound, docParam))

					Else

						If docParam.DockFeeByObject Then

							Throw New InvalidOperationException("Preisfindung nach Grösse ist nicht implementiert.")

						Else

							Dim plist As PriceList = CType(docParam.DockFeePriceList, PriceList)
							Dim plistDet As PriceListDet = plist.GetPriceListDet(invGenRecord, invoiceRunType, PriceListFrom.DocParam)

							Dim docDetInfo As DocDetailsInfo = invGenRecord.ObjectItem.GetObjectItemPriceInPlistDet(plistDet, invGenRecord, langCode, PriceListFrom.DocParam)

							If (docDetInfo IsNot Nothing) Then

								' Price list values take precedence; DocParam unit and text only
								' fill gaps, and a blank or whitespace-only text counts as a gap.
								If (docDetInfo.Unit Is Nothing) Then docDetInfo.Unit = TryCast(docParam.DockFeeUnit, Unit)
								If String.IsNullOrWhiteSpace(docDetInfo.Text) AndAlso (docParam.DockFeeTextCode IsNot Nothing) Then docDetInfo.Text = CType(docParam.DockFeeTextCode, TextBlock).GetTBDescByLanguage(langCode)

							Else

								Log.ErrorFormat(InvoiceGeneratorStrings.LogErrorNoDockingFeeFound, invGenRecord.ObjectItem.ToString, invGenRecord.Number, plist.GetInfoText(True), GetPriceListFromText(PriceListFrom.DocParam))

							End If

							Return docDetInfo

						End If

					End If

				Else

					' The fixed amount is used as is, even when it is zero, and no tax is set
					' here; GetDockingPrice adds DocParam's default tax.
					Dim docDetInfo As New DocDetailsInfo

					docDetInfo.Price = docParam.DockingFeeStdAmt
					docDetInfo.Unit = TryCast(docParam.DockFeeUnit, Unit)
					If (docParam.DockFeeTextCode IsNot Nothing) Then docDetInfo.Text = CType(docParam.DockFeeTextCode, TextBlock).GetTBDescByLanguage(langCode)

					Return docDetInfo

				End If

			Else

				Log.Warning(InvoiceGeneratorStrings.LogWarningDockingPriceNotActivated)

			End If

		Catch ex As Exception

			Throw New InvalidOperationException("Fehler beim suchen der Andockgebühren für den Behälter.", ex)

		End Try

		Return Nothing

	End Function

	''' <summary>
	''' Regular container price for Trash or Recyclable runs; any other run type throws, and the
	''' exception is wrapped by the Catch. The precedence is: a price already set on the record
	''' (Price1), then the location address price lists, then the invoice address, then DocParam's
	''' price list, then the item's own ObjectPrice. Missing tax is taken from the item's ObjectTax.
	''' If all fail, an error is logged and Nothing is returned.
	''' </summary>
	<Runtime.CompilerServices.Extension()>
	Friend Function GetObjectItemPrice(ByVal invGenRecord As InvGenRecord, ByVal invRunMngr As InvoiceRunManager) As DocDetailsInfo

		Try
			If (invGenRecord Is Nothing) Then Throw New ArgumentNullException(NameOf(invGenRecord))
			If (invRunMngr Is Nothing) Then Throw New ArgumentNullException(NameOf(invRunMngr))
			If (invGenRecord.ObjectItem Is Nothing) Then Throw New ArgumentException(InvoiceGeneratorStrings.ArgExNoObjItemFound, NameOf(invGenRecord))

			Dim adrLangCode As String = invGenRecord.InvoiceAdr.GetAdrLangCode()

			Dim plType As PLType

			If (invRunMngr.InvoiceRunType = InvoiceRunType.Trash) Then

				plType = PLType.WasteType

			ElseIf (invRunMngr.InvoiceRunType = InvoiceRunType.Recyclable) Then

				plType = PLType.Recycling

			Else

				Throw New NotImplementedException("Miete ist nicht Implementiert.")

			End If

			' A non-zero Price1 skips all price list lookups. Its text comes from TextCode1 in the
			' invoice address language.
			If (invGenRecord.Price1 <> Decimal.Zero) Then

				Dim docDetInfo As New DocDetailsInfo
				docDetInfo.Price = invGenRecord.Price1

				If (invGenRecord.ObjectItem IsNot Nothing) Then docDetInfo.Tax = TryCast(invGenRecord.ObjectItem.ObjectTax, Tax)

				If (invGenRecord.TextCode1 IsNot Nothing) Then docDetInfo.Text = invGenRecord.TextCode1.GetTBDescByLanguage(adrLangCode)

				Return docDetInfo

			End If

			' If the price is not set on the InvGenRecord, the pricing has to be done. 

			' First look for the pricing in the location address.
			If (invGenRecord.Location IsNot Nothing) Then

				' PriceListFrom.Address labels the source in log messages and is passed on to the
				' price list detail lookup.
				Dim docDetInfo As DocDetailsInfo = GetObjectItemPriceFromAdr(invGenRecord, invGenRecord.Location, plType, invRunMngr.InvoiceRunType, adrLangCode, PriceListFrom.Address)

				If (docDetInfo IsNot Nothing) Then

					If (docDetInfo.Tax Is Nothing) AndAlso (invGenRecord.ObjectItem IsNot Nothing) Then docDetInfo.Tax = TryCast(invGenRecord.ObjectItem.ObjectTax, Tax)

					Return docDetInfo

				End If

			End If

			' Wenn ein Preis nicht gefunden wurde, wird als zweites die Rechnungsadresse abgerufen.

			If (invGenRecord.InvoiceAdr IsNot Nothing) Then

				Dim docDetInfo As DocDetailsInfo = GetObjectItemPriceFromAdr(invGenRecord, invGenRecord.InvoiceAdr, plType, invRunMngr.InvoiceRunType, adrLangCode, PriceListFrom.InvoiceAddress)

				If (docDetInfo IsNot Nothing) Then

					If (docDetInfo.Tax Is Nothing) AndAlso (invGenRecord.ObjectItem IsNot Nothing) Then docDetInfo.Tax = TryCast(invGenRecord.ObjectItem.ObjectTax, Tax)

					Return docDetInfo

				End If

			End If

			' A DocParam whose fee is not activated, or a price list with no matching detail,
			' yields Nothing here, and the search goes on to the item's own price.
			Dim docParamDetInfo As DocDetailsInfo = GetObjectItemPriceFromDocParam(invGenRecord, invRunMngr.DocParam, invRunMngr.InvoiceRunType, adrLangCode)

			If docParamDetInfo IsNot Nothing Then

				If (docParamDetInfo.Tax Is Nothing) AndAlso (invGenRecord.ObjectItem IsNot Nothing) Then docParamDetInfo.Tax = TryCast(invGenRecord.ObjectItem.ObjectTax, Tax)

				Return docParamDetInfo

			End If

			' ObjectPrice is used only when non-zero; a zero price counts as not set.
			If (invGenRecord.ObjectItem IsNot Nothing) AndAlso (invGenRecord.ObjectItem.ObjectPrice <> Decimal.Zero) Then

				Dim docDetInfo As New DocDetailsInfo With {
					.Price = invGenRecord.ObjectItem.ObjectPrice
				}

				docDetInfo.Tax = TryCast(invGenRecord.ObjectItem.ObjectTax, Tax)

				Return docDetInfo

			Else

				' The log text includes the location when there is one, to help find the record.
				If (invGenRecord.Location IsNot Nothing) Then

					Log.ErrorFormat(InvoiceGeneratorStrings.LogErrorObjItmPriceNotFoundWithLocation, invGenRecord.ObjectItem, invGenRecord.Location)

				Else

					Log.ErrorFormat(InvoiceGeneratorStrings.LogErrorObjItmPriceNotFound, invGenRecord.ObjectItem)

				End If

			End If

		Catch ex As Exception

			Throw New InvalidOperationException("Fehler beim suchen des Preises für den Behälter.", ex)

		End Try

		Return Nothing

	End Function

	''' <summary>
	''' Chooses DocParam's waste or recycling price list and unit according to the run type, then
	''' looks up the record's price in that list. A fee that is activated without a price list
	''' throws. Rent and unknown run types throw too.
	''' </summary>
	Private Function GetObjectItemPriceFromDocParam(ByVal invGenRecord As InvGenRecord, ByVal docParam As DocParam, ByVal invoiceRunType As InvoiceRunType, ByVal langCode As String) As DocDetailsInfo

		Try
			If (invGenRecord Is Nothing) Then Throw New ArgumentNullException(NameOf(invGenRecord))
			If (docParam Is Nothing) Then Throw New ArgumentNullException(NameOf(docParam))
			If (invGenRecord.ObjectItem Is Nothing) Then Throw New ArgumentException(InvoiceGeneratorStrings.ArgExNoObjItemFound, "invGenRecord.ObjectItem")
			If (invGenRecord.DetailDate = Date.MinValue) Then Throw New ArgumentException(InvoiceGeneratorStrings.ArgExNoDate, "invGenRecord.DetailDate")

			Dim plist As PriceList = Nothing
			Dim priceUnit As Unit = Nothing

			Select Case (invoiceRunType)

				Case InvoiceRunType.Recyclable

					If (docParam.RecycleFee) Then

						If Not (docParam.RecycleFeePriceList Is Nothing) Then

							plist = CType(docParam.RecycleFeePriceList, PriceList)

							priceUnit = TryCast(docParam.RecycleFeeUnit, Unit)

						Else

							Throw New InvalidOperationException(String.Format(InvoiceGeneratorStrings.InvOpExNoRecyclePriceListFound, docParam))

						End If

					Else

						Log.Warning(InvoiceGeneratorStrings.LogWarningRecyclePriceNotActivated)

					End If

				Case InvoiceRunType.Trash

					If (docParam.WasteFee) Then

						If Not (docParam.WasteFeePriceList Is Nothing) Then

							plist = CType(docParam.WasteFeePriceList, PriceList)

							priceUnit = TryCast(docParam.WasteFeeUnit, Unit)

						Else

							Throw New InvalidOperationException(String.Format(InvoiceGeneratorStrings.InvOpExNoWastePriceListFound, docParam))

						End If

					Else

						Log.Warning(InvoiceGeneratorStrings.LogWarningWastePriceNotActivated)

					End If

				Case InvoiceRunType.Rent

					Throw New NotImplementedException("GetPrice für Miete noch nicht implementiert.")

				Case Else

					Throw New InvalidOperationException("Unbekannter InvoiceType.")

			End Select

			' plist stays Nothing when the fee for this run type is not activated, since only a
			' warning was logged above.
			Dim plistDet As PriceListDet = plist.GetPriceListDet(invGenRecord, invoiceRunType, PriceListFrom.DocParam)

			Dim docDetInfo As DocDetailsInfo = invGenRecord.ObjectItem.GetObjectItemPriceInPlistDet(plistDet, invGenRecord, langCode, PriceListFrom.DocParam)

			' The DocParam unit is a fallback only; a unit from the price list is kept.
			If (docDetInfo IsNot Nothing) AndAlso (docDetInfo.Unit Is Nothing) Then docDetInfo.Unit = priceUnit

			Return docDetInfo

		Catch ex As Exception

			Throw New InvalidOperationException("Fehler beim suchen des Preises für den Behälter.", ex)

		End Try

	End Function

	''' <summary>
	''' Looks up the price in the price lists attached to an address for the given list type, valid
	''' on the record's DetailDate. Returns Nothing when the address has no such lists or none of
	''' them gives a price.
	''' </summary>
	Private Function GetObjectItemPriceFromAdr(ByVal invGenRecord As InvGenRecord, ByVal adr As Address.Address, ByVal plType As PLType, ByVal invoiceRunType As InvoiceRunType, ByVal langCode As String, ByVal priceListFrom As PriceListFrom) As DocDetailsInfo

		Try
			If (invGenRecord Is Nothing) Then Throw New ArgumentNullException(NameOf(invGenRecord))
			If (adr Is Nothing) Then Throw New ArgumentNullException(NameOf(adr))
			If (invGenRecord.ObjectItem Is Nothing) Then Throw New ArgumentException(InvoiceGeneratorStrings.ArgExNoObjItemFound, "invGenRecord.ObjectItem")
			If (invGenRecord.DetailDate = Date.MinValue) Then Throw New ArgumentException(InvoiceGeneratorStrings.ArgExNoDate, "invGenRecord.DetailDate")

			' First use of the module-level cache, which is reached through the item's manager and
			' application; after this the cached value is reused for all later records.
			If _AdrMngr Is Nothing Then _AdrMngr = TryCast(invGenRecord.ObjectItem.Manager.Application.AddressManager, AddressManager)

			If (AdrMngr Is Nothing) Then Throw New InvalidOperationException(InvoiceGeneratorStrings.InvOpExAddressManagerNotFound)

			Dim plists As List(Of PriceList) = adr.GetPriceLists(plType, invGenRecord.DetailDate)

			' A null or empty list counts as not found rather than as an error, so callers can
			' move on to the next source.
			If (plists IsNot Nothing) AndAlso (plists.Count > 0) Then

				Dim plistDet As PriceListDet = plists.GetPriceListDet(invGenRecord, invoiceRunType, priceListFrom)

				Return invGenRecord.ObjectItem.GetObjectItemPriceInPlistDet(plistDet, invGenRecord, langCode, priceListFrom)

			End If

		Catch ex As Exception

			Throw New InvalidOperationException("Fehler beim lesen der Preisinfos aus der Preisliste.", ex)

		End Try

		Return Nothing

	End Function

	''' <summary>
	''' Common last step of the address and DocParam paths. A Nothing detail returns Nothing without
	''' logging. Otherwise the detail's GetPrice gives the localised price line. When that is
	''' Nothing, the log entry is written as a trace or as a warning depending on GetIsProtWarning
	''' for the source, and it names the price list, the source and the record's address.
	''' </summary>
	<System.Runtime.CompilerServices.Extension()>
	Private Function GetObjectItemPriceInPlistDet(ByVal objectItem As ObjectItem, ByVal pListDet As PriceListDet, ByVal invGenRecord As InvGenRecord, ByVal langCode As String, ByVal priceListFrom As PriceListFrom) As DocDetailsInfo

		Try
			If (objectItem Is Nothing) Then Throw New ArgumentNullException(NameOf(objectItem))

			If (pListDet Is Nothing) Then

				Return Nothing

			End If

			Dim docDetInfo As DocDetailsInfo = pListDet.GetPrice(langCode)

			If (docDetInfo IsNot Nothing) Then

				Log.TraceFormat(InvoiceGeneratorStrings.LogTraceObjItemPriceFound, objectItem, docDetInfo.Price)

				Return docDetInfo

			Else

				Log.TraceOrWarningFormat(GetIsProtWarning(priceListFrom), InvoiceGeneratorStrings.LogWarningObjPriceNotFoundInPriceList, objectItem, pListDet.PriceList.GetInfoText(True), GetPriceListFromText(priceListFrom), invGenRecord.LogAdrText())

			End If

		Catch ex As Exception

			Throw New InvalidOperationException("Fehler beim lesen der Preisinfos aus der Preisliste.", ex)

		End Try

		Return Nothing

	End Function

	''' <summary>
	''' Price from the first linked part that is active and whose ActiveFrom..ActiveTill range
	''' includes currentDate, with both ends inclusive. A part whose range ends on currentDate still
	''' counts. Returns 0 when the item has no part links or none is valid. The result is converted
	''' from EndPriceExcl to Single.
	''' </summary>
	Private Function GetObjectItemPriceFromArticle(ByVal objectItem As ObjectItem, ByVal currentDate As Date) As Single

		Try

			If (objectItem Is Nothing) Then Throw New ArgumentNullException(NameOf(objectItem))

			' Keine OI-Preise vorhanden ... return 0
			If (objectItem.ObjectItemsToParts.Count = 0) Then

				Log.Info($"Für den Behälter ""{objectItem}"" sind keine Preise definiert.")

				Return 0

			Else

				Dim validObjItmToPart As List(Of ObjectItemsToPart) = objectItem.ObjectItemsToParts.Where(Function(itm) itm.Part IsNot Nothing AndAlso itm.Part.Active AndAlso itm.Part.ActiveFrom <= currentDate AndAlso itm.Part.ActiveTill >= currentDate).ToList()

				If validObjItmToPart.Count = 0 Then

					Log.Info("Keinen gültigen Artikel gefunden.")

					Return 0

				Else

					' FirstOrDefault takes the first valid link in the order of
					' ObjectItemsToParts; the Count check above ensures there is at least one.
					Return CType(validObjItmToPart.FirstOrDefault.Part.EndPriceExcl, Single)

				End If

			End If

		Catch ex As Exception

			Throw New InvalidOperationException("Fehler beim lesen der Artikel für einen Behälter.", ex)

		End Try

	End Function

End Module
