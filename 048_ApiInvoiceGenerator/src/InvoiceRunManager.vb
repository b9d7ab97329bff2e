' Generates invoices from uninvoiced cleaning or waste-weighing records, and deletes, closes and
' reopens finished runs by run number. A caller sets the run properties and then awaits
' StartAsync, which runs Start on a worker thread. Start loads the source records and walks them
' in order, grouping them into invoice headers by invoice address, group address and object item.
' It saves everything inside one data-set transaction, and a cancel or an error rolls that
' transaction back. Progress reaches the caller through the stored IProgress, and every text the
' shared logger writes is echoed there too; CancelProcess has an effect only while a token source
' created by StartAsync exists.
Imports System.Globalization
Imports System.Text
Imports System.Threading
Imports Gallanix.Dal
Imports Api.Financial
Imports Api.Invoice
Imports Ixtelix.Tasks
Imports Ixtelix.Core.Logging
Imports Ixtelix.Data
Imports Ixtelix.Windows.Tools
Imports Api.Parts
Imports Api.Address
Imports Api.ContainersCleaning
Imports Api.Balance
Imports Api.TechnicalData

Public Class InvoiceRunManager

#Region " Fields "
    ''' <summary>
    ''' The logger is shared by all instances. The constructor reconfigures it, and the error and
    ''' warning counts in the run summary are read from it.
    ''' </summary>
    Private Shared ReadOnly _Log As DBLogger = DBLogger.Log
    ''' <summary>
    ''' Set by StartAsync and by the three async run-maintenance methods; Report sends nothing while
    ''' it is Nothing. Each call overwrites it, so concurrent operations on one instance report to
    ''' the sink of the last caller.
    ''' </summary>
    Private progress As IProgress(Of ProgressInfo)
    ''' <summary>
    ''' StartAsync creates a fresh source for each run; until then CancelProcess does nothing.
    ''' </summary>
    Private cts As CancellationTokenSource
    ''' <summary>
    ''' StartAsync seeds the protocol name with a dated name. WriteRunSummaryToLog replaces it with
    ''' the run's first summary line before StartAsync saves the protocol under that name.
    ''' </summary>
    Private protName As String
    ''' <summary>
    ''' Run summary text built by WriteRunSummaryToLog. It stays empty unless the run succeeded; it
    ''' is stored as the protocol description and appended to the ending message.
    ''' </summary>
    Private logDescrText As String
    ''' <summary>
    ''' Final message sent through Report when StartAsync finishes; CompletingAndOpenLogFile fills
    ''' it for success, cancel and error alike.
    ''' </summary>
    Private displayEndingText As String
#End Region

#Region " Constructors "

    ''' <summary>
    ''' Copies all managers from the application once, so later changes to app's managers are not
    ''' seen. A null app throws ArgumentNullException before the logger is touched.
    ''' </summary>
    Public Sub New(ByVal app As IApplication)
        MyBase.New()
        If app Is Nothing Then Throw New ArgumentNullException("app")
        _App = app

        ' These settings apply to the shared logger and therefore to every other instance as well.
        ' Caching entries keeps them for the summary that CompletingAndOpenLogFile creates at the
        ' end.
        Log.WriteLogLevel = LogLevel.Info
        Log.StoreLogFile = False
        Log.CachingLogEntriesForSummary = True

        ' Every log text is forwarded as a progress message; the handler is attached per instance
        ' to the event of the shared logger.
        AddHandler Log.TextWrited, AddressOf Me.Log_TextWrited
        Log.FileName = DBLogger.CreateFileName("InvoiceRun", True, True)
        ' Removes any earlier log under the newly created file name, so the run starts with an
        ' empty log.
        Log.DeleteLog()

        _InvManager = app.InvoiceManager
        _ContManager = app.ContainersCleaningManager
        _AdrManager = app.AddressManager
        _PartsManager = app.PartsManager
        _BalanceManager = app.BalanceManager
        _AppSettingsManager = app.AppSettingsManager
        _TechnicalDataManager = app.TechnicalDataManager

    End Sub

#End Region

#Region " Managers "

    ' General
    Friend Shared ReadOnly Property Log As DBLogger
        Get
            Return InvoiceRunManager._Log
        End Get
    End Property

    ' General
    Friend ReadOnly Property LogDescription As String
        Get
            Return logDescrText
        End Get
    End Property


    ' General
    Private ReadOnly _App As Common.IApplication
    Public ReadOnly Property App() As Common.IApplication
        Get
            Return _App
        End Get
    End Property

    ' Invoicing
    Private ReadOnly _InvManager As InvoiceManager
    Public ReadOnly Property InvManager() As InvoiceManager
        Get
            Return Me._InvManager
        End Get
    End Property

    ' Container Cleaning
    Private ReadOnly _ContManager As Api.ContainersCleaning.ContainersCleaningManager
    Public ReadOnly Property ContManager() As Api.ContainersCleaning.ContainersCleaningManager
        Get
            Return Me._ContManager
        End Get
    End Property

    ' Address
    Private ReadOnly _AdrManager As Api.Address.AddressManager
    Public ReadOnly Property AdrManager() As Api.Address.AddressManager
        Get
            Return Me._AdrManager
        End Get
    End Property

    ' Parts
    Private ReadOnly _PartsManager As Api.Parts.PartsManager
    Public ReadOnly Property PartsManager() As Api.Parts.PartsManager
        Get
            Return Me._PartsManager
        End Get
    End Property

    ' Balance
    Private ReadOnly _BalanceManager As Api.Balance.BalanceManager
    Public ReadOnly Property BalanceManager() As Api.Balance.BalanceManager
        Get
            Return Me._BalanceManager
        End Get
    End Property

    ' AppSettings
    Private ReadOnly _AppSettingsManager As Api.AppSettings.AppSettingsManager
    Public ReadOnly Property AppSettingsManager() As Api.AppSettings.AppSettingsManager
        Get
            Return Me._AppSettingsManager
        End Get
    End Property

    ' TechnicalData
    Private ReadOnly _TechnicalDataManager As Api.TechnicalData.TechnicalDataManager
    Public ReadOnly Property TechnicalDataManager() As Api.TechnicalData.TechnicalDataManager
        Get
            Return Me._TechnicalDataManager
        End Get
    End Property


#End Region

#Region " Properties "

    ''' <summary>
    ''' Zero means no run number has been assigned. GetNextInvoiceRunNr reuses any positive value,
    ''' and Start resets it to 0 only after a successful run, so a failed or cancelled run leaves
    ''' its number for the next attempt.
    ''' </summary>
    Private _InvoiceRunNr As Integer
    Public Property InvoiceRunNr() As Integer
        Get
            Return Me._InvoiceRunNr
        End Get
        Set(ByVal value As Integer)
            Me._InvoiceRunNr = value
        End Set
    End Property

    Private _InvoiceRunType As InvoiceRunType
    Public Property InvoiceRunType() As InvoiceRunType
        Get
            Return Me._InvoiceRunType
        End Get
        Set(ByVal value As InvoiceRunType)
            Me._InvoiceRunType = value
        End Set
    End Property

    ''' <summary>
    ''' Drives numbering, fees and the cleaning filter. Start requires DocType to be set and refuses
    ''' parameters with DockFeeByObject set.
    ''' </summary>
    Private _DocParam As DocParam
    Public Property DocParam() As DocParam
        Get
            Return Me._DocParam
        End Get
        Set(ByVal value As DocParam)
            Me._DocParam = value
        End Set
    End Property

    ''' <summary>
    ''' Passed to InvManager.CreateInvoice and stored on the run record; ApplyValueDate may override
    ''' the header's value date afterwards.
    ''' </summary>
    Private _ValueDate As Date
    Public Property ValueDate() As Date
        Get
            Return Me._ValueDate
        End Get
        Set(ByVal value As Date)
            Me._ValueDate = value
        End Set
    End Property

    ''' <summary>
    ''' Defaults to True. When True, the payment-term branch of ApplyValueDate applies; when False,
    ''' ManualValueDate replaces the value date if it has a value.
    ''' </summary>
    Private _UsePaymentTerm As Boolean = True
    Public Property UsePaymentTerm() As Boolean
        Get
            Return Me._UsePaymentTerm
        End Get
        Set(ByVal value As Boolean)
            Me._UsePaymentTerm = value
        End Set
    End Property

    ''' <summary>
    ''' Read only when UsePaymentTerm is True. The value date then becomes the creation day plus the
    ''' payment term's cash net days.
    ''' </summary>
    Private _CalculatePaymentTermFromCreationDate As Boolean
    Public Property CalculatePaymentTermFromCreationDate() As Boolean
        Get
            Return Me._CalculatePaymentTermFromCreationDate
        End Get
        Set(ByVal value As Boolean)
            Me._CalculatePaymentTermFromCreationDate = value
        End Set
    End Property

    ''' <summary>
    ''' Used only when UsePaymentTerm is False; Nothing leaves the value date from CreateInvoice
    ''' untouched.
    ''' </summary>
    Private _ManualValueDate? As Date
    Public Property ManualValueDate() As Date?
        Get
            Return Me._ManualValueDate
        End Get
        Set(ByVal value As Date?)
            Me._ManualValueDate = value
        End Set
    End Property

    ''' <summary>
    ''' Both ends count as whole days. The loaders select dates from DateFrom up to, but not
    ''' including, the day after DateTo.
    ''' </summary>
    Private _DateFrom As Date
    Public Property DateFrom() As Date
        Get
            Return Me._DateFrom
        End Get
        Set(ByVal value As Date)
            Me._DateFrom = value
        End Set
    End Property

    Private _DateTo As Date
    Public Property DateTo() As Date
        Get
            Return Me._DateTo
        End Get
        Set(ByVal value As Date)
            Me._DateTo = value
        End Set
    End Property

    ''' <summary>
    ''' In Trash runs this filters the waste data, picks the area for installation fees and is
    ''' handed to the source.
    ''' </summary>
    Private _AreaCode As String
    Public Property AreaCode() As String
        Get
            Return Me._AreaCode
        End Get
        Set(ByVal value As String)
            Me._AreaCode = value
        End Set
    End Property

    Private _WasteTypeCode As String
    Public Property WasteTypeCode() As String
        Get
            Return Me._WasteTypeCode
        End Get
        Set(ByVal value As String)
            Me._WasteTypeCode = value
        End Set
    End Property

    ''' <summary>
    ''' New Guid yields Guid.Empty. The key is passed to the source constructor for both Recyclable
    ''' and Trash runs.
    ''' </summary>
    Private _AdrKey As New Guid
    Public Property AdrKey() As Guid
        Get
            Return Me._AdrKey
        End Get
        Set(ByVal value As Guid)
            Me._AdrKey = value
        End Set
    End Property

    ''' <summary>
    ''' Passed to the source only for Recyclable runs.
    ''' </summary>
    Private _TourKey As New Guid
    Public Property TourKey() As Guid
        Get
            Return Me._TourKey
        End Get
        Set(ByVal value As Guid)
            Me._TourKey = value
        End Set
    End Property

    Private _ObjItemKey As New Guid
    Public Property ObjItemKey() As Guid
        Get
            Return Me._ObjItemKey
        End Get
        Set(ByVal value As Guid)
            Me._ObjItemKey = value
        End Set
    End Property

#End Region

#Region " Methods "

    ''' <summary>
    ''' Logs and reports the cancel, then signals the token. Start checks the token after loading
    ''' and after each processed record, and rolls back. Start also calls this itself when a number
    ''' range runs out, so that path ends as a cancel.
    ''' </summary>
    Public Sub CancelProcess()
        If Me.cts Is Nothing = False Then
            Log.Warning(InvoiceGeneratorStrings.LogCancelInvRun)
            Me.Report(progressText:=InvoiceGeneratorStrings.LogCancelInvRun, isIndeterminate:=True)
            Me.cts.Cancel()
        End If
    End Sub

#Region " Main Process" 

    ''' <summary>
    ''' Returns True only after every record has been handled and the run, the source data and the
    ''' DocParam counters are saved and the transaction is committed. Precondition failures (no
    ''' DocType, DockFeeByObject, no data, all records closed, no run number) return False before
    ''' the transaction begins. Exceptions roll back and are rethrown after Finally has written the
    ''' closing log lines.
    ''' </summary>
    Private Function Start(ByVal ct As CancellationToken) As Boolean
        Dim ds As GallanixDataSet = GallanixDataSet.GetInstance
        Dim dtStart As Date = Date.Now
        Dim dtFinish As Date
        Dim result As Boolean = False
        Dim isCancelled As Boolean = False
        Dim curInvSource As InvGenSource = Nothing
        Dim curInvRun As InvoiceRun = Nothing
        Try
            Log.InfoFormat(InvoiceGeneratorStrings.LogInfoInvoiceRunStarted, dtStart)
            'Check if all neccessary Infos where collected and are valid
            If Me.DocParam.DocType Is Nothing Then
                Log.ErrorFormat(InvoiceGeneratorStrings.LogErrorNoDocType, Me.DocParam.ToString)
                Return False
            End If

            ' Pricing by object size has no implementation here, so such parameters stop the run
            ' before any data is loaded.
            If Me.DocParam.DockFeeByObject Then
                Log.ErrorFormat("Preisfindung nach Grösse ist nicht implementiert. ({0})", Me.DocParam.ToString)
                Return False
            End If

            'Load Data for the InvoiceRun
            curInvSource = Me.GetInvSourceData(Me.DateFrom, Me.DateTo)

            ' Loading can take long. A cancel during the load stops the run here, before a run
            ' number is taken.
            If ct.IsCancellationRequested Then
                Log.Warning(InvoiceGeneratorStrings.LogCanceledInvRun)
                Return result
            End If

            If curInvSource Is Nothing OrElse curInvSource.Count = 0 Then
                Log.Error(InvoiceGeneratorStrings.LogNoData)
                Return result
            End If

            ' At least one record must still be open; the loop would skip closed records anyway.
            If curInvSource.Where(Function(itm) itm.Closed = False).Count = 0 Then
                Log.Error(InvoiceGeneratorStrings.LogErrorAllDataClosed)
                Return result
            End If

            ' Runs DocParam.CheckActualNumbers before the first header takes a number.
            Me.DocParam.CheckActualNumbers(True)

            'Check and set InvoiceRunNr
            If Me.GetNextInvoiceRunNr() = -1 Then Return result

            'Write informations about used Params in to Log
            Me.WriteParamsToLog()

            'Update Waste Data Addresses with new Values
            If Me.InvoiceRunType = InvoiceRunType.Trash Then
                ' Runs before BeginTransaction and saves the source itself, so it lies outside the
                ' run's transaction; its failures are only logged.
                Me.UpdateWasteDataAddresses(curInvSource)
            End If

            Dim countOfInv As Integer = 0
            Dim i As Integer = 0
            ' First progress report: value 0 of Count, with 0 invoices.
            Me.Report(message:=InvoiceGeneratorStrings.LogStartProcessing, value:=i, progressText:=InvoiceRunManager.CreateProgressText(i, curInvSource.Count, countOfInv), maximum:=curInvSource.Count, minimum:=0)
            'Begin invoice run Transaction
            ds.BeginTransaction()

            'Create InvoiceRun
            curInvRun = Me.CreateInvoiceRun()
            'Set the Starttime to use it in finally block
            curInvRun.RunStartTime = dtStart

            ' These variables carry the grouping state from record to record: the open header, the
            ' current group address and object-item text, flags telling whether a group or
            ' object-item title was written and still needs its total, the pending docking fees,
            ' the record kept for the installation fee, and the last invoice- and group-address
            ' keys, both starting as Guid.Empty.
            Dim curInvGenRecord As InvGenRecord = Nothing
            Dim curGroupAdr As Address.Address = Nothing
            Dim curObjItmText As String = ""
            Dim curGroupAdrAdded As Boolean = False
            Dim createObjItmLine As Boolean = False
            Dim curDocHdr As DocHdr = Nothing
            Dim dockFeeList As List(Of DocDetailsInfo) = New List(Of DocDetailsInfo)
            Dim dependentField1ValuNext As Guid
            Dim curGroupAdrKey As Guid
            Dim createInv As Boolean

            ' Records are grouped in source order, so records of one invoice address must be
            ' adjacent. A key seen again after a different key starts a new invoice; for example,
            ' keys A, A, B, A give three invoices.
            For Each invGenRec In curInvSource
                invGenRec.RaiseChangeEvents = False
                i += 1
                Me.Report(message:=invGenRec.ToString,
                          value:=i, progressText:=InvoiceRunManager.CreateProgressText(i, curInvSource.Count, countOfInv))

                ' Closed records, already invoiced records, inactive object items and records
                ' without location or invoice address are logged and skipped. They are not marked,
                ' and no cancellation check happens for them.
                If invGenRec.Closed Then
                    Log.TraceFormat(InvoiceGeneratorStrings.LogWarningDataIsInvoicedAndClosed, invGenRec)
                ElseIf invGenRec.Invoiced Then
                    Log.TraceFormat(InvoiceGeneratorStrings.LogWarningDataIsInvoiced, invGenRec)
                ElseIf Not invGenRec.ObjectItem Is Nothing AndAlso invGenRec.ObjectItem.IsActiv = False Then
                    Log.ErrorFormat(InvoiceGeneratorStrings.LogErrorDataEntryObjItemIsInactive, invGenRec)
                ElseIf invGenRec.Location Is Nothing Then
                    Log.ErrorFormat(InvoiceGeneratorStrings.LogErrorDataEntryNoAdrFound, invGenRec)
                ElseIf invGenRec.InvoiceAdr Is Nothing Then
                    Log.ErrorFormat(InvoiceGeneratorStrings.LogErrorDataEntryNoInvAdrFound, invGenRec)
                Else
                    'Determine if a new invoice should be created
                    'SO 2 Level: Invoice Address
                    If dependentField1ValuNext <> invGenRec.InvAdrKey Then
                        ' A change of the invoice-address key from the previous processed record
                        ' opens a new invoice.
                        createInv = True
                        dependentField1ValuNext = invGenRec.InvAdrKey
                    End If

                    'Determine if a new invoice should be created
                    'SO 1 Level: Group Address
                    If curGroupAdrKey <> invGenRec.GrpAdrKey Then
                        ' A change of the group key opens a new invoice only when the record asks
                        ' for single invoices. Otherwise the group becomes a new titled section of
                        ' the current invoice further below.
                        If invGenRec.InvoicePerCode = Api.Address.InvCollective.SingleInvoice Then
                            createInv = True
                        End If
                    End If

                    If createInv = True Then
                        'Close active invoice
                        createInv = False
                        ' Closes the open header in a fixed order: object-item total, pending
                        ' docking fees, installation fee, group total without an empty line, then
                        ' TrySaveDocHdr. For the first invoice no header is open yet, so nothing
                        ' is closed.
                        If Not curDocHdr Is Nothing Then    'Enteres only after first invoice is sucessfully created
                            If createObjItmLine Then
                                Me.CreateTotAndEmpty(curDocHdr, curObjItmText, False)
                                createObjItmLine = False
                            End If

                            'Create dockingfee for last objItem
                            Me.CreateDockingFee(curDocHdr, dockFeeList)

                            Me.CreateInstallFee(curDocHdr, curInvGenRecord)

                            If curGroupAdrAdded = True Then
                                Me.CreateTotAndEmpty(curDocHdr, IIf(Not curGroupAdr Is Nothing, curGroupAdr.ToString, ""), False)
                                curGroupAdrAdded = False
                            End If
                            ' Only a successful save is counted. After it the counters are
                            ' compared with their range ends; for example, InvNbrActual 501
                            ' against InvNbrEnd 500 stops the run. The stop takes the cancel path,
                            ' so the whole transaction, including invoices already saved, is
                            ' rolled back.
                            If curDocHdr.TrySaveDocHdr(Me.DocParam, curInvSource, curInvGenRecord) Then
                                countOfInv += 1
                                If (Me.DocParam.UseDocNbr AndAlso Me.DocParam.DocNbrActual > Me.DocParam.DocNbrEnd) OrElse
                                   (Me.DocParam.UseInvNbr AndAlso Me.DocParam.InvNbrActual > Me.DocParam.InvNbrEnd) Then
                                    If Me.DocParam.UseDocNbr AndAlso Me.DocParam.DocNbrActual > Me.DocParam.DocNbrEnd Then
                                        Dim msg As String = "There are no more free Document Numbers available in the range specified in the DocParam. The process will be cancelled."
                                        System.Windows.MessageBox.Show(msg, "Run out of Document Numbers", System.Windows.MessageBoxButton.OK, System.Windows.MessageBoxImage.Hand)
                                    End If
                                    If Me.DocParam.UseInvNbr AndAlso Me.DocParam.InvNbrActual > Me.DocParam.InvNbrEnd Then
                                        Dim msg As String = "There are no more free Invoice Numbers available in the range specified in the DocParam. The process will be cancelled."
                                        System.Windows.MessageBox.Show(msg, "Run out of Invoice Numbers", System.Windows.MessageBoxButton.OK, System.Windows.MessageBoxImage.Hand)
                                    End If
                                    Me.CancelProcess()
                                    isCancelled = True
                                    Exit For
                                End If
                            End If
                        End If

                        'Create New Invoice
                        dockFeeList.Clear()
                        ' Clearing the fee list and resetting the flags keeps anything from the
                        ' previous invoice out of the new header.
                        createObjItmLine = False
                        curGroupAdrAdded = False
                        curDocHdr = Me.CreateInvoice(invGenRec)
                        'Reset the grpAdrKey, to be sure a new Address will be created
                        curGroupAdrKey = Nothing
                    End If

                    'SO 1 Level: Group Address
                    'Criterias to determine if a new Address should be created
                    If curGroupAdrKey <> invGenRec.GrpAdrKey Then
                        ' Runs on a group change inside an invoice, and always right after a new
                        ' invoice because the key was reset. It closes the previous object-item
                        ' section, flushes its fees, and ends the previous group with a total and
                        ' an empty line.
                        If createObjItmLine Then
                            Me.CreateTotAndEmpty(curDocHdr, curObjItmText, False)
                            createObjItmLine = False
                        End If

                        'Create dockingfee for last objItem
                        Me.CreateDockingFee(curDocHdr, dockFeeList)

                        'Create the Installationfee
                        Me.CreateInstallFee(curDocHdr, curInvGenRecord)

                        If curGroupAdrAdded = True Then
                            Me.CreateTotAndEmpty(curDocHdr, IIf(Not curGroupAdr Is Nothing, curGroupAdr.ToString, ""), True)
                            curGroupAdrAdded = False
                        End If
                        ' Guid.Empty means the record has no group address, so no title is written
                        ' and its lines sit directly in the invoice. A key whose address is not
                        ' loaded is logged and also gets no title.
                        curGroupAdrKey = invGenRec.GrpAdrKey
                        curGroupAdr = invGenRec.GrpAdr
                        If Not curGroupAdrKey = Guid.Empty Then 'Group address is used
                            If invGenRec.GrpAdr Is Nothing Then
                                Log.ErrorFormat(InvoiceGeneratorStrings.LogErrorAddressKeyNotFound, invGenRec.GrpAdrKey)
                            Else
                                curDocHdr.CreateDocDetailTit(invGenRec.GrpAdr.ToString)
                                curGroupAdrAdded = True
                                ' Clearing the object-item text forces the Trash check below to
                                ' write the object-item title again under the new group.
                                curObjItmText = ""  'ClearDependentFields
                            End If
                        End If
                    End If

                    ' In Trash runs each change of object-item text starts a titled section. The
                    ' previous section is closed first unless none was open (empty text). For
                    ' example, texts X, X, Y give titles X and Y, with X's total and fees written
                    ' before Y's title.
                    If (Me.InvoiceRunType = InvoiceRunType.Trash) AndAlso (curObjItmText <> invGenRec.ObjectItemString) Then
                        If Not String.IsNullOrWhiteSpace(curObjItmText) Then
                            If createObjItmLine Then
                                Me.CreateTotAndEmpty(curDocHdr, curObjItmText, False)
                                createObjItmLine = False
                            End If
                            'Create dockingfee for last objItem
                            Me.CreateDockingFee(curDocHdr, dockFeeList)
                            Me.CreateInstallFee(curDocHdr, curInvGenRecord)
                        End If
                        curObjItmText = invGenRec.ObjectItemString
                        curDocHdr.CreateDocDetailTit(curObjItmText)
                        createObjItmLine = True
                    End If

                    ' Object-item sources produce an installation-fee line; every other source
                    ' produces a normal detail line.
                    If invGenRec.SrcType = SourceType.ObjectItem Then
                        curDocHdr.CreateDocDetailInstFee(Me, invGenRec)
                    Else
                        curDocHdr.CreateDocDetail(Me, invGenRec)
                    End If


                    'Create Dockingfee
                    If (Me.InvoiceRunType = InvoiceRunType.Trash) AndAlso (invGenRec.SrcType = SourceType.WasteDatas) Then
                        ' Docking prices are collected per record and written only when the
                        ' object-item section, group or invoice closes. Pricing runs through
                        ' ExecutePricingOnApplicationDispatcher, and a Nothing price adds no fee.
                        If Me.DocParam.DockingFee Then
                            Dim docDetInfo As DocDetailsInfo = ObjItemPricingExtensions.ExecutePricingOnApplicationDispatcher(Of DocDetailsInfo)(
                                   Function() As DocDetailsInfo
                                       Return invGenRec.GetDockingPrice(Me)
                                   End Function)
                            If Not docDetInfo Is Nothing Then
                                Me.AddDockingFee(dockFeeList, docDetInfo)
                            End If
                        End If

                        ' Remembers the latest waste record, so CreateInstallFee can add its
                        ' object item's fee when the section closes.
                        If Me.DocParam.InstallationFee Then
                            curInvGenRecord = invGenRec
                        End If
                    End If

                    'Mark the Record as processed 
                    invGenRec.InvoiceRunNbr = Me.InvoiceRunNr
                    ' A header without a number is logged as an error, but the record is still
                    ' marked invoiced with the run number.
                    If Not String.IsNullOrWhiteSpace(curDocHdr.GetNumber) Then
                        invGenRec.InvoiceNbr = curDocHdr.GetNumber
                    Else
                        Log.Error(InvoiceGeneratorStrings.LogErrorCanNotSetInvoiceNr)
                    End If
                    invGenRec.Invoiced = True
                    invGenRec.RaiseChangeEvents = True
                    ' Cancellation is checked only after a record has been fully processed, so the
                    ' current record's lines are complete when the loop exits.
                    If ct.IsCancellationRequested Then
                        isCancelled = True
                        Exit For
                    End If
                End If
            Next

            ' Cancel path: calls Cancel on the object item of the kept installation-fee record, on
            ' the open header and on the new run record, rolls back the transaction and returns
            ' False.
            If isCancelled Then
                'The Process is cancelled
                If Not curInvGenRecord Is Nothing Then curInvGenRecord.ObjectItem.Cancel()
                If Not curDocHdr Is Nothing Then curDocHdr.Cancel()
                curInvRun.Cancel()
                ds.RollbackTransaction()
                Log.Warning(InvoiceGeneratorStrings.LogCanceledInvRun)
                Return result
            End If

            ' If the last Doc is not finished..
            If Not curDocHdr Is Nothing Then
                ' No later record will trigger closing the last open header, so it is closed here
                ' with the same sequence as inside the loop.
                If createObjItmLine Then
                    Me.CreateTotAndEmpty(curDocHdr, curObjItmText, False)
                    createObjItmLine = False
                End If
                'Create dockingfee for last objItem
                Me.CreateDockingFee(curDocHdr, dockFeeList)
                Me.CreateInstallFee(curDocHdr, curInvGenRecord)
                If curGroupAdrAdded = True Then
                    Me.CreateTotAndEmpty(curDocHdr, IIf(Not curGroupAdr Is Nothing, curGroupAdr.ToString, ""), False)
                    curGroupAdrAdded = False
                End If
                ' Same range check as in the loop. Here the rollback runs inline because the loop
                ' has already ended.
                If curDocHdr.TrySaveDocHdr(Me.DocParam, curInvSource, curInvGenRecord) Then
                    countOfInv += 1
                    If (Me.DocParam.UseDocNbr AndAlso Me.DocParam.DocNbrActual > Me.DocParam.DocNbrEnd) OrElse
                       (Me.DocParam.UseInvNbr AndAlso Me.DocParam.InvNbrActual > Me.DocParam.InvNbrEnd) Then
                        If Me.DocParam.UseDocNbr AndAlso Me.DocParam.DocNbrActual > Me.DocParam.DocNbrEnd Then
                            Dim msg As String = "There are no more free Document Numbers available in the range specified in the DocParam. The process will be cancelled."
                            System.Windows.MessageBox.Show(msg, "Run out of Document Numbers", System.Windows.MessageBoxButton.OK, System.Windows.MessageBoxImage.Hand)
                        End If
                        If Me.DocParam.UseInvNbr AndAlso Me.DocParam.InvNbrActual > Me.DocParam.InvNbrEnd Then
                            Dim msg As String = "There are no more free Invoice Numbers available in the range specified in the DocParam. The process will be cancelled."
                            System.Windows.MessageBox.Show(msg, "Run out of Invoice Numbers", System.Windows.MessageBoxButton.OK, System.Windows.MessageBoxImage.Hand)
                        End If
                        Me.CancelProcess()
                        If Not curInvGenRecord Is Nothing Then curInvGenRecord.ObjectItem.Cancel()
                        If Not curDocHdr Is Nothing Then curDocHdr.Cancel()
                        curInvRun.Cancel()
                        ds.RollbackTransaction()
                        Log.Warning(InvoiceGeneratorStrings.LogCanceledInvRun)
                        Return result
                    End If
                End If

            End If


            'Save the InvoiceRun with logging
            If Not curInvRun.SaveWithLogging Then Return result

            'Save the Invoice Runinfo on all Data
            Me.Report(progressText:=InvoiceGeneratorStrings.LogTraceSaveProcessedData, isIndeterminate:=True, cancelBtnIsDisabled:=True)

            'Save InvSource
            If Not curInvSource.SaveWithLogging Then Return result

            'Save InvoiceRun to database
            curInvRun.RunEndTime = DateTime.Now
            ' The run record is saved once more after RunEndTime is set; a failure at this point
            ' rolls the transaction back.
            If Not curInvRun.Save(False) Then
                ds.RollbackTransaction()
                Return result
            End If

            'Reset the InvNr to 0
            Me.InvoiceRunNr = 0

            'Save DocParam
            If Me.DocParam.Doc Is Nothing = False Then Me.DocParam.Doc.Save(False)
            ' DocParam's Doc, Inv and Acc holders and DocParam itself are saved inside the
            ' transaction, so the consumed numbers are committed together with the invoices.
            If Me.DocParam.Inv Is Nothing = False Then Me.DocParam.Inv.Save(False)
            If Me.DocParam.Acc Is Nothing = False Then Me.DocParam.Acc.Save(False)
            Me.DocParam.Save(False)

            'Commit database transaction
            ds.CommitTransaction()


            result = True

        Catch ex As Exception
            ' Cancels pending DocParam and run-list edits, rolls back and rethrows; Finally still
            ' runs.
            Log.Fatal(ex)
            Me.DocParam.Cancel()
            Me.InvManager.InvoiceRuns.Cancel()
            ds.RollbackTransaction()
            Throw
        Finally
            ' Releases the loaded source whether the run succeeded or not.
            If Not curInvSource Is Nothing Then
                curInvSource.Clear()
                curInvSource = Nothing
            End If

            ' Only a successful run writes the summary. That fills logDescrText and replaces
            ' protName before StartAsync uses them.
            If result = True AndAlso Not curInvRun Is Nothing Then Me.WriteRunSummaryToLog(New InvoiceRunInfo(curInvRun))
            dtFinish = Date.Now
            ' When result is False, the token state separates a cancel from an error. A
            ' number-range stop counts as a cancel because it calls CancelProcess.
            Me.CompletingAndOpenLogFile(result, dtStart, dtFinish, ct.IsCancellationRequested)
        End Try
        Return result
    End Function

#End Region

    ''' <summary>
    ''' Each figure is written as a log line and also collected into a text block. The first line,
    ''' with run number and start time, is not logged; it becomes the protocol name instead.
    ''' </summary>
    Private Sub WriteRunSummaryToLog(ByVal runInfo As InvoiceRunInfo)
        If runInfo Is Nothing Then Exit Sub

        Dim ilb As New StringBuilder
        Dim line As String

        line = String.Format(Generator.InvoiceGeneratorStrings.LogSummaryInvRunInfo, runInfo.InvRun.RunNr, runInfo.InvRun.RunStartTime)
        ilb.AppendLine(line)
        protName = line

        ' The counts come from the shared logger, so they include every error and warning logged
        ' during the run.
        line = String.Format(Generator.InvoiceGeneratorStrings.LogSummaryCountOfErrors, Log.CountOfError)
        ilb.AppendLine(line)
        Log.Info(line)

        line = String.Format(Generator.InvoiceGeneratorStrings.LogSummaryCountOfWarnings, Log.CountOfWarning)
        ilb.AppendLine(line)
        Log.Info(line)

        line = String.Format(Generator.InvoiceGeneratorStrings.LogSummaryCountOfInvoices, runInfo.InvoiceCount)
        ilb.AppendLine(line)
        Log.Info(line)

        line = String.Format(Generator.InvoiceGeneratorStrings.LogSummaryTotAmountNet, runInfo.TotNetAmount)
        ilb.AppendLine(line)
        Log.Info(line)

        line = String.Format(Generator.InvoiceGeneratorStrings.LogSummaryTotAmountVat, runInfo.TotAmountVat)
        ilb.AppendLine(line)
        Log.Info(line)

        line = String.Format(Generator.InvoiceGeneratorStrings.LogSummaryTotAmountGross, runInfo.TotalAmount)
        ilb.AppendLine(line)
        Log.Info(line)

        line = String.Format(Generator.InvoiceGeneratorStrings.LogSummaryInvNrFromTo, runInfo.InvNumberRange)
        ilb.AppendLine(line)
        Log.InfoFormat(line)

        logDescrText = ilb.ToString
    End Sub

#Region " Invoice "

    ''' <summary>
    ''' Recyclable runs use cleaning data filtered by date and by DocParam's cleaning setting,
    ''' together with tour and address keys. Trash runs use waste data filtered by date and area,
    ''' together with area, waste type and address, and add installation-fee object items only when
    ''' InstFeeAsap is set. AccountInvoice matches no loader, so the result stays Nothing, a warning
    ''' is logged and Start stops with no data.
    ''' </summary>
    Private Function GetInvSourceData(ByVal fromDate As Date, ByVal toDate As Date) As InvGenSource
        Dim result As InvGenSource = Nothing

        Log.TraceFormat(InvoiceGeneratorStrings.LogTraceLoadData, fromDate, toDate)

        Me.Report(message:=String.Format(InvoiceGeneratorStrings.LogTraceLoadData, fromDate, toDate), isIndeterminate:=True)

        Select Case Me.InvoiceRunType
            Case InvoiceRunType.Recyclable
                result = New InvGenSource(Me.GetCleanedsForInvoicing(fromDate, toDate), Me.TourKey, Me.AdrKey)
            Case InvoiceRunType.Trash
                If Me.DocParam.InstFeeAsap Then
                    result = New InvGenSource(Me.GetWasteDataForInvoicing(fromDate, toDate), Me.GetObjectItemsForInstFee(), Me.AreaCode, Me.WasteTypeCode, Me.AdrKey)
                Else
                    result = New InvGenSource(Me.GetWasteDataForInvoicing(fromDate, toDate), Nothing, Me.AreaCode, Me.WasteTypeCode, Me.AdrKey)
                End If
            Case InvoiceRunType.AccountInvoice
        End Select

        If result Is Nothing Then
            Log.Warning(InvoiceGeneratorStrings.LogWarningNoSourceDataFound)
            Return result
        End If
        Log.TraceFormat(InvoiceGeneratorStrings.LogTraceDataLoaded, result.Count)
        Return result
    End Function

    ''' <summary>
    ''' Builds a filter for undeleted, uninvoiced cleanings in the date range, ordered by clean
    ''' date. Dates are written in the invariant format so the filter text does not depend on the
    ''' thread's culture. Loading errors are wrapped in InvalidOperationException.
    ''' </summary>
    Private Function GetCleanedsForInvoicing(ByVal fromDate As Date, ByVal toDate As Date) As Cleaneds
        Dim result As Cleaneds
        Try
            Dim wh As New StringBuilder
            wh.Append("([Deleted] = 0)")
            wh.Append(" AND ")
            wh.Append("([Invoiced] = 0)")
            wh.Append(" AND ")
            wh.Append("([CleanDate] >= '")
            wh.Append(fromDate.ToString(DateTimeFormatInfo.InvariantInfo))
            wh.Append("' AND ")
            wh.Append("[CleanDate] < '")
            ' The upper bound is the start of the day after toDate with a strict less-than, so
            ' records with any time on toDate are included.
            wh.Append(toDate.AddDays(1).ToString(DateTimeFormatInfo.InvariantInfo))
            wh.Append("')")
            ' Both adds no condition; the other two settings keep only records with CleanedOnly 0
            ' or 1 respectively.
            Select Case Me.DocParam.CleaningInvoice
                Case CleaningInvoice.Both
                Case CleaningInvoice.OnlyNoCleaning
                    wh.Append(" AND ")
                    wh.Append("[CleanedOnly] = ")
                    wh.Append("0")
                Case CleaningInvoice.OnlyCleaning
                    wh.Append(" AND ")
                    wh.Append("[CleanedOnly] = ")
                    wh.Append("1")
            End Select

            result = New Cleaneds(Me.ContManager, True)
            result.Select(wh.ToString, "[CleanDate]")
        Catch ex As Exception
            Throw New InvalidOperationException(InvoiceGeneratorStrings.ExceptionErrorLoadingCleaningData, ex)
        End Try
        Return result

    End Function

    ''' <summary>
    ''' Uses the same date filter as the cleaning data plus an exact area-code match, ordered by
    ''' date. Loading errors are wrapped in InvalidOperationException.
    ''' </summary>
    Private Function GetWasteDataForInvoicing(ByVal fromDate As Date, ByVal toDate As Date) As WasteDatas
        Dim result As WasteDatas
        Try
            Dim wh As New StringBuilder
            wh.Append("([Deleted] = 0)")
            wh.Append(" AND ")
            wh.Append("([Invoiced] = 0)")
            wh.Append(" AND ")
            wh.Append("([Date] >= '")
            wh.Append(fromDate.ToString(DateTimeFormatInfo.InvariantInfo))
            wh.Append("' AND ")
            wh.Append("[Date] < '")
            wh.Append(toDate.AddDays(1).ToString(DateTimeFormatInfo.InvariantInfo))
            wh.Append("')")
            wh.Append(" AND ")
            wh.Append("([AreaCode] = '")
            ' Doubling single quotes keeps the area code inside its string literal in the filter.
            wh.Append(Replace(Me.AreaCode, "'", "''"))
            wh.Append("')")

            result = New WasteDatas(Me.BalanceManager, True)
            result.Select(wh.ToString, "[Date]")
        Catch ex As Exception
            Throw New InvalidOperationException(InvoiceGeneratorStrings.ExceptionErrorLoadingWeighingData, ex)
        End Try
        Return result

    End Function

    ''' <summary>
    ''' Returns Nothing when no area code is set or the area is not loaded, which leaves the Trash
    ''' source without installation-fee items. Otherwise it selects object items with IsBalance 1
    ''' and IdentPriceCharged 0 in that area, ordered by ObjectIDMan.
    ''' </summary>
    Private Function GetObjectItemsForInstFee() As Parts.ObjectItems
        Dim result As Parts.ObjectItems
        If String.IsNullOrWhiteSpace(Me.AreaCode) Then Return Nothing

        Dim curArea As Address.Area = GetArea(Me.AreaCode)
        If curArea Is Nothing Then Return Nothing
        Dim wh As New StringBuilder
        wh.Append("([IsBalance] = 1)")
        wh.Append(" AND ")
        wh.Append("([IdentPriceCharged] = 0)")
        wh.Append(" AND ")
        wh.Append("([AreaCode] = '")
        ' The filter uses the code of the area that was found, not the raw property, with quotes
        ' doubled.
        wh.Append(Replace(curArea.AreaCode, "'", "''"))
        wh.Append("')")

        result = New Parts.ObjectItems(Me.PartsManager, True)
        result.Select(wh.ToString, "ObjectIDMan")
        Return result
    End Function

    ''' <summary>
    ''' Looks the area up by its unique key; an empty area list returns Nothing without a lookup.
    ''' </summary>
    Private Function GetArea(ByVal code As String) As Address.Area
        If String.IsNullOrWhiteSpace(code) Then Return Nothing
        If Me.AdrManager.Areas.Count = 0 Then Return Nothing
        Return Me.AdrManager.Areas.ItemByUk(code)
    End Function

    ''' <summary>
    ''' Creates the header through InvManager with the run's DocParam, value date, run type and
    ''' invoice address, then stamps the run number and value date with change events off. Any
    ''' failure is logged as fatal and rethrown wrapped in InvalidOperationException, which ends
    ''' Start through its catch.
    ''' </summary>
    Private Function CreateInvoice(ByVal genRecord As InvGenRecord) As DocHdr
        Dim result As DocHdr = Nothing
        Try
            If genRecord Is Nothing Then Throw New ArgumentNullException("invGenRecord")

            Log.Trace(InvoiceGeneratorStrings.LogTraceCreateInvoice)

            Dim invContactFullName As String = Nothing
            ' A blank contact name is passed as Nothing.
            If Not String.IsNullOrWhiteSpace(genRecord.InvoiceAdr.InvContactFullName) Then invContactFullName = genRecord.InvoiceAdr.InvContactFullName

            result = Me.InvManager.CreateInvoice(Me.DocParam, Me.ValueDate, Me.InvoiceRunType, genRecord.InvAdrKey, invContactFullName, True)


            Dim creationDate As Date = Date.Now
            With result
                .RaiseChangeEvents = False

                .InvoiceRunNbr = Me.InvoiceRunNr

                'Set the ValueDate
                Me.ApplyValueDate(result, creationDate)


                'Set Intro and EndTextes from the address, that the documents will be grouped by the address
                If Me.CanCopyText(genRecord.InvoiceAdr) AndAlso genRecord.GrpAdrKey <> genRecord.InvAdrKey Then
                    ' The group address's header and footer texts are copied only when CanCopyText
                    ' allows it for the invoice address and the group address differs from the
                    ' invoice address.
                    .IndInvoiceTxtxT1.AppendRtfText(genRecord.GrpAdr.GetHeaderText1)
                    .IndInvoiceTxtxT2.AppendRtfText(genRecord.GrpAdr.GetHeaderText2)
                    .IndInvoiceTxtxB1.AppendRtfText(genRecord.GrpAdr.GetFooterText1)
                    .IndInvoiceTxtxB2.AppendRtfText(genRecord.GrpAdr.GetFooterText2)
                End If
                .EndEdit()
                .RaiseChangeEvents = True
            End With

            Log.TraceFormat(InvoiceGeneratorStrings.LogInfoCreatedInvoice, result.GetNumber)

        Catch ex As Exception
            Log.Fatal(InvoiceGeneratorStrings.LogErrorCreateInvoice, ex)
            Throw New InvalidOperationException(InvoiceGeneratorStrings.LogErrorCreateInvoice, ex)
        End Try

        Return result

    End Function

    ''' <summary>
    ''' For example, with UsePaymentTerm and CalculatePaymentTermFromCreationDate both True and
    ''' CashNetDays 30, the value date becomes the creation day at midnight plus 30 days;
    ''' CashNetDays without a value adds 0 days. With calculation off, or without a payment term of
    ''' that type, the date from CreateInvoice stays.
    ''' </summary>
    Private Sub ApplyValueDate(ByVal hdr As DocHdr, ByVal creationDate As Date)
        If Me.UsePaymentTerm Then
            If Me.CalculatePaymentTermFromCreationDate Then
                Dim pt As Api.Financial.PaymentTerm = TryCast(hdr.PaymentTerm, Api.Financial.PaymentTerm)
                If Not pt Is Nothing Then
                    hdr.ValueDate = creationDate.Date.AddDays(pt.CashNetDays.GetValueOrDefault)
                End If
            End If
        Else
            If Me.ManualValueDate.HasValue Then
                hdr.ValueDate = Me.ManualValueDate.Value
            End If
        End If
    End Sub

    ''' <summary>
    ''' Recyclable runs allow copying when either the material or the cleaning collective setting is
    ''' SingleInvoice or InvoicePerBillingAddress. Trash runs check only the rubbish setting.
    ''' AccountInvoice and a missing address never allow it.
    ''' </summary>
    Private Function CanCopyText(ByVal invoiceAdr As Address.Address) As Boolean
        If invoiceAdr Is Nothing Then Return False

        Select Case Me.InvoiceRunType
            Case InvoiceRunType.Recyclable
                'Der Text soll immer im Material gesammelt werden
                If invoiceAdr.InvCollectiveValueMaterial = Address.InvCollective.SingleInvoice OrElse
                   invoiceAdr.InvCollectiveValueMaterial = Address.InvCollective.InvoicePerBillingAddress Then
                    Return True
                ElseIf invoiceAdr.InvCollectiveCleaning = Address.InvCollective.SingleInvoice OrElse
                   invoiceAdr.InvCollectiveCleaning = Address.InvCollective.InvoicePerBillingAddress Then
                    Return True
                Else
                    Return False
                End If

            Case InvoiceRunType.Trash
                If invoiceAdr.InvCollectiveRubbish = Address.InvCollective.SingleInvoice OrElse
                   invoiceAdr.InvCollectiveRubbish = Address.InvCollective.InvoicePerBillingAddress Then
                    Return True
                Else
                    Return False
                End If
            Case InvoiceRunType.AccountInvoice
                Return False

        End Select
        Return False
    End Function

    ''' <summary>
    ''' Adds the run record to the manager's run list and fills it from the current properties.
    ''' Start saves it only at the end, and calls Cancel on it on the cancel path.
    ''' </summary>
    Private Function CreateInvoiceRun() As InvoiceRun
        Dim result As InvoiceRun

        'Create InvoiceRun
        result = Me.InvManager.InvoiceRuns.AddNew

        With result
            .RunNr = Me.InvoiceRunNr
            .RunType = Me.InvoiceRunType
            .ValueDate = Me.ValueDate
            .DocParam = Me.DocParam.ParamName
            .DateFrom = Me.DateFrom
            .DateTo = Me.DateTo
            .Area = Me.GetAreaInfo()
            .WasteType = Me.GetWasteTypeInfo()
            .Adr = Me.GetAdrInfo()
            .Tour = Me.GetTourInfo()
            .ObjItem = Me.GetObjItemInfo()
            .RunUser = Me.App.CurrentUser
            .EndEdit()
        End With
        Return result

    End Function
#End Region

#Region " Delete InvoiceRun "

    ''' <summary>
    ''' Stores the progress sink and runs DeleteInvoiceRun on the thread pool; a failure surfaces
    ''' through the awaited task as the wrapped InvalidOperationException.
    ''' </summary>
    Public Async Function DeleteInvoiceRunAsync(invRunNr As Integer, progress As IProgress(Of ProgressInfo)) As Task(Of Boolean)
        Me.progress = progress
        Return Await Task.Run(Of Boolean)(Function() Me.DeleteInvoiceRun(invRunNr))
    End Function

    ''' <summary>
    ''' Undoes a run in one transaction: it unmarks the run's cleaning and waste records, deletes
    ''' its invoice headers and then deletes the run record. Records already closed keep their run
    ''' and invoice numbers. Any failure rolls everything back.
    ''' </summary>
    Private Function DeleteInvoiceRun(ByVal invRunNr As Integer) As Boolean
        Dim result As Boolean = False
        Dim ds As GallanixDataSet = GallanixDataSet.GetInstance

        Try
            'Begin invoice run Transaction
            ds.BeginTransaction()


            '1.Delete Data for InvoiceRun
            '-----------------------------------------------------------
            '-Reset Invoicing Stats on cleaning data
            '-Delete the related Invoices
            '-Reset Invoicing Stats in Waste data
            'Reset Invoicing Stats
            Dim countOfCleanedTotal, countOfCleaned As Integer
            countOfCleaned = 0
            Using cleanedList As Cleaneds = Me.GetCleanedsPerInvRunNr(invRunNr)
                countOfCleanedTotal = cleanedList.Count
                Me.Report(
                    message:=InvoiceGeneratorStrings.RepTextDelInvRunResetCleaningData,
                    value:=0,
                    maximum:=countOfCleanedTotal,
                    minimum:=0,
                    cancelBtnIsDisabled:=True)
                If cleanedList.Count > 0 Then
                    cleanedList.RaiseChangeEvents = False
                    cleanedList.RaiseListChangedEvents = False

                    For Each cleanedItem As Cleaned In cleanedList
                        countOfCleaned += 1
                        Me.Report(
                            value:=countOfCleaned,
                            progressText:=String.Format(InvoiceGeneratorStrings.CreateProgressTextCountOfCounts, countOfCleaned, countOfCleanedTotal))
                        cleanedItem.RaiseChangeEvents = False
                        If cleanedItem.Closed = False Then
                            cleanedItem.InvoiceRunNbr = Nothing
                            cleanedItem.InvoiceNbr = Nothing
                            cleanedItem.Invoiced = False
                        End If
                        cleanedItem.RaiseChangeEvents = True
                        ' Saves every 100 items and once more after the loop. For example, 250
                        ' items are saved at 100 and 200, and the final save covers the last 50.
                        If countOfCleaned Mod 100 = 0 Then
                            'InMemory save
                            cleanedList.Save(False)
                        End If
                    Next

                    'InMemory save
                    cleanedList.Save(False)
                End If
            End Using

            Dim countOfWasteDataTotal, countOfWasteData As Integer
            countOfWasteData = 0
            Using wasteDataList As WasteDatas = Me.GetWasteDatasPerInvRunNr(invRunNr)
                countOfWasteDataTotal = wasteDataList.Count
                Me.Report(
                    message:=InvoiceGeneratorStrings.RepTextDelInvRunResetWasteData,
                    value:=0,
                    maximum:=countOfWasteDataTotal,
                    minimum:=0,
                    cancelBtnIsDisabled:=True)
                If wasteDataList.Count > 0 Then
                    wasteDataList.RaiseChangeEvents = False
                    wasteDataList.RaiseListChangedEvents = False

                    For Each wasteDataItem As WasteData In wasteDataList
                        countOfWasteData += 1
                        Me.Report(
                            value:=countOfWasteData,
                            progressText:=String.Format(InvoiceGeneratorStrings.CreateProgressTextCountOfCounts, countOfWasteData, countOfWasteDataTotal))
                        wasteDataItem.RaiseChangeEvents = False
                        If wasteDataItem.Closed = False Then
                            wasteDataItem.InvoiceRunNbr = Nothing
                            wasteDataItem.InvoiceNbr = Nothing
                            wasteDataItem.Invoiced = False
                        End If
                        wasteDataItem.RaiseChangeEvents = True
                        If countOfWasteData Mod 100 = 0 Then
                            'InMemory save
                            wasteDataList.Save(False)
                        End If
                    Next

                    'InMemory save
                    wasteDataList.Save(False)

                End If
            End Using

            'delete the invoices
            Dim countOfInvDocTotal, countOfInvDoc As Integer
            countOfInvDoc = 0
            Using docHdrList As DocHdrs = Me.GetInvoicesPerInvRunNr(invRunNr)
                countOfInvDocTotal = docHdrList.Count
                Me.Report(
                        message:=InvoiceGeneratorStrings.RepTextDelInvRunDeleteInvoices,
                        value:=0,
                        maximum:=countOfInvDocTotal,
                        minimum:=0,
                        cancelBtnIsDisabled:=True)
                docHdrList.RaiseChangeEvents = False
                docHdrList.RaiseListChangedEvents = False

                Dim dp As DocParam = Nothing
                If docHdrList.Count > 0 Then
                    docHdrList.RaiseChangeEvents = False
                    docHdrList.RaiseListChangedEvents = False
                    ' Deleting from the last index down keeps the indexes not yet visited valid if
                    ' saving a deletion removes the entry from the list.
                    For i As Integer = docHdrList.Count - 1 To 0 Step -1
                        countOfInvDoc += 1
                        Me.Report(
                            value:=countOfInvDoc,
                            progressText:=String.Format(InvoiceGeneratorStrings.CreateProgressTextCountOfCounts, countOfInvDoc, countOfInvDocTotal))

                        ' The header at index 0 is handled last. Its DocParam is kept before the
                        ' delete, and CheckActualNumbers runs on it once after all headers are
                        ' gone; DocParams of the other headers get no such call.
                        If i = 0 Then dp = docHdrList(i).DocParam

                        docHdrList(i).Delete()
                        docHdrList.Save(False)

                        If i = 0 Then dp?.CheckActualNumbers(True)

                    Next
                End If
            End Using

            'Delete the InvoiceRun record
            Me.Report(message:=InvoiceGeneratorStrings.RepTextDeleteInvRun, cancelBtnIsDisabled:=True)
            ' A missing run record is skipped; the data changes above still commit.
            Using invRun As InvoiceRun = Me.InvManager.InvoiceRuns.ItemByUk(invRunNr)
                If Not invRun Is Nothing Then
                    invRun.Delete()
                    invRun.Save(False)
                End If
            End Using


            'Commit database transaction
            ds.CommitTransaction()

            result = True
            Me.Report(message:=InvoiceGeneratorStrings.RepTextDelInvRunSuccessfully, cancelBtnIsDisabled:=True)
        Catch ex As Exception
            ds.RollbackTransaction()
            Throw New InvalidOperationException(InvoiceGeneratorStrings.ExceptionErrorDeletingInvoiceRun, ex)
        End Try
        Return result
    End Function

#End Region

#Region " Close Invoice "

    Public Async Function CloseInvoicesAsync(invRunNr As Integer, progress As IProgress(Of ProgressInfo)) As Task(Of Boolean)
        Me.progress = progress
        Return Await Task.Run(Of Boolean)(Function() Me.CloseInvoices(invRunNr))
    End Function

    ''' <summary>
    ''' Closes a run in one transaction: the run's cleaning and waste records are marked closed,
    ''' each invoice header is flagged completed, and the run record gets status Closed with date
    ''' and user. Batches are saved every 50 items and once more after each loop. Failures roll back
    ''' and are rethrown wrapped.
    ''' </summary>
    Private Function CloseInvoices(ByVal invRunNr As Integer) As Boolean
        Dim result As Boolean = False
        Dim ds As GallanixDataSet = GallanixDataSet.GetInstance

        Try
            'Begin invoice run Transaction
            ds.BeginTransaction()


            '2.Close the InvoiceRun
            '-----------------------------------------------------------
            '-Set Closed erfasste Kehrichtwägedaten)
            '-Set Closed = True -> wäge verrechnete Reifen
            '-Set InvCompleted = True -> Invoice Header
            Dim countOfCleanedTotal, countOfCleaned As Integer
            countOfCleaned = 0
            Using cleanedList As Cleaneds = Me.GetCleanedsPerInvRunNr(invRunNr)
                countOfCleanedTotal = cleanedList.Count
                Me.Report(
                    message:=InvoiceGeneratorStrings.RepTextCloseInvRunCloseCleaningData,
                    value:=0,
                    maximum:=countOfCleanedTotal,
                    minimum:=0,
                    cancelBtnIsDisabled:=True)
                If cleanedList.Count > 0 Then
                    cleanedList.RaiseChangeEvents = False
                    cleanedList.RaiseListChangedEvents = False

                    For Each cleanedItem As Cleaned In cleanedList
                        countOfCleaned += 1
                        Me.Report(
                            value:=countOfCleaned,
                            progressText:=String.Format(InvoiceGeneratorStrings.CreateProgressTextCountOfCounts, countOfCleaned, countOfCleanedTotal))
                        cleanedItem.RaiseChangeEvents = False
                        If cleanedItem.Closed = False Then cleanedItem.Closed = True
                        cleanedItem.RaiseChangeEvents = True
                        If countOfCleaned Mod 50 = 0 Then
                            'InMemory save
                            cleanedList.Save(False)
                        End If
                    Next

                    'InMemory save all cleaning data that are invoiced in the InvRun
                    cleanedList.Save(False)
                End If
            End Using

            Dim countOfWasteDataTotal, countOfWasteData As Integer
            countOfWasteData = 0
            Using wasteDataList As WasteDatas = Me.GetWasteDatasPerInvRunNr(invRunNr)
                countOfWasteDataTotal = wasteDataList.Count
                Me.Report(
                    message:=InvoiceGeneratorStrings.RepTextCloseInvRunCloseWasteData,
                    value:=0,
                    maximum:=countOfWasteDataTotal,
                    minimum:=0,
                    cancelBtnIsDisabled:=True)
                If wasteDataList.Count > 0 Then
                    wasteDataList.RaiseChangeEvents = False
                    wasteDataList.RaiseListChangedEvents = False

                    For Each wasteDataItem As WasteData In wasteDataList
                        countOfWasteData += 1
                        Me.Report(
                            value:=countOfWasteData,
                            progressText:=String.Format(InvoiceGeneratorStrings.CreateProgressTextCountOfCounts, countOfWasteData, countOfWasteDataTotal))
                        wasteDataItem.RaiseChangeEvents = False
                        If wasteDataItem.Closed = False Then wasteDataItem.Closed = True
                        wasteDataItem.RaiseChangeEvents = True
                        If countOfWasteData Mod 50 = 0 Then
                            'InMemory save
                            wasteDataList.Save(False)
                        End If
                    Next

                    'InMemory save all IS-Hauskehricht waste datas that are invoiced in the InvRun
                    wasteDataList.Save(False)
                End If
            End Using

            Dim countOfInvDocTotal, countOfInvDoc As Integer
            countOfInvDoc = 0
            Using docHdrList As DocHdrs = Me.GetInvoicesPerInvRunNr(invRunNr)
                countOfInvDocTotal = docHdrList.Count
                Me.Report(
                    message:=InvoiceGeneratorStrings.RepTextCloseInvRunCloseInvoices,
                    value:=0,
                    maximum:=countOfInvDocTotal,
                    minimum:=0,
                    cancelBtnIsDisabled:=True)

                If docHdrList.Count > 0 Then
                    docHdrList.RaiseChangeEvents = False
                    docHdrList.RaiseListChangedEvents = False

                    For Each docHdrItem As DocHdr In docHdrList
                        countOfInvDoc += 1
                        Me.Report(
                            value:=countOfInvDoc,
                            progressText:=String.Format(InvoiceGeneratorStrings.CreateProgressTextCountOfCounts, countOfInvDoc, countOfInvDocTotal))
                        docHdrItem.RaiseChangeEvents = False
                        ' Each header gets its own DateTime.Now, so completion times can differ
                        ' slightly within one run.
                        docHdrItem.InvCompleted = True
                        docHdrItem.InvCompleteDate = DateTime.Now
                        docHdrItem.RaiseChangeEvents = True
                        If countOfInvDoc Mod 50 = 0 Then
                            'InMemory save
                            docHdrList.Save(False)
                        End If
                    Next

                    'Inmemory save all invoice header
                    docHdrList.Save(False)
                End If
            End Using


            'Update the InvoiceRun record
            Me.Report(message:=InvoiceGeneratorStrings.RepTextCloseInvRun, cancelBtnIsDisabled:=True)
            Using invRun As InvoiceRun = Me.InvManager.InvoiceRuns.ItemByUk(invRunNr)
                If Not invRun Is Nothing Then
                    invRun.Status = InvRunStatus.Closed
                    invRun.ClosedDate = DateTime.Now
                    invRun.ClosedUser = Me.App.CurrentUser
                    invRun.Save(False)
                End If
            End Using


            'Commit database transaction
            ds.CommitTransaction()

            result = True
            Me.Report(message:=InvoiceGeneratorStrings.RepTextCloseInvRunSuccessfully, cancelBtnIsDisabled:=True)
        Catch ex As Exception
            ds.RollbackTransaction()
            Throw New InvalidOperationException(InvoiceGeneratorStrings.ExceptionErrorClosingInvRun, ex)
        End Try
        Return result
    End Function

#End Region

#Region " ReOpen Invoice "

    Public Async Function ReOpenInvoicesAsync(invRunNr As Integer, progress As IProgress(Of ProgressInfo)) As Task(Of Boolean)
        Me.progress = progress
        Return Await Task.Run(Of Boolean)(Function() Me.ReOpenInvoices(invRunNr))
    End Function

    ''' <summary>
    ''' Reverses CloseInvoices in one transaction: records are reopened, headers lose their
    ''' completed flag and date, and the run returns to Open with closed date and user cleared.
    ''' Invoice marks and numbers on the records stay, so the run can be closed again.
    ''' </summary>
    Private Function ReOpenInvoices(ByVal invRunNr As Integer) As Boolean
        Dim result As Boolean = False
        Dim ds As GallanixDataSet = GallanixDataSet.GetInstance

        Try
            'Begin invoice run Transaction
            ds.BeginTransaction()

            'Reopen the data of the InvoiceRun
            Dim countOfCleanedTotal, countOfCleaned As Integer
            countOfCleaned = 0
            Dim cleanedList As Cleaneds = Me.GetCleanedsPerInvRunNr(invRunNr)
            countOfCleanedTotal = cleanedList.Count
            Me.Report(
                message:=InvoiceGeneratorStrings.RepTextReOpenInvRunReOpenCleaningData,
                value:=0,
                maximum:=countOfCleanedTotal,
                minimum:=0,
                cancelBtnIsDisabled:=True)
            If cleanedList.Count > 0 Then
                cleanedList.RaiseChangeEvents = False
                cleanedList.RaiseListChangedEvents = False

                For Each cleanedItem As Cleaned In cleanedList
                    countOfCleaned += 1
                    Me.Report(
                        value:=countOfCleaned,
                        progressText:=String.Format(InvoiceGeneratorStrings.CreateProgressTextCountOfCounts, countOfCleaned, countOfCleanedTotal))
                    cleanedItem.RaiseChangeEvents = False
                    If cleanedItem.Closed Then cleanedItem.Closed = False
                    cleanedItem.RaiseChangeEvents = True
                    If countOfCleaned Mod 50 = 0 Then
                        'InMemory save
                        cleanedList.Save(False)
                    End If
                Next

                'InMemory save all cleaning data
                cleanedList.Save(False)
            End If

            Dim countOfWasteDataTotal, countOfWasteData As Integer
            countOfWasteData = 0
            Dim wasteDataList As WasteDatas = Me.GetWasteDatasPerInvRunNr(invRunNr)
            countOfWasteDataTotal = wasteDataList.Count
            Me.Report(
                message:=InvoiceGeneratorStrings.RepTextReOpenInvRunReOpenWasteData,
                value:=0,
                maximum:=countOfWasteDataTotal,
                minimum:=0,
                cancelBtnIsDisabled:=True)
            If wasteDataList.Count > 0 Then
                wasteDataList.RaiseChangeEvents = False
                wasteDataList.RaiseListChangedEvents = False

                For Each wasteDataItem As WasteData In wasteDataList
                    countOfWasteData += 1
                    Me.Report(
                        value:=countOfWasteData,
                        progressText:=String.Format(InvoiceGeneratorStrings.CreateProgressTextCountOfCounts, countOfWasteData, countOfWasteDataTotal))
                    wasteDataItem.RaiseChangeEvents = False
                    If wasteDataItem.Closed Then wasteDataItem.Closed = False
                    wasteDataItem.RaiseChangeEvents = True
                    If countOfWasteData Mod 50 = 0 Then
                        'InMemory save
                        wasteDataList.Save(False)
                    End If
                Next

                'InMemory save all waste datas
                wasteDataList.Save(False)
            End If

            Dim countOfInvDocTotal, countOfInvDoc As Integer
            countOfInvDoc = 0
            Dim docHdrList As DocHdrs = Me.GetInvoicesPerInvRunNr(invRunNr)
            countOfInvDocTotal = docHdrList.Count
            Me.Report(
                message:=InvoiceGeneratorStrings.RepTextReOpenInvRunReOpenInvoices,
                value:=0,
                maximum:=countOfInvDocTotal,
                minimum:=0,
                cancelBtnIsDisabled:=True)
            If docHdrList.Count > 0 Then
                docHdrList.RaiseChangeEvents = False
                docHdrList.RaiseListChangedEvents = False

                For Each docHdrItem As DocHdr In docHdrList
                    countOfInvDoc += 1
                    Me.Report(
                        value:=countOfInvDoc,
                        progressText:=String.Format(InvoiceGeneratorStrings.CreateProgressTextCountOfCounts, countOfInvDoc, countOfInvDocTotal))
                    docHdrItem.RaiseChangeEvents = False
                    docHdrItem.InvCompleted = False
                    docHdrItem.InvCompleteDate = Nothing
                    docHdrItem.RaiseChangeEvents = True
                    If countOfInvDoc Mod 50 = 0 Then
                        'InMemory save
                        docHdrList.Save(False)
                    End If
                Next

                'Inmemory save all invoice header
                docHdrList.Save(False)
            End If

            'Update the InvoiceRun record
            Me.Report(message:=InvoiceGeneratorStrings.RepTextReOpenInvRun, cancelBtnIsDisabled:=True)
            Dim invRun As InvoiceRun = Me.InvManager.InvoiceRuns.ItemByUk(invRunNr)
            If Not invRun Is Nothing Then
                invRun.Status = InvRunStatus.Open
                invRun.ClosedDate = Nothing
                invRun.ClosedUser = Nothing
                invRun.Save(False)
            End If

            'Commit database transaction
            ds.CommitTransaction()

            result = True
            Me.Report(message:=InvoiceGeneratorStrings.RepTextReOpenInvRunSuccessfully, cancelBtnIsDisabled:=True)
        Catch ex As Exception
            ds.RollbackTransaction()
            Throw New InvalidOperationException(InvoiceGeneratorStrings.ExceptionErrorReOpenInvRun, ex)
        End Try
        Return result
    End Function

#End Region

    ''' <summary>
    ''' Asks each record to update its waste-record addresses, then saves the whole source once.
    ''' Exceptions are only logged, so the run continues with whatever was updated.
    ''' </summary>
    Private Sub UpdateWasteDataAddresses(ByVal srcList As InvGenSource)
        If srcList Is Nothing Then Exit Sub
        Log.Info("Adressdaten in den Wägedaten aktualisieren...")
        Try
            For Each invGenRec As InvGenRecord In srcList
                invGenRec.UpdateWasteRecAdresses()
            Next
            srcList.Save()
            Log.Info("Aktualisieren der Adressdaten abgeschlossen")
        Catch ex As Exception
            Log.Fatal("Fehler beim aktualisieren der Adressdaten.", ex)
        End Try
    End Sub

#Region " Loading Helpers "

    ''' <summary>
    ''' Loads every header whose InvoiceRunNbr matches, ordered by run number and creation date. The
    ''' filter is built from an integer, so no quoting is needed.
    ''' </summary>
    Private Function GetInvoicesPerInvRunNr(ByVal invRunNr As Integer) As DocHdrs
        Me.Report(message:=InvoiceGeneratorStrings.RepTextLoadingInvoices, isIndeterminate:=True, cancelBtnIsDisabled:=True)

        Dim result As DocHdrs
        result = New DocHdrs(Me.InvManager, "InvoiceRunNbr = " & invRunNr.ToString, "InvoiceRunNbr, CreationDate")
        result.Requery()
        Return result
    End Function

    Private Function GetCleanedsPerInvRunNr(ByVal invRunNr As Integer) As Cleaneds
        Me.Report(message:=InvoiceGeneratorStrings.RepTextLoadingCleaningData, isIndeterminate:=True, cancelBtnIsDisabled:=True)

        Dim result As Cleaneds
        result = New Cleaneds(Me.ContManager, "InvoiceRunNbr = " & invRunNr.ToString, "")
        result.Requery()
        Return result
    End Function

    Private Function GetWasteDatasPerInvRunNr(ByVal invRunNr As Integer) As WasteDatas
        Me.Report(message:=InvoiceGeneratorStrings.RepTextLoadingWasteData, isIndeterminate:=True, cancelBtnIsDisabled:=True)

        Dim result As WasteDatas
        result = New WasteDatas(Me.BalanceManager, "InvoiceRunNbr = " & invRunNr.ToString, "")
        result.Requery()
        Return result

    End Function

#End Region


#Region " Start on Demand Process "

    ''' <summary>
    ''' Prepares a new protocol and token source, then runs Start on the thread pool. On success it
    ''' saves the protocol and a summary protocol, both described by the text WriteRunSummaryToLog
    ''' produced; otherwise the protocol is cancelled. Because the token is also passed to Task.Run,
    ''' a cancel before the task starts ends the await with an OperationCanceledException instead of
    ''' False.
    ''' </summary>
    Public Async Function StartAsync(ByVal progress As IProgress(Of ProgressInfo)) As Task(Of Boolean)

        Me.progress = progress
        Me.protName = DBLogger.AddDateToProtName(InvoiceGeneratorStrings.LogProtocolName)
        Me.logDescrText = ""
        Me.displayEndingText = ""
        Log.InitNewProtocol(Me.TechnicalDataManager, ProtcolTypeCode.InvoiceRun, Me.protName, "")
        Dim result As Boolean = False
        Me.cts = New CancellationTokenSource
        result = Await Task.Run(Of Boolean)(Function() Me.Start(Me.cts.Token), Me.cts.Token)
        If result = True Then
            Me.Report(message:=InvoiceGeneratorStrings.LogSaveToDB, isIndeterminate:=True, cancelBtnIsDisabled:=True)
            Await Log.SaveProtocolAsync(Me.logDescrText, Me.protName)
            ' The summary protocol is named after the protocol name, possibly replaced during the
            ' run, plus the summary suffix.
            Dim protSummaryName As String = Me.protName & " " & InvoiceGeneratorStrings.LogProtocolNameSummary
            Await Log.CreateDBSummaryAsync(Me.TechnicalDataManager, ProtcolTypeCode.InvoiceRunSummary, protSummaryName, Me.logDescrText, LogLevel.Info)
        Else
            Await Log.CancelProtocolAsync()
        End If
        Me.Report(message:=Me.displayEndingText)

        Return result
    End Function

#End Region

#End Region

#Region " Helper for Progress Report "

    ''' <summary>
    ''' For example, count 3, maximum 10 and countOfInv 1 give the count-of-counts text for 3 and
    ''' 10, a line break, and then the invoice-count text for 1.
    ''' </summary>
    Private Shared Function CreateProgressText(count As Integer, maximum As Integer, countOfInv As Integer) As String
        Dim pgrstr As New StringBuilder
        pgrstr.AppendFormat(InvoiceGeneratorStrings.CreateProgressTextCountOfCounts, count, maximum)
        pgrstr.AppendLine()
        pgrstr.AppendFormat(InvoiceGeneratorStrings.CreateProgressTextCountOfInvoices, countOfInv)
        Return pgrstr.ToString
    End Function

    ''' <summary>
    ''' Numeric arguments the caller leaves out are passed as -1, and texts as Nothing. Nothing is
    ''' sent while no progress sink is stored.
    ''' </summary>
    Private Sub Report(Optional message As String = Nothing, Optional value As Double = -1, Optional progressText As String = Nothing, Optional maximum As Double = -1, Optional minimum As Double = -1, Optional isIndeterminate As Boolean = False, Optional cancelBtnIsDisabled As Boolean = False)
        If Not Me.progress Is Nothing Then
            Me.progress.Report(New ProgressInfo(message, value, progressText, maximum, minimum, isIndeterminate, cancelBtnIsDisabled))
        End If
    End Sub

    ''' <summary>
    ''' Runs for every text the shared logger writes; with several instances alive, each one
    ''' forwards the text to its own sink.
    ''' </summary>
    Private Sub Log_TextWrited(ByVal sender As Object, ByVal e As Ixtelix.Core.Logging.TextWritedEventArgs)
        Me.Report(message:=e.Text)
    End Sub

#End Region

#Region " Helper "
    ''' <summary>
    ''' Returns the stored number when it is positive. Otherwise it reads the last number from the
    ''' application settings, asks the run list for the next one, stores it and writes it back to
    ''' the settings at once, before Start opens its transaction. A negative settings value logs an
    ''' error and returns -1, which stops Start.
    ''' </summary>
    Private Function GetNextInvoiceRunNr() As Integer

        If Me.InvoiceRunNr > 0 Then Return Me.InvoiceRunNr

        'Load next free invoice number
        Try
            Log.Trace(InvoiceGeneratorStrings.LogTraceGetNextInvoiceRunNr)

            'Load last Invoicenumber from the SysParam Manager
            Dim lastAppSettingsInvoiceRunNr As Integer = Api.AppSettings.AppSettingsHelper.GetLastInvoiceRunNr(Me.AppSettingsManager)

            If lastAppSettingsInvoiceRunNr < 0 Then
                Log.Error(InvoiceGeneratorStrings.LogErrorSysParamNotFound)
                Return -1
            End If

            Me.InvoiceRunNr = Me.InvManager.InvoiceRuns.GetNextInvRunNr(lastAppSettingsInvoiceRunNr)

            'Update the SysParam
            Api.AppSettings.AppSettingsHelper.SetLastInvoiceRunNr(Me.AppSettingsManager, Me.InvoiceRunNr)
            Log.InfoFormat(InvoiceGeneratorStrings.LogInfoTheNextInvoiceNrIs, Me.InvoiceRunNr)

        Catch ex As Exception
            Log.Fatal(ex)
            Throw

        End Try

        Return Me.InvoiceRunNr

    End Function

    Private Sub WriteParamsToLog()
        Log.Info(InvoiceGeneratorStrings.InvRunParametersUsed)

        Log.InfoFormat(InvoiceGeneratorStrings.InvRunParamInvoiceRunNr, Me.InvoiceRunNr)
        Log.InfoFormat(InvoiceGeneratorStrings.InvRunParamInvoiceRunType, Me.InvoiceRunType)
        Log.InfoFormat(InvoiceGeneratorStrings.InvRunParamValueDate, Me.ValueDate)
        Log.InfoFormat(InvoiceGeneratorStrings.InvRunParamDocParamName, Me.DocParam.ParamName)
        Log.InfoFormat(InvoiceGeneratorStrings.InvRunParamDateFrom, Me.DateFrom)
        Log.InfoFormat(InvoiceGeneratorStrings.InvRunParamDateTo, Me.DateTo)
        Log.InfoFormat(InvoiceGeneratorStrings.InvRunParamAreaInfo, Me.GetAreaInfo)
        Log.InfoFormat(InvoiceGeneratorStrings.InvRunParamAddressInfo, Me.GetAdrInfo)
        Log.InfoFormat(InvoiceGeneratorStrings.InvRunParamObjectItemInfo, Me.GetObjItemInfo)
        Log.InfoFormat(InvoiceGeneratorStrings.InvRunParamWasteTypeInfo, Me.GetWasteTypeInfo)
        Log.InfoFormat(InvoiceGeneratorStrings.InvRunParamTourInfo, Me.GetTourInfo)
    End Sub

#Region " Completing and Open LogFile "
    ''' <summary>
    ''' The duration is shown as hours, minutes and seconds; for example, 1 h 2 min 5 s gives
    ''' 01:02:05, and any days part is not shown. The ending text names success, cancel or error and
    ''' has the run summary appended when one exists.
    ''' </summary>
    Private Sub CompletingAndOpenLogFile(ByVal result As Boolean, ByVal startTime As Date, ByVal endTime As Date, ByVal isCanceled As Boolean)
        Dim duration As TimeSpan = endTime - startTime

        Dim line As String = String.Format(InvoiceGeneratorStrings.LogInfoInvoiceRunDuration, duration.ToString("hh\:mm\:ss"))
        Log.InfoFormat(InvoiceGeneratorStrings.LogInfoInvoiceRunEnded, endTime)

        Log.Info(line)

        If result Then
            Log.Info(InvoiceGeneratorStrings.LogInfoInvoiceRunSuccessfully)
            Me.displayEndingText = InvoiceGeneratorStrings.LogInfoInvoiceRunSuccessfully & vbNewLine & line
        Else
            If isCanceled Then
                Me.displayEndingText = InvoiceGeneratorStrings.LogCanceledInvRun & vbNewLine & line
            Else
                Log.Error(InvoiceGeneratorStrings.LogErrorInvoiceRunCanceled)
                Me.displayEndingText = InvoiceGeneratorStrings.LogErrorInvoiceRunCanceled & vbNewLine & line
            End If
        End If
        If Not String.IsNullOrWhiteSpace(Me.logDescrText) Then
            Me.displayEndingText &= vbNewLine & Me.logDescrText
        End If

        ' Builds the logger's summary at its current level from the entries cached since the
        ' constructor enabled caching.
        Log.CreateSummary(Log.WriteLogLevel)

    End Sub
#End Region

    ''' <summary>
    ''' A missing header, or one without detail lines, gets no total, so an empty section never
    ''' produces a total line.
    ''' </summary>
    Private Sub CreateTotAndEmpty(ByVal curDocHdr As DocHdr, ByVal totText As String, ByVal addEmptyLine As Boolean)
        If curDocHdr Is Nothing OrElse curDocHdr.DocDetails.Count = 0 Then Exit Sub

        curDocHdr.CreateDocDetailTot(totText)
        If addEmptyLine Then curDocHdr.CreateDocDetailEmpty()
    End Sub

    ''' <summary>
    ''' Writes one docking line per collected entry and then clears the list, so several closing
    ''' calls in a row write each fee only once.
    ''' </summary>
    Private Sub CreateDockingFee(ByVal curDocHdr As DocHdr, ByVal dockingFeeList As List(Of DocDetailsInfo))
        If curDocHdr Is Nothing OrElse curDocHdr.DocDetails.Count = 0 Then Exit Sub
        If dockingFeeList Is Nothing OrElse dockingFeeList.Count = 0 Then Exit Sub

        For Each dockDetInfo As DocDetailsInfo In dockingFeeList
            curDocHdr.CreateDocDetailDocking(Me, dockDetInfo)
        Next
        dockingFeeList.Clear()
    End Sub

    ''' <summary>
    ''' Adds an installation-fee line only in Trash runs, and only when the kept record has an
    ''' object item.
    ''' </summary>
    Private Sub CreateInstallFee(ByVal curDocHdr As DocHdr, ByVal genRecord As InvGenRecord)
        If curDocHdr Is Nothing OrElse curDocHdr.DocDetails.Count = 0 Then Exit Sub
        If genRecord Is Nothing Then Exit Sub

        If Me.InvoiceRunType = InvoiceRunType.Trash AndAlso
           genRecord.ObjectItem Is Nothing = False Then

            curDocHdr.CreateDocDetailInstFee(Me, genRecord)

        End If
    End Sub

    ''' <summary>
    ''' Entries that are equal by DocDetailsInfo.Equals are merged by raising Amount by one. For
    ''' example, three records with the same docking price give one entry whose Amount was raised
    ''' twice from its starting value. Returns False only for a missing list or entry.
    ''' </summary>
    Private Function AddDockingFee(ByVal dockingFeeList As List(Of DocDetailsInfo), ByVal docDetInfo As DocDetailsInfo) As Boolean
        If dockingFeeList Is Nothing Then Return False
        If docDetInfo Is Nothing Then Return False

        Dim exItm As DocDetailsInfo = dockingFeeList.Where(Function(itm) DocDetailsInfo.Equals(itm, docDetInfo)).FirstOrDefault
        If exItm Is Nothing Then
            Call dockingFeeList.Add(docDetInfo)
        Else
            exItm.Amount += 1
        End If
        Return True

    End Function

#End Region

End Class
