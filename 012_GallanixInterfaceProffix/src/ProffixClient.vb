' Wraps one HttpClient around the server's REST endpoints for addresses (ADR), debtor bookings
' (DEB) and lookups (FIB, PRO). LoginAsync must succeed first: it puts the PxSessionId header on
' the shared client, and every later request relies on that header and on the shared cookie
' container. To post an invoice, PostInvoiceAsync builds a Booking from CreateBookingLines, which
' groups the invoice details through GetInvoiceDetailsForProffix. It then asks
' GetExistingBookingNrAsync whether the document number is already booked, and posts only if it is
' not. A conflict returns the unsent booking so the caller can pass it to UpdateSelectedBookings
' or DeleteSelectedBookings. For addresses, EnsureAddressExistsAsync calls AddressExistsAsync,
' which may call UpdateAddress, and falls back to CreateAddressAsync.
Imports System.Net
Imports System.Net.Http
Imports System.Net.Http.Headers
Imports System.Reflection
Imports System.Runtime.InteropServices
Imports System.Text
Imports System.Text.RegularExpressions
Imports Api.Address
Imports Api.Financial
Imports Api.Invoice
Imports Ixtelix.Core.Logging
Imports Ixtelix.Tasks
Imports Ixtelix.Windows.Controls.Core
Imports Newtonsoft.Json

''' <summary>
''' Each instance owns its HttpClient and handler, so dispose it once the caller is done with all
''' requests.
''' </summary>
Public Class ProffixClient
    Implements IDisposable

    ''' <summary>
    ''' Supplied by the caller and used only for output. It is never disposed here.
    ''' </summary>
    Private ReadOnly log As SimpleLogger
    ''' <summary>
    ''' A single client is shared by every method, so the session header added in LoginAsync and the
    ''' 60-second timeout apply to all requests.
    ''' </summary>
    Private ReadOnly _http As HttpClient
    ''' <summary>
    ''' Stored without trailing slashes so that paths such as "/ADR/Adresse" can be appended
    ''' directly.
    ''' </summary>
    Private ReadOnly _baseUrl As String

    ''' <summary>
    ''' Holds the last PxSessionId taken from a login response. Requests actually carry the copy
    ''' placed in DefaultRequestHeaders.
    ''' </summary>
    Private sessionId As String = "" ' nur intern
    Public Sub New(baseUrl As String, logger As SimpleLogger)
        Me.log = logger
        ' TrimEnd removes every trailing slash, so "server/api//" becomes "server/api".
        _baseUrl = baseUrl.TrimEnd("/"c)


        ' The handler keeps server cookies across calls in cookieJar and transparently
        ' decompresses gzip or deflate response bodies.
        Dim handler As New HttpClientHandler() With {
            .CookieContainer = cookieJar,
            .AutomaticDecompression = DecompressionMethods.GZip Or DecompressionMethods.Deflate
        }

        ' 2) HttpClient anlegen und Timeout setzen
        _http = New HttpClient(handler) With {
            .Timeout = TimeSpan.FromSeconds(60)
        }

    End Sub
    ''' <summary>
    ''' VB runs instance field initializers before the constructor body, so this container already
    ''' exists when the handler above is created, even though it is declared after the constructor.
    ''' </summary>
    Private ReadOnly cookieJar As New Net.CookieContainer()

    ''' <summary>
    ''' Turns an invoice into one debit line for the debtor plus one counter line per detail group.
    ''' Both use CHF at rate 1, so the SW and FW amounts are always equal. The lines are not
    ''' balanced here; PostInvoiceAsync balances them afterwards.
    ''' </summary>
    Private Function CreateBookingLines(invoice As DocHdr, deptorAccount As String, bookingType As String) As List(Of BookingLine)

        If invoice Is Nothing Then

            Throw New ArgumentNullException(NameOf(invoice))
        End If

        ' A whitespace-only account is rejected too, because the debit line cannot be booked
        ' without a debtor account.
        If String.IsNullOrWhiteSpace(deptorAccount) Then

            Throw New ArgumentNullException(NameOf(deptorAccount))
        End If

        log.Trace("Creating Booking Lines")

        ' Order matters for readers of the result: the debit line always comes first, followed by
        ' the group lines in the order GetInvoiceDetailsForProffix returns them.
        Dim bookingLines As New List(Of BookingLine)

        'gets the BucText for the whole invoice
        Dim combinedBucText = Gallanix.[Interface].Core.Helpers.GetBucText(invoice, 120, True)

        'group the InvoiceDetails
        Dim roundedDetails = GetInvoiceDetailsForProffix(invoice)
        ' The groups are the item groups first, then an add-on group and a deduction group when
        ' those amounts are non-zero.
        log.Trace($"Processed {roundedDetails.Count} invoice detail groups")

        ' Determine the transaction type based on the booking type
        Dim transactionType As String
        ' Only the exact string "Gutschrift" selects DGU. Any other value, including Nothing,
        ' books as DRG.
        If bookingType = "Gutschrift" Then
            transactionType = "DGU"
        Else
            transactionType = "DRG"
        End If

        log.Trace($"Creating booking structure: 1 debit line (total inclusive: {invoice.AmountIncl}) + {roundedDetails.Count} credit lines")

        ' Add the single debit line with the total amount including tax taken from invoice
        Dim currentLine As BookingLine

        ' The debit line carries the whole invoice amount including tax, with no tax code and zero
        ' tax bookings. For example, AmountIncl 108.104 is booked as 108.10.
        currentLine = New BookingLine() With {
            .Buchungsart = New Buchungsart() With {.BuchungsartNr = transactionType},
            .SollKonto = New Konto() With {.KontoNr = deptorAccount},
            .HabenKonto = Nothing,
            .Waehrung = New Waehrung() With {.WaehrungNr = "CHF"},
            .Kurs = 1,
            .SteuerbuchungFW = 0,
            .SteuerbuchungSW = 0,
            .Betraege = {
            New Betraege() With {
                .BetragSW = Math.Round(invoice.AmountIncl, 2),
                .BetragFW = Math.Round(invoice.AmountIncl, 2),
                .Buchungstext = combinedBucText
            }
        }
        }
        log.Trace($"Buchunstext debit: {combinedBucText}")


        log.Trace($"Created DEBIT line: SollKonto=1100, Amount={invoice.AmountIncl} (total inclusive)")

        'BucText muss max 120 Zeichen lang sein

        If invoice.DocType.IsCredit Then
            ' For credit documents the debtor account moves from Soll to Haben. The amount keeps
            ' its sign, so only the side changes.
            currentLine.HabenKonto = currentLine.SollKonto
            currentLine.SollKonto = Nothing
        End If


        ' Added only after the possible swap, so the list always holds the final side assignment.
        bookingLines.Add(currentLine)


        'Add credit lines for each account in roundedDetails
        For Each detail In roundedDetails

            ' Each group becomes a Haben line for its income account, worth the group total
            ' including tax. For example, net 100.00 plus tax 8.10 gives BetragSW 108.10 and
            ' SteuerbuchungSW -8.10. CInt on TaxCode throws for non-numeric text, and
            ' PostInvoiceAsync reports that as a failed result.
            currentLine = New BookingLine() With {
            .Buchungsart = New Buchungsart() With {.BuchungsartNr = transactionType},
            .SollKonto = Nothing,
            .HabenKonto = New Konto() With {.KontoNr = detail.CreditAccount},
            .Waehrung = New Waehrung() With {.WaehrungNr = "CHF"},
            .Kurs = 1,
            .Betraege = {
            New Betraege() With {
                .BetragSW = Math.Round(detail.AmountIncl, 2),
                .BetragFW = Math.Round(detail.AmountIncl, 2),
                .Buchungstext = If(String.IsNullOrEmpty(detail.Text), combinedBucText, detail.Text)
            }
        },
            .Steuercode = If(String.IsNullOrEmpty(detail.TaxCode), Nothing, New Steuercode() With {.SteuercodeNr = CInt(detail.TaxCode)}),
            .SteuerbuchungSW = detail.TaxAmount * -1,
            .SteuerbuchungFW = detail.TaxAmount * -1
        }
            log.Trace($"Buchunstext credit: {combinedBucText}")

            log.Trace($"Created CREDIT line: HabenKonto={detail.CreditAccount}, Amount={detail.NetAmount}, TaxCode={detail.TaxCode}")

            ' This mirrors the debit-line swap: on credit documents the group lines move to Soll,
            ' so the two sides still oppose each other.
            If invoice.DocType.IsCredit Then
                currentLine.SollKonto = currentLine.HabenKonto
                currentLine.HabenKonto = Nothing
            End If

            bookingLines.Add(currentLine)

        Next


        log.Trace($"Total booking lines created: {bookingLines.Count}")

        ' Rounding differences between the debit total and the summed group lines are left in
        ' place here. They are settled later by AutoBalance in PostInvoiceAsync.
        Return bookingLines


    End Function

    ''' <summary>
    ''' Collapses invoice details into one InvoiceDetailGroup per VAT code, income account, cost
    ''' center and profit center combination, and appends the add-on and deduction amounts as their
    ''' own groups. Each amount is rounded to two decimals before it is summed.
    ''' </summary>
    Private Function GetInvoiceDetailsForProffix(docHdr As DocHdr) As List(Of InvoiceDetailGroup)
        If docHdr Is Nothing Then
            Throw New ArgumentNullException(NameOf(docHdr))
        End If

        Dim roundedDetails As New List(Of InvoiceDetailGroup)

        Try


            ' Details that share all four keys fall into one group. For example, two lines on
            ' account 3200 with the same VAT code and centers become a single group, while a third
            ' line with another cost center forms its own group.
            Dim groupedConsDetails = (From itm In docHdr.GetDetailsWithAmount()
                       Group itm By itm.VatCode, itm.IncAccount, itm.CostCenter, itm.ProfitCenter
                       Into itmGroup = Group Select itmGroup).ToList()

            For Each group In groupedConsDetails

                Dim itmCount = group.Count

                'take only groups with items in
                If itmCount > 0 Then

                    ' All items in a group share the grouping keys, so the first item stands for
                    ' the group. The tax code is derived from that first item through the helper.
                    Dim groupDetail As New InvoiceDetailGroup() With
                        {
                       .CreditAccount = group(0).IncAccount,
                       .TaxCode = Gallanix.[Interface].Core.Helpers.GetTaxCode(group(0)),
                       .CostCenter = group(0).CostCenter,
                       .ProfitCenter = group(0).ProfitCenter
                    }


                    'These will accumulate for the group
                    groupDetail.BaseAmount = 0
                    groupDetail.TaxAmount = 0
                    groupDetail.AmountIncl = 0
                    groupDetail.Text = ""

                    For Each dtl In group

                        ' Accumulate the Cons Netto Amount (excluding tax)
                        groupDetail.BaseAmount += Math.Round(dtl.RetailPriceTot, 2)
                        ' Rounding happens per item, not per sum. Math.Round uses banker's
                        ' rounding by default, so 10.005 becomes 10.00. Two items of 10.004 each
                        ' add up to 20.00 here, where rounding the sum would give 20.01.
                        groupDetail.TaxAmount += Math.Round(dtl.VatAmt, 2)
                        groupDetail.AmountIncl += Math.Round(dtl.RetailPriceTot, 2) + Math.Round(dtl.VatAmt, 2)

                    Next

                    'Net amount should match Haben & Soll amounts for booking
                    groupDetail.NetAmount = groupDetail.BaseAmount

                    roundedDetails.Add(groupDetail)

                End If

            Next


            ' The test is for any non-zero value, so a negative add-on is booked as well. It uses
            ' the same account and cost-center helpers as the deduction group, with the flag set
            ' to True.
            If docHdr.InvAddAmt <> 0 Then

                Dim groupDetailAdd As New InvoiceDetailGroup() With
                    {
                              .CreditAccount = GetDeductionAddCreditAcc(docHdr, True),
                              .TaxCode = Gallanix.[Interface].Core.Helpers.GetTaxCode(docHdr, True),
                              .CostCenter = GetDeductionAddCostCenter(docHdr),
                              .NetAmount = Math.Round(docHdr.InvAddAmt, 2),
                              .TaxAmount = Math.Round(docHdr.InvAddVatAmt, 2),
                              .AmountIncl = Math.Round(docHdr.InvAddAmt, 2) + Math.Round(docHdr.InvAddVatAmt, 2),
                              .Text = Gallanix.[Interface].Core.Helpers.CheckBucTextLength(If(docHdr.InvAddText, ""), 120)
                         }
                ' This group sets NetAmount directly and leaves BaseAmount and ProfitCenter unset.
                ' Its Text is cut to 120 characters; an empty text makes CreateBookingLines fall
                ' back to the combined invoice text.
                roundedDetails.Add(groupDetailAdd)

            End If


            ' Deduction amounts are taken with the sign stored on the document; this method does
            ' not flip them.
            If docHdr.InvDeductionAmt <> 0 Then


                Dim groupDetailDeduction As New InvoiceDetailGroup() With
                   {
                              .CreditAccount = GetDeductionAddCreditAcc(docHdr, False),
                              .TaxCode = Gallanix.[Interface].Core.Helpers.GetTaxCode(docHdr, False),
                              .CostCenter = GetDeductionAddCostCenter(docHdr),
                              .NetAmount = Math.Round(docHdr.InvDeductionAmt, 2),
                              .TaxAmount = Math.Round(docHdr.InvDeductionVatAmt, 2),
                              .AmountIncl = Math.Round(docHdr.InvDeductionAmt, 2) + Math.Round(docHdr.InvDeductionVatAmt, 2),
                              .Text = Gallanix.[Interface].Core.Helpers.CheckBucTextLength(If(docHdr.InvDeductionText, ""), 120)
                         }
                roundedDetails.Add(groupDetailDeduction)


            End If

        Catch ex As Exception

            ' The exception is rethrown unchanged. PostInvoiceAsync catches it and turns its
            ' message into a failed ApiResult.
            Throw
        End Try

        Return roundedDetails

    End Function

    ' ——————-———————————————— ADDRESS MANAGMENT Functions ——————————————
    Private Function GetCountryObject(countryFull As String) As LandClass
        ' Übergeben wird z.B. z.B. "LIECHTENSTEIN (FL)"

        If String.IsNullOrEmpty(countryFull) Then
            ' A missing country is treated as Switzerland.
            Return New LandClass() With {.LandNr = "CH"}
        End If

        ' Prüfen, ob es um die Schweiz geht
        If countryFull.ToUpper().Contains("SCHWEIZ") OrElse countryFull.ToUpper().Contains("SWITZERLAND") Then
            ' The check is case-insensitive through ToUpper and matches substrings, so "Schweiz
            ' (CH)" and "switzerland" both map to CH. Any other text, such as "LIECHTENSTEIN
            ' (FL)", returns an object with only Bezeichnung set and LandNr left as Nothing.
            Return New LandClass() With {.LandNr = "CH"}
        End If

        ' In allen anderen Fällen erzeugen wir ein LandClass-Objekt nur mit dem ausgeschriebenen Namen
        Return New LandClass() With {.Bezeichnung = countryFull}
    End Function


#Region "IDisposable Support"
    ''' <summary>
    ''' Guards against running the cleanup twice when Dispose is called repeatedly.
    ''' </summary>
    Private disposedValue As Boolean ' to detect redundant calls

    ' IDisposable
    Protected Overridable Sub Dispose(disposing As Boolean)
        If Not Me.disposedValue Then
            If disposing Then
                ' The client was built with the single-argument constructor, so disposing it also
                ' disposes the handler and therefore ends the session's connections.
                _http.Dispose()
            End If
            Me.disposedValue = True
        End If
    End Sub



    Public Sub Dispose() Implements IDisposable.Dispose
        ' Do not change this code.  Put cleanup code in Dispose(disposing As Boolean) above.
        Dispose(True)
        ' No finalizer is declared here; the call matters only if a derived class adds one.
        GC.SuppressFinalize(Me)
    End Sub
#End Region

    ' ——————-———————————————— DTOs ——————————————

    ''' <summary>
    ''' PROFFIX API result for operations
    ''' </summary>
    Public Class ApiResult
        ''' <summary>
        ''' False on any failure. ErrorMessage then holds either the HTTP status and body or an
        ''' exception message.
        ''' </summary>
        Public Property Success As Boolean
        Public Property Message As String = ""
        Public Property ErrorMessage As String = ""

        ' Conflict-Behandlung
        Public Property ConflictType As ConflictType = ConflictType.None
        ''' <summary>
        ''' Set only on a BookingExists conflict. It holds the fully built and balanced booking that
        ''' was not sent.
        ''' </summary>
        Public Property ConflictData As Booking = Nothing
    End Class

    Public Enum ConflictType

        None
        ''' <summary>
        ''' Set by PostInvoiceAsync and PostTestBookingAsync when the document number already has
        ''' bookings.
        ''' </summary>
        BookingExists ' Beleg bereits vorhanden

    End Enum
    Public Class InvoiceDetailGroup
        Public Property CreditAccount As String
        Public Property TaxCode As String
        Public Property CostCenter As String
        Public Property ProfitCenter As String
        ''' <summary>
        ''' Filled only for item groups. The add-on and deduction groups leave it at 0 and fill
        ''' NetAmount instead.
        ''' </summary>
        Public Property BaseAmount As Decimal 'Summe der Nettobeträge
        Public Property TaxAmount As Decimal
        ''' <summary>
        ''' Becomes the booking amount of the group line in CreateBookingLines, while TaxAmount is
        ''' booked negated as the tax part.
        ''' </summary>
        Public Property AmountIncl As Decimal
        Public Property NetAmount As Decimal

        ''' <summary>
        ''' When this is empty, the group line uses the combined invoice text instead.
        ''' </summary>
        Public Property Text As String
    End Class

    Public Class AddressResult
        Public Property Success As Boolean
        Public Property CustomerNumber As String
        ''' <summary>
        ''' On creation this equals the AutoAdressNbr that was sent. After an existing-address check
        ''' it is the number returned by AddressExistsAsync, and it stays 0 on failure.
        ''' </summary>
        Public Property ProffixAdressNr As Integer
        Public Property ErrorMessage As String = ""
        Public Property WasCreated As Boolean = False
    End Class

    ' ——————-———————————————— Account Management ——————————————

    ''' <summary>
    ''' Result für Account Management (GET/POST)
    ''' </summary>
    Public Class AccountResult
        Public Property Success As Boolean
        Public Property AccountNr As String
        Public Property ErrorMessage As String = ""
        Public Property WasCreated As Boolean = False ' true wenn Account neu erstellt wurde
        Public Property HasTaxCode As Boolean = False ' true wenn vordefinierter Tax Code vorhanden
    End Class

    '#### Login
    Public Class LoginResult
        Public Property Success As Boolean
        Public Property ErrorMessage As String = ""
    End Class

    ''' <summary>
    ''' Sends the whole serialized address as a PUT to its AdressNr, so AdressNr must be set. The
    ''' function returns True only on a 2xx status. A non-success status returns False without
    ''' logging; an exception is logged and also yields False.
    ''' </summary>
    Public Async Function UpdateAddress(newAddress As ProffixAddress) As Task(Of Boolean)


        Dim newAddressString As String = JsonConvert.SerializeObject(newAddress)

        Dim oStringContent As New StringContent(newAddressString, Encoding.UTF8, "application/json")
        Dim contentString = Await oStringContent.ReadAsStringAsync()
        ' Sende den Aufruf
        Dim response As HttpResponseMessage
        Try

            response = Await _http.PutAsync($"{_baseUrl}/ADR/Adresse/{newAddress.AdressNr}", oStringContent)
            Dim resultString = Await response.Content.ReadAsStringAsync()

            If response.IsSuccessStatusCode Then

                Return True
            End If

        Catch ex As Exception
            log.ErrorFormat($"Error in updating Address: {ex.Message}")

        End Try

        Return False
    End Function

    ''' <summary>
    ''' Processes the addresses one after another. Existing ones may be updated through
    ''' AddressExistsAsync, while missing ones are only logged and never created here. Errors are
    ''' absorbed inside AddressExistsAsync, so one bad address does not stop the loop.
    ''' </summary>
    Public Async Function UpdateAllAddresses(addrList As List(Of Address)) As Task
        For Each adress As Address In addrList
            log.InfoFormat($"Processing address {adress.AutoAdressNbr} - {adress.Name1}")

            ' Prüfen ob Adresse existiert und ggf. updaten
            Await AddressExistsAsync(adress)
        Next
    End Function

    ''' <summary>
    ''' PUTs each booking to its own BuchungNr and returns how many got a 2xx reply. Non-success
    ''' replies are simply not counted; exceptions are logged and the loop continues.
    ''' </summary>
    Public Async Function UpdateSelectedBookings(selected As List(Of Booking)) As Task(Of Integer)
        Dim updatedCount As Integer = 0
        log.Trace("=== Updating selected bookings ===")
        log.Trace($"User selected {selected.Count} invoices to replace:")


        For Each itm In selected

            Dim selectedBooking As Booking = itm
            Dim bookingString As String = JsonConvert.SerializeObject(selectedBooking)

            Dim oStringContent As New StringContent(bookingString, Encoding.UTF8, "application/json")
            Dim contentString = Await oStringContent.ReadAsStringAsync()

            Try
                ' Sende den Aufruf

                Dim response = Await _http.PutAsync($"{_baseUrl}/DEB/Buchung/{selectedBooking.BuchungNr}", oStringContent)
                Dim resultString = Await response.Content.ReadAsStringAsync()

                If response.IsSuccessStatusCode Then
                    updatedCount += 1
                End If


            Catch ex As Exception
                log.ErrorFormat($"Error in updating booking: {ex.Message}")
            End Try

        Next

        Return updatedCount


    End Function

    ''' <summary>
    ''' Queries debtor bookings filtered by document number and extracts the BuchungNr values from
    ''' the raw JSON.
    ''' </summary>
    Public Async Function GetExistingBookingNrAsync(belegnummer As Integer) As Task(Of List(Of String))
        Dim existingBookingNrList As New List(Of String)
        Try
            log.Trace($"Checking if booking {belegnummer} exists")

            Dim existingResponse = Await _http.GetAsync($"{_baseUrl}/DEB/Buchung?filter=Belegnummer == {belegnummer}")
            existingResponse.EnsureSuccessStatusCode()
            Dim resultString = Await existingResponse.Content.ReadAsStringAsync()

            ' Only a body of exactly "[]" counts as no bookings. An error status throws to the
            ' caller. Any other body gives a list, possibly empty, which callers treat as an
            ' existing booking.
            If resultString = "[]" Then
                log.Trace($"No existing bookings found for Belegnummer {belegnummer}")
                ' Nothing means no bookings, and callers then go on to post. A failed lookup
                ' throws instead. An empty list is a different result.
                Return Nothing
            End If


            ' The lookbehind lets \S match the closing quote of the property name. For example, a
            ' body containing "BuchungNr":42 and "BuchungNr":43 yields "42" and "43".
            Dim pattern = "(?<=BuchungNr\S:)\d+"

            Dim matches As MatchCollection = Regex.Matches(resultString, pattern)

            For Each foundMatch As Match In matches
                existingBookingNrList.Add(foundMatch.Value) ' Gibt die gefundene Zahl aus
            Next


            Return existingBookingNrList

        Catch ex As Exception
            log.Trace($"Error in GetExistingBookingNrAsync: {ex.Message}")
            ' The error is logged and rethrown, so callers can tell a failed lookup from a clean
            ' "[]" reply.
            Throw
        End Try
    End Function

    ' ——————-———————————————— POST Invoice Booking ——————————————
    Public Async Function PostInvoiceAsync(invoice As DocHdr, proffixAdressNr As Integer, deptorAccount As String, bookingType As String) As Task(Of ApiResult)


        ' Builds the complete booking before checking for an existing one, so a conflict result
        ' can carry the exact booking that would have been sent. Every exception, including one
        ' from the lookup, ends up as a failed ApiResult.
        Try
            ' Adress-Objekt als Referenz in der Buchung

            Dim deptor As New ProffixAddress With {.AdressNr = proffixAdressNr} 'proffixAdressNr ist der Deptor im Falle von Kredi
            log.Trace("Creating Booking object")
            ' A missing invoice date becomes DateTime's default, 0001-01-01, and that value is
            ' used for both the booking date and the document date.
            Dim invDate = invoice.InvDate.GetValueOrDefault
            log.Trace($"{bookingType} Date: {invDate:yyyy-MM-dd}")

            ' CInt on the payment term's AlternativeName and on InvNbr throws for non-numeric
            ' text, and the outer catch turns that into a failed result. A missing ValueDate
            ' leaves Verfalldatum as Nothing.
            Dim newBooking As New Booking() With {
            .BuchungNr = 0,
            .Kondition = New Booking.ProffixKondition With {.KonditionNr = CInt(invoice.PaymentTermObj.AlternativeName), .Bezeichnung = invoice.PaymentTermObj.ToString()},
            .Verfalldatum = invoice.ValueDate?.ToString("yyyy-MM-dd"),
            .Adresse = deptor,
            .Buchungsdatum = invDate.ToString("yyyy-MM-dd"),
            .Belegdatum = invDate.ToString("yyyy-MM-dd"),
            .Belegnummer = CInt(invoice.InvNbr),
            .Herkunft = 0,
            .EsrKodierzeile = invoice.VESRCode,
            .Buchungen = CreateBookingLines(invoice, deptorAccount, bookingType)
        }
            log.Trace("Balancing Account...")
            ' Balancing runs after all lines exist and before the conflict check, so ConflictData
            ' already contains the balancing line.
            newBooking.AutoBalance("3995") 'für die Rundungs ungenaugikeiten

            ' ---------------------------------------------------------------------
            '  1) Existenz prüfen
            ' ---------------------------------------------------------------------
            Dim existingBookingNrList = Await GetExistingBookingNrAsync(CInt(invoice.InvNbr))

            ' Any returned list, even an empty one, blocks the post, so the existing bookings are
            ' never overwritten here.
            If existingBookingNrList IsNot Nothing Then
                log.Trace($"Warning: There exist {existingBookingNrList.Count} bookings for invoice with Belegnumber:{invoice.InvNbr}")

                Return New ApiResult With {
                .Success = False,
                .ErrorMessage = $"{bookingType} {invoice.InvNbr}  already exists in Proffix",
                .ConflictType = ConflictType.BookingExists,
                .ConflictData = newBooking
            }

            End If

            ' This serialized string is both logged in full and used as the request body.
            Dim jsonString = JsonConvert.SerializeObject(newBooking)
            log.Trace("json request beign sent")
            log.Trace($"Json:{jsonString}")
            'test exeption
            Dim ex As Exception
            Try
                Dim j = JsonConvert.SerializeObject(newBooking)
            Catch ex1 As Exception
                ex = ex1
            End Try

            Dim oStringContent As New StringContent(jsonString, Encoding.UTF8, "application/json")
            ' Sende den Aufruf
            Dim response As HttpResponseMessage
            ' The server assigns the booking number because BuchungNr is sent as 0.
            response = Await _http.PostAsync($"{_baseUrl}/DEB/Buchung", oStringContent)
            Dim resultString = Await response.Content.ReadAsStringAsync()

            If response.IsSuccessStatusCode Then
                log.TraceFormat("{0} posted successfully", bookingType)
                Return New ApiResult With {.Success = True, .Message = $"Invoice {invoice.InvNbr} posted"}
            Else
                log.TraceFormat("{0} post failed", bookingType)
                ' Error results combine the status code and the server's body, for example "Error
                ' BadRequest: {body}".
                Return New ApiResult With {.Success = False, .ErrorMessage = $"Error {response.StatusCode}: {resultString}"}
            End If

        Catch ex As Exception
            ' Only the exception message is returned; the stack trace is not logged.
            Return New ApiResult With {.Success = False, .ErrorMessage = ex.Message}
        End Try
    End Function


    '#### ADDRESS MANAGMENT


    ''' <summary>
    ''' Checks whether an address exists and updates it if needed, returns the address number
    ''' </summary>
    Public Async Function AddressExistsAsync(address As Api.Address.Address) As Task(Of Integer?)
        ' Returns the address number when the server has an address with that number, whether or
        ' not a needed update succeeded. It returns Nothing for not found, a non-success status, a
        ' number mismatch or any exception.
        Dim addressNumber = address.AutoAdressNbr
        Dim countryObject = GetCountryObject(address.CountryFull)

        Try

            log.Trace($"Checking if address {addressNumber} exists in Proffix.")


            ' The filter uses the local AutoAdressNbr as the key.
            Dim response = Await _http.GetAsync($"{_baseUrl}/ADR/Adresse?filter=AdressNr == {addressNumber}")


            Dim resultString = Await response.Content.ReadAsStringAsync()

            ' Stripping the brackets turns a one-element array into a single object. A reply with
            ' several elements then fails to deserialize, lands in the catch and returns Nothing.
            If response.IsSuccessStatusCode Then
                ' Falls ein Resultat zurückkommt (ggf. kann ich die Antwort später variabel machen)
                Dim data As ProffixAddress = JsonConvert.DeserializeObject(Of ProffixAddress)(resultString.Trim("["c, "]"c))

                If data IsNot Nothing Then


                    ' If the returned number differs, neither branch returns, and execution
                    ' reaches the final Return Nothing.
                    If data.AdressNr = address.AutoAdressNbr Then
                        log.InfoFormat($"Address {addressNumber} EXISTS in Proffix")

                        ' PRÜFEN OB UPDATE NÖTIG IST
                        log.Trace($"Checking if update is needed...")

                        ' Prepare Name
                        Dim chekedName = Gallanix.[Interface].Core.Helpers.CheckAddressNameLenght(address.GetFullName(False), 70)

                        ' The name is truncated to 70 characters before the comparison, matching
                        ' what would be sent. The country is compared only by LandNr, which
                        ' GetCountryObject sets for Swiss input only. All five comparisons are
                        ' evaluated because And does not short-circuit.
                        If data.Name = chekedName And
                                       data.Strasse = address.Street And
                                       data.PLZ = address.Zip And
                                       data.Ort = address.Place And
                                       data.Land.LandNr = countryObject.LandNr Then

                            log.InfoFormat($"Address does not need updating")
                            log.Trace($"No update {addressNumber}. Name={data.Name}, Strasse={data.Strasse}, PLZ={data.PLZ}, Ort={data.Ort}, Land={data.Land.LandNr}")


                        Else
                            ' Nur NÖTIGE Felder aktualisieren
                            log.InfoFormat($"Address requires update")

                            ' Only number, name, street, zip, place and country are filled in the
                            ' PUT body.
                            Dim updatedAddress = New ProffixAddress

                            updatedAddress.AdressNr = addressNumber
                            updatedAddress.Name = chekedName
                            updatedAddress.Strasse = address.Street
                            updatedAddress.PLZ = address.Zip
                            updatedAddress.Ort = address.Place
                            updatedAddress.Land = countryObject

                            Dim updateResult = Await UpdateAddress(updatedAddress)

                            If updateResult Then
                                log.Info($"Address {addressNumber} updated successfully in Proffix." _
                                                 & vbCrLf _
                                                 & $"Before: Name={data.Name}, Strasse={data.Strasse}, PLZ={data.PLZ}, Ort={data.Ort}, Land={data.Land.LandNr}" _
                                                   & vbCrLf _
                                                   & $"After:  Name={updatedAddress.Name}, Strasse={updatedAddress.Strasse}, PLZ={updatedAddress.PLZ}, Ort={updatedAddress.Ort}, Land={updatedAddress.Land.LandNr} ")
                            Else
                                log.ErrorFormat($"Failed to update address {addressNumber} in Proffix")
                            End If

                        End If
                        ' The number is returned even when UpdateAddress failed; that failure is
                        ' only logged.
                        Return addressNumber
                    End If

                Else
                    log.Info($"Address {addressNumber} NOT FOUND in Proffix")
                    Return Nothing
                End If
            Else
                ' HTTP-Fehler oder nicht OK-Statuscode, daher kein Ergebnis zurückgeben
                log.Trace($"Error checking address {addressNumber}: {response.StatusCode}")
                Return Nothing
            End If
        Catch ex As Exception

            log.Trace($"Exception checking address {addressNumber}: {ex.Message}")
            ' Bei Exception kein Ergebnis zurückgeben
            Return Nothing
        End Try

        ' Reached only when the server returned a different address number.
        Return Nothing
    End Function

    ''' <summary>
    ''' Creates a new address in PROFFIX
    ''' </summary>
    Public Async Function CreateAddressAsync(address As Api.Address.Address) As Task(Of AddressResult)
        ' POSTs a new address under the caller's AutoAdressNbr. The reply body is not parsed for
        ' an ID, and errors come back as an unsuccessful AddressResult rather than as an
        ' exception.
        Try
            Dim countryObject As LandClass = GetCountryObject(address.CountryFull)

            Dim fullName = address.GetFullName(False)
            Dim checkedName = Gallanix.[Interface].Core.Helpers.CheckAddressNameLenght(fullName, 70)
            ' For example, a 75-character name is cut to 70, and both versions are logged as a
            ' warning.
            If checkedName.Length < fullName.Length Then
                log.Warning($"Der Name für die Adresse ist zu lang und wurde auf 70 Zeichen gekürzt. Adress-Nr.: {address.AutoAdressNbr}" _
                            & vbCrLf _
                            & $"Von ""{fullName}"" zu ""{checkedName}""")
            End If

            ' An anonymous object is used so that exactly these six fields are sent.
            Dim jsonContent As String = JsonConvert.SerializeObject(New With {
                    .AdressNr = address.AutoAdressNbr,
                    .Name = checkedName,
                    .Strasse = address.Street,
                    .PLZ = address.Zip,
                    .Ort = address.Place,
                    .Land = countryObject
                })

            ' Create StringContent with UTF-8 encoding and JSON media type
            Dim oStringContent As New StringContent(jsonContent, Encoding.UTF8, "application/json")
            ' Sende den Aufruf
            Dim response = Await _http.PostAsync($"{_baseUrl}/ADR/Adresse", oStringContent)

            ' 4) Statuscode prüfen
            Dim resultString = Await response.Content.ReadAsStringAsync()

            If response.IsSuccessStatusCode Then
                log.Trace($"Address created successfully for {address.Name1}")
                ' The server-side number is assumed to equal the AutoAdressNbr that was sent.
                Return New AddressResult With {
                    .Success = True,
                    .CustomerNumber = address.AutoAdressNbr.ToString(),
                    .ProffixAdressNr = address.AutoAdressNbr,
                    .WasCreated = True
                }
            Else
                log.Trace($"Failed to create address for {address.Name1}")
                Return New AddressResult With {
                    .Success = False,
                    .CustomerNumber = address.AutoAdressNbr.ToString(),
                    .ErrorMessage = $"Error {response.StatusCode}: {resultString}"
                }
            End If
        Catch ex As Exception
            log.Trace($"Exception creating address: {ex.Message}")
            ' Bei Exception kein Ergebnis zurückgeben
            Return New AddressResult With {
                .Success = False,
                .CustomerNumber = address.AutoAdressNbr.ToString(),
                .ErrorMessage = ex.Message
            }
        End Try
    End Function

    ''' <summary>
    ''' Ensures an address exists - creates it if needed, returns customer number
    ''' </summary>
    Public Async Function EnsureAddressExistsAsync(address As Api.Address.Address) As Task(Of AddressResult)

        ' Checks first and creates only when the check gives no number.
        log.Trace($"Ensuring address exists for {address.Name1} (AutoAdressNbr: {address.AutoAdressNbr})")

        ' Step 1: Check if address exists
        Dim existingAddressNr = Await AddressExistsAsync(address)

        ' Nothing also results from a failed lookup or an HTTP error, so creation may be attempted
        ' after a lookup error as well as after a true not-found.
        If existingAddressNr.HasValue Then

            log.Trace($"Address already exists, using AdressNr: {existingAddressNr.Value}")
            Return New AddressResult With {
                .Success = True,
                .CustomerNumber = address.AutoAdressNbr.ToString(),
                .ProffixAdressNr = existingAddressNr.Value,
                .WasCreated = False
            }
        Else
            ' Step 2: Create new address
            log.Trace($"Address not found, creating new address...")
            Return Await CreateAddressAsync(address)
        End If


    End Function


    '#### POST Test Booking

    ''' <summary>
    ''' Creates a simple test booking in PROFFIX
    ''' </summary>
    Public Async Function PostTestBookingAsync(belegnummer As Integer, addressNr As Integer, Optional totalAmount As Decimal = 0D, Optional buchungsdatum As String = Nothing, Optional esrCode As String = Nothing) As Task(Of ApiResult)


        ' Posts a booking with fixed accounts and amounts. The debit of 132.30 equals the credits
        ' 129.90 + 2.40, with tax code 310 and tax bookings of -9.72 and -0.19. Like
        ' PostInvoiceAsync, it refuses to post when the document number already exists.
        Try
            log.Trace($"Creating test booking {belegnummer}")

            'Set Buchungsdatum: Default to today if not provided
            Dim finalBuchungsdatum As String
            ' An empty or missing date falls back to today's date in yyyy-MM-dd format.
            If Not String.IsNullOrEmpty(buchungsdatum) Then
                finalBuchungsdatum = buchungsdatum

            Else
                finalBuchungsdatum = (Date.Today).ToString("yyyy-MM-dd")

            End If

            ' Create test booking with dynamic data
            Dim testBooking As New Booking() With {
                .BuchungNr = 0,  ' Will be set by Proffix
                .Buchungsdatum = finalBuchungsdatum, ' Set to current date or passed date
                .Belegdatum = finalBuchungsdatum, ' Set to current date or passed date
                .Belegnummer = belegnummer,
                .Verfalldatum = (Date.Today.AddDays(30)).ToString("yyyy-MM-dd"),
                .Adresse = New ProffixAddress With {
                    .AdressNr = addressNr
                },
                .EsrKodierzeile = esrCode,
                .Herkunft = 0,
                .Buchungen = New List(Of BookingLine) From { ' Debit line
                    New BookingLine() With {
                        .Buchungsart = New Buchungsart() With {.BuchungsartNr = "DRG"},
                        .SollKonto = New Konto() With {.KontoNr = "1100"},
                        .HabenKonto = Nothing,
                        .Waehrung = New Waehrung() With {.WaehrungNr = "CHF"},
                        .Kurs = 1,
                        .Betraege = {New Betraege() With {
                            .BetragSW = Math.Round(132.3, 2),
                            .BetragFW = Math.Round(132.3, 2),
                            .Buchungstext = $"Test Rechnung {belegnummer}"
                        }}
                    }, ' Credit line
                    New BookingLine() With {
                        .Buchungsart = New Buchungsart() With {.BuchungsartNr = "DRG"},
                        .SollKonto = Nothing,
                        .HabenKonto = New Konto() With {.KontoNr = "3209"},
                        .Waehrung = New Waehrung() With {.WaehrungNr = "CHF"},
                        .Kurs = 1,
                        .Betraege = {New Betraege() With {
                            .BetragSW = Math.Round(129.9, 2),
                            .BetragFW = Math.Round(129.9, 2),
                            .Buchungstext = $"Test Service {belegnummer}"
                        }},
                        .Steuercode = New Steuercode() With {
                            .SteuercodeNr = 310
                        },
                        .SteuerbuchungSW = -9.72D,
                        .SteuerbuchungFW = -9.72D
                    }, ' Credit line
                    New BookingLine() With {
                        .Buchungsart = New Buchungsart() With {.BuchungsartNr = "DRG"},
                        .SollKonto = Nothing,
                        .HabenKonto = New Konto() With {.KontoNr = "3209"},
                        .Waehrung = New Waehrung() With {.WaehrungNr = "CHF"},
                        .Kurs = 1,
                        .Betraege = {New Betraege() With {
                            .BetragSW = Math.Round(2.4, 2),
                            .BetragFW = Math.Round(2.4, 2),
                            .Buchungstext = $"Test Service {belegnummer}"
                        }},
                        .Steuercode = New Steuercode() With {
                            .SteuercodeNr = 310
                        },
                        .SteuerbuchungSW = -0.19D,
                        .SteuerbuchungFW = -0.19D
                    }
                }
            }

            ' ---------------------------------------------------------------------
            '  1) Existenz prüfen
            ' ---------------------------------------------------------------------
            Dim existingBookingNrList = Await GetExistingBookingNrAsync(belegnummer)

            ' Same conflict rule as in PostInvoiceAsync; a lookup exception reaches the outer
            ' catch.
            If existingBookingNrList IsNot Nothing Then
                log.Trace($"Warning: There exist {existingBookingNrList.Count} bookings for invoice with Belegnumber:{belegnummer}")

                Return New ApiResult With {
                .Success = False,
                .ErrorMessage = $"Invoice {belegnummer}  already exists in Proffix",
                .ConflictType = ConflictType.BookingExists,
                .ConflictData = testBooking
            }

            End If
            ' Send request
            Dim jsonContent = JsonConvert.SerializeObject(testBooking)
            Dim stringContent As New StringContent(jsonContent, Encoding.UTF8, "application/json")

            Dim response = Await _http.PostAsync($"{_baseUrl}/DEB/Buchung", stringContent)
            Dim resultString = Await response.Content.ReadAsStringAsync()

            If response.IsSuccessStatusCode Then
                log.Trace($"Test booking {belegnummer} posted successfully")
                Return New ApiResult With {
                    .Success = True,
                    .Message = $"Test booking {belegnummer} posted successfully"
                }
            Else
                Return New ApiResult With {
                    .Success = False,
                    .ErrorMessage = $"Failed: {response.StatusCode} - {resultString}"
                }
            End If

        Catch ex As Exception
            log.Trace($"Error in PostTestBookingAsync: {ex.Message}")
            Return New ApiResult With {
                .Success = False,
                .ErrorMessage = ex.Message
            }
        End Try
    End Function

    ' ——————-———————————————— GETS DATA FROM ProffiX ——————————————
    '#### Documentation for GET Request of Buchunsart
    ''' <summary>
    ''' Reads the Buchungsarten from PROFFIX
    ''' </summary>
    Public Async Function GetBuchunsart() As Task

        ' Fetches the booking types and returns nothing to the caller. Errors are only logged.
        Try

            Dim response = Await _http.GetAsync($"{_baseUrl}/FIB/Buchungsart")


            Dim resultString = Await response.Content.ReadAsStringAsync
            Dim sessionResponse = JsonConvert.SerializeObject(resultString)

        Catch ex As Exception
            log.Trace($"Error: {ex.Message}")
        End Try

    End Function

    ''' <summary>
    ''' Logs the payment-term list twice: once as the raw body and once as that body serialized into
    ''' a JSON string literal.
    ''' </summary>
    Public Async Function GetKondition() As Task

        Try

            Dim response = Await _http.GetAsync($"{_baseUrl}/PRO/Kondition")
            Dim resultString = Await response.Content.ReadAsStringAsync
            log.TraceFormat(($"Konditions in proffix: {resultString}"))
            Dim sessionResponse = JsonConvert.SerializeObject(resultString)
            log.TraceFormat(($"Konditions in proffix: {sessionResponse}"))


        Catch ex As Exception
            log.Trace($"Error: {ex.Message}")
        End Try

    End Function

    ''' <summary>
    ''' Lists all PROFFIX debtor addresses (max 1000).
    ''' </summary>
    Public Async Function GetAllAddresses() As Task(Of List(Of String))
        ' Collects the AdressNr values of at most the first 1000 addresses. On an exception it
        ' returns whatever was collected so far, and it never returns Nothing.
        Dim existingAddressList As New List(Of String)

        Try

            Dim response = Await _http.GetAsync($"{_baseUrl}/ADR/Adresse?Limit=1000")


            Dim resultString = Await response.Content.ReadAsStringAsync
            Dim sessonResponse = JsonConvert.SerializeObject(resultString)

            ' Same lookbehind technique as for BuchungNr: "AdressNr":1234 yields "1234". A
            ' non-success body usually contains no matches, which gives an empty list.
            Dim pattern = "(?<=AdressNr\S:)\d+"

            Dim matches As MatchCollection = Regex.Matches(resultString, pattern)

            For Each foundMatch As Match In matches
                existingAddressList.Add(foundMatch.Value) ' Gibt die gefundene Zahl aus
            Next

        Catch ex As Exception
            log.Trace($"Error: {ex.Message}")
        End Try
        Return existingAddressList

    End Function

    ''' <summary>
    ''' Finds a single address by debtor’s AdressNr.
    ''' </summary>
    Public Async Function GetAddress(id As String) As Task(Of ProffixAddress)
        ' The HTTP status is not checked. Whatever body comes back is deserialized, and a body
        ' that cannot be parsed returns Nothing through the catch.
        Dim address As ProffixAddress = Nothing

        Try
            ' 1) GET-Aufruf mit Filter `AdressNr == id`
            Dim response = Await _http.GetAsync($"{_baseUrl}/ADR/Adresse?filter=AdressNr == {id}")

            ' 2) Inhalt als String beschaffen
            Dim resultString = Await response.Content.ReadAsStringAsync()

            ' 3) In Objekt konvertieren
            address = JsonConvert.DeserializeObject(Of ProffixAddress)(resultString.Trim("["c, "]"c))
            Return address

        Catch ex As Exception
            log.Trace($"Error: {ex.Message}")
            Return address
        End Try

    End Function


    ' ——————-———————————————— LOGIN / LOGOUT ——————————————
    '#### Login (ohne Token!)
    ''' <summary>
    ''' Meldet sich bei PROFFIX an und speichert die Session-ID intern.
    ''' </summary>
    Public Async Function LoginAsync(database As String, user As String, sha256PasswordHex As String, ParamArray modules As String()) As Task(Of LoginResult)

        ' 1) JSON-Body zusammenstellen (Passwortwird als SHA256-Hex erwartet)
        Dim loginToken As New With {
            .Datenbank = New With {.Name = database},
            .Benutzer = user,
            .Passwort = sha256PasswordHex,
            .[Module] = modules
        }
        ' The body holds the database name, the user, the password as SHA-256 hex and the
        ' requested modules; an empty ParamArray sends an empty array.
        Dim jsonBody As String = JsonConvert.SerializeObject(loginToken)

        Try
            ' 2) Aufruf
            Dim response = Await _http.PostAsync(
            $"{_baseUrl}/PRO/Login",
            New StringContent(jsonBody, Encoding.UTF8, "application/json")
        )

            ' 3) Statuscode prüfen
            Dim resultString = Await response.Content.ReadAsStringAsync()
            ' For example, a rejected login returns "HTTP 401: Unauthorized - {body}", with the
            ' body appended only when it is not blank.
            If Not response.IsSuccessStatusCode Then
                Dim errorMsg = $"HTTP {CInt(response.StatusCode)}: {response.ReasonPhrase}"
                If Not String.IsNullOrWhiteSpace(resultString) Then
                    errorMsg += $" - {resultString}"
                End If

                log.Trace($"Login failed: {errorMsg}")
                Return New LoginResult With {.Success = False, .ErrorMessage = errorMsg}
            End If

            ' 4) Session-ID aus Header extrahieren
            If response.Headers.Contains("PxSessionId") Then
                ' Only the first header value is used.
                Me.sessionId = response.Headers.GetValues("PxSessionId").FirstOrDefault()
                log.Trace("Session ID captured")

                ' 5) Session-ID ins Header setzen für alle weiteren Requests
                _http.DefaultRequestHeaders.Remove("PxSessionId")
                ' Removing the header first lets a repeated login replace the session instead of
                ' adding a second value.
                _http.DefaultRequestHeaders.Add("PxSessionId", Me.sessionId)

            Else
                log.Trace("No PxSessionId found in headers")
                ' Even a 2xx reply counts as a failed login when the session header is missing,
                ' because later requests could not authenticate.
                Return New LoginResult With {.Success = False, .ErrorMessage = "Keine Session-ID vom Server erhalten"}
            End If


            log.Trace("Login successful")
            Return New LoginResult With {.Success = True}

        Catch ex As Exception
            log.Trace($"Error: {ex.Message}")
            Return New LoginResult With {.Success = False, .ErrorMessage = ex.Message}
        End Try

    End Function

    ' ——————-———————————————— DELETE ——————————————
    '#### delete Booking
    ''' <summary>
    ''' Deletes a list of bookings at PROFFIX
    ''' </summary>
    Public Async Function DeleteBookings(bookindIds As List(Of String)) As Task(Of List(Of String))
        ' Deletes bookings one by one by BuchungNr and returns the IDs that failed; an empty list
        ' means all deletions succeeded.
        log.Trace($"Deleting Bookings")

        Dim deleteFailed As New List(Of String)
        For Each id In bookindIds
            Try
                log.Trace($"Deleting: {id}")
                Dim response = Await _http.DeleteAsync($"{_baseUrl}/DEB/Buchung/{id}")

                If response.IsSuccessStatusCode Then
                    log.Trace($"Booking {id} deleted")
                Else
                    ' Both a non-success status and an exception put the ID on the failure list,
                    ' so the caller sees a single outcome per ID.
                    deleteFailed.Add(id)
                End If

            Catch ex As Exception
                log.ErrorFormat($"Unable to delete booking {id}: {ex}")
                deleteFailed.Add(id)
            End Try
        Next

        Return deleteFailed

    End Function

    ''' <summary>
    ''' Löscht alle Buchungen der ausgewählten Belege via Proffix API
    ''' </summary>
    Public Async Function DeleteSelectedBookings(selected As List(Of Booking)) As Task(Of Integer)
        ' Counts individual bookings removed, not documents. A document counts only when all of
        ' its bookings were deleted.
        Dim deletedCount As Integer = 0

        For Each itm In selected


            log.Trace($" Deleting for - {itm.Belegnummer}")
            'Delete all Buchungne for a Belegnummer

            Dim existingBookingNrList As List(Of String)
            Try
                existingBookingNrList = Await GetExistingBookingNrAsync(itm.Belegnummer)
            Catch ex As Exception
                log.ErrorFormat($"Unable to look up bookings of {itm.Belegnummer}: {ex.Message}")
                Continue For
            End Try
            ' Documents whose lookup returns Nothing are skipped without any message; a failed
            ' lookup is skipped with one.
            If existingBookingNrList IsNot Nothing Then
                Dim failedDeletions = Await DeleteBookings(existingBookingNrList)

                ' For example, a document with three bookings of which one fails adds nothing to
                ' the count, even though two bookings are gone.
                If failedDeletions.Count = 0 Then
                    log.Trace($" All bookings for {itm.Belegnummer} deleted")
                    deletedCount += existingBookingNrList.Count
                Else
                    log.Trace($" {failedDeletions.Count} bookings for {itm.Belegnummer} could not be deleted")
                End If

            End If


        Next

        ' The total can exceed the number of selected documents, because one document may hold
        ' several bookings.
        Return deletedCount
    End Function

End Class
