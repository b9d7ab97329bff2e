Imports System.Threading
Imports Api.Address
Imports Api.Invoice
Imports Ixtelix.Core
Imports Ixtelix.Core.Logging
Imports Ixtelix.Tasks

Namespace Global.Gallanix.Interface.Core

    ''' <summary>
    ''' Base of the invoice exports to accounting (Abacus, PROFFIX, Galrolor): the filters of the
    ''' export window, the invoices they select, progress and protocol.
    ''' </summary>
    Public MustInherit Class BaseInvExportTask
        Inherits LongRunningTaskWithLog(Of SimpleLogger)

        Protected Sub New(app As Api.Application, progress As IProgress(Of ProgressInfo), log As SimpleLogger, ct As CancellationToken)
            MyBase.New(progress, log, ct)
            If app Is Nothing Then Throw New ArgumentNullException(NameOf(app))
            Me.App = app
        End Sub

        Public ReadOnly Property App As Api.Application

        ''' <summary>Invoice run; 0 = any.</summary>
        Public Property InvoiceRunNr As Integer
        Public Property DocNr As String
        Public Property InvNr As String
        ''' <summary>First invoice date; Date.MinValue = none.</summary>
        Public Property DateFrom As Date
        ''' <summary>Last invoice date (the whole day); Date.MinValue = none.</summary>
        Public Property DateTo As Date
        ''' <summary>Only invoices not yet delivered to accounting.</summary>
        Public Property OnlyNotExported As Boolean

        ''' <summary>
        ''' An empty date filter is Date.MinValue.
        ''' </summary>
        Public Shared Function IsValidDate(value As Date) As Boolean
            Return value > Date.MinValue
        End Function

        ''' <summary>
        ''' The documents with an invoice number that pass every filter that is set.
        ''' </summary>
        Protected Function GetInvoices() As DocHdrs
            Dim where As New List(Of String) From {"InvNbr IS NOT NULL", "InvNbr <> ''"}

            If Me.InvoiceRunNr > 0 Then where.Add("InvoiceRunNbr = " & SqlGetValueString(Me.InvoiceRunNr, GetType(Integer)))
            If Not String.IsNullOrWhiteSpace(Me.DocNr) Then where.Add("DocNr = " & SqlGetValueString(Me.DocNr.Trim, GetType(String)))
            If Not String.IsNullOrWhiteSpace(Me.InvNr) Then where.Add("InvNbr = " & SqlGetValueString(Me.InvNr.Trim, GetType(String)))
            If IsValidDate(Me.DateFrom) Then where.Add("InvDate >= " & SqlGetValueString(Me.DateFrom.Date, GetType(Date)))
            If IsValidDate(Me.DateTo) Then where.Add("InvDate < " & SqlGetValueString(Me.DateTo.Date.AddDays(1), GetType(Date)))
            If Me.OnlyNotExported Then where.Add("(AccDelivered IS NULL OR AccDelivered = 0)")

            Return New DocHdrs(App.InvoiceManager, String.Join(" AND ", where), Nothing)
        End Function

        ''' <summary>
        ''' Runs an export into a folder: logs its start and end, checks the folder, loads the
        ''' invoices and sets up the progress over them; export writes them and returns how many.
        ''' A failure is logged and thrown as InvalidOperationException.
        ''' </summary>
        Protected Function RunFileExport(interfaceName As String, dirPath As String, export As Func(Of DocHdrs, Integer)) As Integer
            Try
                Log.InfoFormat("{0} Export gestartet am: {1}", interfaceName, Date.Now.ToString("G"))

                If String.IsNullOrWhiteSpace(dirPath) OrElse Not IO.Directory.Exists(dirPath) Then
                    Log.ErrorFormat("Der Ausgabeordner ""{0}"" existiert nicht.", dirPath)
                    Return 0
                End If

                Me.IsIndeterminate = True
                Report("Daten für export werden geladen...")
                Dim invList As DocHdrs = GetInvoices()
                If invList.Count = 0 Then
                    Log.Warning("Keine Daten zum exportieren gefunden.")
                    Return 0
                End If
                Log.InfoFormat("Es wurden {0} Buchungen für den export gefunden.", invList.Count)

                Me.IsIndeterminate = False
                Me.CurrentCount = 0
                Me.MaxCount = invList.Count
                Dim count As Integer = export(invList)
                Log.InfoFormat("Es wurden {0} Buchungen erfolgreich zu {1} exportiert.", count, interfaceName)
                Return count
            Catch ex As Exception
                Log.ErrorFormat("Fehler beim {0} Export:  {1}", interfaceName, ex.Message)
                Throw New InvalidOperationException($"Fehler beim {interfaceName} Export.", ex)
            Finally
                Log.InfoFormat("{0} Export beendet am: {1}", interfaceName, Date.Now.ToString("G"))
            End Try
        End Function

        ''' <summary>
        ''' Every address, for an update of the addresses in the accounting.
        ''' </summary>
        Protected Function GetAddresses() As List(Of Address)
            Return App.AddressManager.Addresses.ToList
        End Function

        ''' <summary>
        ''' Logs why an invoice can't be exported (no invoice address, no line with an amount, a line,
        ''' the surcharge or the deduction without account) and then returns False; the checks are
        ''' those of the interface's own module.
        ''' </summary>
        Protected Function CanExport(inv As DocHdr, hasNoDetails As Func(Of DocHdr, Boolean), hasMissingAccountNumber As Func(Of DocHdr, Boolean), getDeductionAddCreditAcc As Func(Of DocHdr, Boolean, String)) As Boolean
            Dim dokTypeTxt As String = GetDocTypeText(inv)
            Dim adr As Address = TryCast(inv.InvAddress, Address)

            If adr Is Nothing Then
                Log.ErrorFormat("{0} ""{1}"" wurde nicht exportiert, weil keine Adresse vorhanden.", dokTypeTxt, inv.InvNbr)
            ElseIf hasNoDetails(inv) Then
                Log.ErrorFormat("{0} ""{1}"" wurde nicht exportiert, weil keine Positionen mit Beträgen vorhanden sind. => {2}", dokTypeTxt, inv.InvNbr, adr.ToString)
            ElseIf hasMissingAccountNumber(inv) Then
                Log.ErrorFormat("{0} ""{1}"" wurde nicht exportiert, weil in den Positionen eine oder mehrere Kontonummern fehlen. => {2}", dokTypeTxt, inv.InvNbr, adr.ToString)
            ElseIf inv.InvDeductionAmt <> 0 AndAlso String.IsNullOrWhiteSpace(getDeductionAddCreditAcc(inv, False)) Then
                Log.ErrorFormat("{0} ""{1}"" wurde nicht exportiert, weil keine Kontonummer für den Abzug gefunden wurde. => {2}", dokTypeTxt, inv.InvNbr, adr.ToString)
            ElseIf inv.InvAddAmt <> 0 AndAlso String.IsNullOrWhiteSpace(getDeductionAddCreditAcc(inv, True)) Then
                Log.ErrorFormat("{0} ""{1}"" wurde nicht exportiert, weil keine Kontonummer für den Zuschlag gefunden wurde. => {2}", dokTypeTxt, inv.InvNbr, adr.ToString)
            Else
                If inv.AccDelivered Then Log.WarningFormat("{0} ""{1}"" wurde am {2:d} schon mal an die Buha übergeben.", dokTypeTxt, inv.InvNbr, inv.AccDeliveredDate)
                Return True
            End If
            Return False
        End Function

        Protected Shared Function GetDocTypeText(inv As DocHdr) As String
            Return If(inv.DocType IsNot Nothing AndAlso inv.DocType.IsCredit, "Gutschrift", "Rechnung")
        End Function

        ''' <summary>
        ''' Marks the invoice as delivered to accounting and saves it; its numbers are not checked
        ''' again on this save.
        ''' </summary>
        Protected Shared Sub SetDelivered(inv As DocHdr)
            inv.AccDelivered = True
            inv.AccDeliveredDate = Date.Now()
            inv.DoNotValidateNumbers = True
            inv.Save(False)
            inv.DoNotValidateNumbers = False
        End Sub

    End Class

End Namespace
