' Backs the invoice-run start window. It holds the run settings the user picks (run type, document
' parameter, value date, payment-term options, date range and single-run filters), checks them,
' and hands them to an InvoiceRunManager that does the work asynchronously while reporting
' progress. It also lists open and closed runs from the invoice manager and offers close, reopen,
' delete, e-mail and browse actions on a selected run. Choosing a document parameter clears the
' cached DocParam, and the DocParam notification that follows recomputes DateFrom and DateTo from
' ValueDate and the parameter's periods per year. Each long action sets the progress flags, awaits
' the manager, and in its Finally block resets progress, reloads both run lists and drops the
' cached DocParam.
Imports System.Collections.ObjectModel
Imports System.Runtime.CompilerServices
Imports System.Windows
Imports System.Windows.Input
Imports Api
Imports Api.AppSettings
Imports Api.Invoice
Imports Api.Invoice.Generator
Imports Api.Parts
Imports Ixtelix.Core
Imports Ixtelix.Core.Logging.Wpf
Imports Ixtelix.UserManagement.Api
Imports UI.Common
Imports Ixtelix.Tasks.Wpf

''' <summary>
''' Notifications raised by this class's setters pass through the overridden OnPropertyChanged and
''' OnPropertyChanging, so they take the dispatcher helper path whichever thread sets the property.
''' The flags IsInProgress, IsCanceling and IsFinished come from ViewModelBaseWithProgress and drive
''' the CanExecute checks of the commands below.
''' </summary>
Public Class InvoiceRunStartViewModel
    Inherits ViewModelBaseWithProgress

    ''' <summary>
    ''' Root application object; every manager property reads from it on each access, and the
    ''' constructor rejects Nothing so those getters can dereference it directly.
    ''' </summary>
    Private ReadOnly _app As Api.Application
    Private _InvoiceRunType As InvoiceRunType
    Private _SelDocParamKey As Guid
    ''' <summary>
    ''' Both dates start at the moment the view model is built, time of day included; ValueDate is
    ''' also the reference date SetDate uses when a document parameter is chosen.
    ''' </summary>
    Private _ManualValueDate As Date? = Date.Now
    Private _ValueDate As Date? = Date.Now
    ''' <summary>
    ''' Initial values come from the persisted user settings, and the matching setters write changes
    ''' back and save at once, so the choice carries over to the next session.
    ''' </summary>
    Private _UsePaymentTerm As Boolean = My.Settings.UsePaymentTerm
    Private _CalculatePaymentTermFromCreationDate As Boolean = My.Settings.CalculatePaymentTermFromCreationDate
    Private _DateFrom As Date?
    Private _DateTo As Date?
    Private _SelAreaCode As String
    Private _SelAdrKey As Guid
    Private _SelObjItemKey As Guid
    Private _SelWasteTypeCode As String
    Private _SelTourKey As Guid
    ''' <summary>
    ''' Cache for DocParam, filled on first read from SelDocParamKey and set back to Nothing
    ''' whenever SelDocParamKey changes or ResetDocParam runs.
    ''' </summary>
    Private _docParam As DocParam
    Private _TabSelectedIdx As Integer
    Private _InvoiceRunList As ObservableCollection(Of InvoiceRunInfo)
    Private _InvoiceRunListCompleted As ObservableCollection(Of InvoiceRunInfo)
    ''' <summary>
    ''' Manager of the most recent operation. StartProcess and StartDeleteInvRun always replace it,
    ''' the complete and reopen methods reuse it when one exists, and CancelProcess and
    ''' DisplayProtocol act on whichever one is stored.
    ''' </summary>
    Private runMngr As InvoiceRunManager
    ''' <summary>
    ''' While True, a DocParam notification does not call SetDate; ResetDocParam sets it around its
    ''' own notification so the date range stays as the user left it.
    ''' </summary>
    Private doNotSetDate As Boolean

    ''' <summary>
    ''' Holds the window returned by WindowsManager when OpenDocBrowser runs; each call replaces it.
    ''' </summary>
    Public InvBrowserWindow As Windows.Window

    ''' <summary>
    ''' Throws ArgumentNullException for a missing application because every manager property
    ''' dereferences _app without a check.
    ''' </summary>
    Public Sub New(ByVal app As Api.Application)
        If app Is Nothing Then
            Throw New ArgumentNullException(NameOf(app))
        End If
        Me._app = app
    End Sub

    Public ReadOnly Property InvManager As InvoiceManager
        Get
            Return _app.InvoiceManager
        End Get
    End Property

    Public ReadOnly Property AdrManager As Address.AddressManager
        Get
            Return _app.AddressManager
        End Get
    End Property

    Public ReadOnly Property PartsManager As PartsManager
        Get
            Return _app.PartsManager
        End Get
    End Property

    Public ReadOnly Property BalanceManager As Balance.BalanceManager
        Get
            Return _app.BalanceManager
        End Get
    End Property

    Public ReadOnly Property ContManager As ContainersCleaning.ContainersCleaningManager
        Get
            Return _app.ContainersCleaningManager
        End Get
    End Property

    Public ReadOnly Property AppSettingsManager As AppSettings.AppSettingsManager
        Get
            Return _app.AppSettingsManager
        End Get
    End Property


    ''' <summary>
    ''' CanStartProcess refuses None and CombinedInvoiceRun; SingleInvoiceRun additionally needs at
    ''' least one filter value.
    ''' </summary>
    Public Property InvoiceRunType As InvoiceRunType
        Get
            Return _InvoiceRunType
        End Get
        Set(value As InvoiceRunType)
            ' Each setter raises the changing event, stores the value, then raises the changed
            ' event, and skips all three when the value is unchanged.
            If _InvoiceRunType <> value Then
                OnPropertyChanging(NameOf(InvoiceRunType))
                _InvoiceRunType = value
                OnPropertyChanged(NameOf(InvoiceRunType))
            End If
        End Set
    End Property

    ''' <summary>
    ''' Changing this key is what triggers the DocParam reload and the date recalculation handled in
    ''' OnPropertyChanged.
    ''' </summary>
    Public Property SelDocParamKey As Guid
        Get
            Return _SelDocParamKey
        End Get
        Set(value As Guid)
            If _SelDocParamKey <> value Then
                OnPropertyChanging(NameOf(SelDocParamKey))
                _SelDocParamKey = value
                OnPropertyChanged(NameOf(SelDocParamKey))
            End If
        End Set
    End Property

    ''' <summary>
    ''' Passed unchanged to the run manager by StartProcess, even while IsManualValueDateEnabled is
    ''' False.
    ''' </summary>
    Public Property ManualValueDate As Date?
        Get
            Return _ManualValueDate
        End Get
        Set(value As Date?)
            ' Object.Equals treats two Nothing values as equal and a value against Nothing as
            ' different, so clearing the date raises the events once and clearing it again raises
            ' none.
            If Not Object.Equals(_ManualValueDate, value) Then
                OnPropertyChanging(NameOf(ManualValueDate))
                _ManualValueDate = value
                OnPropertyChanged(NameOf(ManualValueDate))
            End If
        End Set
    End Property

    ''' <summary>
    ''' Required by CanStartProcess and unwrapped with .Value in StartProcess.
    ''' </summary>
    Public Property ValueDate As Date?
        Get
            Return _ValueDate
        End Get
        Set(value As Date?)
            If Not Object.Equals(_ValueDate, value) Then
                OnPropertyChanging(NameOf(ValueDate))
                _ValueDate = value
                OnPropertyChanged(NameOf(ValueDate))
            End If
        End Set
    End Property

    Public Property UsePaymentTerm As Boolean
        Get
            Return _UsePaymentTerm
        End Get
        Set(value As Boolean)
            If _UsePaymentTerm <> value Then
                OnPropertyChanging(NameOf(UsePaymentTerm))
                _UsePaymentTerm = value
                ' The setting is persisted before the changed events fire;
                ' IsManualValueDateEnabled is derived from this field, so its notification is
                ' raised here as well.
                My.Settings.UsePaymentTerm = value
                My.Settings.Save()
                OnPropertyChanged(NameOf(UsePaymentTerm))
                OnPropertyChanged(NameOf(IsManualValueDateEnabled))
            End If
        End Set
    End Property

    Public Property CalculatePaymentTermFromCreationDate As Boolean
        Get
            Return _CalculatePaymentTermFromCreationDate
        End Get
        Set(value As Boolean)
            If _CalculatePaymentTermFromCreationDate <> value Then
                OnPropertyChanging(NameOf(CalculatePaymentTermFromCreationDate))
                _CalculatePaymentTermFromCreationDate = value
                ' Saved immediately, like UsePaymentTerm, and passed to the run manager at start.
                My.Settings.CalculatePaymentTermFromCreationDate = value
                My.Settings.Save()
                OnPropertyChanged(NameOf(CalculatePaymentTermFromCreationDate))
            End If
        End Set
    End Property

    ''' <summary>
    ''' Has no backing field of its own: it is UsePaymentTerm inverted, and only the UsePaymentTerm
    ''' setter announces its changes.
    ''' </summary>
    Public ReadOnly Property IsManualValueDateEnabled As Boolean
        Get
            Return Not _UsePaymentTerm
        End Get
    End Property

    Public Property DateFrom As Date?
        Get
            Return _DateFrom
        End Get
        Set(value As Date?)
            If Not Object.Equals(_DateFrom, value) Then
                OnPropertyChanging(NameOf(DateFrom))
                _DateFrom = value
                OnPropertyChanged(NameOf(DateFrom))
            End If
        End Set
    End Property

    Public Property DateTo As Date?
        Get
            Return _DateTo
        End Get
        Set(value As Date?)
            If Not Object.Equals(_DateTo, value) Then
                OnPropertyChanging(NameOf(DateTo))
                _DateTo = value
                OnPropertyChanged(NameOf(DateTo))
            End If
        End Set
    End Property

    Public Property SelAreaCode As String
        Get
            Return _SelAreaCode
        End Get
        Set(value As String)
            ' The VB <> operator on strings treats Nothing and an empty string as equal, so
            ' switching between them raises no notification.
            If _SelAreaCode <> value Then
                OnPropertyChanging(NameOf(SelAreaCode))
                _SelAreaCode = value
                OnPropertyChanged(NameOf(SelAreaCode))
            End If
        End Set
    End Property

    Public Property SelWasteTypeCode As String
        Get
            Return _SelWasteTypeCode
        End Get
        Set(value As String)
            If _SelWasteTypeCode <> value Then
                OnPropertyChanging(NameOf(SelWasteTypeCode))
                _SelWasteTypeCode = value
                OnPropertyChanged(NameOf(SelWasteTypeCode))
            End If
        End Set
    End Property

    Public Property SelAdrKey As Guid
        Get
            Return _SelAdrKey
        End Get
        Set(value As Guid)
            If _SelAdrKey <> value Then
                OnPropertyChanging(NameOf(SelAdrKey))
                _SelAdrKey = value
                OnPropertyChanged(NameOf(SelAdrKey))
            End If
        End Set
    End Property

    Public Property SelTourKey As Guid
        Get
            Return _SelTourKey
        End Get
        Set(value As Guid)
            If _SelTourKey <> value Then
                OnPropertyChanging(NameOf(SelTourKey))
                _SelTourKey = value
                OnPropertyChanged(NameOf(SelTourKey))
            End If
        End Set
    End Property

    Public Property SelObjItemKey As Guid
        Get
            Return _SelObjItemKey
        End Get
        Set(value As Guid)
            If _SelObjItemKey <> value Then
                OnPropertyChanging(NameOf(SelObjItemKey))
                _SelObjItemKey = value
                OnPropertyChanged(NameOf(SelObjItemKey))
            End If
        End Set
    End Property

    ''' <summary>
    ''' Loaded lazily from the document parameters by SelDocParamKey; if the lookup gives Nothing,
    ''' nothing is cached and the next read tries the lookup again.
    ''' </summary>
    Public ReadOnly Property DocParam As DocParam
        Get
            If _docParam Is Nothing Then
                _docParam = InvManager.DocParams.ItemByPk(SelDocParamKey)
            End If
            Return _docParam
        End Get
    End Property

    ''' <summary>
    ''' Bound selection index; the complete, reopen and delete methods set it to move the view
    ''' between tabs.
    ''' </summary>
    Public Property TabSelectedIdx As Integer
        Get
            Return _TabSelectedIdx
        End Get
        Set(value As Integer)
            If _TabSelectedIdx <> value Then
                OnPropertyChanging(NameOf(TabSelectedIdx))
                _TabSelectedIdx = value
                OnPropertyChanged(NameOf(TabSelectedIdx))
            End If
        End Set
    End Property

    Public Property InvoiceRunList As ObservableCollection(Of InvoiceRunInfo)
        Get
            ' Filled on first read with the open runs and announced; the setter raises no event,
            ' which is why ResetInvoiceList notifies after assigning.
            If _InvoiceRunList Is Nothing Then
                _InvoiceRunList = GetInvoiceRunList(InvRunStatus.Open)
                OnPropertyChanged(NameOf(InvoiceRunList))
            End If
            Return _InvoiceRunList
        End Get
        Set(value As ObservableCollection(Of InvoiceRunInfo))
            _InvoiceRunList = value
        End Set
    End Property

    Public Property InvoiceRunListCompleted As ObservableCollection(Of InvoiceRunInfo)
        Get
            ' Same lazy pattern as InvoiceRunList, filtered for closed runs.
            If _InvoiceRunListCompleted Is Nothing Then
                _InvoiceRunListCompleted = GetInvoiceRunList(InvRunStatus.Closed)
                OnPropertyChanged(NameOf(InvoiceRunListCompleted))
            End If
            Return _InvoiceRunListCompleted
        End Get
        Set(value As ObservableCollection(Of InvoiceRunInfo))
            _InvoiceRunListCompleted = value
        End Set
    End Property


    ''' <summary>
    ''' Decides whether StartCommand is enabled. The checks run in order and the first failing one
    ''' returns False, so a running operation blocks a new start before any other check.
    ''' </summary>
    Private Function CanStartProcess() As Boolean
        If IsInProgress Then
            Return False
        End If
        If InvoiceRunType = InvoiceRunType.CombinedInvoiceRun Then
            Return False
        End If
        If InvoiceRunType = InvoiceRunType.None Then
            Return False
        End If
        If DocParam Is Nothing Then
            Return False
        End If
        ' All three dates are unwrapped with .Value in StartProcess, so any missing one blocks the
        ' start.
        If Not DateFrom.HasValue OrElse Not DateTo.HasValue OrElse Not ValueDate.HasValue Then
            Return False
        End If
        ' A single run needs at least one filter: it is refused only when area code and waste type
        ' are blank and both the address and object item keys are Guid.Empty. Example: with only
        ' SelAreaCode set to "A1" the start is allowed; the tour key plays no part in this check.
        If InvoiceRunType = InvoiceRunType.SingleInvoiceRun AndAlso (String.IsNullOrWhiteSpace(SelAreaCode) And
            SelAdrKey = Guid.Empty And SelObjItemKey = Guid.Empty And String.IsNullOrWhiteSpace(SelWasteTypeCode)) Then

            Return False
        End If
        Return True
    End Function

    ''' <summary>
    ''' Shows the error on the UI thread. From another thread it blocks in Dispatcher.Invoke until
    ''' the message box is closed; a Nothing exception is ignored.
    ''' </summary>
    Private Sub DisplayError(ex As Exception)
        If Not ex Is Nothing Then
            Dim disp As System.Windows.Threading.Dispatcher = System.Windows.Application.Current.Dispatcher
            If Not disp.CheckAccess Then
                disp.Invoke(Sub() DisplayErrorInternal(ex))
            Else
                DisplayErrorInternal(ex)
            End If
        End If
    End Sub

    ''' <summary>
    ''' Opens a non-modal log window owned by the start window. The description comes from
    ''' runMngr.LogDescription, while the entries and file paths come from the shared
    ''' InvoiceRunManager.Log. Nothing opens if no operation has created a manager yet.
    ''' </summary>
    Private Sub DisplayProtocol(ownerWin As InvoiceRunStartWindow)
        If Me.runMngr IsNot Nothing Then
            Dim logWin As New LogWindow
            ' The modern style dictionary is merged into the log window before it is shown.
            logWin.Resources.MergedDictionaries.Add(LoadModernResourceDictionary())
            logWin.Owner = ownerWin
            logWin.InfoText = runMngr.LogDescription
            logWin.LogFilePath = InvoiceRunManager.Log.FullPathSummary
            logWin.FullLogFilePath = InvoiceRunManager.Log.FullPath
            logWin.ItemsSource = InvoiceRunManager.Log.LogSummaryEntriesCache
            logWin.FullLogItemsSource = InvoiceRunManager.Log.LogEntriesCache
            logWin.Show()
        End If
    End Sub

    Private Sub DisplayErrorInternal(ex As Exception)
        If Not ex Is Nothing Then
            MessageBox.Show("Error: " & ex.Message, InvoiceGeneratorStrings.InvoiceRunStartWindowTitle, MessageBoxButton.OK, MessageBoxImage.Error)
        End If
    End Sub

    ''' <summary>
    ''' Loads a fresh copy of the style dictionary from a referenced assembly on every call, through
    ''' a relative pack URI.
    ''' </summary>
    Private Shared Function LoadModernResourceDictionary() As ResourceDictionary
        Return DirectCast(System.Windows.Application.LoadComponent(New Uri("/Ixtelix.Windows.Styles.Modern;component/ModernResourceDictionary.xaml", UriKind.Relative)), ResourceDictionary)
    End Function


    ''' <summary>
    ''' Recomputes the range from ValueDate, going backwards; does nothing without a DocParam or
    ''' without a value date.
    ''' </summary>
    Private Sub SetDate()
        If Not DocParam Is Nothing Then
            If ValueDate.HasValue Then
                SetDate(ValueDate.Value)
            End If
        End If
    End Sub

    ''' <summary>
    ''' Sets DateFrom and DateTo to the period before or after curDate, picked by
    ''' DocParam.PeriodsPerYear. Only 1, 2, 3, 4, 6 and 12 are handled; any other value, such as 5,
    ''' leaves both dates unchanged. Assignments go through the property setters, so the usual
    ''' change events fire.
    ''' </summary>
    Private Sub SetDate(curDate As Date, Optional goNextPeriod As Boolean = False)
        Dim selDate As Date = curDate

        If Not DocParam Is Nothing Then
            ' Nothing for a Date is its default value, so a default curDate is replaced by the
            ' current date and time.
            If selDate = Nothing Then
                selDate = Date.Now
            End If
            ' With goNextPeriod the GetNext helpers of selDate are used, otherwise the GetLast
            ' helpers. For example, PeriodsPerYear = 12 with goNextPeriod = True uses
            ' GetNextMonthBeginDate and GetNextMonthEndDate.
            If goNextPeriod Then
                Select Case DocParam.PeriodsPerYear
                    Case 1 'Jahr
                        DateFrom = selDate.GetNextYearBeginDate()
                        DateTo = selDate.GetNextYearEndDate()
                    Case 2 'Halbjahr
                        DateFrom = selDate.GetNextSemesterBeginDate()
                        DateTo = selDate.GetNextSemesterEndDate()
                    Case 3
                        DateFrom = selDate.GetNextTrimesterBeginDate()
                        DateTo = selDate.GetNextTrimesterEndDate()
                    Case 4 'Quartal
                        DateFrom = selDate.GetNextQuarterBeginDate()
                        DateTo = selDate.GetNextQuarterEndDate()
                    Case 6
                        DateFrom = selDate.GetNextHalfTrimesterBeginDate()
                        DateTo = selDate.GetNextHalfTrimesterEndDate()
                    Case 12 'Monat
                        DateFrom = selDate.GetNextMonthBeginDate()
                        DateTo = selDate.GetNextMonthEndDate()
                End Select

            Else
                Select Case DocParam.PeriodsPerYear
                    Case 1 'Jahr
                        DateFrom = selDate.GetLastYearBeginDate()
                        DateTo = selDate.GetLastYearEndDate()
                    Case 2 'Halbjahr
                        DateFrom = selDate.GetLastSemesterBeginDate()
                        DateTo = selDate.GetLastSemesterEndDate()
                    Case 3
                        DateFrom = selDate.GetLastTrimesterBeginDate
                        DateTo = selDate.GetLastTrimesterEndDate
                    Case 4 'Quartal
                        DateFrom = selDate.GetLastQuarterBeginDate()
                        DateTo = selDate.GetLastQuarterEndDate()
                    Case 6
                        DateFrom = selDate.GetLastHalfTrimesterBeginDate()
                        DateTo = selDate.GetLastHalfTrimesterEndDate()
                    Case 12 'Monat
                        DateFrom = selDate.GetLastMonthBeginDate()
                        DateTo = selDate.GetLastMonthEndDate()
                End Select

            End If
        End If
    End Sub

    ''' <summary>
    ''' Requeries the invoice-run collection before filtering, so each call reflects its current
    ''' contents; only runs whose Status equals status are wrapped in InvoiceRunInfo. With no runs,
    ''' an empty collection is returned rather than Nothing.
    ''' </summary>
    Private Function GetInvoiceRunList(status As InvRunStatus) As ObservableCollection(Of InvoiceRunInfo)
        Dim MyList As New ObservableCollection(Of InvoiceRunInfo)
        InvManager.InvoiceRuns.Requery()
        If Me.InvManager.InvoiceRuns.Count = 0 Then
            Return MyList
        End If
        For Each invRun As API.Invoice.InvoiceRun In Me.InvManager.InvoiceRuns
            If invRun.Status = status Then
                MyList.Add(New InvoiceRunInfo(invRun))
            End If
        Next
        Return MyList
    End Function

    ''' <summary>
    ''' Replaces the collections with new ones instead of editing them, so views pick up the new
    ''' lists through the change events raised here; onlyOpen = True leaves the closed-run list as
    ''' it is.
    ''' </summary>
    Public Sub ResetInvoiceList(Optional onlyOpen As Boolean = False)
        InvoiceRunList = GetInvoiceRunList(InvRunStatus.Open)
        OnPropertyChanged(NameOf(InvoiceRunList))
        If onlyOpen = False Then
            InvoiceRunListCompleted = GetInvoiceRunList(InvRunStatus.Closed)
            OnPropertyChanged(NameOf(InvoiceRunListCompleted))
        End If
    End Sub

    ''' <summary>
    ''' Drops the cached DocParam so the next read reloads it, and announces DocParam with
    ''' doNotSetDate set so this notification does not run SetDate and overwrite the dates.
    ''' </summary>
    Private Sub ResetDocParam()
        _docParam = Nothing
        doNotSetDate = True
        OnPropertyChanged(NameOf(DocParam))
        doNotSetDate = False
    End Sub

    ''' <summary>
    ''' Every notification goes through the dispatcher helper. A SelDocParamKey change clears the
    ''' cache and raises DocParam in turn; a DocParam change calls SetDate unless doNotSetDate is
    ''' set, and SetDate then raises DateFrom and DateTo. Inside the delegate these side effects run
    ''' before MyBase raises the event for the original name.
    ''' </summary>
    Protected Overrides Sub OnPropertyChanged(<CallerMemberName> Optional ByVal propertyName As String = Nothing)
        WpfRaiseEventHelper.SafeRaiseEventOnDispatcher(Sub()
                                                           Select Case propertyName
                                                               Case NameOf(SelDocParamKey)
                                                                   _docParam = Nothing
                                                                   OnPropertyChanged(NameOf(DocParam))
                                                               Case NameOf(DocParam)
                                                                   If Not doNotSetDate Then
                                                                       SetDate()
                                                                   End If
                                                           End Select
                                                           MyBase.OnPropertyChanged(propertyName)
                                                       End Sub)
    End Sub

    ''' <summary>
    ''' Changing notifications take the same dispatcher helper path as the changed notifications.
    ''' </summary>
    Protected Overrides Sub OnPropertyChanging(<CallerMemberName> Optional ByVal propertyName As String = Nothing)
        WpfRaiseEventHelper.SafeRaiseEventOnDispatcher(Sub() MyBase.OnPropertyChanging(propertyName))
    End Sub

#Region "Commands"

    ''' <summary>
    ''' The command is created once on first read and cached; it is enabled whenever a DocParam can
    ''' be loaded.
    ''' </summary>
    <System.ComponentModel.DisplayName("Pfeil Nächster")>
    Public ReadOnly Property GoNextPeriodCommand As ICommand
        Get
            If _GoNextPeriod Is Nothing Then
                _GoNextPeriod = New UMRelayCommand(Me.GetType.Name, Sub() GoNextPeriod,
                                                function() As Boolean
                                                    If DocParam Is Nothing Then
                                                        Return False
                                                    End If
                                                    Return True
                                                End Function,
                                                NameOf(GoNextPeriodCommand))
            End If
            Return _GoNextPeriod
        End Get
    End Property
    Private _GoNextPeriod As ICommand
    ''' <summary>
    ''' If no range exists yet, it is first computed from ValueDate; then SetDate moves one period
    ''' forward from DateFrom. If DateFrom is still empty afterwards, for example because ValueDate
    ''' is empty, nothing else happens.
    ''' </summary>
    Private Sub GoNextPeriod()
        If Not DocParam Is Nothing Then
            If Not DateFrom.HasValue Then
                SetDate()
            End If
            If DateFrom.HasValue Then
                SetDate(DateFrom.Value, True)
            End If
        End If
    End Sub

    <System.ComponentModel.DisplayName("Pfeil Zurück")>
    Public ReadOnly Property GoBackPeriodCommand As ICommand
        Get
            If _GoBackPeriod Is Nothing Then
                _GoBackPeriod = New UMRelayCommand(Me.GetType.Name, Sub() GoBackPeriod,
             Function() As Boolean
                 If DocParam Is Nothing Then
                     Return False
                 End If
                 Return True
             End Function, NameOf(GoBackPeriodCommand))
            End If
            Return _GoBackPeriod
        End Get
    End Property
    Private _GoBackPeriod As ICommand
    ''' <summary>
    ''' Works like GoNextPeriod, but SetDate runs without goNextPeriod, so the GetLast helpers are
    ''' applied to the current DateFrom.
    ''' </summary>
    Private Sub GoBackPeriod()
        If Not DocParam Is Nothing Then
            If Not DateFrom.HasValue Then
                SetDate()
            End If
            If DateFrom.HasValue Then
                SetDate(DateFrom.Value)
            End If
        End If
    End Sub

    Public ReadOnly Property StartCommand As ICommand
        Get
            If _Start Is Nothing Then
                ' The command parameter is expected to be the start window; any other object
                ' becomes Nothing through TryCast and is later passed to DisplayProtocol as the
                ' owner.
                _Start = New UMRelayCommand(Of Object)(Me.GetType.Name, Sub(win) Start(TryCast(win, InvoiceRunStartWindow)), Function(win) CanStartProcess(), NameOf(StartCommand))
            End If
            Return _Start
        End Get
    End Property
    Private _Start As ICommand


    Public ReadOnly Property CancelProcessCommand As ICommand
        Get
            If _CancelProcess Is Nothing Then
                _CancelProcess = New UMRelayCommand(Me.GetType.Name, Sub() CancelProcess,
                                                    Function() As Boolean
                                                        ' Enabled only while an operation is in progress and
                                                        ' not already cancelling, so setting IsCanceling
                                                        ' disables it.
                                                        If IsCanceling Then
                                                            Return False
                                                        End If
                                                        If IsInProgress Then
                                                            Return True
                                                        End If
                                                        Return False
                                                    End Function, NameOf(CancelProcessCommand))
            End If
            Return _CancelProcess
        End Get
    End Property
    Private _CancelProcess As ICommand
    Private Sub CancelProcess()
        ' Asks for confirmation with No as the default, writes both the question and the answer to
        ' the run log whatever the answer, and on Yes sets IsCanceling before asking the manager
        ' to cancel.
        If Not runMngr Is Nothing AndAlso IsInProgress AndAlso Not IsCanceling AndAlso Not IsFinished Then
            Dim answ As MessageBoxResult
            answ = MessageBox.Show(InvoiceGeneratorStrings.MsgQstnTextCancelInvRunProcess, InvoiceGeneratorStrings.InvoiceRunStartWindowTitle, MessageBoxButton.YesNo, MessageBoxImage.Question, MessageBoxResult.No)
            InvoiceRunManager.Log.Info(InvoiceGeneratorStrings.MsgQstnTextCancelInvRunProcess)
            InvoiceRunManager.Log.Info(String.Format(InvoiceGeneratorStrings.MsgResultLogText, answ.ToString))
            If answ = MessageBoxResult.Yes Then
                IsCanceling = True
                runMngr.CancelProcess()
            End If
        End If
    End Sub

    Public ReadOnly Property CompleteInvoiceCommand As ICommand
        Get
            If _CompleteInvoice Is Nothing Then
                ' The run commands share one pattern: the parameter is the selected
                ' InvoiceRunInfo, the command is enabled only when one is passed, and TryCast
                ' turns any other object into Nothing, which CompleteInvoice, ReOpenInvoice and
                ' Delete ignore.
                _CompleteInvoice = New UMRelayCommand(Of Object)(Me.GetType.Name, Sub(itm) CompleteInvoice(TryCast(itm, InvoiceRunInfo)), Function(itm) (itm IsNot Nothing), NameOf(CompleteInvoiceCommand))
            End If
            Return _CompleteInvoice
        End Get
    End Property
    Private _CompleteInvoice As ICommand

    Public ReadOnly Property ReOpenInvoiceCommand As ICommand
        Get
            If _ReOpenInvoice Is Nothing Then
                _ReOpenInvoice = New UMRelayCommand(Of Object)(Me.GetType.Name, Sub(obj) ReOpenInvoice(TryCast(obj, InvoiceRunInfo)), Function(obj) (obj IsNot Nothing), NameOf(ReOpenInvoiceCommand))
            End If
            Return _ReOpenInvoice
        End Get
    End Property
    Private _ReOpenInvoice As ICommand

    Public ReadOnly Property OpenEmailDeliveryWinCommand As ICommand
        Get
            If _OpenEmailDeliveryWin Is Nothing Then
                _OpenEmailDeliveryWin = New UMRelayCommand(Of Object)(Me.GetType.Name, Sub(itm) OpenEmailDeliveryWin(TryCast(itm, InvoiceRunInfo)), Function(itm) (itm IsNot Nothing), NameOf(OpenEmailDeliveryWinCommand))
            End If
            Return _OpenEmailDeliveryWin
        End Get
    End Property
    Private _OpenEmailDeliveryWin As ICommand
    Private Sub OpenEmailDeliveryWin(item As InvoiceRunInfo)
        ' Opens the e-mail delivery window for the run through WindowsManager, with a new view
        ' model built from the application and the run.
        WindowsManager.OpenWindow(Of InvEMailingWindow)(New InvEMailingViewModel(_app, item), False, "", Nothing, Nothing)
    End Sub

    Public ReadOnly Property OpenDocBrowserCommand As ICommand
        Get
            If _OpenDocBrowser Is Nothing Then
                _OpenDocBrowser = New UMRelayCommand(Of Object)(Me.GetType.Name, Sub(itm) OpenDocBrowser(TryCast(itm, InvoiceRunInfo)), Function(itm) (itm IsNot Nothing), NameOf(OpenDocBrowserCommand))
            End If
            Return _OpenDocBrowser
        End Get
    End Property
    Private _OpenDocBrowser As ICommand
    Friend Sub OpenDocBrowser(itm As InvoiceRunInfo)
        ' Opens the invoice browser filtered by the run's GetFilter result and keeps the returned
        ' window in InvBrowserWindow.
        InvBrowserWindow = WindowsManager.OpenWindow(Of InvoiceBrowserWindow)(New InvoiceBrowserViewModel(_app, itm.GetFilter), False, "", Nothing, Nothing)
    End Sub

    Public ReadOnly Property DeleteCommand As ICommand
        Get
            If _Delete Is Nothing Then
                _Delete = New UMRelayCommand(Of Object)(Me.GetType.Name, Sub(itm) Delete(TryCast(itm, InvoiceRunInfo)), Function(itm) (itm IsNot Nothing), NameOf(DeleteCommand))
            End If
            Return _Delete
        End Get
    End Property
    Private _Delete As ICommand

    Public ReadOnly Property CloseCommand As ICommand
        Get
            If _Close Is Nothing Then
                ' Enabled only with a window parameter and while no operation is in progress, so
                ' this command cannot close the window during a run.
                _Close = New UMRelayCommand(Of Object)(Me.GetType.Name, Sub(win) Close(TryCast(win, Windows.Window)), Function(win) If(win Is Nothing, False, If(IsInProgress, False, True)), NameOf(CloseCommand))
            End If
            Return _Close
        End Get
    End Property
    Private _Close As ICommand
    Private Sub Close(win As Windows.Window)
        If Not win Is Nothing Then
            win.Close()
        End If
    End Sub
#End Region

#Region "Methods"

    ''' <summary>
    ''' Async Sub driven by StartCommand; exceptions are caught here because no caller awaits it.
    ''' The guards stop the start when document or invoice numbers are set to manual entry, when the
    ''' settings manager is missing, or when either repetition-period helper returns -1.
    ''' </summary>
    Private Async Sub Start(win As InvoiceRunStartWindow)
        Try
            ' Exit Sub inside Try still runs the Finally block, so even a refused start reloads
            ' the lists, resets DocParam and opens the protocol of any manager left from an
            ' earlier operation.
            If DocParam.DocNbrManual Then
                MessageBox.Show(InvoiceGeneratorStrings.MsgTxtNbrGenerationDisabled,
                               InvoiceGeneratorStrings.MsgTitNbrGenerationDisabled, MessageBoxButton.OK, MessageBoxImage.Exclamation)
                Exit Sub
            End If
            If DocParam.InvNbrManual Then
                MessageBox.Show(InvoiceGeneratorStrings.MsgTxtInvNbrGenerationDisabled,
                                InvoiceGeneratorStrings.MsgTitInvNrGenerationDisabled, MessageBoxButton.OK, MessageBoxImage.Exclamation)
                Exit Sub
            End If
            If AppSettingsManager Is Nothing Then
                MessageBox.Show("It wasn't possible to access the Application Settings Manager.", "App Settings Manager Missing", MessageBoxButton.OK, MessageBoxImage.Error)
                Exit Sub
            End If
            If AppSettingsHelper.GetDocNrRepetitionPeriod(AppSettingsManager) = -1 Then
                Exit Sub
            End If
            If AppSettingsHelper.GetInvNrRepetitionPeriod(AppSettingsManager) = -1 Then
                Exit Sub
            End If
            ' The flags are set before awaiting, so CanStartProcess and CloseCommand report False
            ' and CancelProcessCommand becomes available during the run.
            IsFinished = False
            IsCanceling = False
            IsInProgress = True
            Await StartProcess()
        Catch ex As Exception
            DisplayError(ex)
        Finally
            ' Cleanup order: progress is reset, the lists are reloaded, IsInProgress is cleared,
            ' DocParam is reset without touching the dates, and the protocol window opens last for
            ' the manager of this run.
            ResetProgressInfo()
            ResetInvoiceList()
            IsFinished = True
            IsInProgress = False
            ResetDocParam()
            DisplayProtocol(win)
        End Try
    End Sub

    ''' <summary>
    ''' Closes a run after confirmation. Off the UI thread the message box is shown through
    ''' Dispatcher.Invoke; No is the default answer, and the item is formatted into the question
    ''' through its ToString.
    ''' </summary>
    Private Async Sub CompleteInvoice(item As InvoiceRunInfo)
        If item Is Nothing Then
            Exit Sub
        End If
        Dim disp As System.Windows.Threading.Dispatcher = System.Windows.Application.Current.Dispatcher
        Dim mbr As MessageBoxResult
        If Not disp.CheckAccess Then
            mbr = DirectCast(disp.Invoke(Function() MessageBox.Show(String.Format(InvoiceGeneratorStrings.MsgYouWantCloseInvoiceRun, item),
                                                                InvoiceGeneratorStrings.InvoiceRunStartWindowTitle, MessageBoxButton.YesNo, MessageBoxImage.Question, MessageBoxResult.No)), MessageBoxResult)
        Else
            mbr = MessageBox.Show(String.Format(InvoiceGeneratorStrings.MsgYouWantCloseInvoiceRun, item),
                                  InvoiceGeneratorStrings.InvoiceRunStartWindowTitle, MessageBoxButton.YesNo, MessageBoxImage.Question, MessageBoxResult.No)
        End If
        If (mbr = MessageBoxResult.Yes) Then
            Try
                IsFinished = False
                ' IsCanceling is also set to True, which keeps CancelProcessCommand disabled for
                ' the whole step because its check returns False while cancelling.
                IsCanceling = True
                IsInProgress = True
                ' The view moves to tab index 0 while the step runs and to index 2 in the Finally
                ' block.
                TabSelectedIdx = 0
                Dim invRunNr As Integer = item.InvRun.RunNr
                Await StartCompleteInvoiceRun(invRunNr)
            Catch ex As Exception
                DisplayError(ex)
            Finally
                TabSelectedIdx = 2
                ResetProgressInfo()
                ResetInvoiceList()
                IsFinished = True
                IsInProgress = False
                ResetDocParam()
            End Try
        End If
    End Sub

    ''' <summary>
    ''' Same flow as CompleteInvoice, calling StartReOpenInvoiceRun and ending on tab index 2.
    ''' </summary>
    Private Async Sub ReOpenInvoice(Item As InvoiceRunInfo)
        If Item Is Nothing Then
            Exit Sub
        End If
        Dim disp As System.Windows.Threading.Dispatcher = System.Windows.Application.Current.Dispatcher
        Dim mbr As MessageBoxResult
        If Not disp.CheckAccess Then
            mbr = DirectCast(disp.Invoke(Function() MessageBox.Show(String.Format(InvoiceGeneratorStrings.MsgYouWantReOpenInvoiceRun, Item),
                                                                InvoiceGeneratorStrings.InvoiceRunStartWindowTitle, MessageBoxButton.YesNo, MessageBoxImage.Question, MessageBoxResult.No)), MessageBoxResult)
        Else
            mbr = MessageBox.Show(String.Format(InvoiceGeneratorStrings.MsgYouWantReOpenInvoiceRun, Item),
                                  InvoiceGeneratorStrings.InvoiceRunStartWindowTitle, MessageBoxButton.YesNo, MessageBoxImage.Question, MessageBoxResult.No)
        End If
        If (mbr = MessageBoxResult.Yes) Then
            Try
                IsFinished = False
                IsCanceling = True
                IsInProgress = True
                TabSelectedIdx = 0
                Dim invRunNr As Integer = Item.InvRun.RunNr
                Await StartReOpenInvoiceRun(invRunNr)
            Catch ex As Exception
                DisplayError(ex)
            Finally
                TabSelectedIdx = 2
                ResetProgressInfo()
                ResetInvoiceList()
                IsFinished = True
                IsInProgress = False
                ResetDocParam()
            End Try
        End If
    End Sub

    ''' <summary>
    ''' Same flow as CompleteInvoice for deleting a run, except that the view ends on tab index 1.
    ''' </summary>
    Private Async Sub Delete(item As InvoiceRunInfo)
        If item Is Nothing Then
            Exit Sub
        End If
        Dim disp As System.Windows.Threading.Dispatcher = System.Windows.Application.Current.Dispatcher
        Dim mbr As MessageBoxResult
        If Not disp.CheckAccess Then
            mbr = DirectCast(disp.Invoke(Function() MessageBox.Show(String.Format(InvoiceGeneratorStrings.MsgYouWantDeleteInvoiceRun, item),
                                                                InvoiceGeneratorStrings.InvoiceRunStartWindowTitle, MessageBoxButton.YesNo, MessageBoxImage.Question, MessageBoxResult.No)), MessageBoxResult)
        Else
            mbr = MessageBox.Show(String.Format(InvoiceGeneratorStrings.MsgYouWantDeleteInvoiceRun, item),
                                  InvoiceGeneratorStrings.InvoiceRunStartWindowTitle, MessageBoxButton.YesNo, MessageBoxImage.Question, MessageBoxResult.No)
        End If
        If (mbr = MessageBoxResult.Yes) Then
            Try
                IsFinished = False
                IsCanceling = True
                IsInProgress = True
                TabSelectedIdx = 0
                Dim invRunNr As Integer = item.InvRun.RunNr
                Await StartDeleteInvRun(invRunNr)
            Catch ex As Exception
                DisplayError(ex)
            Finally
                TabSelectedIdx = 1
                ResetProgressInfo()
                ResetInvoiceList()
                IsFinished = True
                IsInProgress = False
                ResetDocParam()
            End Try
        End If
    End Sub

    ''' <summary>
    ''' A new manager is created for every run, and all filter values are copied into it before the
    ''' Await. Edits made on screen while the run is going do not reach it. ValueDate must have a
    ''' value at this point; CanStartProcess checks it along with DateFrom and DateTo.
    ''' </summary>
    Public Async Function StartProcess() As Task(Of Boolean)
        ' Repeats the type and DocParam checks of CanStartProcess and returns False for them
        ' before any manager is created.
        If InvoiceRunType = InvoiceRunType.None Then
            Return False
        End If
        If DocParam Is Nothing Then
            Return False
        End If
        runMngr = New InvoiceRunManager(_app)
        runMngr.InvoiceRunType = InvoiceRunType
        runMngr.DocParam = DocParam
        runMngr.ValueDate = ValueDate.Value
        runMngr.UsePaymentTerm = Me.UsePaymentTerm
        runMngr.CalculatePaymentTermFromCreationDate = Me.CalculatePaymentTermFromCreationDate
        runMngr.ManualValueDate = Me.ManualValueDate
        runMngr.DateFrom = DateFrom.Value
        runMngr.DateTo = DateTo.Value
        runMngr.AreaCode = SelAreaCode
        runMngr.WasteTypeCode = SelWasteTypeCode
        runMngr.AdrKey = SelAdrKey
        runMngr.TourKey = SelTourKey
        runMngr.ObjItemKey = SelObjItemKey
        ' The result of StartAsync is returned as is; progress is reported through the base
        ' class's Progress object.
        Return Await runMngr.StartAsync(Progress)
    End Function

    Public Async Function StartCompleteInvoiceRun(invRunNr As Integer) As Task(Of Boolean)
        ' Reuses the stored manager, which may be one left from an earlier start, and creates one
        ' only if none exists; the run is addressed by its number.
        If runMngr Is Nothing Then
            runMngr = New InvoiceRunManager(_app)
        End If
        Return Await runMngr.CloseInvoicesAsync(invRunNr, Progress)
    End Function

    Public Async Function StartReOpenInvoiceRun(invRunNr As Integer) As Task(Of Boolean)
        ' Same reuse rule as StartCompleteInvoiceRun, calling ReOpenInvoicesAsync with the run
        ' number.
        If runMngr Is Nothing Then
            runMngr = New InvoiceRunManager(_app)
        End If
        Return Await runMngr.ReOpenInvoicesAsync(invRunNr, Progress)
    End Function

    Public Async Function StartDeleteInvRun(invRunNr As Integer) As Task(Of Boolean)
        ' Always creates a new manager, so the manager of the previous operation is replaced
        ' before deletion starts.
        runMngr = New InvoiceRunManager(_app)
        Return Await runMngr.DeleteInvoiceRunAsync(invRunNr, Progress)
    End Function

#End Region
End Class
