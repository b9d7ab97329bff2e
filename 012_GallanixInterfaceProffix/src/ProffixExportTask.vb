' Exports invoices and credit notes to Proffix through ProffixClient and marks each transferred
' document as delivered to accounting. Start checks that at least one filter is set and then runs
' ExportAsync, which loads the documents and logs in. It then ensures each distinct invoice
' address exists in Proffix, building a map from DMS address numbers to Proffix numbers. Each
' document that passes the checks is posted, and any bookings Proffix already holds are handed to
' the optional ResolveConflictsAsync callback at the end. UpdateProffixAddresses is a separate
' entry point that logs in the same way and pushes every address. ConnectionSettings must be set
' before either entry point runs.
Imports Api.Address
Imports Api.Invoice
Imports Ixtelix.Core.Logging
Imports Ixtelix.Tasks
Imports System.Net.Http
Imports System.Threading
Imports Gallanix.Interface.Core

Public Class ProffixExportTask
    Inherits BaseInvExportTask

    Public Sub New(app As Api.Application, progress As IProgress(Of ProgressInfo), log As SimpleLogger, Optional ct As CancellationToken = Nothing)
        MyBase.New(app, progress, log, ct)
    End Sub

    ''' <summary>
    ''' Passed unchanged as the account argument of every PostInvoiceAsync call, for invoices and
    ''' credit notes alike.
    ''' </summary>
    Public Property DeptorAccount As String

    ' Connection data for client creation inside background task
    Public Property ConnectionSettings As ConnectionSettingsViewModel

    ' Conflict resolution callback for prompting user about existing invoices
    Public Property ResolveConflictsAsync As ResolveConflictsCallback

    ''' <summary>
    ''' Returns True when at least one filter is set: InvoiceRunNr above zero, a non-blank DocNr or
    ''' InvNr, or a valid DateFrom. Start treats False as "nothing to export" and stops before
    ''' anything is loaded or any login is made.
    ''' </summary>
    Public Function ValidateArgs() As Boolean
        Dim anyFilter As Boolean

        If Me.InvoiceRunNr > 0 Then
            anyFilter = True
        End If

        If Not String.IsNullOrWhiteSpace(Me.DocNr) Then
            anyFilter = True
        End If
        If Not String.IsNullOrWhiteSpace(Me.InvNr) Then
            anyFilter = True
        End If

        ' A missing or invalid end date falls back to the start date, so the range collapses to
        ' the DateFrom value instead of being open-ended.
        If Not IsValidDate(Me.DateTo) Then
            Me.DateTo = Me.DateFrom
        End If
        If IsValidDate(Me.DateFrom) Then
            anyFilter = True
        End If

        ' Runs after the fallback above, so it only throws when both dates were given and the end
        ' lies before the start. Start wraps this exception like any other.
        If Me.DateTo < Me.DateFrom Then
            Throw New InvalidOperationException("Das ""Bis""-Datum darf nicht vor dem ""Von""-Datum liegen.")
        End If

        Return anyFilter
    End Function

    ''' <summary>
    ''' Deduplicates the invoice addresses by AutoAdressNbr, keeping the first Address seen for each
    ''' number. Documents whose InvAddress is not an Address are ignored. For example, documents
    ''' with addresses A, A, B give a list of two, so each address is checked against Proffix once.
    ''' </summary>
    Private Function GetUniqueAddresses(invList As DocHdrs) As List(Of Address)
        Dim addressDict = New Dictionary(Of Integer, Address)

        For Each inv In invList
            ' DocHdr.InvAddress returns Contact (abstract base), cast to Address for derived class
            Dim adr = TryCast(inv.InvAddress, Address)
            If adr IsNot Nothing AndAlso Not addressDict.ContainsKey(adr.AutoAdressNbr) Then
                Log.Trace($"Found unique address: {adr.AutoAdressNbr} - {adr.Name1}")
                addressDict.Add(adr.AutoAdressNbr, adr)
            End If
        Next

        Log.Trace($"Total unique addresses found: {addressDict.Count}")
        Return addressDict.Values.ToList
    End Function

    ' EXECUTION FILES
    Public Async Function Start() As Task(Of Boolean)
        ' The progress bar starts indeterminate and the cancel button is disabled for the run;
        ' ExportAsync switches to counted progress once the address and booking phases begin.
        Try
            Me.IsIndeterminate = True
            Me.CancelBtnIsDisabled = True

            Log.InfoFormat("Proffix Export gestartet am: {0}", Date.Now.ToString("G"))

            ' VALIDATION
            If Not ValidateArgs() Then
                ' Without any filter nothing is exported and the result is False, the same as a
                ' run that posted nothing.
                Return False
            End If

            ' EXECUTION
            Dim exportCount = Await ExportAsync()
            ' True only if at least one document was posted successfully. Skipped documents and
            ' bookings that already existed do not count.
            Return exportCount > 0
        Catch ex As Exception
            Log.ErrorFormat("Fehler beim Proffix Export:  {0}", ex.Message)
            ' Every failure, including the date check in ValidateArgs and a failed login, reaches
            ' the caller as an InvalidOperationException with the original exception as its inner
            ' exception.
            Throw New InvalidOperationException("Fehler beim Proffix Export.", ex)
        Finally
            Log.InfoFormat("Proffix Export beendet am: {0}", Date.Now.ToString("G"))
        End Try
    End Function

    ' ================================================================================================================================================
    ' == EXPORT DATA TO PROFFIX ======================================================================================================================
    ' ================================================================================================================================================

    Private Async Function ExportAsync() As Task(Of Integer)
        Dim invList As DocHdrs
        Dim counterPost = 0
        Dim counterCreditNote = 0
        Dim counterInvoice = 0

        Log.Trace("Daten für export werden geladen...")
        ' Returns before any client is created, so an empty selection never logs in to Proffix.
        invList = GetInvoices()
        If invList.Count = 0 Then
            Log.Warning("Keine Daten zum exportieren gefunden.")
            Return 0
        End If
        Log.InfoFormat("Es wurden {0} Buchungen für den export gefunden.", invList.Count)

        ' Create ProffixClient
        Using client = New ProffixClient(ConnectionSettings.BaseUrl, Log)
            ' Login
            Log.Trace("Verbindung zu Proffix wird hergestellt...")
            ' PxModule is a comma-separated list; entries are trimmed and empty ones dropped, so
            ' "A, B,," becomes ["A","B"].
            Dim _pxModulesArray = ConnectionSettings.PxModule.Split({","c}, StringSplitOptions.RemoveEmptyEntries).Select(Function(m) m.Trim()).ToArray()
            Log.TraceFormat("PROFFIX TASK: PxModule='{0}', Parsed=[{1}]", ConnectionSettings.PxModule, String.Join(",", _pxModulesArray))
            ' The password is sent as its SHA-256 hex string from ToSha256Hex, not in plain text.
            Dim loginResult = Await client.LoginAsync(ConnectionSettings.Database, ConnectionSettings.Username, ConnectionSettings.ToSha256Hex(ConnectionSettings.Password), _pxModulesArray)
            If Not loginResult.Success Then
                Log.ErrorFormat("Verbindung zu Proffix fehlgeschlagen: {0}", loginResult.ErrorMessage)
                Throw New InvalidOperationException($"Proffix Login fehlgeschlagen: {loginResult.ErrorMessage}")
            End If
            Log.Info("Verbindung zu Proffix erfolgreich hergestellt.")
            Log.Info($"Total bookings found: {invList.Count}")

            ' Get addresses and process them
            Log.Trace("Adressen werden verarbeitet...")
            Dim uniqueAddresses = GetUniqueAddresses(invList)
            Log.Info($"Found {uniqueAddresses.Count} unique addresses to process")

            ' Address mapping: DMS AutoAdressNbr -> Proffix AdressNr
            Dim addressMapping = New Dictionary(Of Integer, Integer)

            ' Progress over addresses
            Me.IsIndeterminate = False
            Me.CurrentCount = 0
            ' First progress phase: one step per distinct address, reset again before the booking
            ' phase.
            Me.MaxCount = uniqueAddresses.Count

            For Each dmsAddress In uniqueAddresses
                Me.CurrentCount += 1

                Log.Trace($"Processing address: {dmsAddress.AutoAdressNbr} - {dmsAddress.Name1}")

                ' An exception thrown here is not caught inside the loop, so it ends the whole
                ' export through Start's handler, unlike a failed result, which only skips this
                ' address.
                Dim adrRes = Await client.EnsureAddressExistsAsync(dmsAddress)

                If adrRes.Success Then
                    Dim proffixAdressNr = adrRes.ProffixAdressNr
                    ' Cannot hit a duplicate key because GetUniqueAddresses already removed
                    ' repeated numbers. Addresses that failed are left out of the map, and their
                    ' documents are skipped later.
                    addressMapping.Add(dmsAddress.AutoAdressNbr, proffixAdressNr)

                    If adrRes.WasCreated Then
                        Log.InfoFormat("Adresse für Kunde {0} wurde erstellt (AdressNr: {1})", dmsAddress.Name1, proffixAdressNr)
                    Else
                        Log.InfoFormat("Adresse für Kunde {0} gefunden (AdressNr: {1})", dmsAddress.Name1, proffixAdressNr)
                    End If
                Else
                    Log.ErrorFormat("Fehler bei Adresse für Kunde {0}: {1}", dmsAddress.Name1, adrRes.ErrorMessage)
                End If
            Next

            Log.Trace($"Address mapping completed: {addressMapping.Count} confirmed addresses")

            ' Process bookings
            Log.Trace("Buchungen werden verarbeitet...")
            ' Conflicts are collected over all documents and offered to the user once, after the
            ' loop.
            Dim conflictBookings As New List(Of Booking)

            Me.IsIndeterminate = False
            Me.CurrentCount = 0
            counterCreditNote = 0
            Me.MaxCount = invList.Count

            ' Second progress phase, one step per document. The checks run in a fixed order, and
            ' the first one that fails logs the reason and skips the document without posting it.
            For Each inv In invList
                Me.CurrentCount += 1

                ' Determine document type
                Dim dokTypeTxt As String
                If inv.DocType.IsCredit Then
                    dokTypeTxt = "Gutschrift"
                Else
                    dokTypeTxt = "Rechnung"
                End If

                Dim adr = TryCast(inv.InvAddress, Address)

                ' Skip if no address
                If adr Is Nothing Then
                    Log.ErrorFormat("{0} ""{1}"" wurde nicht exportiert, weil keine Adresse vorhanden.", dokTypeTxt, inv.InvNbr)
                    Continue For
                End If

                ' Check if address was successfully mapped
                If Not addressMapping.ContainsKey(adr.AutoAdressNbr) Then
                    Log.ErrorFormat("{0} ""{1}"" übersprungen - Adresse {2} nicht verfügbar", dokTypeTxt, inv.InvNbr, adr.AutoAdressNbr)
                    Continue For
                End If
                Dim proffixAdressNr = addressMapping(adr.AutoAdressNbr)

                If inv.HasNoDetails Then
                    Log.ErrorFormat("{0} ""{1}"" wurde nicht exportiert, weil keine Positionen mit Beträgen vorhanden sind. => {2}", dokTypeTxt, inv.InvNbr, adr.ToString)
                    Continue For
                End If
                If String.IsNullOrWhiteSpace(adr.Zip) Then
                    Log.ErrorFormat("{0} ""{1}"" wurde nicht exportiert, weil in der Adresse die Postleitzahl fehlt. => {2}", dokTypeTxt, inv.InvNbr, adr.ToString)
                    Continue For
                End If
                If String.IsNullOrWhiteSpace(adr.Place) Then
                    Log.ErrorFormat("{0} ""{1}"" wurde nicht exportiert, weil in der Adresse der Ort fehlt. => {2}", dokTypeTxt, inv.InvNbr, adr.ToString)
                    Continue For
                End If
                If inv.HasMissingAccountNumber Then
                    Log.ErrorFormat("{0}  ""{1}"" wurde nicht exportiert, weil in den Positionen eine oder mehrere Kontonummern fehlen. => {2}", dokTypeTxt, inv.InvNbr, adr.ToString)
                    Continue For
                End If

                ' #3136 Prüfen, ob Abzug vorhanden ist => Kontonummer muss vorhanden sein.
                If inv.InvDeductionAmt <> 0 AndAlso String.IsNullOrWhiteSpace(inv.GetDeductionAddCreditAcc(False)) Then
                    Log.ErrorFormat("{0}  ""{1}"" wurde nicht exportiert, weil keine Kontonummer für den Abzug gefunden wurde. => {2}", dokTypeTxt, inv.InvNbr, adr.ToString)
                    Continue For
                End If
                ' #3136 Prüfen, ob Zuschlag vorhanden ist => Kontonummer muss vorhanden sein. 
                If inv.InvAddAmt <> 0 AndAlso String.IsNullOrWhiteSpace(inv.GetDeductionAddCreditAcc(True)) Then
                    Log.ErrorFormat("{0} ""{1}"" wurde nicht exportiert, weil keine Kontonummer für den Zuschlag gefunden wurde. => {2}", dokTypeTxt, inv.InvNbr, adr.ToString)
                    Continue For
                End If

                ' The payment term's alternative name is used as the Proffix KonditionNr, so a
                ' blank value blocks the posting.
                If String.IsNullOrWhiteSpace(inv.PaymentTermObj.AlternativeName) Then
                    Log.ErrorFormat("{0} ""{1}"" wurde nicht exportiert, weil keine KonditionNr angegeben wurde. Bitte geben Sie eine gültige KonditionNr unter Finanzen/Zahlungskonditionen/Alternativcode an ", dokTypeTxt, inv.InvNbr)
                    Continue For
                End If

                ' #2557
                If inv.AccDelivered Then
                    ' Already delivered documents are still posted; the earlier delivery only
                    ' produces a warning.
                    Log.WarningFormat("{0} ""{1}"" wurde am {2:d} schon mal an die Buha übergeben.", dokTypeTxt, inv.InvNbr, inv.AccDeliveredDate)
                End If

                ' Covers both the posting and the local save, so a failure on one document is
                ' logged and the loop moves on to the next.
                Try
                    Log.TraceFormat($"Posting {dokTypeTxt}: {inv.InvNbr} with address {proffixAdressNr}")
                    Dim bookingResult = Await client.PostInvoiceAsync(inv, proffixAdressNr, DeptorAccount, dokTypeTxt)

                    If bookingResult.Success Then
                        ' Mark invoice as delivered
                        inv.AccDelivered = True
                        ' The delivery flag and date are set only after Proffix accepted the
                        ' booking, so a failed post leaves the document eligible for the next run.
                        inv.AccDeliveredDate = Date.Now()
                        inv.DoNotValidateNumbers = True ' Avoid InvNbr validation after locking
                        inv.Save(False)
                        ' Reset after saving so later saves of the same object validate the
                        ' numbers again.
                        inv.DoNotValidateNumbers = False

                        ' Increase success counters and messages
                        counterPost += 1
                        ' The split follows the label chosen above, for example three invoices and
                        ' one credit note posted give counterPost 4, counterInvoice 3,
                        ' counterCreditNote 1.
                        If dokTypeTxt = "Rechnung" Then
                            counterInvoice += 1
                        Else
                            counterCreditNote += 1
                        End If
                        Log.InfoFormat("{0} ""{1}"" erfolgreich zu Proffix übertragen.", dokTypeTxt, inv.InvNbr)
                        Me.Report($"{dokTypeTxt} ""{inv.InvNbr}"" erfolgreich zu Proffix übertragen.", -1, Nothing, -1, -1, Nothing)
                    ElseIf bookingResult.ConflictType = ProffixClient.ConflictType.BookingExists Then
                        ' Collect conflicts
                        conflictBookings.Add(bookingResult.ConflictData)
                        ' We still mark it as delivered in DMS since it is ALREADY in Proffix
                        Log.WarningFormat("{0} ""{1}"" existiert bereits in Proffix", dokTypeTxt, inv.InvNbr)
                        ' A document that was already marked keeps its original delivery date
                        ' rather than being stamped with today.
                        If Not inv.AccDelivered Then
                            inv.AccDelivered = True
                            inv.AccDeliveredDate = Date.Now()
                            inv.DoNotValidateNumbers = True
                            inv.Save(False)
                            inv.DoNotValidateNumbers = False
                        End If
                    Else
                        ' Other posting fehler
                        Log.ErrorFormat("{0} ""{1}"" konnte nicht zu Proffix übertragen werden: {2}", dokTypeTxt, inv.InvNbr, bookingResult.ErrorMessage)
                    End If
                Catch ex As Exception
                    Log.Fatal($"Fehler beim verarbeiten der {dokTypeTxt} ""{inv.InvNbr}""", ex)
                End Try
            Next

            ' Without a callback the conflicts are only logged. The returned counterPost excludes
            ' them even if they are replaced afterwards.
            If conflictBookings.Count > 0 AndAlso Me.ResolveConflictsAsync IsNot Nothing Then Await ResolveConflicts(client, conflictBookings)

            Log.InfoFormat("Es wurden {0} Buchungen erfolgreich zu Proffix übertragen (Rechnung: {1}  - Gutschrift: {2}).", counterPost, counterInvoice, counterCreditNote)
            Return counterPost
        End Using
    End Function

    ''' <summary>
    ''' The bookings that already exist are shown to the user (ExistingBookings), who has them
    ''' replaced or deleted.
    ''' </summary>
    Private Async Function ResolveConflicts(client As ProffixClient, conflictBookings As List(Of Booking)) As Task
        ' The callback returns the user's choice in Item1 and the selected bookings in Item2. Any
        ' outcome other than the two handled below leaves the existing bookings untouched.
        Dim resolution = Await Me.ResolveConflictsAsync(conflictBookings)
        If resolution.Item1 = ExistingBookings.DialogOutcome.ExportSelected Then
            Log.InfoFormat("Es wurden {0} bestehende Buchungen ersetzt.", Await client.UpdateSelectedBookings(resolution.Item2))
        ElseIf resolution.Item1 = ExistingBookings.DialogOutcome.DeleteSelected Then
            Log.InfoFormat("Es wurden {0} bestehende Buchungen gelöscht.", Await client.DeleteSelectedBookings(resolution.Item2))
        End If
    End Function

    ' ================================================================================================================================================
    ' == UPDATE ADDRESSES TO PROFFIX =================================================================================================================
    ' ================================================================================================================================================

    Public Async Function UpdateProffixAddresses() As Task
        ' Uses the same login steps as ExportAsync but runs without Start's validation or
        ' exception wrapping, so errors reach the caller directly.
        Me.IsIndeterminate = True

        Using client = New ProffixClient(ConnectionSettings.BaseUrl, Log)
            Dim _pxModulesArray2 = ConnectionSettings.PxModule.Split({","c}, StringSplitOptions.RemoveEmptyEntries).Select(Function(m) m.Trim()).ToArray()
            Dim loginRes = Await client.LoginAsync(ConnectionSettings.Database, ConnectionSettings.Username, ConnectionSettings.ToSha256Hex(ConnectionSettings.Password), _pxModulesArray2)
            If Not loginRes.Success Then Throw New InvalidOperationException($"Proffix Login Error: {loginRes.ErrorMessage}")

            Log.Trace("Connection to Proffix successful")
            ' GetAddresses comes from the base task, and the whole list is handed to the client in
            ' a single call.
            Dim adrList = GetAddresses()
            Await client.UpdateAllAddresses(adrList)
        End Using
    End Function

End Class
