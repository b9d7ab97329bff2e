' Drives a cash-desk closing screen. It compares the counted notes and coins with the expected
' cash of the selected cash device, records a journalizing row and can preview the journal report.
' The expected amount is the device's stored balance plus its open cash journals, while
' CurrencyStraps holds the counted amount; TotDiff, TotCashNew and DiffBackColor are derived from
' both. Relay commands gate the workflow: Initiate works only on a device with no journalizings,
' Balance starts the comparison, and Finished writes the row and resets; Save, Cancel, print and
' close are also offered. OnPropertyChanged cascades each change to the dependent totals, and
' handlers on the device and the straps feed their changes into that cascade.
Imports System.ComponentModel
Imports System.IO
Imports System.Windows
Imports System.Windows.Input
Imports System.Windows.Media
Imports Api
Imports Api.Base
Imports Api.CashDesk
Imports Api.Common
Imports Ixtelix.Core
Imports Ixtelix.Core.Logging
Imports Ixtelix.Core.Wpf
Imports Ixtelix.Data
Imports Ixtelix.Data.Windows.Tools
Imports Ixtelix.UserManagement.Api
Imports Ixtelix.UserManagement.UI
Imports Ixtelix.Windows.Tools
Imports UI.Common
Imports UI.Invoice

''' <summary>
''' Most totals are computed on each read, so a view only sees a new value when a change
''' notification is raised for that property.
''' </summary>
Public Class CashDropViewModel
    Implements INotifyPropertyChanged
    Implements INotifyPropertyChanging

    Private _app As Api.Application
    Private WithEvents _cashdevice As CashDevice
    ''' <summary>
    ''' Holds the last sum computed by TotJournal and keeps it while no device is set.
    ''' </summary>
    Private _totalJournalCash As Single
    Private _balanceOnProgress As Boolean
    Private WithEvents _currencyStraps As CurrencyStraps
    ''' <summary>
    ''' Backing store of TotWithdrawal, the amount taken out of the drawer during closing.
    ''' </summary>
    Private _cashRemoved As Single
    Private _LastCashClose As Date
    Private _canInitiate As Boolean
    Private _selectedJournal As Journalized

    Public Sub New(app As Api.Application)
        ' A null application is rejected at once, since the manager, printer and report lookups
        ' all go through it.
        If app Is Nothing Then Throw New ArgumentNullException(NameOf(app))

        _app = app
        ' The straps object is built once here and never replaced; switching devices only resets
        ' it.
        _currencyStraps = New CurrencyStraps(CashDevice)
    End Sub

#Region " Properties "

    Public ReadOnly Property App As Api.Application
        Get
            Return _app
        End Get
    End Property

    Public ReadOnly Property CashDeskManager As Api.CashDesk.CashDeskManager
        Get
            Return App.CashDeskManager
        End Get
    End Property

    Public Property CashDevice As CashDevice
        Get
            Return _cashdevice
        End Get
        Set(value As CashDevice)
            ' Assigning a different device runs the CashDevice branch of OnPropertyChanged, which
            ' resets the counts, the balancing state and the selection.
            If Not Equals(_cashdevice, value) Then
                _cashdevice = value
                OnPropertyChanged(NameOf(CashDevice))
            End If
        End Set
    End Property

    Public Property CanInitiate As Boolean
        Get
            Return _canInitiate
        End Get
        Set(value As Boolean)
            ' CanInitiate stays true from running InitiateCommand until a save, cancel or device
            ' switch, and while it is true BalanceCommand stays disabled.
            If _canInitiate <> value Then
                _canInitiate = value
                OnPropertyChanged(NameOf(CanInitiate))
            End If
        End Set
    End Property
    ''' <summary>
    ''' hold current notes/coins values
    ''' </summary>
    Public ReadOnly Property CurrencyStraps As CurrencyStraps
        Get
            Return _currencyStraps
        End Get
    End Property
    Public ReadOnly Property TotJournal As Single
        Get
            ' Sums TotAmountIncl over the journals whose Journalized flag is still false, then
            ' rounds the sum with SwissCommercialRound. For example, open journals of 80 and 40
            ' give 120.
            If CashDevice IsNot Nothing Then
                _totalJournalCash = CashDevice.CashJournals _
                                .Where(Function(itm As CashJournal) Not itm.Journalized) _
                                .Sum(Function(itm As CashJournal) itm.TotAmountIncl)
            End If

            Return _totalJournalCash.SwissCommercialRound
        End Get
    End Property
    Public ReadOnly Property TotCash As Single
        Get
            If CashDevice Is Nothing Then
                Return 0
            Else
                ' Expected drawer content is the stored balance plus the open journal cash, for
                ' example 500 + 120 = 620.
                Return CashDevice.CashBalanceActual + TotJournal
            End If
        End Get
    End Property
    Public ReadOnly Property TotDiff As Single
        Get
            ' The difference is only computed while balancing and is 0 otherwise. With 615 counted
            ' against 620 expected, the result is -5.
            Return If(BalanceOnProgress, CurrencyStraps.TotalCashAmount - TotCash, 0).SwissCommercialRound
        End Get
    End Property

    Public Property TotWithdrawal As Single
        Get
            Return _cashRemoved
        End Get
        Set(value As Single)
            If _cashRemoved <> value Then
                _cashRemoved = value
                OnPropertyChanged(NameOf(TotWithdrawal))
            End If
        End Set
    End Property
    Public ReadOnly Property TotCashNew As Single
        Get
            ' There is no floor here. When TotWithdrawal is set, OnPropertyChanged caps it at
            ' TotCash, so this result is not left below zero.
            Return TotCash - TotWithdrawal
        End Get
    End Property
    Public Property BalanceOnProgress As Boolean
        Get
            Return _balanceOnProgress
        End Get
        Set(value As Boolean)
            If _balanceOnProgress <> value Then
                _balanceOnProgress = value

                OnPropertyChanged(NameOf(BalanceOnProgress))
            End If
        End Set
    End Property
    Public ReadOnly Property DiffBackColor As SolidColorBrush
        Get
            ' A difference of exactly zero counts as green, while -5 shows red.
            Return If(TotDiff >= 0, Brushes.LimeGreen, Brushes.Red)
        End Get
    End Property

    Public Property SelectedJournal As Journalized
        Get
            Return _selectedJournal
        End Get
        Set(value As Journalized)
            If Not Equals(_selectedJournal, value) Then
                _selectedJournal = value
                OnPropertyChanged(NameOf(SelectedJournal))
            End If
        End Set
    End Property

#End Region

    Private Sub CalculateTotalJrnlCash()
        If CashDevice IsNot Nothing Then
            CashDevice.CashJournals _
                .Where(Function(itm As CashJournal) itm.JournalDate >= CashDevice.CashBalanceInitDate) _
                .Sum(Function(itm As CashJournal) itm.TotAmountIncl)
        End If
    End Sub

    ''' <summary>
    ''' Builds a strap from the note-type string and hands it to UpdateStrap; notifying TotCash then
    ''' cascades to TotDiff, TotCashNew and DiffBackColor.
    ''' </summary>
    Friend Sub AddCurrency(notetype As String)
        Dim strap As CurrencyStrap = New CurrencyStrap(notetype)
        CurrencyStraps.UpdateStrap(strap)
        OnPropertyChanged(NameOf(TotCash))
    End Sub

    ''' <summary>
    ''' Previews the report of SelectedJournal. Each failed precondition shows a message and returns
    ''' without throwing.
    ''' </summary>
    Public Sub PrintJournal()
        If SelectedJournal Is Nothing Then Exit Sub

        UIServices.SetBusyState()

        ' check für Crystal Report 'egarant.rpt
        If Not File.Exists(CashDevice.CrystalJournalReport) Then
            MessageBox.Show("Can Not Find Crystal Report File.", CashDeskStrings.CashDeskWindowTitle, MessageBoxButton.OK,
                                     MessageBoxImage.Exclamation)
            Exit Sub
        End If

        ' Invoice Manager
        Dim printerSetting As System.Drawing.Printing.PrinterSettings = App.InvoiceManager.PrintDefsUsers.Find(CashDevice.CDevicePrinterKey.GetValueOrDefault)

        ' Printer Vorhanden?
        If printerSetting Is Nothing Then
            MessageBox.Show(CashDeskStrings.MsgTxtPrinterSettingNotFound,
                            CashDeskStrings.CashDeskWindowTitle, MessageBoxButton.OK, MessageBoxImage.Exclamation)
            Exit Sub
        End If

        ' The printer setting is looked up by the device's CDevicePrinterKey, using
        ' GetValueOrDefault when the key has no value, and it must also pass IsValid before the
        ' preview runs.
        If Not printerSetting.IsValid Then
            MessageBox.Show(CashDeskStrings.MsgTxtPrinterNotValid, CashDeskStrings.CashDeskWindowTitle, MessageBoxButton.OK,
                                    MessageBoxImage.Exclamation)
            Exit Sub
        End If

        ' Check ob Template vorhanden
        If printerSetting Is Nothing Then
            MessageBox.Show(CashDeskStrings.MsgTxtCashJournalNotFound, CashDeskStrings.CashDeskWindowTitle,
                                    MessageBoxButton.OK,
                                    MessageBoxImage.Exclamation)
            Exit Sub
        End If

        Try
            ' The report is found by the same file path checked above, and the journal Key is
            ' passed as the fl_p_journalizenbr parameter. Any exception from the lookup or the
            ' preview is shown in a message box instead of being thrown.
            Dim rep As Ixtelix.ReportServer.Api.Report = App.ReportServer.Reports.FindbyPath(CashDevice.CrystalJournalReport)
            Dim parms As Object = SelectedJournal.Key

            Ixtelix.ReportServer.UI.CrRepHelpers.PreviewReport(rep, "fl_p_journalizenbr", parms)
        Catch ex As Exception
            MessageBox.Show(ex.Message, "Preview Report", MessageBoxButton.OK)
        End Try

    End Sub
    ''' <summary>
    ''' Closes a balancing. It copies every total and each denomination count into a new Journalized
    ''' row, moves the device balance forward, stamps the open journals, and saves everything with
    ''' one CashDevice.Save call.
    ''' </summary>
    Private Sub Finished()
        'start Journalize
        Dim newRow As Journalized = CashDevice.Journalizeds.AddNew
        ' The number is taken once and reused both for the row and for every journal stamped
        ' below.
        Dim nextJournalNbr As Integer = newRow.GetNextJournalizedNbr

        newRow.JournalNumber = nextJournalNbr
        newRow.JournalizeDate = Now
        newRow.CashDeviceKey = CashDevice.Key

        newRow.InitialAmt = CashDevice.CashBalanceInit

        ' Totals are read before any journal is marked, because marking drops those journals from
        ' TotJournal and would turn it into zero.
        newRow.TotJournal = TotJournal
        newRow.TotCash = TotCash
        newRow.TotDiff = TotDiff
        newRow.TotWithdrawal = TotWithdrawal
        newRow.TotCashNew = TotCashNew

        newRow.Amt1000 = CurrencyStraps.CHF1000.Count
        newRow.Amt200 = CurrencyStraps.CHF200.Count
        newRow.Amt100 = CurrencyStraps.CHF100.Count
        newRow.Amt50 = CurrencyStraps.CHF50.Count
        newRow.Amt20 = CurrencyStraps.CHF20.Count
        newRow.Amt10 = CurrencyStraps.CHF10.Count

        newRow.Coins5 = CurrencyStraps.CHF5.Count
        newRow.Coins2 = CurrencyStraps.CHF2.Count
        newRow.Coins1 = CurrencyStraps.CHF1.Count
        newRow.Coins05 = CurrencyStraps.CHF05.Count
        newRow.Coins02 = CurrencyStraps.CHF02.Count
        newRow.Coins01 = CurrencyStraps.CHF01.Count
        newRow.Coins005 = CurrencyStraps.CHF005.Count


        CashDevice.CashBalanceLastDate = Now
        ' The new balance is computed while the journals are still open. Balance 500, journals 120
        ' and withdrawal 300 give a new balance of 320; afterwards TotCash reads 320 + 0, which
        ' matches it.
        CashDevice.CashBalanceActual = TotCashNew

        ' Only open journals receive the new number, so journals from earlier closings keep
        ' theirs.
        For Each jrnl As CashJournal In CashDevice.CashJournals
            If Not jrnl.Journalized Then
                jrnl.Journalized = True
                jrnl.JournalizedNumber = nextJournalNbr
            End If
        Next jrnl

        CashDevice.Save()

        ' Forces TotJournal to be recomputed. It now returns 0, and the cascade refreshes TotCash
        ' and its dependents.
        OnPropertyChanged(NameOf(TotJournal))


        Dim rslt As MessageBoxResult = MessageBox.Show(CashDeskStrings.MsgQstPrintJournal,
                                                       CashDeskStrings.CashDeskWindowTitle, MessageBoxButton.YesNo,
                                                       MessageBoxImage.Question)

        If rslt = MessageBoxResult.Yes Then
            ' Selecting the new row lets PrintJournal run its normal path, and the counts are
            ' reset only after printing.
            SelectedJournal = newRow
            PrintJournal()
        End If

        ' Resetting the counts and clearing BalanceOnProgress return TotDiff to 0 for the next
        ' closing.
        CurrencyStraps.Reset()

        BalanceOnProgress = False
        TotWithdrawal = 0
    End Sub

    ''' <summary>
    ''' Called while the window is closing; setting e.Cancel keeps it open.
    ''' </summary>
    Friend Sub CloseCashDrop(e As CancelEventArgs)
        ' cash ops
        If CashDevice IsNot Nothing AndAlso CashDevice.HasChanges Then
            ' Pending device changes are saved under this label. If no balancing is in progress,
            ' the window then closes without asking.
            CashDevice.TrySave("Kassenabschluss")
            If Not BalanceOnProgress Then Exit Sub
        End If

        If BalanceOnProgress Then
            Dim rslt As MessageBoxResult = MessageBox.Show(CashDeskStrings.MsgQstBalanceOnProgress,
                                                           CashDeskStrings.CashDropWindowTitle,
                                                           MessageBoxButton.YesNo,
                                                           MessageBoxImage.Question, MessageBoxResult.No)
            ' No is the default button, so pressing Enter keeps both the window and the balancing
            ' open.
            If rslt = MessageBoxResult.No Then
                e.Cancel = True
            End If
        End If
    End Sub

    Private _Initiate As ICommand

    ''' <summary>
    ''' Enabled only for a device that has never been journalized. Running it just sets CanInitiate,
    ''' which blocks BalanceCommand until a save, cancel or device change clears it.
    ''' </summary>
    Public ReadOnly Property InitiateCommand As ICommand
        Get
            If _Initiate Is Nothing Then _
                _Initiate = New UMRelayCommand(Me.GetType().Name, Sub() CanInitiate = True, _
                    Function() As Boolean
                        If CashDevice Is Nothing Then
                            ' cashdrop not available
                            Return False
                        ElseIf CashDevice.Journalizeds.Count = 0 Then
                            ' only once possible
                            Return True
                        Else
                            Return False
                        End If
                    End Function, NameOf(InitiateCommand))

            Return _Initiate
        End Get
    End Property
    Private _Balance As ICommand
    Public ReadOnly Property BalanceCommand As ICommand
        Get
            ' Balancing needs a device, no pending initiation, a non-zero open journal total, a
            ' non-zero initial balance, and no balancing already running.
            If _Balance Is Nothing Then _
                _Balance = New UMRelayCommand(Me.GetType().Name, Sub() Balance(), _
                                                Function() As Boolean
                                                    If CashDevice Is Nothing Then
                                                        ' cashdrop not available
                                                        Return False
                                                    ElseIf CanInitiate Then
                                                        Return False
                                                    ElseIf TotJournal = 0 Then
                                                        Return False
                                                    ElseIf CashDevice.CashBalanceInit = 0 Then
                                                        Return False
                                                    ElseIf BalanceOnProgress Then
                                                        Return False
                                                    Else
                                                        Return True
                                                    End If
                                                End Function, NameOf(BalanceCommand))
            Return _Balance
        End Get
    End Property

    ''' <summary>
    ''' Turning BalanceOnProgress on makes TotDiff report counted minus expected, and recomputing
    ''' TotJournal makes the comparison use the current journals.
    ''' </summary>
    Private Sub Balance()
        BalanceOnProgress = True
        OnPropertyChanged(NameOf(TotJournal))
    End Sub

    Private _Finished As ICommand
    Public ReadOnly Property FinishedCommand As ICommand
        Get
            ' Finishing is allowed whenever something has been counted, meaning the straps total
            ' is not zero.
            If _Finished Is Nothing Then _
                _Finished = New UMRelayCommand(Me.GetType().Name, Sub() Finished(), _
                        Function() As Boolean
                            If CashDevice Is Nothing Then
                                ' cashdrop not available
                                Return False
                            ElseIf CurrencyStraps.TotalCashAmount = 0 Then
                                Return False
                            Else
                                Return True
                            End If
                        End Function, NameOf(FinishedCommand))
            Return _Finished
        End Get
    End Property

    Private _Save As ICommand
    Public ReadOnly Property SaveCommand As ICommand
        Get
            If _Save Is Nothing Then _
                _Save = New UMRelayCommand(Me.GetType().Name, Sub() save(), _
                        Function() As Boolean
                            If CashDevice Is Nothing Then
                                Return False
                            ElseIf Not CashDevice.HasChanges Then
                                Return False
                            Else
                                Return True
                            End If
                        End Function, NameOf(SaveCommand))
            Return _Save
        End Get
    End Property

    ''' <summary>
    ''' Saving also ends an initiation, which lets BalanceCommand become enabled again if its other
    ''' conditions hold.
    ''' </summary>
    Private Sub save()
        CashDevice.Save()

        CanInitiate = False
    End Sub

    Private _CloseWindow As ICommand
    Public ReadOnly Property CloseWindowCommand As ICommand
        Get
            ' The command parameter must not be null, and a parameter that is not a Window is
            ' ignored by CloseWindow.
            If _CloseWindow Is Nothing Then _
                _CloseWindow = New UMRelayCommand(Of Object)(Me.GetType().Name, Sub(win As Object) CloseWindow(TryCast(win, Window)),
                        Function(win As Object) If(win Is Nothing, False, True), NameOf(CloseWindowCommand))

            Return _CloseWindow
        End Get
    End Property

    Private Sub CloseWindow(win As Window)
        If win Is Nothing Then Exit Sub

        win.Close()
    End Sub

    Private _Cancel As ICommand
    Public ReadOnly Property CancelCommand As ICommand
        Get
            If _Cancel Is Nothing Then _
                _Cancel = New UMRelayCommand(Me.GetType().Name, Sub() Cancel(), _
                                            Function() As Boolean
                                                ' Cancel is offered when the device has unsaved
                                                ' changes or when a balancing is running.
                                                If CashDevice Is Nothing Then
                                                    Return False
                                                ElseIf CashDevice.HasChanges _
                                                       OrElse BalanceOnProgress Then
                                                    ' Change del Cashjournal
                                                    Return True
                                                Else
                                                    Return False
                                                End If
                                            End Function, NameOf(CancelCommand))
            Return _Cancel
        End Get
    End Property

    ''' <summary>
    ''' Discards the device changes through CashDevice.Cancel, then clears the counts and both
    ''' workflow flags.
    ''' </summary>
    Private Sub Cancel()
        CashDevice.Cancel()
        CurrencyStraps.Reset()

        BalanceOnProgress = False
        CanInitiate = False
    End Sub

    Private _PrintJournal As ICommand
    Public ReadOnly Property PrintJournalCommand As ICommand
        Get
            If _PrintJournal Is Nothing Then _
                _PrintJournal = New UMRelayCommand(Me.GetType().Name, Sub() PrintJournal(), _
                                Function() As Boolean
                                    If SelectedJournal Is Nothing Then
                                        Return False
                                    Else
                                        Return True
                                    End If
                                End Function, NameOf(PrintJournalCommand))
            Return _PrintJournal
        End Get
    End Property

#Region " Events "

#Region " INotifyPropertyChanged Implementation "

    ''' <summary>
    ''' Dependents are notified first and the named property last. A change therefore runs
    ''' TotJournal, then TotCash, then TotDiff and TotCashNew, then DiffBackColor, before the
    ''' original notification is raised.
    ''' </summary>
    Protected Overridable Sub OnPropertyChanged(propertyName As String)

        Select Case propertyName
            Case NameOf(CashDevice)
                ' A new device invalidates everything tied to the old one: the counts, balancing,
                ' initiation and the selected journal.
                CurrencyStraps.Reset()

                OnPropertyChanged(NameOf(TotJournal))
                OnPropertyChanged("CanBalance")
                OnPropertyChanged(NameOf(TotCash))

                BalanceOnProgress = False
                CanInitiate = False
                SelectedJournal = Nothing
            Case NameOf(BalanceOnProgress)
                OnPropertyChanged(NameOf(TotDiff))
            Case NameOf(TotJournal)
                OnPropertyChanged(NameOf(TotCash))
            Case NameOf(TotCash)
                OnPropertyChanged(NameOf(TotDiff))
                OnPropertyChanged(NameOf(TotCashNew))
            Case NameOf(TotDiff)
                OnPropertyChanged(NameOf(DiffBackColor))
            Case NameOf(TotWithdrawal)
                OnPropertyChanged(NameOf(TotCashNew))
                ' Caps the withdrawal at the available cash. With TotCash at 620 and 700 entered,
                ' TotWithdrawal becomes 620 and TotCashNew becomes 0. The setter calls back into
                ' this method once, and that nested pass stops there because TotCashNew is then 0.
                If TotCashNew < 0 Then
                    TotWithdrawal = TotCash
                End If
        End Select

        RaiseEvent PropertyChanged(Me, New PropertyChangedEventArgs(propertyName))
    End Sub

    Private Sub _cashDevice_PropertyChanged(ByVal sender As Object, ByVal e As PropertyChangedEventArgs) _
        Handles _cashdevice.PropertyChanged

        ' Device notifications are passed through SafeRaiseEventOnDispatcher before the cascade
        ' runs.
        WpfRaiseEventHelper.SafeRaiseEventOnDispatcher(
            Sub()
                Select Case e.PropertyName
                    ' A balance change notifies TotWithdrawal again, so its cap against TotCash is
                    ' applied anew.
                    Case NameOf(CashDevice.CashBalanceActual)
                        OnPropertyChanged(NameOf(TotWithdrawal))
                        OnPropertyChanged(NameOf(TotCash))
                    Case NameOf(CashDevice.CashJournals)
                        OnPropertyChanged(NameOf(TotJournal))

                    Case Else
                End Select
            End Sub)

    End Sub

    Private Sub _currencystraps_PropertyChanged(sender As Object, e As PropertyChangedEventArgs) Handles _currencyStraps.PropertyChanged

        WpfRaiseEventHelper.SafeRaiseEventOnDispatcher(
            Sub()
                Select Case e.PropertyName
                    ' Only a change of the counted total matters here. It refreshes TotDiff and,
                    ' through the cascade, DiffBackColor.
                    Case NameOf(CurrencyStraps.TotalCashAmount)
                        OnPropertyChanged(NameOf(TotDiff))
                    Case Else
                        ' nop
                End Select
            End Sub)
    End Sub
    Public Event PropertyChanged As PropertyChangedEventHandler Implements INotifyPropertyChanged.PropertyChanged
#End Region

    ''' <summary>
    ''' For CashDevice this refreshes TotCash before PropertyChanging is raised, and both steps run
    ''' inside the dispatcher helper.
    ''' </summary>
    Protected Overridable Sub OnPropertyChanging(propertyName As String)

        WpfRaiseEventHelper.SafeRaiseEventOnDispatcher(
            Sub()
                Select Case propertyName
                    ' sind wir beim Ändern des CashDevice
                    Case NameOf(CashDevice)
                        OnPropertyChanged(NameOf(TotCash))
                        If BalanceOnProgress Then
                            Dim _DroppedCashHere As Single = CashDevice.CashBalanceActual - CurrencyStraps.TotalCashAmount
                        End If
                End Select

                RaiseEvent PropertyChanging(Me, New PropertyChangingEventArgs(propertyName))
            End Sub)
    End Sub
    Public Event PropertyChanging As PropertyChangingEventHandler Implements INotifyPropertyChanging.PropertyChanging


#End Region


End Class
