Imports Api.Base
Imports Api.Financial
Imports Api.TechnicalData
Imports Api.Invoice
Imports Api.Parts
Imports Ixtelix.Windows.Tools
Imports Api.ContainersCleaning
Imports Api.Address
Imports Api.Balance
Imports Ixtelix.Tasks
Imports Ixtelix.EMailUtility
Imports Ixtelix.Core.Logging
Imports Api.Pricing
Imports Api.Common
Imports Gallanix.Dal
Imports Ixtelix.Data
Imports System.Reflection
Imports System.Windows.Media.Animation
Imports System.Runtime.CompilerServices


''' <summary>
''' Provides extension functions for the InvoiceRun(Manager) classes.
''' </summary>
Module InvoiceRunExtensions

    ''' <summary>
    ''' The module has no logger of its own and writes to the shared InvoiceRunManager log.
    ''' </summary>
    Private ReadOnly Property Log As DBLogger
        Get
            Return InvoiceRunManager.Log
        End Get
    End Property

#Region "PriceLists"

    ''' <summary>
    ''' Returns the active price lists of the given PLType that are valid on currentDate, or Nothing
    ''' when none qualify, with a trace or warning naming the reason.
    ''' </summary>
    <System.Runtime.CompilerServices.Extension()>
    Friend Function GetPriceLists(adr As Address.Address,
                                  plType As PLType,
                                  currentDate As Date) _
                                  As List(Of PriceList)
        If adr Is Nothing Then Throw New ArgumentNullException(NameOf(adr))
        ' Comparing a Date with Nothing tests for the default Date value, so an unset date is
        ' rejected here.
        If currentDate = Nothing Then Throw New ArgumentException(InvoiceGeneratorStrings.ArgExNoDate, NameOf(currentDate))

        ' All three miss cases return Nothing, never an empty list. The list overload of
        ' GetPriceListDet throws ArgumentNullException on Nothing, so callers must check the
        ' result before passing it on.
        If adr.AdrToPriceLists.Count = 0 Then
            'AdrToPriceList ist ein Muss!
            Log.TraceFormat(InvoiceGeneratorStrings.LogTraceNoPriceListsForAdrFound, adr)
            Return Nothing
        End If

        ' Where keeps the order of AdrToPriceLists, and that order carries through as the
        ' precedence used in GetPriceListDet. Only active entries whose list has the requested
        ' PLType are kept.
        Dim activePriceLists = (From itm In adr.AdrToPriceLists
                               Where itm.IsActive AndAlso
                                     itm.PriceList IsNot Nothing AndAlso
                                     TryCast(itm.PriceList, PriceList).IsOfPLType(plType)
                               Select TryCast(itm.PriceList, PriceList)).ToList

        If activePriceLists.Count = 0 Then
            Log.TraceFormat(InvoiceGeneratorStrings.LogWarningNoActivePriceListForAdrFound,
                            plType.GetPLTypeName, adr)
            Return Nothing
        End If

        'Zeitliche Filterung: current date muss in der Zeit validFrom .. validTo liegen
        Dim priceLists = (From itm In activePriceLists
                          Where (itm.ValidFrom <= currentDate) AndAlso
                                (itm.ValidTo >= currentDate)).ToList

        ' Both bounds are inclusive, so a list whose ValidTo equals currentDate still applies on
        ' that date.
        If priceLists IsNot Nothing AndAlso
           priceLists.Count > 0 Then
            Return priceLists
        Else
            Log.WarningFormat(InvoiceGeneratorStrings.LogWarningNoPriceListInDateRangeForAdrFound,
                              plType.GetPLTypeName, currentDate, adr)
            Return Nothing
        End If
    End Function

    ''' <summary>
    ''' Sucht aus den in der Aufstellung der Preislisten enthaltenen
    ''' Preislistendetails beginnend bei der niedrigsten Preislistenart
    ''' das für den übergebenen Record zugehorige Preislistendetail heraus. 
    ''' </summary>
    ''' <param name="priceLists">Alle für die Adresse in Frage kommenden
    ''' Preislisten.</param>
    ''' <param name="invGenRecord">Der InvGenRecord für den das
    ''' Preislistendetail gesucht werden soll.</param>
    ''' <param name="invoiceRunType">Der InvoiceRunType für den nun ein
    ''' Preislistendetail abgerufen werden soll.(Aufgrund der Preisliste
    ''' des Datentyps.)</param>
    ''' <returns>Wurde das passende Preislistendetail gefunden, so wird
    ''' dessen Instanz zurückgegeben, andernfalls Nothing.</returns>
    ''' <remarks>Wird gesucht...
    ''' <li>...nach der höchstwertingen (der kleinsten Nummer einer PLType-Konstante,
    ''' wenn sie vorhanden ist.</li>
    ''' <li>...nach dem ersten passenden Preislistendetail innerhalb der Preislisten
    ''' mit dieser PLType, also Type objekt, Menge oder Objektitem bins Abfallart.</li>
    ''' </remarks>
    <System.Runtime.CompilerServices.Extension()>
    Friend Function GetPriceListDet(priceLists As List(Of PriceList),
                                    invGenRecord As InvGenRecord,
                                    invoiceRunType As InvoiceRunType,
                                    priceListFrom As PriceListFrom) _
                                   As PriceListDet
        ' Runs the same null and date checks as the single-list overload, so bad input fails here
        ' before any list is searched.
        If priceLists Is Nothing Then Throw New ArgumentNullException(NameOf(priceLists))
        If invGenRecord Is Nothing Then Throw New ArgumentNullException(NameOf(invGenRecord))
        ' DetailDate is required because the detail searches filter each detail by its
        ' ValidFrom..ValidTo range.
        If invGenRecord.DetailDate = Nothing Then Throw New ArgumentException(InvoiceGeneratorStrings.ArgExNoDate, NameOf(invGenRecord) & "." & NameOf(invGenRecord.DetailDate))

        ' An empty list returns Nothing without logging.
        If priceLists.Count = 0 Then Return Nothing

        Dim foundDet As PriceListDet
        ' Precedence comes only from the order of priceLists, since nothing here sorts by PLType.
        ' The caller's order decides which list is tried first, and the first list that yields a
        ' detail wins.
        For Each currentPriceList In priceLists
            foundDet = GetPriceListDet(currentPriceList, invGenRecord, invoiceRunType, priceListFrom)
            If foundDet IsNot Nothing Then
                Return foundDet
            End If
        Next

        Return Nothing
    End Function

    ''' <summary>
    ''' Sucht ab einer bestimmten PriceListDet() aus aller PriceList.PriceListDets
    ''' die erste passende PriceListDet() heraus. Folgende Kriterien sind ausschlaggebend,
    ''' um eine passende PriceListDet() herauszufinden:<br/>
    ''' <list type="bullet">
    ''' <item>Die Menge in der PriceList.PriceListDets[].WeightFrom-WeightTo liegen, 
    ''' von  der die Abholmenge oder der ObjectItem.Volume ist (je nach PLType).</item>
    ''' <item>Bei einer PLType.ObjectItem müssen PriceList.PriceListDets[].ObjectItemKey 
    ''' und InvRecord.PartsManager.ObjectItem().Key oft passen, bei ObjType muss
    ''' die ObjectType-Key herhalten.</item>
    ''' </list>
    ''' <remarks>PL: PriceList, PLDet: (first) PriceListDet</remarks>
    ''' </summary>
    ''' <param name="priceList">Die Preisliste aus der PL-Dets gelesen werden sollen.</param>
    ''' <param name="invGenRecord">Der InvGenRecord()</param>
    ''' <param name="invoiceRunType">InvoiceRunType()</param>
    ''' <param name="priceListFrom">PriceListFroim()</param>
    ''' <returns>Entweder die passende PLDet() für den übergebenen Record oder
    ''' Nothing, wenn keine entsprechende gefunden worden ist.</returns>
    <System.Runtime.CompilerServices.Extension()>
    Friend Function GetPriceListDet(priceList As PriceList,
                                     invGenRecord As InvGenRecord,
                                     invoiceRunType As InvoiceRunType,
                                     priceListFrom As PriceListFrom) _
                                     As PriceListDet
        If priceList Is Nothing Then Throw New ArgumentNullException(NameOf(priceList))
        If invGenRecord Is Nothing Then Throw New ArgumentNullException(NameOf(invGenRecord))
        If invGenRecord.DetailDate = Nothing Then Throw New ArgumentException(InvoiceGeneratorStrings.ArgExNoDate, NameOf(invGenRecord) & "." & NameOf(invGenRecord.DetailDate))

        ' GetPriceListDets returns either Nothing or a non-empty list, and it has already logged
        ' why it found nothing.
        Dim invRecPlDets = GetPriceListDets(priceList, invGenRecord, priceListFrom)

        If invRecPlDets IsNot Nothing AndAlso
           invRecPlDets.Count > 0 Then

            Dim invRecPlDetsMulti As List(Of PriceListDet)
            ' Only disposal runs narrow by quantity. Number is converted to Single and must lie in
            ' WeightFrom..WeightTo, with both ends inclusive. With ranges 0..120 and 120..200, a
            ' Number of 120 matches both, which triggers the warning below, and the first detail
            ' wins.
            If invoiceRunType = InvoiceRunType.Trash Then
                invRecPlDetsMulti = (From itm In invRecPlDets
                                      Where itm.WeightFrom <= Convert.ToSingle(invGenRecord.[Number]) AndAlso
                                            itm.WeightTo >= Convert.ToSingle(invGenRecord.[Number])).ToList
            Else
                ' Other run types skip the quantity check and keep every detail that matched on
                ' key and date.
                invRecPlDetsMulti = invRecPlDets
            End If

            ' Several hits are logged but not rejected. The message names the object type, waste
            ' type or container item depending on PLType, and ObjObjItem or any other type falls
            ' to the last branch.
            If invRecPlDetsMulti.Count > 1 Then
                'Wird beim Laden der Preisliste überprüft!
                If priceList.PLType = PLType.ObjectType Then
                    Log.WarningFormat(InvoiceGeneratorStrings.LogWarningObjTypeInPriceListFoundMoreThanOnce,
                                      invGenRecord.ObjectItem.ObjectType,
                                      priceList.GetInfoText(True),
                                      GetPriceListFromText(priceListFrom),
                                      invGenRecord.LogAdrText)
                ElseIf priceList.PLType = PLType.WasteType Then
                    Log.WarningFormat(InvoiceGeneratorStrings.LogWarningWasteTypeInPriceListFoundMoreThanOnce,
                                      invGenRecord.WasteType,
                                      priceList.GetInfoText(True),
                                      GetPriceListFromText(priceListFrom),
                                      invGenRecord.LogAdrText)
                Else
                    'Normaler ObjItm, aus PL
                    Log.WarningFormat(InvoiceGeneratorStrings.LogWarningObjItemInPriceListFoundMoreThanOnce,
                                      invGenRecord.ObjectItem,
                                      priceList.GetInfoText(True),
                                      GetPriceListFromText(priceListFrom),
                                      invGenRecord.LogAdrText)
                End If
            End If

            ' Returns the first detail in PriceListDets order, even after a duplicate warning. If
            ' the weight filter left nothing, this yields Nothing with no log entry.
            Return invRecPlDetsMulti.FirstOrDefault
        Else
            Return Nothing
        End If
    End Function

    ''' <summary>
    ''' Diese Funktion ermittelt den Preis und Steuersatz auf Basis der 
    ''' Preislistendetails.
    ''' </summary>
    ''' <param name="priceListDet">Die Preisdetails, die verwendet
    ''' werden sollen, um die Preis- und Steuerdaten für die Rechnung
    ''' zu ermiteln.</param>
    ''' <param name="langCode">Die Sprache die überprüft
    ''' und falls vorhanden für den Rechnungstext genommen wird.</param>
    <System.Runtime.CompilerServices.Extension()>
    Friend Function GetPrice(priceListDet As PriceListDet,
                             langCode As String) As DocDetailsInfo
        If priceListDet Is Nothing Then Throw New ArgumentNullException(NameOf(priceListDet))

        Dim docDetInfo As New DocDetailsInfo

        ' Without a text code, Text stays at the DocDetailsInfo default.
        If priceListDet.TextCode IsNot Nothing Then
            docDetInfo.Text = DirectCast(priceListDet.TextCode, TextBlock).GetTBDescByLanguage(langCode)
        End If
        ' Only Price1 and Price1VAT are read for price and tax.
        docDetInfo.Price = priceListDet.Price1
        ' Tax is left unset when no VAT is stored.
        If priceListDet.Price1VAT IsNot Nothing Then
            docDetInfo.Tax = DirectCast(priceListDet.Price1VAT, Tax)
        End If

        'Ohne dies bleibt die WeightOne leer.
        docDetInfo.WeightOne = priceListDet.WeightOne

        Return docDetInfo
    End Function

#End Region


#Region "PriceListDets"
    ''' <summary>
    ''' Diese Funktion gibt eine Liste der PriceListDets zurück, die den Kriterien
    ''' des übergebenen InvGenRecords entsprechen.
    ''' </summary>
    ''' <param name="priceList">Die Preisliste, deren PriceListDets(), OHNE
    ''' Weitere Abhängigkeit vom Rec geprüft werden sollten.</param>
    ''' <param name="invGenRecord">Der InvordnerRecord der überprüft
    ''' werden soll.</param>
    ''' <returns>Eine List(Of PriceListDet) mit den passenden PriceListDets() oder
    ''' Nothing, wenn es keine passenden PriceListDets() gibt.</returns>
    <System.Runtime.CompilerServices.Extension()>
    Private Function GetPriceListDets(priceList As PriceList,
                                      invGenRecord As InvGenRecord,
                                      priceListFrom As PriceListFrom) _
                                     As List(Of PriceListDet)
        If priceList Is Nothing Then Throw New ArgumentNullException(NameOf(priceList))
        If invGenRecord Is Nothing Then Throw New ArgumentNullException(NameOf(invGenRecord))
        If invGenRecord.DetailDate = Nothing Then Throw New ArgumentException(InvoiceGeneratorStrings.ArgExNoDate, NameOf(invGenRecord) & "." & NameOf(invGenRecord.DetailDate))

        'Hier wird nur allgemein von einer speziellen PriceList
        'Dets () gesucht. Also anhand von PLType
        If priceList.PriceListDets.Count = 0 Then
            ' Logged as a warning only when priceListFrom holds the default enum value, otherwise
            ' as trace.
            Log.TraceOrWarningFormat(GetIsProtWarning(priceListFrom),
                                     InvoiceGeneratorStrings.LogWarningNoPriceListDetailsExists,
                                     priceList.GetInfoText(True),
                                     GetPriceListFromText(priceListFrom),
                                     invGenRecord.LogAdrText)
            Return Nothing
        End If

        ' A PLType not listed here falls through to Nothing without a log entry.
        Select Case priceList.PLType
            Case PLType.ObjectItem
                Return GetPriceListDetsByObjItm(priceList, invGenRecord, priceListFrom)
            Case PLType.ObjectType
                Return GetPriceListDetsByObjType(priceList, invGenRecord, priceListFrom)
            Case PLType.WasteType
                ' GetPriceListDetsByWasteType reads WasteType.Key without a check, so a record
                ' without a waste type must stop here. It returns Nothing without a log entry.
                If invGenRecord.WasteType Is Nothing Then Return Nothing
                Return GetPriceListDetsByWasteType(priceList, invGenRecord, priceListFrom)
        End Select
        Return Nothing
    End Function

    ''' <summary>
    ''' Searches in two passes so the log can tell apart a container item that is absent from the
    ''' list and one that is present but has no detail valid on DetailDate. Requires
    ''' invGenRecord.ObjectItem to be set, since its Key is read without a check.
    ''' </summary>
    <System.Runtime.CompilerServices.Extension()>
    Private Function GetPriceListDetsByObjItm(priceList As PriceList,
                                              invGenRecord As InvGenRecord,
                                              priceListFrom As PriceListFrom) _
                                             As List(Of PriceListDet)
        If priceList Is Nothing Then Throw New ArgumentNullException(NameOf(priceList))
        If invGenRecord Is Nothing Then Throw New ArgumentNullException(NameOf(invGenRecord))
        If invGenRecord.DetailDate = Nothing Then Throw New ArgumentException(InvoiceGeneratorStrings.ArgExNoDate, NameOf(invGenRecord) & "." & NameOf(invGenRecord.DetailDate))

        'Suchen, ob OI im der PLDets der jeweiligen PL
        If (From itm In priceList.PriceListDets
            Where itm.ObjectItemKey = invGenRecord.ObjectItem.Key).Count = 0 Then

            Log.TraceOrWarningFormat(GetIsProtWarning(priceListFrom),
                                     InvoiceGeneratorStrings.LogWarningObjItemInPriceListNotFound,
                                     invGenRecord.ObjectItem,
                                     priceList.GetInfoText(True),
                                     GetPriceListFromText(priceListFrom),
                                     invGenRecord.LogAdrText)
            'Nix passendes PLDet gefunden:
            'WICHTIG: nicht einen neuen PLDet anlegen!
            Return Nothing
        End If

        'Zeitliche permanente Filterung: current date muss in der Zeit validFrom .. validTo liegen.
        Dim activeRecPlDets = (From itm In priceList.PriceListDets
                                Where itm.ObjectItemKey = invGenRecord.ObjectItem.Key AndAlso
                                    (itm.ValidFrom <= invGenRecord.DetailDate AndAlso
                                    itm.ValidTo >= invGenRecord.DetailDate)).ToList

        ' The date bounds are inclusive, as for price lists. A key that exists only outside
        ' DetailDate gets its own message.
        If activeRecPlDets Is Nothing OrElse
           activeRecPlDets.Count = 0 Then
            'Es konnte keine passende zeitliche PriceListDet() gefunden werden.

            Log.TraceOrWarningFormat(GetIsProtWarning(priceListFrom),
                                     InvoiceGeneratorStrings.LogWarningObjItemPriceListDateRangeNotFound,
                                     invGenRecord.ObjectItem,
                                     priceList.GetInfoText(True),
                                     GetPriceListFromText(priceListFrom),
                                     invGenRecord.LogAdrText)
            Return Nothing
        Else
            Return activeRecPlDets
        End If
    End Function

    ''' <summary>
    ''' Uses the same two passes as the container item search, but keys on the ObjectTypeKey of the
    ''' record's container item, so every item of that type gets the same detail.
    ''' </summary>
    <System.Runtime.CompilerServices.Extension()>
    Private Function GetPriceListDetsByObjType(priceList As PriceList,
                                               invGenRecord As InvGenRecord,
                                               priceListFrom As PriceListFrom) _
                                              As List(Of PriceListDet)
        If priceList Is Nothing Then Throw New ArgumentNullException(NameOf(priceList))
        If invGenRecord Is Nothing Then Throw New ArgumentNullException(NameOf(invGenRecord))
        If invGenRecord.DetailDate = Nothing Then Throw New ArgumentException(InvoiceGeneratorStrings.ArgExNoDate, NameOf(invGenRecord) & "." & NameOf(invGenRecord.DetailDate))

        'Suchen, ob OT im der PLDets der jeweiligen PL
        If (From itm In priceList.PriceListDets
            Where itm.ObjectTypeKey = invGenRecord.ObjectItem.ObjectTypeKey).Count = 0 Then

            Log.TraceOrWarningFormat(GetIsProtWarning(priceListFrom),
                                     InvoiceGeneratorStrings.LogWarningObjTypeInPriceListNotFound,
                                     invGenRecord.ObjectItem.ObjectType,
                                     priceList.GetInfoText(True),
                                     GetPriceListFromText(priceListFrom),
                                     invGenRecord.LogAdrText)
            'Nix passendes PLDet gefunden:
            'WICHTIG: nicht einen neuen PLDet anlegen!
            Return Nothing
        End If

        'Zeitliche permanente Filterung: current date muss in der Zeit validFrom .. validTo liegen.
        Dim activeRecPlDets = (From itm In priceList.PriceListDets
                                Where itm.ObjectTypeKey = invGenRecord.ObjectItem.ObjectTypeKey AndAlso
                                    (itm.ValidFrom <= invGenRecord.DetailDate AndAlso
                                    itm.ValidTo >= invGenRecord.DetailDate)).ToList

        If activeRecPlDets Is Nothing OrElse
           activeRecPlDets.Count = 0 Then
            'Es konnte keine passende zeitliche PriceListDet() gefunden werden.

            Log.TraceOrWarningFormat(GetIsProtWarning(priceListFrom),
                                     InvoiceGeneratorStrings.LogWarningObjTypePriceListDateRangeNotFound,
                                     invGenRecord.ObjectItem.ObjectType,
                                     priceList.GetInfoText(True),
                                     GetPriceListFromText(priceListFrom),
                                     invGenRecord.LogAdrText)
            Return Nothing
        Else
            Return activeRecPlDets
        End If
    End Function

    ''' <summary>
    ''' Uses the same two passes, keyed on WasteType.Key. GetPriceListDets only calls this when
    ''' WasteType is set.
    ''' </summary>
    <System.Runtime.CompilerServices.Extension()>
    Private Function GetPriceListDetsByWasteType(priceList As PriceList,
                                                 invGenRecord As InvGenRecord,
                                                 priceListFrom As PriceListFrom) _
                                                As List(Of PriceListDet)
        If priceList Is Nothing Then Throw New ArgumentNullException(NameOf(priceList))
        If invGenRecord Is Nothing Then Throw New ArgumentNullException(NameOf(invGenRecord))
        If invGenRecord.DetailDate = Nothing Then Throw New ArgumentException(InvoiceGeneratorStrings.ArgExNoDate, NameOf(invGenRecord) & "." & NameOf(invGenRecord.DetailDate))

        'Suchen, ob WT im der PLDets der jeweiligen PL
        If (From itm In priceList.PriceListDets
            Where itm.WasteTypeKey = invGenRecord.WasteType.Key).Count = 0 Then
            'Keine PriceListDet() mit der invGenRecord.wasteType

            Log.TraceOrWarningFormat(GetIsProtWarning(priceListFrom),
                                     InvoiceGeneratorStrings.LogWarningWasteTypeInPriceListNotFound,
                                     invGenRecord.WasteType,
                                     priceList.GetInfoText(True),
                                     GetPriceListFromText(priceListFrom),
                                     invGenRecord.LogAdrText)
            'Nix passendes PLDet gefunden:
            'WICHTIG: nicht einen neuen PLDet anlegen!
            Return Nothing
        End If

        'Zeitliche permanente Filterung: current date muss in der Zeit validFrom .. validTo liegen.
        Dim activeRecPlDets = (From itm In priceList.PriceListDets
                                Where itm.WasteTypeKey = invGenRecord.WasteType.Key AndAlso
                                    (itm.ValidFrom <= invGenRecord.DetailDate AndAlso
                                    itm.ValidTo >= invGenRecord.DetailDate)).ToList

        If activeRecPlDets Is Nothing OrElse
           activeRecPlDets.Count = 0 Then
            'Es konnte keine passende zeitliche PriceListDet() gefunden werden.

            Log.TraceOrWarningFormat(GetIsProtWarning(priceListFrom),
                                     InvoiceGeneratorStrings.LogWarningWasteTypePriceListDateRangeNotFound,
                                     invGenRecord.WasteType,
                                     priceList.GetInfoText(True),
                                     GetPriceListFromText(priceListFrom),
                                     invGenRecord.LogAdrText)
            Return Nothing
        Else
            Return activeRecPlDets
        End If
    End Function

    ''' <summary>
    ''' The text is appended after the price list info in log messages, hence the leading space. An
    ''' unlisted value adds nothing.
    ''' </summary>
    <System.Runtime.CompilerServices.Extension()>
    Friend Function GetPriceListFromText(priceListFrom As PriceListFrom) As String
        Select Case priceListFrom
            Case PriceListFrom.DocParam
                Return " aus Fakturen / Dokumente Parameter"
            Case PriceListFrom.Address
                Return " aus Adresse"
            Case PriceListFrom.InvoiceAddress
                Return " aus Rechnungsadresse"
            Case Else
                Return ""
        End Select
    End Function

    ''' <summary>
    ''' Case Nothing on an enum matches its default (zero) value, so only that value yields True and
    ''' every other value yields False.
    ''' </summary>
    <System.Runtime.CompilerServices.Extension()>
    Friend Function GetIsProtWarning(priceListFrom As PriceListFrom) As Boolean
        Select Case priceListFrom
            Case Nothing
                Return True
            Case Else
                Return False
        End Select
    End Function
#End Region

#Region "DB-Updating"

    <System.Runtime.CompilerServices.Extension()>
    Friend Function SaveWithLogging(invGenSource As InvGenSource) As Boolean
        If invGenSource Is Nothing Then Throw New ArgumentNullException(NameOf(invGenSource))

        Log.Trace(InvoiceGeneratorStrings.LogTraceSaveProcessedData)
        ' A failed save throws instead of returning False, so a caller only ever receives True.
        If invGenSource.Save Then
            Log.Info(InvoiceGeneratorStrings.LogInfoSaveProcessedData)
            Return True
        Else
            Throw New InvalidOperationException(InvoiceGeneratorStrings.LogErrorSaveProcessedData)
        End If
    End Function

    <System.Runtime.CompilerServices.Extension()>
    Friend Function SaveWithLogging(invoiceRun As InvoiceRun) As Boolean
        If invoiceRun Is Nothing Then Throw New ArgumentNullException(NameOf(invoiceRun))

        Log.Trace(InvoiceGeneratorStrings.LogTraceSaveInvoiceRun)
        ' Same rule as the InvGenSource overload: returns True or throws.
        If DirectCast(invoiceRun, DataRowObject).Save(False) Then
            Log.Info(InvoiceGeneratorStrings.LogInfoSaveInvoiceRun)
            Return True
        Else
            Throw New InvalidOperationException(InvoiceGeneratorStrings.LogErrorSaveInvoiceRun)
        End If
    End Function
#End Region

#Region "Protocol"
    <System.Runtime.CompilerServices.Extension()>
    Friend Function GetAreaInfo(invRunMngr As InvoiceRunManager) As String
        If invRunMngr Is Nothing Then Throw New ArgumentNullException(NameOf(invRunMngr))

        Dim foundArea = invRunMngr.AdrManager.Areas.FindItem("AreaCode", invRunMngr.AreaCode)

        ' An unknown area code gives an empty string rather than Nothing. The waste type, address,
        ' tour and container item lookups below follow the same rule.
        If foundArea Is Nothing Then
            Return ""
        Else
            Return foundArea.ToString
        End If
    End Function
    <System.Runtime.CompilerServices.Extension()>
    Friend Function GetWasteTypeInfo(invRunMngr As InvoiceRunManager) As String
        If invRunMngr Is Nothing Then Throw New ArgumentNullException(NameOf(invRunMngr))

        Dim foundWasteType = invRunMngr.BalanceManager.WasteTypes.ItemByUk(invRunMngr.WasteTypeCode)
        If foundWasteType Is Nothing Then
            Return ""
        Else
            Return foundWasteType.ToString
        End If
    End Function

    <System.Runtime.CompilerServices.Extension()>
    Friend Function GetAdrInfo(invRunMngr As InvoiceRunManager) As String
        If invRunMngr Is Nothing Then Throw New ArgumentNullException(NameOf(invRunMngr))

        Dim adr = invRunMngr.AdrManager.Addresses.ItemByPk(invRunMngr.AdrKey)

        If adr Is Nothing Then
            Return ""
        Else
            Return adr.ToString
        End If
    End Function

    <System.Runtime.CompilerServices.Extension()>
    Friend Function GetTourInfo(invRunMngr As InvoiceRunManager) As String
        If invRunMngr Is Nothing Then Throw New ArgumentNullException(NameOf(invRunMngr))

        Dim foundTour = invRunMngr.ContManager.Tours.ItemByPk(invRunMngr.TourKey)

        If foundTour Is Nothing Then
            Return ""
        Else
            Return foundTour.ToString
        End If
    End Function

    <System.Runtime.CompilerServices.Extension()>
    Friend Function GetObjItemInfo(invRunMngr As InvoiceRunManager) As String
        If invRunMngr Is Nothing Then Throw New ArgumentNullException(NameOf(invRunMngr))

        Dim objItem = invRunMngr.PartsManager.ObjectItemsNld(True).ItemByPk(invRunMngr.ObjItemKey)

        If objItem Is Nothing Then
            Return ""
        Else
            Return objItem.ObjItemInfo
        End If
    End Function
#End Region

#Region "Rental"

    <System.Runtime.CompilerServices.Extension()>
    Friend Function GetDefUnit(docParam As DocParam,
                               invRunType As InvoiceRunType) As Unit
        If docParam Is Nothing Then Throw New ArgumentNullException(NameOf(docParam))

        ' A unit is returned only when the matching fee flag is on, otherwise the flow reaches the
        ' final Return Nothing. TryCast also gives Nothing when the stored unit is not a Unit.
        ' Rental and unknown run types throw instead.
        Select Case invRunType
            Case InvoiceRunType.Recyclable
                If docParam.RecycleFee Then
                    Return TryCast(docParam.RecycleFeeUnit, Unit)
                End If
            Case InvoiceRunType.Trash
                If docParam.WasteFee Then
                    Return TryCast(docParam.WasteFeeUnit, Unit)
                End If
            Case InvoiceRunType.Rent
                Throw New NotImplementedException("GetDefUnit für Miete noch nicht implementiert!")
            Case Else
                Throw New ArgumentException("Ubekannter InvoiceRunType.", NameOf(invRunType))
        End Select

        Return Nothing
    End Function

    ''' <summary>
    ''' Gibt die Standardeinheit für die Andockgebühr zurück.
    ''' </summary>
    <System.Runtime.CompilerServices.Extension()>
    Friend Function GetDefDockingUnit(docParam As DocParam,
                                      invRunType As InvoiceRunType) As Unit
        If docParam Is Nothing Then Throw New ArgumentNullException(NameOf(docParam))

        ' Unlike GetDefUnit, every run type other than Disposal returns Nothing without throwing.
        If invRunType = InvoiceRunType.Trash Then
            If docParam.DockingFee Then
                Return TryCast(docParam.DockFeeUnit, Unit)
            End If
        End If

        Return Nothing
    End Function


#End Region


#Region "Sonstiges"

    ''' <summary>
    ''' Diese Funktion prüft, ob sich im übergebenen Objekt (Adresse oder Rechnungsdaten)
    ''' eine Sprache hinterlegt ist und obe eine Sprechkürzel vorhanden ist, anhand dessen
    ''' eine Entscheidung getroffen werden kann, ob die Rechnung auf deutsch oder
    ''' englisch generiert werden sollte.<br/>
    ''' Wenn keine Sprache angegben ist wird deutsch=Standard verendet!
    ''' </summary>
    ''' <param name="adr">Die Adresse die die Rechnungsadresse
    ''' ist.</param>
    ''' <returns>Das Sprechkürzel (Code) aus LangCode oder F/D.</returns>
    <System.Runtime.CompilerServices.Extension()>
    Friend Function GetAdrLangCode(adr As Address.Address) As String
        ' A missing address gives Nothing, not the German default. Callers must handle that case
        ' separately from "D".
        If adr Is Nothing Then
            Return Nothing
        Else
            ' TryCast gives Nothing when Language is empty or is not a LangCode, and both cases
            ' lead to "D".
            Dim lc = TryCast(adr.Language, LangCode)
            If lc IsNot Nothing Then
                Return lc.Code
            Else
                'Standard = Deutsch
                Return "D"
            End If
        End If
    End Function

#End Region

End Module
