' Builds the lines of an invoice header and then either saves or discards the finished invoice.
' Each CreateDocDetail method appends one line to DocDetails: an article with its related parts, a
' dock fee, an install fee, a title, a total or an empty line. While a line is filled, its change
' notifications are off; it then runs CalculateHorizontal and EndEdit, and any failure is wrapped
' in an InvalidOperationException. TrySaveDocHdr totals the header and either saves it, on the
' application's dispatcher thread when one exists, or rolls back the marks on generation records
' and object items when the invoice stays below the minimum amount.
Imports Api.Financial
Imports Ixtelix.Windows.Tools
Imports Api.TechnicalData
Imports Ixtelix.Core.Logging
Imports Ixtelix.Data

Imports System.Windows.Threading

Friend Module DocHdrExtensions


#Region "Private Shared Property`s"


    ''' <summary>
    ''' Returns the run manager's shared logger, so traces from these extensions go to the same
    ''' logger as the rest of the invoice run.
    ''' </summary>
    Private ReadOnly Property Log As DBLogger
        Get
            Return InvoiceRunManager.Log
        End Get
    End Property

#End Region


#Region "Intern Shared Methods"


    ''' <summary>
    ''' Returns True only when the invoice reached the minimum amount and was saved. It returns
    ''' False for a null header or for an invoice below the minimum, and a failed save surfaces as
    ''' the exception from SaveWithLogging. On every path the Finally block disposes the header and
    ''' clears the manager's DocHdrsNld(True) list, so the header must not be used after this call.
    ''' </summary>
    <System.Runtime.CompilerServices.Extension()>
    Friend Function TrySaveDocHdr(curDocHdr As DocHdr, docParam As DocParam, invGenSource As InvGenSource, prevItm As InvGenRecord) As Boolean

        If curDocHdr Is Nothing Then
            Return False
        End If

        ' The sum is calculated before the minimum check because AmountIncl is the value compared
        ' with InvoiceMinAmount.
        Try

            ' Summe berechnen
            CalculateSum(curDocHdr)

            ' Prüfen, ob MindestRechnungsbetrag eingehalten wurde.
            If docParam.InvoiceMinAmount > 0 AndAlso curDocHdr.AmountIncl < docParam.InvoiceMinAmount Then

                ' Alle noch nicht markierten Einträge nun explizit markieren.
                Dim tmp = invGenSource.Where(Function(igr) igr.InvoiceNbr = GetNumber(curDocHdr)).ToList()
                ' Reached when, for example, InvoiceMinAmount is 50 and AmountIncl is 42.30; a
                ' minimum of 0 turns the check off. Each record carrying this invoice's number
                ' loses its run number, invoice number and invoiced flag, so a later run can pick
                ' it up again.
                For Each igr In tmp

                    ' An install fee marking already saved with this invoice's number is taken back.
                    If igr.ObjectItem IsNot Nothing AndAlso igr.ObjectItem.IdentDocHdrNbr = GetNumber(curDocHdr) Then
                        ' Undoes the IdentPriceCharged and IdentDocHdrNbr marks that
                        ' CreateDocDetailInstFee already saved, and saves again so the reset is
                        ' stored as well.
                        igr.ObjectItem.IdentPriceCharged = False
                        igr.ObjectItem.IdentDocHdrNbr = Nothing
                        igr.ObjectItem.Save()
                    End If
                    igr.InvoiceRunNbr = Nothing
                    igr.InvoiceNbr = Nothing
                    igr.Invoiced = False
                Next igr

                ' Discards the unsaved changes on the previous record's object item.
                If prevItm IsNot Nothing Then
                    prevItm.ObjectItem.Cancel()
                End If

                ' Change events are switched off before Cancel, so discarding the header's edits
                ' raises no change notifications.
                curDocHdr.RaiseChangeEvents = False
                curDocHdr.Cancel()

                Return False
            End If

            ' ---- Rechnung speichern ----
            If Not SaveWithLogging(curDocHdr) Then Return False

            ' Preis verrechnet Markierung speichern.
            If prevItm IsNot Nothing Then
                ' The previous record's object item is saved only after the invoice itself was
                ' saved; on the below-minimum path its pending changes are cancelled instead.
                prevItm.ObjectItem.Save()
            End If

            Return True

        Finally
            ' Runs on every path, including when SaveWithLogging throws. The cast to
            ' DataRowObject(Of InvoiceManager) reaches the header's manager, and the manager's
            ' DocHdrsNld(True) list is emptied once the header is disposed.
            curDocHdr.Dispose()
            CType(curDocHdr, DataRowObject(Of InvoiceManager)).Manager.DocHdrsNld(True).Clear()
            curDocHdr = Nothing
        End Try

    End Function

    ''' <summary>
    ''' Never returns False. A failed save throws InvalidOperationException with the invoice number
    ''' in its message, and the two traces bracket the save attempt.
    ''' </summary>
    <System.Runtime.CompilerServices.Extension()>
    Private Function SaveWithLogging(docHdr As DocHdr) As Boolean

        If docHdr Is Nothing Then
            Throw New ArgumentNullException(NameOf(docHdr))
        End If

        ' Debug-Text
        Log.TraceFormat(InvoiceGeneratorStrings.LogTraceSaveInvoice, GetNumber(docHdr))
        If SaveOnApplicationDispatcher(docHdr) Then
            Log.TraceFormat(InvoiceGeneratorStrings.LogInfoSaveInvoice, GetNumber(docHdr))
            Return True
        Else
            Throw New InvalidOperationException(String.Format(InvoiceGeneratorStrings.LogErrorSaveInvoice, GetNumber(docHdr)))
        End If

    End Function


    <System.Runtime.CompilerServices.Extension()>
    Private Function SaveOnApplicationDispatcher(docHdr As DocHdr) As Boolean

        ' Application.Current is Nothing outside a WPF application, and the null-conditional then
        ' leaves dispatcher as Nothing.
        Dim dispatcher As Dispatcher = System.Windows.Application.Current?.Dispatcher

        ' Saves directly when there is no dispatcher or when already on its thread. Otherwise
        ' Invoke runs the save on the dispatcher's thread and blocks the caller until the Boolean
        ' comes back.
        If dispatcher Is Nothing OrElse dispatcher.CheckAccess Then
            Return docHdr.Save(False)
        Else
            Return dispatcher.Invoke(Function() docHdr.Save(False))
        End If

    End Function

    ''' <summary>
    ''' Appends one article line for the record's object item, priced through GetObjectItemPrice on
    ''' the application dispatcher, then adds its related-part lines. Every failure, including the
    ''' null checks, is rethrown as InvalidOperationException with the original as the inner
    ''' exception. In that case the list's change notifications stay switched off.
    ''' </summary>
    <System.Runtime.CompilerServices.Extension()>
    Friend Function CreateDocDetail(docHdr As DocHdr,
                                    invRunMngr As InvoiceRunManager,
                                    invGenRecord As InvGenRecord) As Boolean

        Dim result As Boolean

        Try

            If docHdr Is Nothing Then
                Throw New ArgumentNullException(NameOf(docHdr))
            End If

            If invRunMngr Is Nothing Then
                Throw New ArgumentNullException(NameOf(invRunMngr))
            End If

            If invGenRecord Is Nothing Then
                Throw New ArgumentNullException(NameOf(invGenRecord))
            End If

            ' Benachrichtigung ausschalten, um die Ausführung zu beschleunigen.
            docHdr.DocDetails.RaiseListChangedEvents = False
            Log.Trace(InvoiceGeneratorStrings.LogCreateDocDetailObjItm)

            ' Eine Dokumentenposition abfüllen.
            Dim newItem As DocDetail = docHdr.DocDetails.AddNew

            With newItem

                ' Änderungsbenachrichtigung für schnelle Ausführung deaktivieren.
                .RaiseChangeEvents = False

                .LineType = Api.Invoice.LineType.Article
                ' A record without an ObjectItem fails here, and the failure surfaces as the
                ' wrapped InvalidOperationException.
                .ObjectItemKey = invGenRecord.ObjectItem.Key
                ' Info aus dem ObjectItem übernehmen, wenn vorhanden
                .TakeObjectItemInfos()

                ' Preis über einen Artikel aus Preis ermitteln
                Dim docInfo = ObjItemPricingExtensions.ExecutePricingOnApplicationDispatcher(Function() ObjItemPricingExtensions.GetObjectItemPrice(invGenRecord, invRunMngr))

                ' Without price info, only the record's quantity is set. Name, unit, VAT code and
                ' retail price stay as TakeObjectItemInfos left them.
                If docInfo IsNot Nothing Then

                    If Not String.IsNullOrWhiteSpace(docInfo.Text) Then
                        .PartName = CheckRtfText(docInfo.Text)
                    End If

                    ' Unit precedence is the priced unit first, then the run type's default unit
                    ' from GetDefUnit. If neither exists, only an error is logged and the line is
                    ' still created.
                    If docInfo.Unit IsNot Nothing Then
                        .UnitCode = docInfo.Unit.UCode
                    Else
                        ' Standardeinheit abfüllen.
                        Dim unit = InvoiceRunExtensions.GetDefUnit(invRunMngr.DocParam, invRunMngr.InvoiceRunType)

                        If unit IsNot Nothing Then
                            .UnitCode = unit.UCode
                        Else
                            ' Logging.
                            Log.ErrorFormat(InvoiceGeneratorStrings.LogUnitNotFound, invGenRecord.ObjectItem)
                        End If
                    End If

                    ' VAT precedence is the priced tax, then DocParam.DefTax with a warning.
                    ' Otherwise an error is logged and VatCode keeps its previous value.
                    If docInfo.Tax IsNot Nothing Then
                        .VatCode = docInfo.Tax.TaxCode
                    ElseIf invRunMngr.DocParam.DefTax IsNot Nothing Then
                        .VatCode = CType(invRunMngr.DocParam.DefTax, Tax).TaxCode
                        Log.WarningFormat(InvoiceGeneratorStrings.LogTaxNotFoundUseDefault, invGenRecord.ObjectItem, .VatCode, invRunMngr.DocParam)
                    Else
                        ' Logging.
                        Log.ErrorFormat(InvoiceGeneratorStrings.LogTaxNotFound, invGenRecord.ObjectItem)
                    End If

                    .RetailPrice = docInfo.Price

                    ' With WeightOne, the quantity is 0 whatever Number says. Otherwise Number,
                    ' say 12, becomes PartUnits 12 as a Single.
                    If docInfo.WeightOne Then
                        .PartUnits = 0
                    Else
                        .PartUnits = CType(invGenRecord.Number, Single)
                    End If
                Else
                    .PartUnits = CType(invGenRecord.Number, Single)
                End If

                .DetailDate = invGenRecord.DetailDate

                ' Horizontale Berechnungen durchführen
                .CalculateHorizontal()

                ' Beendet die Objektbearbeitung und akzeptiert alle Änderungen.
                .EndEdit()

                ' Änderungsbenachrichtigung wieder einschalten.
                .RaiseChangeEvents = True

            End With

            ' Weitere Zubehörartikel erstellen, falls dieser Funktion 
            ' vorhanden ist.
            AddRelatedParts(docHdr, newItem)

            ' Notifications on the line list come back on only here, after the related parts were
            ' added, so the whole batch of new lines is added without list events.
            Log.Trace(InvoiceGeneratorStrings.LogDocDetailCreatedSuccess)
            docHdr.DocDetails.RaiseListChangedEvents = True

            result = True

        Catch ex As Exception
            result = False
            Throw New InvalidOperationException(InvoiceGeneratorStrings.LogErrorCreateDocDetail, ex)
        End Try

        Return result

    End Function

    ''' <summary>
    ''' Related parts erstellen.
    ''' </summary>
    <System.Runtime.CompilerServices.Extension()>
    Friend Sub AddRelatedParts(header As DocHdr, newItem As Api.Invoice.DocDetail)

        If header Is Nothing Then
            Throw New ArgumentNullException(NameOf(header))
        End If

        If newItem Is Nothing Then
            Throw New ArgumentNullException(NameOf(newItem))
        End If

        ' Bei Bedarf die Related-Parts hinzufügen #47405
        If newItem.LineType = Api.Invoice.LineType.Article Then

            ' When ObjectItem is not an Api.Parts.ObjectItem, or lists no part links, no lines are
            ' added.
            Dim objectItem = TryCast(newItem.ObjectItem, Api.Parts.ObjectItem)

            If objectItem IsNot Nothing AndAlso objectItem.ObjectItemsToParts IsNot Nothing _
                AndAlso objectItem.ObjectItemsToParts.Any Then

                ' Ein neuer Eintrag je Zubehörteil erstellen.
                For Each objectItemsToPart In objectItem.ObjectItemsToParts

                    ' Links with a missing part are skipped rather than producing a line without a
                    ' part key.
                    If objectItemsToPart Is Nothing OrElse objectItemsToPart.Part Is Nothing Then
                        Continue For
                    End If

                    ' Each linked part adds one RelatedPart line carrying the article's object
                    ' item key and the part's key. TakePartInfos then fills the part's details
                    ' before the horizontal calculation.
                    With header.DocDetails.AddNew()

                        ' Benachrichtigung ausschalten, um die Ausführung zu beschleunigen.
                        .RaiseChangeEvents = False

                        ' Nicht abgerechneter Artikel auf Zusatzartikel definieren
                        .LineType = Api.Invoice.LineType.RelatedPart
                        .PartUnits = 0 'Gebindegrösse, wird später summiert.
                        .PartKey = objectItemsToPart.Part.Key
                        .ObjectItemKey = objectItem.Key
                        .TakePartInfos()
                        .CalculateHorizontal()

                        ' Beendet die Objektbearbeitung und akzeptiert alle Änderungen.
                        .EndEdit()

                        ' Änderungsbenachrichtigung wieder einschalten.
                        .RaiseChangeEvents = True

                    End With

                Next objectItemsToPart

            End If

        End If

    End Sub

    ''' <summary>
    ''' Dockfee anhand der Textinfos erstellen.
    ''' </summary>
    <System.Runtime.CompilerServices.Extension()>
    Friend Function CreateDocDetailDocking(docHdr As DocHdr,
                                           invRunMngr As InvoiceRunManager,
                                           docDetInfo As DocDetailsInfo) As Boolean

        ' Builds a manual line from prepared DocDetailsInfo instead of pricing an object item, and
        ' sets its account fields from the dock fee settings in DocParam.
        Dim result As Boolean

        Try

            If docHdr Is Nothing Then
                Throw New ArgumentNullException(NameOf(docHdr))
            End If

            If invRunMngr Is Nothing Then
                Throw New ArgumentNullException(NameOf(invRunMngr))
            End If

            If docDetInfo Is Nothing Then
                Throw New ArgumentNullException(NameOf(docDetInfo))
            End If

            ' Benachrichtigung ausschalten, um die Ausführung zu beschleunigen.
            docHdr.DocDetails.RaiseListChangedEvents = False
            Log.Trace(InvoiceGeneratorStrings.LogCreateDocDetailDocking)

            ' Eine Dokumentenposition abfüllen.
            Dim docDetail As DocDetail = docHdr.DocDetails.AddNew

            With docDetail

                ' Änderungsbenachrichtigung für schnelle Ausführung deaktivieren.
                .RaiseChangeEvents = False

                .LineType = Api.Invoice.LineType.Manual
                ' Infos des manuellen Artikels übernehmen
                .TakeArticleManualInfos()

                If Not String.IsNullOrWhiteSpace(docDetInfo.Text) Then
                    .PartName = CheckRtfText(docDetInfo.Text)
                End If

                .RetailPrice = docDetInfo.Price

                If docDetInfo.Unit IsNot Nothing Then
                    .UnitCode = docDetInfo.Unit.UCode
                Else
                    ' Dock fee lines fall back to the unit for manual parts, not the run-type
                    ' default unit used by article lines. A DefManPartUnit that is not a Base.Unit
                    ' counts as missing.
                    Dim unit = TryCast(invRunMngr.DocParam.DefManPartUnit, Base.Unit)

                    If unit IsNot Nothing Then
                        .UnitCode = unit.UCode
                    Else
                        ' Logging.
                        Log.ErrorFormat(InvoiceGeneratorStrings.LogUnitNotFoundDocking, docDetInfo.ObjItmStr)
                    End If
                End If

                If docDetInfo.Tax IsNot Nothing Then
                    .VatCode = docDetInfo.Tax.TaxCode
                ElseIf invRunMngr.DocParam.DefTax IsNot Nothing Then
                    .VatCode = CType(invRunMngr.DocParam.DefTax, Tax).TaxCode
                    Log.WarningFormat(InvoiceGeneratorStrings.LogTaxNotFoundUseDefaultDocking, .VatCode, invRunMngr.DocParam)
                Else
                    Log.ErrorFormat(InvoiceGeneratorStrings.LogTaxNotFoundDocking, docDetInfo.ObjItmStr)
                End If

                ' Amount becomes the quantity through Convert.ToSingle; for example, an Amount of
                ' 2.5 gives 2.5 units. The accounts are filled after the quantity and before
                ' CalculateHorizontal.
                .PartUnits = Convert.ToSingle(docDetInfo.Amount)

                ' Konten abfüllen
                TakeDockFeeAccNumbers(docDetail, invRunMngr.DocParam)

                ' Horizontale Berechnungen durchführen
                .CalculateHorizontal()

                ' Beendet die Objektbearbeitung und akzeptiert alle Änderungen.
                .EndEdit()

                ' Änderungsbenachrichtigung wieder einschalten.
                .RaiseChangeEvents = True

            End With

            Log.Trace(InvoiceGeneratorStrings.LogDocDetailCreatedSuccess)
            docHdr.DocDetails.RaiseListChangedEvents = True
            result = True

        Catch ex As Exception
            result = False
            Throw New InvalidOperationException(InvoiceGeneratorStrings.LogErrorCreateDocDetail, ex)
        End Try

        Return result

    End Function

    ''' <summary>
    ''' Konten für die Dockfee abfüllen.
    ''' </summary>
    <System.Runtime.CompilerServices.Extension()>
    Private Sub TakeDockFeeAccNumbers(docDetail As DocDetail, docParam As DocParam)

        If docDetail Is Nothing Then
            Throw New ArgumentNullException(NameOf(docDetail))
        End If

        If docParam Is Nothing Then
            Throw New ArgumentNullException(NameOf(docParam))
        End If
        ' Each of the three settings is applied on its own. A setting that is Nothing or not an
        ' Account leaves its field unchanged, so a partly configured DocParam still fills the
        ' rest. Cost and profit centers are also read as Account objects, and their AccNbr is
        ' stored.
        Dim account As Account

        account = TryCast(docParam.DockFeeIncomeAcc, Account)
        If account IsNot Nothing Then
            docDetail.IncAccount = account.AccNbr
        End If

        account = TryCast(docParam.DockFeeCostC, Account)
        If account IsNot Nothing Then
            docDetail.CostCenter = account.AccNbr
        End If

        account = TryCast(docParam.DockFeeProfC, Account)
        If account IsNot Nothing Then
            docDetail.ProfitCenter = account.AccNbr
        End If

    End Sub

    <System.Runtime.CompilerServices.Extension()>
    Friend Function CreateDocDetailInstFee(docHdr As DocHdr,
                                           invRunMngr As InvoiceRunManager,
                                           invGenRecord As InvGenRecord) As Boolean

        ' Adds one install fee article line and marks the object item as charged under this
        ' invoice's number. TrySaveDocHdr takes that mark back when the invoice stays under the
        ' minimum amount.
        Dim result As Boolean

        Try

            If docHdr Is Nothing Then
                Throw New ArgumentNullException(NameOf(docHdr))
            End If

            If invRunMngr Is Nothing Then
                Throw New ArgumentNullException(NameOf(invRunMngr))
            End If

            If invGenRecord Is Nothing Then
                Throw New ArgumentNullException(NameOf(invGenRecord))
            End If

            Dim docDetInfo = ObjItemPricingExtensions.ExecutePricingOnApplicationDispatcher(Function() ObjItemPricingExtensions.GetInstallFee(invGenRecord, invRunMngr))

            ' With no install fee to charge, returns False before touching DocDetails, and the
            ' object item stays unmarked.
            If docDetInfo Is Nothing Then Return result

            ' Benachrichtigung ausschalten, um die Ausführung zu beschleunigen.
            docHdr.DocDetails.RaiseListChangedEvents = False
            Log.Trace(InvoiceGeneratorStrings.LogCreateDocDetailInstFee)


            ' Eine Dokumentenposition abfüllen.
            Dim docDetail As DocDetail = docHdr.DocDetails.AddNew

            With docDetail

                ' Änderungsbenachrichtigung für schnelle Ausführung deaktivieren.
                .RaiseChangeEvents = False

                .LineType = Api.Invoice.LineType.Article
                .ObjectItemKey = invGenRecord.ObjectItem.Key
                ' Unlike CreateDocDetail, this line takes no object item infos, so the object
                ' number is copied directly.
                .ObjectNbr = invGenRecord.ObjectItem.ObjectIDMan

                If Not String.IsNullOrWhiteSpace(docDetInfo.Text) Then
                    .PartName = CheckRtfText(docDetInfo.Text)
                End If

                .RetailPrice = docDetInfo.Price

                If docDetInfo.Unit IsNot Nothing Then
                    .UnitCode = docDetInfo.Unit.UCode
                Else
                    ' Same manual-part unit fallback as dock fee lines.
                    Dim unit = TryCast(invRunMngr.DocParam.DefManPartUnit, Base.Unit)

                    If unit IsNot Nothing Then
                        .UnitCode = unit.UCode
                    Else
                        ' Logging.
                        Log.ErrorFormat(InvoiceGeneratorStrings.LogUnitNotFound, invGenRecord.ObjectItem)
                    End If
                End If

                If docDetInfo.Tax IsNot Nothing Then
                    .VatCode = docDetInfo.Tax.TaxCode
                ElseIf invRunMngr.DocParam.DefTax IsNot Nothing Then
                    .VatCode = CType(invRunMngr.DocParam.DefTax, Tax).TaxCode
                    Log.WarningFormat(InvoiceGeneratorStrings.LogTaxNotFoundUseDefaultInstallFee, .VatCode, invRunMngr.DocParam)
                Else
                    Log.ErrorFormat(InvoiceGeneratorStrings.LogTaxNotFoundInstallFee, invGenRecord.ObjectItem)
                End If

                ' Install Fee
                .PartUnits = 1

                ' Konten abfüllen
                TakeInstFeeAccNumbers(docDetail, invRunMngr.DocParam)

                ' Horizontale Berechnungen durchführen
                .CalculateHorizontal()

                ' Beendet die Objektbearbeitung und akzeptiert alle Änderungen.
                .EndEdit()

                ' Änderungsbenachrichtigung wieder einschalten.
                .RaiseChangeEvents = True

            End With

            ' The mark is saved immediately, before the invoice itself is saved. This is why the
            ' below-minimum branch of TrySaveDocHdr has to reset and save the object item again.
            invGenRecord.ObjectItem.IdentPriceCharged = True
            invGenRecord.ObjectItem.IdentDocHdrNbr = GetNumber(docHdr)
            invGenRecord.ObjectItem.Save()

            Log.Trace(InvoiceGeneratorStrings.LogDocDetailCreatedSuccess)
            docHdr.DocDetails.RaiseListChangedEvents = True
            result = True

        Catch ex As Exception
            result = False
            Throw New InvalidOperationException(InvoiceGeneratorStrings.LogErrorCreateDocDetail, ex)
        End Try

        Return result

    End Function


    <System.Runtime.CompilerServices.Extension()>
    Private Sub TakeInstFeeAccNumbers(docDetail As DocDetail, docParam As DocParam)

        If docDetail Is Nothing Then
            Throw New ArgumentNullException(NameOf(docDetail))
        End If

        If docParam Is Nothing Then
            Throw New ArgumentNullException(NameOf(docParam))
        End If
        ' Same rule as the dock fee accounts, but fed from the install fee settings.
        Dim account As Account

        account = TryCast(docParam.InstFeeIncomeAcc, Account)
        If account IsNot Nothing Then
            docDetail.IncAccount = account.AccNbr
        End If

        account = TryCast(docParam.InstFeeCostC, Account)
        If account IsNot Nothing Then
            docDetail.CostCenter = account.AccNbr
        End If

        account = TryCast(docParam.InstFeeProfC, Account)
        If account IsNot Nothing Then
            docDetail.ProfitCenter = account.AccNbr
        End If

    End Sub

    ''' <summary>
    ''' Eine neue Dokumentenzeile vom Typ Titel.
    ''' </summary>
    <System.Runtime.CompilerServices.Extension()>
    Friend Function CreateDocDetailTit(docHdr As DocHdr, titText As String) As Boolean

        Dim result As Boolean

        Try

            If docHdr Is Nothing Then
                Throw New ArgumentNullException(NameOf(docHdr))
            End If

            ' Benachrichtigung ausschalten, um die Ausführung zu beschleunigen.
            docHdr.DocDetails.RaiseListChangedEvents = False
            Log.Trace(InvoiceGeneratorStrings.LogCreateDocDetailTitle)

            ' Titel-Zeile abfüllen
            Dim docDetail As DocDetail = docHdr.DocDetails.AddNew

            With docDetail

                ' Änderungsbenachrichtigung für schnelle Ausführung deaktivieren.
                .RaiseChangeEvents = False

                .LineType = Api.Invoice.LineType.Title

                ' A blank title becomes the fixed text Titel, and every title goes through
                ' CheckRtfText in bold.
                If String.IsNullOrWhiteSpace(titText) Then
                    .PartName = CheckRtfText("Titel", True)
                Else
                    .PartName = CheckRtfText(titText, True)
                End If

                ' Horizontale Berechnungen durchführen
                .CalculateHorizontal()

                ' Beendet die Objektbearbeitung und akzeptiert alle Änderungen.
                .EndEdit()

                ' Änderungsbenachrichtigung wieder einschalten.
                .RaiseChangeEvents = True

            End With

            Log.Trace(InvoiceGeneratorStrings.LogDocDetailCreatedSuccess)
            docHdr.DocDetails.RaiseListChangedEvents = True
            result = True

        Catch ex As Exception
            result = False
            Throw New InvalidOperationException(InvoiceGeneratorStrings.LogErrorCreateDocDetail, ex)
        End Try

        Return result

    End Function

    ''' <summary>
    ''' Eine neue Dokumentenzeile vom Typ Total erstellen.
    ''' </summary>
    <System.Runtime.CompilerServices.Extension()>
    Friend Function CreateDocDetailTot(docHdr As DocHdr, totText As String) As Boolean

        Dim result As Boolean

        Try

            If docHdr Is Nothing Then
                Throw New ArgumentNullException(NameOf(docHdr))
            End If

            ' Benachrichtigung ausschalten, um die Ausführung zu beschleunigen.
            docHdr.DocDetails.RaiseListChangedEvents = False
            Log.Trace(InvoiceGeneratorStrings.LogCreateDocDetailTotal)

            ' Total-Zeile abfüllen
            Dim docDetail As DocDetail = docHdr.DocDetails.AddNew

            With docDetail

                ' Änderungsbenachrichtigung für schnelle Ausführung deaktivieren.
                .RaiseChangeEvents = False

                .LineType = Api.Invoice.LineType.Total
                ' A blank text gives Zwischensumme. Any other text is prefixed with "Total "
                ' unless it already starts with Total, checked case-sensitively: "Region Nord"
                ' becomes "Total Region Nord", while "Totalbetrag" stays unchanged.
                If String.IsNullOrWhiteSpace(totText) Then
                    .PartName = CheckRtfText("Zwischensumme", True)
                Else
                    If Not totText.StartsWith("Total") Then
                        totText = "Total " & totText
                    End If
                    .PartName = CheckRtfText(totText, True)
                End If

                ' Horizontale Berechnungen durchführen
                .CalculateHorizontal()

                ' Beendet die Objektbearbeitung und akzeptiert alle Änderungen.
                .EndEdit()

                ' Änderungsbenachrichtigung wieder einschalten.
                .RaiseChangeEvents = True

            End With

            Log.Trace(InvoiceGeneratorStrings.LogDocDetailCreatedSuccess)
            docHdr.DocDetails.RaiseListChangedEvents = True
            result = True

        Catch ex As Exception
            result = False
            Throw New InvalidOperationException(InvoiceGeneratorStrings.LogErrorCreateDocDetail, ex)
        End Try

        Return result

    End Function

    ''' <summary>
    ''' Eine neue leere Dokumentenzeile abfüllen.
    ''' </summary>
    <System.Runtime.CompilerServices.Extension()>
    Friend Function CreateDocDetailEmpty(docHdr As DocHdr) As Boolean

        Dim result As Boolean

        Try

            If docHdr Is Nothing Then
                Throw New ArgumentNullException(NameOf(docHdr))
            End If

            ' Benachrichtigung ausschalten, um die Ausführung zu beschleunigen.
            docHdr.DocDetails.RaiseListChangedEvents = False
            Log.Trace(InvoiceGeneratorStrings.LogCreateDocDetailEmpty)

            ' Leerzeile abfüllen
            Dim docDetail As DocDetail = docHdr.DocDetails.AddNew

            With docDetail

                ' Änderungsbenachrichtigung für schnelle Ausführung deaktivieren.
                .RaiseChangeEvents = False

                ' Only the line type is set. CalculateHorizontal and EndEdit still run, so the
                ' empty line is finished the same way as every other line type.
                .LineType = Api.Invoice.LineType.Empty
                ' Horizontale Berechnungen durchführen
                .CalculateHorizontal()

                ' Beendet die Objektbearbeitung und akzeptiert alle Änderungen.
                .EndEdit()

                ' Änderungsbenachrichtigung wieder einschalten.
                .RaiseChangeEvents = True

            End With

            Log.Trace(InvoiceGeneratorStrings.LogDocDetailCreatedSuccess)
            docHdr.DocDetails.RaiseListChangedEvents = True
            result = True

        Catch ex As Exception
            result = False
            Throw New InvalidOperationException(InvoiceGeneratorStrings.LogErrorCreateDocDetail, ex)
        End Try

        Return result

    End Function

    ''' <summary>
    ''' Prüfen ob Text schon im Rtf-Format und gegeben falls in Format
    ''' konvertieren.
    ''' </summary>
    <System.Runtime.CompilerServices.Extension()>
    Private Function CheckRtfText(text As String, Optional bold As Boolean = False) As String

        ' Kein Text, geht aber nicht.
        If String.IsNullOrWhiteSpace(text) Then
            Return ""
        End If

        ' Text ist bereits im Rtf-Format, also übernehmen.
        If text.IsRtfText Then
            ' RTF input is returned untouched, so the bold flag has no effect on text that is
            ' already formatted.
            Return text
        End If

        ' Text im Rtf-Format formatieren.
        Dim rtfText As String = text.ToRtfText()

        ' Format-Info holen
        Dim fontInfo As FontInfo = StringExtensions.DefaultFontSettings

        ' Only the weight is changed; all other formatting comes from DefaultFontSettings before
        ' RtfSetFormat applies it.
        If bold Then
            fontInfo.Weight = System.Windows.FontWeights.Bold
        End If

        ' Rtf-Text formatieren
        Return StringExtensions.RtfSetFormat(rtfText, fontInfo)

    End Function

#End Region


End Module
