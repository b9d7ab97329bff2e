' Runs an invoice export from a WPF window to a target system chosen by an integer kept in
' application settings (1, 2 or 3). Start disables the calling window, resets progress and the
' log, and shows a progress window bound to this view model. It then awaits StartExport, which
' builds the matching export task from the filter and target settings view models and hands it the
' token of a per-run cancellation source. Cancelling goes through IsCanceling: setting it raises
' OnPropertyChanged, which cancels the source held in _Cts. After the export the log is flushed
' and a protocol summary is shown.
Imports Ixtelix.Tasks.Wpf
Imports System.Windows.Markup
Imports Ixtelix.Tasks
Imports Gallanix.Interface.Abacus
Imports Gallanix.Interface.Proffix
Imports System.Windows.Input
Imports Ixtelix.Core.Logging.Wpf
Imports Ixtelix.Core.Logging
Imports System.Windows
Imports Ixtelix.Windows.Controls.Core
Imports Gallanix.Interface.Galrolor
Imports System.Threading
Imports System.Runtime.CompilerServices

Public Class InvoiceExportViewModel
    Inherits ViewModelBaseWithProgress(Of ProgressInfo)

#Region "Fields"

    ''' <summary>
    ''' Maps interface ids to display names; the ids must match the literal 1/2/3 checks in the
    ''' visibility properties, StartExport and GetExpInterfaceName, none of which read this
    ''' dictionary.
    ''' </summary>
    Private ReadOnly _Interfaces As New Dictionary(Of Int32, String) From {{1, "Abacus"}, {2, "Proffix"}, {3, "Galrolor"}}
    Private ReadOnly _App As Api.Application
    Private ReadOnly _Log As SimpleLogger = SimpleLogger.Log
    Private ReadOnly _FilterSettingsVM As New FilterSettingsViewModel
    Private ReadOnly _AbaOutputDirPathVM As New OutputDirPathViewModel
    ''' <summary>
    ''' Receives the logger through the Log property; _Log is declared above this field, so it is
    ''' already set when this initializer runs.
    ''' </summary>
    Private ReadOnly _PxConnectionSettingsVM As New ConnectionSettingsViewModel(Log)
    Private ReadOnly _GalrolorSettingsVM As New GalrolorSettingsViewModel
    Private _StartExport As ICommand
    Private _Close As ICommand
    Private _CancelProcess As ICommand
    ''' <summary>
    ''' Set only while StartExport runs and cleared to Nothing in Start's Finally, so the
    ''' null-conditional Cancel in OnPropertyChanged does nothing outside an export.
    ''' </summary>
    Private _Cts As CancellationTokenSource

#End Region 'Fields

#Region "Constructors"

    Public Sub New(app As Api.Application)
        If app Is Nothing Then
            Throw New ArgumentNullException(NameOf(app))
        End If

        _App = app
        ' The setter skips equal values, so this assignment neither saves settings nor raises
        ' change events.
        SelectedInterface = My.Settings.SelectedInterface
    End Sub

#End Region 'Constructors

#Region "Properties"

    Public ReadOnly Property Interfaces As Dictionary(Of Int32, String)
        Get
            Return _Interfaces
        End Get
    End Property

    Private ReadOnly Property App As Api.Application
        Get
            Return _App
        End Get
    End Property

    Friend ReadOnly Property Log As SimpleLogger
        Get
            Return _Log
        End Get
    End Property

    Public ReadOnly Property FilterSettingsVM As FilterSettingsViewModel
        Get
            Return _FilterSettingsVM
        End Get
    End Property

    Public ReadOnly Property AbaOutputDirPathVM As OutputDirPathViewModel
        Get
            Return _AbaOutputDirPathVM
        End Get
    End Property

    Public ReadOnly Property PxConnectionSettingsVM As ConnectionSettingsViewModel
        Get
            Return _PxConnectionSettingsVM
        End Get
    End Property

    Public ReadOnly Property GalrolorSettingsVM As GalrolorSettingsViewModel
        Get
            Return _GalrolorSettingsVM
        End Get
    End Property

    ''' <summary>
    ''' Backed by My.Settings rather than a field, so the choice persists between sessions and each
    ''' real change is saved at once.
    ''' </summary>
    Public Property SelectedInterface As Int32
        Get
            Return My.Settings.SelectedInterface
        End Get
        Set(value As Int32)
            ' Both Int32 values are boxed and compared by value; an equal value skips the save and
            ' all notifications.
            If Not Object.Equals(My.Settings.SelectedInterface, value) Then
                OnPropertyChanging()
                My.Settings.SelectedInterface = value
                My.Settings.Save()
                OnPropertyChanged()
            End If
        End Set
    End Property

    ''' <summary>
    ''' For ids 1 to 3 exactly one of these three properties is true; for any other stored value all
    ''' three are false.
    ''' </summary>
    Public ReadOnly Property IsAbacusVisible As Boolean
        Get
            Return Me.SelectedInterface = 1
        End Get
    End Property

    Public ReadOnly Property IsProffixVisible As Boolean
        Get
            Return Me.SelectedInterface = 2
        End Get
    End Property

    Public ReadOnly Property IsGalrolorVisible As Boolean
        Get
            Return Me.SelectedInterface = 3
        End Get
    End Property

#End Region 'Properties

#Region "Methods"

    ''' <summary>
    ''' Fans out notifications: a SelectedInterface change also raises the three visibility
    ''' properties, whose nested calls re-enter here, match no case and reach the base. A null or
    ''' blank name is dropped entirely, including the base notification.
    ''' </summary>
    Protected Overrides Sub OnPropertyChanged(<CallerMemberName> Optional propertyName As String = Nothing)
        If Not String.IsNullOrWhiteSpace(propertyName) Then
            Select Case propertyName
                Case NameOf(SelectedInterface)
                    OnPropertyChanged(NameOf(IsAbacusVisible))
                    OnPropertyChanged(NameOf(IsProffixVisible))
                    OnPropertyChanged(NameOf(IsGalrolorVisible))
                Case NameOf(IsCanceling)
                    ' _Cts is Nothing outside StartExport, so a cancel request made when no export
                    ' is running has no effect.
                    If IsCanceling AndAlso IsInProgress Then _Cts?.Cancel()
            End Select

            MyBase.OnPropertyChanged(propertyName)
        End If
    End Sub

    ''' <summary>
    ''' Builds the summary from the entries cached since InitLog turned on
    ''' CachingLogEntriesForSummary, then shows it.
    ''' </summary>
    Private Sub DisplayProtocol(ownerWin As ParamWindow)
        Log.CreateSummary(Log.WriteLogLevel)
        LogDisplayHelper.DisplayProtocol(Log)
    End Sub

    'Create Tasks Wrapper
    Private Function ResolveConflictsAsync(conflicts As List(Of Booking)) As Task(Of (ExistingBookings.DialogOutcome, List(Of Booking)))
        ' Turns the modal dialog into an awaitable task: the Proffix export awaits the returned
        ' task, and SetResult completes it once ShowDialog returns.
        Dim tcs As New TaskCompletionSource(Of (ExistingBookings.DialogOutcome, List(Of Booking)))()

        ' Queued on the dispatcher rather than invoked synchronously, so a caller on a worker
        ' thread gets the pending task back at once.
        Application.Current.Dispatcher.InvokeAsync(
            Sub()
                Dim ownerWin = Application.Current?.MainWindow             ' may be Nothing early on
                Dim dlg As New ExistingBookings(conflicts) With {
                    .Owner = ownerWin
                }
                dlg.ShowDialog()
                ' Pairs the user's choice with the bookings selected in the dialog.
                tcs.SetResult((dlg.Outcome, dlg.SelectedItems))
            End Sub)

        Return tcs.Task
    End Function


#Region "Helper"

    ''' <summary>
    ''' Loads the shared style dictionary from another assembly by relative pack URI; Start calls
    ''' this on every export.
    ''' </summary>
    Private Shared Function LoadModernResourceDictionary() As ResourceDictionary
        Return DirectCast(Application.LoadComponent(New Uri("/Ixtelix.Windows.Styles.Modern;component/ModernResourceDictionary.xaml", UriKind.Relative)), ResourceDictionary)
    End Function

#End Region

#Region "Commands"

    Public ReadOnly Property StartExportCommand As ICommand
        Get
            If _StartExport Is Nothing Then
                ' CanExecute needs the window passed as command parameter and no running export,
                ' which blocks a second concurrent start.
                _StartExport = New RelayCommand(Of Window)(Sub(win As Window) Start(win), Function(win As Window) Not IsInProgress AndAlso win IsNot Nothing)
            End If

            Return _StartExport
        End Get
    End Property

    Public ReadOnly Property CloseCommand As ICommand
        Get
            If _Close Is Nothing Then
                ' Closing the window is blocked while an export runs.
                _Close = New RelayCommand(Of Window)(Sub(win As Window) Close(win), Function(win As Window) win IsNot Nothing AndAlso Not IsInProgress)
            End If

            Return _Close
        End Get
    End Property

    ''' <summary>
    ''' The progress window's cancel button; IsCanceling cancels the running export.
    ''' </summary>
    Public ReadOnly Property CancelProcessCommand As ICommand
        Get
            If _CancelProcess Is Nothing Then
                ' Enabled only during an export and only until the first click, because the click
                ' sets IsCanceling, which turns CanExecute false.
                _CancelProcess = New RelayCommand(Sub() IsCanceling = True, Function() IsInProgress AndAlso Not IsCanceling)
            End If

            Return _CancelProcess
        End Get
    End Property

    Private Sub Close(win As Window)
        If win IsNot Nothing Then
            ' Sets OnlyNotExported back to True before closing, so this filter view model starts
            ' with that filter on when used again.
            FilterSettingsVM.OnlyNotExported = True
            win.Close()
        End If
    End Sub

#End Region

#Region "Tasks"
    ''' <summary>
    ''' Abacus and Galrolor run their synchronous Start on a worker thread to keep the UI responsive.
    ''' The Proffix task is awaited directly, and its conflict callback switches to the dispatcher
    ''' itself. Any other interface value exports nothing, but the log and protocol still run.
    ''' </summary>
    Private Async Function StartExport() As Task
        ' The source is disposed when the Using block ends, which happens before Start's Finally
        ' clears _Cts.
        Using cts As New CancellationTokenSource()
            _Cts = cts
            If Me.SelectedInterface = 1 Then
                ' The filter values are read inside the worker lambda, so they are read off the UI
                ' thread.
                Dim expTask = Task.Run(Sub()
                                           Dim tsk As New AbaInvExportTask(Me.App, Me.Progress, Me.Log, cts.Token) With {
                                                                                                                    .DirPath = Me.AbaOutputDirPathVM.DirPath
                           }

                                           tsk.InvoiceRunNr = Me.FilterSettingsVM.InvoiceRunNr
                                           tsk.DocNr = Me.FilterSettingsVM.DocNr
                                           tsk.InvNr = Me.FilterSettingsVM.InvNr
                                           ' An empty date becomes DateTime.MinValue through
                                           ' GetValueOrDefault.
                                           tsk.DateFrom = Me.FilterSettingsVM.DateFrom.GetValueOrDefault()
                                           tsk.DateTo = Me.FilterSettingsVM.DateTo.GetValueOrDefault()
                                           tsk.OnlyNotExported = Me.FilterSettingsVM.OnlyNotExported

                                           tsk.Start()
                                       End Sub)

                Await expTask
            ElseIf Me.SelectedInterface = 2 Then
                ' Built and awaited on the calling thread; its Start returns a task, and conflicts
                ' are handed back through the ResolveConflictsAsync delegate.
                Dim tsk As New ProffixExportTask(Me.App, Me.Progress, Me.Log, cts.Token)

                    tsk.InvoiceRunNr = Me.FilterSettingsVM.InvoiceRunNr
                    tsk.DocNr = Me.FilterSettingsVM.DocNr
                    tsk.InvNr = Me.FilterSettingsVM.InvNr
                    tsk.DateFrom = Me.FilterSettingsVM.DateFrom.GetValueOrDefault()
                    tsk.DateTo = Me.FilterSettingsVM.DateTo.GetValueOrDefault()
                    tsk.OnlyNotExported = Me.FilterSettingsVM.OnlyNotExported

                    ' Receives the whole connection settings view model as well as its debtor
                    ' account.
                    tsk.ConnectionSettings = Me.PxConnectionSettingsVM
                    tsk.DeptorAccount = Me.PxConnectionSettingsVM.DebtorAccount

                    tsk.ResolveConflictsAsync = AddressOf ResolveConflictsAsync

                    Await tsk.Start()

            ElseIf Me.SelectedInterface = 3 Then
                Dim expTask = Task.Run(Sub()
                                           ' Also takes the output folder, debtor account, cost
                                           ' center and code page from the Galrolor settings view
                                           ' model.
                                           Dim tsk As New GalrolorInvExportTask(Me.App, Me.Progress, Me.Log, cts.Token) With {
                                                                                                                    .DirPath = Me.GalrolorSettingsVM.DirPath,
                                                                                                                    .DebtorAccount = Me.GalrolorSettingsVM.DebtorAccount,
                                                                                                                    .CostCenter = Me.GalrolorSettingsVM.CostCenter,
                                                                                                                    .ExportCodePage = Me.GalrolorSettingsVM.ExportCodePage
                           }

                                           tsk.InvoiceRunNr = Me.FilterSettingsVM.InvoiceRunNr
                                           tsk.DocNr = Me.FilterSettingsVM.DocNr
                                           tsk.InvNr = Me.FilterSettingsVM.InvNr
                                           tsk.DateFrom = Me.FilterSettingsVM.DateFrom.GetValueOrDefault()
                                           tsk.DateTo = Me.FilterSettingsVM.DateTo.GetValueOrDefault()
                                           tsk.OnlyNotExported = Me.FilterSettingsVM.OnlyNotExported

                                           tsk.Start()
                                       End Sub)

                Await expTask
            End If
        End Using
    End Function


    ''' <summary>
    ''' Async Sub because it is the command's execute handler; any exception from StartExport is
    ''' caught below and logged as fatal, so none escapes the Sub.
    ''' </summary>
    Private Async Sub Start(win As Window)
        If IsInProgress Then
            Return
        End If

        If win IsNot Nothing Then
            win.IsEnabled = False
        End If

        Me.IsInProgress = True
        Me.IsFinished = False
        Me.IsCanceling = False

        ResetProgressInfo()

        ' Must run before the export so the tasks write into this run's per-interface log file.
        InitLog(Me.SelectedInterface)

        ' DataContext Me lets the progress window bind to progress data and commands; owning it by
        ' win keeps it above that window.
        Dim progWin As New ProgressInfoWindow() With {
            .CancelBtnStyle = TryCast(LoadModernResourceDictionary()("CancelButtonWithCancelIconStyle"), Style),
            .DataContext = Me,
            .Owner = win
        }
        progWin.Show()

        Try
            Await StartExport()
        Catch ex As Exception
            Log.Fatal(ex)
        Finally
            ' Runs whether the export finished, failed or was cancelled, so the flags are always
            ' reset and the progress window always closes.
            _Cts = Nothing
            Me.IsInProgress = False
            Me.IsFinished = True
            progWin.AllowAndClose()

            ' Waits for the log file to be written before the window is re-enabled and the
            ' protocol is shown, so the protocol covers every entry.
            Log.WaitUntilFileIsWritten()

            If win IsNot Nothing Then
                win.IsEnabled = True
            End If
        End Try

        ' win must be a ParamWindow or Nothing here; CType throws for any other Window type, and
        ' this call sits outside the Try.
        DisplayProtocol(CType(win, ParamWindow))
    End Sub

    ''' <summary>
    ''' For id 2 the folder is CommonApplicationData\Ixtelix\GALLANIX\Log\Proffix and the file name
    ''' comes from CreateFileName("ProffixExportLog"); DeleteLog runs after Path and FileName are
    ''' set, so it acts on this run's location.
    ''' </summary>
    Private Sub InitLog(selectedInterface As Int32)
        Log.Path = System.IO.Path.Combine(
            Environment.GetFolderPath(Environment.SpecialFolder.CommonApplicationData),
            "Ixtelix",
            "GALLANIX",
            "Log",
            GetExpInterfaceName(selectedInterface))

        Log.FileName = SimpleLogger.CreateFileName($"{GetExpInterfaceName(selectedInterface)}ExportLog")

        Log.CachingLogEntriesForSummary = True

        Log.DeleteLog()
    End Sub

    ''' <summary>
    ''' An unknown id such as 7 yields "Unknown Interface (7)", which then becomes both the log
    ''' folder name and the file name prefix.
    ''' </summary>
    Private Shared Function GetExpInterfaceName(selectedInterface As Int32) As String
        Dim retVal As String = Nothing

        Select Case selectedInterface
            Case 1
                retVal = "Abacus"
            Case 2
                retVal = "Proffix"
            Case 3
                retVal = "Galrolor"
            Case Else
                retVal = $"Unknown Interface ({selectedInterface})"
        End Select

        Return retVal
    End Function

#End Region

#End Region 'Methods

End Class
