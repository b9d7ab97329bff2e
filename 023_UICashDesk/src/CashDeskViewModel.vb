' Drives a point-of-sale dialog. It builds a receipt from predefined parts, from browsed parts and
' from records read out of a stationary scale's SQL table, then writes the receipt as a cash
' journal with detail rows and prints it. Parts flow from SelInTreeParts, or from a scale record
' held in FlatbedScale, into ReceiptData lines; RefreshSum updates the totals, and Finish or
' PrintReceipt call CreateJournal to persist them. The cash device is resolved from CashDeviceKey
' and cached, and OnPropertyChanged cascades cache resets and dependent notifications, so a key
' change invalidates the device, its weighing device and the part groups. IsFinished marks an open
' transaction and is mirrored into the device's IsBusy flag, and most command can-execute checks
' read IsStorno, OpenTemporary and the receipt amounts.
Imports System.ComponentModel
Imports System.Data.SqlClient
Imports System.Windows
Imports System.Windows.Controls
Imports System.Windows.Data
Imports System.Windows.Input
Imports Ixtelix.Core
Imports Ixtelix.Data
Imports Api.CashDesk
Imports Api.StationaryWeighing
Imports Api.Parts
Imports Api.Address
Imports Ixtelix.ReportServer.Api
Imports Ixtelix.Data.Windows.Tools
Imports Ixtelix.UserManagement.Api
Imports Ixtelix.Windows.Controls
Imports Ixtelix.Windows.Tools
Imports Ixtelix.ReportServer.UI
Imports System.IO
Imports System.Drawing.Printing

''' <summary>
''' ViewModel for the CashDesk (Kasse) dialog.
''' </summary>
Partial Public Class CashDeskViewModel
    Implements IViewModel
    Implements INotifyPropertyChanged
    Implements INotifyPropertyChanging

#Region "Declarations"

    Private _tabSelectedIndex As Integer
    ''' <summary>
    ''' Copied from TabSelectedIndex in OnPropertyChanging before the new index is stored, so
    ''' OnPropertyChanged can tell which tab was left; leaving index 3 skips the device save.
    ''' </summary>
    Private _oldTabSelectedIndex As Integer
    'When loading CashDeskWindow active tab will allways be set as requested
    Friend cancelLoad As Boolean

    ''' <summary>
    ''' Selected parts from the treeview in the PartsTreeControl.
    ''' We bind this list from the PartsTreeControl to the ViewModel.
    ''' </summary>
    Public SelInTreeParts As New ObjectModel.ObservableCollection(Of Part)

    Private _app As Api.Application
    ''' <summary>
    ''' Backing store for CashDeviceKey; stays Guid.Empty until a device is passed to the
    ''' constructor, found for this computer, or picked by the user.
    ''' </summary>
    Private _cashDeviceKey As Guid
    ''' <summary>
    ''' WithEvents, so _cashDevice_PropertyChanged follows whichever device is cached here;
    ''' OnPropertyChanged sets it to Nothing when CashDeviceKey changes so Device loads the new one.
    ''' </summary>
    Private WithEvents _cashDevice As CashDevice
    ''' <summary>
    ''' Staging value for a pending CashDeviceKey change. The PropertyChanging hook may overwrite it
    ''' with the current key to keep the old device, and the setter then copies whatever it holds
    ''' into _cashDeviceKey.
    ''' </summary>
    Private _newCashDeviceKey As Guid
    ''' <summary>
    ''' Lazy cache filled from CashDevice.WeighingDeviceKey; cleared whenever the cash device or its
    ''' weighing key changes.
    ''' </summary>
    Private _weighingDevice As WeighingDevice
    Private _address As Api.Address.Address
    Private _selAdrInfo As String
    Private _isVatIncluded As Boolean = True
    ''' <summary>
    ''' Parts already on the receipt. GetSelectedParts uses it to detect repeats and the price sign
    ''' already present, and DeleteReceiptItem removes from it together with the receipt line.
    ''' </summary>
    Public ReadOnly _partsListInternal As New ObjectModel.ObservableCollection(Of Part)

    ''' <summary>
    ''' View source over _partsListInternal; the constructor wires it before any part is added.
    ''' </summary>
    Private partsSourceList As New CollectionViewSource

    ''' <summary>
    ''' WithEvents: assigning a new ReceiptData, as ClearCashDesk does, detaches
    ''' _receiptData_PropertyChanged from the old object and attaches it to the new one.
    ''' </summary>
    Private WithEvents _receiptData As ReceiptData
    ''' <summary>
    ''' Running number typed by the user. ReadWeighingData compares it with FlatbedScale.RunningNbr
    ''' to decide between fetching and taking a record; it drops back to zero whenever FlatbedScale
    ''' becomes Nothing.
    ''' </summary>
    Private _weighingNbrEntered As Integer
    ''' <summary>
    ''' Scale record that has been fetched but not yet taken onto the receipt.
    ''' </summary>
    Private _flatbedScale As FlatbedScale
    ''' <summary>
    ''' True means no transaction is open. It starts True and turns False when an address is set or
    ''' weighing data is taken; Finish and CashDeskCancel set it back.
    ''' </summary>
    Private _isFinished As Boolean = True
    ''' <summary>
    ''' True while the receipt number range is locked; ResetReceiptNbr toggles it and NbrGenBtnText
    ''' follows it.
    ''' </summary>
    Private _IsNbrGenDisabled As Boolean = True
    ''' <summary>
    ''' Running numbers of scale records taken onto the current receipt. Finish deletes these rows
    ''' from the scale table, while CashDeskCancel only empties the list so the rows stay.
    ''' </summary>
    Private FlatbedScaleToDelete As New List(Of String)

    Private _weighingSearchPartBtnVisibility As Visibility = Visibility.Collapsed
    ''' <summary>
    ''' Becomes True once a fetched scale record has a known part, found by number or picked in
    ''' WeighingSearchPart; it decides whether the next ReadWeighingData press takes the record.
    ''' </summary>
    Private _canTakeWeighingData As Boolean
    Private _canCreateReceipt As Boolean
    Private _canCreateInvoice As Boolean
    Private _canSelectPayMethod As Boolean
    Private _isEnterReceivedAmtEnabled As Boolean
    Private _cashJournal As CashJournal
    ''' <summary>
    ''' Set after PrintReceipt has created the journal, so Finish does not write a second one.
    ''' </summary>
    Private _isJournalCreated As Boolean
    Private _isStorno As Boolean
    Private _hideOptionTab As Boolean

    Private _protocol As New Text.StringBuilder

    Private _selReceiptItem As ReceiptDataDetails

    ''' <summary>
    ''' Cache behind PreDefPartsGroups; ResetPreDefPartsGroups sets it to Nothing so the next read
    ''' rebuilds it from GetGroups.
    ''' </summary>
    Private _preDefPartsGroups As ObjectModel.ObservableCollection(Of PreDefPartsGroup)

    ''' <summary>
    ''' Temporary mode disables the address, receipt, invoice, cancel and close commands, skips the
    ''' SQL check, and makes Finish close the window itself.
    ''' </summary>
    Private _openTemporary As Boolean

    ''' <summary>
    ''' Result of CheckSqlConnection, set in the constructors; FlatbedScaleItems queries the scale
    ''' table only when it is True.
    ''' </summary>
    Private HasCorrectSqlConnection As Boolean

    ''' <summary>
    ''' Backing fields for the command properties below; each is created on first access and then
    ''' reused.
    ''' </summary>
    Private _PartsOk As System.Windows.Input.ICommand
    Private _PartsCancel As System.Windows.Input.ICommand
    Private _SearchPart As System.Windows.Input.ICommand
    Private _GoToPartTab As System.Windows.Input.ICommand
    Private _ModifyPartUnits As System.Windows.Input.ICommand
    Private _SelectPicture As System.Windows.Input.ICommand
    Private _ResetReceiptNbr As System.Windows.Input.ICommand
    Private _SelectDefAddress As System.Windows.Input.ICommand
    Private _SearchAddress As System.Windows.Input.ICommand
    Private _CreateReceipt As System.Windows.Input.ICommand
    Private _CreateInvoice As System.Windows.Input.ICommand
    Private _OpenWeighingWin As System.Windows.Input.ICommand
    Private _ReadWeighingData As System.Windows.Input.ICommand
    Private _CashDeskCancel As System.Windows.Input.ICommand
    Private _Finish As System.Windows.Input.ICommand
    Private _CloseCashDesk As System.Windows.Input.ICommand
    Private _WeighingSearchPart As System.Windows.Input.ICommand
    Private _PrintReceipt As System.Windows.Input.ICommand
    Private _PrintReceiptFromJournal As System.Windows.Input.ICommand
    Private _Storno As System.Windows.Input.ICommand
    Private _SearchForStorno As System.Windows.Input.ICommand
    Private _DeleteReceiptItem As System.Windows.Input.ICommand
    Private _RefreshWeighingData As System.Windows.Input.ICommand
    Private _SelectPaymentOption As System.Windows.Input.ICommand

#End Region

#Region "Constructors"

    ''' <summary>
    ''' Chains to the main constructor without a device, so its SQL check finds no weighing device
    ''' and returns False without a message. GetCashDevice then chooses the device, and the check is
    ''' repeated so a configured scale becomes reachable.
    ''' </summary>
    Public Sub New(app As Api.Application, Optional openTemporary As Boolean = False)
        Me.New(app, Nothing, openTemporary)
        GetCashDevice()
        HasCorrectSqlConnection = CheckSqlConnection()
    End Sub

    ''' <summary>
    ''' Requires app. Two separate receipt objects are built: the main one for the transaction and a
    ''' pop-up one flagged IsPopUp.
    ''' </summary>
    Public Sub New(app As Api.Application, cashDevice As CashDevice, Optional openTemporary As Boolean = False)
        If app Is Nothing Then
            Throw New ArgumentNullException(NameOf(app))
        End If
        _app = app
        _openTemporary = openTemporary
        ' Binds the view source to the receipt's part list before anything can be added to it.
        partsSourceList.Source = _partsListInternal
        _receiptData = New ReceiptData(CashDeskManager)
        _popUpReceiptData = New ReceiptData(CashDeskManager) With {.IsPopUp = True}

        ' Only the key is stored; Device resolves the object and caches it on first access.
        If Not cashDevice Is Nothing Then
            _cashDeviceKey = cashDevice.Key
        End If

        ' Number of days of journalized entries shown by default; LastDaysDate turns it into a
        ' cutoff date.
        _DaysParameter = Global.Api.AppSettings.AppSettingsHelper.GetNumberOfLastDays(app.AppSettingsManager)
        HasCorrectSqlConnection = CheckSqlConnection()
    End Sub

#End Region

#Region "Properties"

    Public Property TabSelectedIndex() As Integer
        Get
            Return _tabSelectedIndex
        End Get
        Set(ByVal value As Integer)
            ' PropertyChanging is raised before the value is stored, so _oldTabSelectedIndex
            ' captures the tab being left; OnPropertyChanged may then save pending device changes.
            If _tabSelectedIndex <> value Then
                OnPropertyChanging(NameOf(TabSelectedIndex))
                _tabSelectedIndex = value
                OnPropertyChanged("TabSelectedIndex")
            End If
        End Set
    End Property

    Public ReadOnly Property App() As Api.Application
        Get
            Return _app
        End Get
    End Property

    ''' <summary>
    ''' Helper.
    ''' </summary>
    ''' <value>The cash desk manager.</value>
    Public ReadOnly Property CashDeskManager() As CashDeskManager
        Get
            Return App.CashDeskManager
        End Get
    End Property

    Public Property Address() As Api.Address.Address
        Get
            Return _address
        End Get
        Set(ByVal value As Api.Address.Address)
            ' A real change also marks the transaction unfinished through OnPropertyChanged, and
            ' that includes clearing the address to Nothing.
            If _address = value Then Return
            _address = value
            OnPropertyChanged("Address")
        End Set
    End Property

    ''' <summary>
    ''' Status text for the address area: a fixed text when no address is selected, otherwise the
    ''' address summary. The field only holds the last value returned.
    ''' </summary>
    Public ReadOnly Property SelAdrInfo() As String
        Get
            If Address Is Nothing Then
                _selAdrInfo = "Bereit"
            Else
                _selAdrInfo = Address.AdrInfo
            End If

            Return _selAdrInfo
        End Get
    End Property

    Public ReadOnly Property WeighingDevice() As WeighingDevice
        Get
            ' Looks up the scale linked to the cash device once; a missing key becomes Guid.Empty
            ' through GetValueOrDefault. Without a cash device the result is Nothing.
            If _weighingDevice Is Nothing AndAlso Not CashDevice Is Nothing Then
                _weighingDevice = App.StationaryWeighingManager.WeighingDevices.Find(CashDevice.WeighingDeviceKey.GetValueOrDefault())
            End If
            Return _weighingDevice
        End Get
    End Property

    Public Property CashDeviceKey As Guid
        Get
            Return _cashDeviceKey
        End Get
        Set(value As Guid)
            ' The new key goes through _newCashDeviceKey so the PropertyChanging hook can veto it:
            ' when moving the PC assignment fails, the hook copies the current key back and the
            ' assignment below leaves the key as it was. PropertyChanged is raised in both cases
            ' and drops the cached device.
            If _cashDeviceKey = value Then Return
            _newCashDeviceKey = value

            OnPropertyChanging(NameOf(CashDeviceKey))

            _cashDeviceKey = _newCashDeviceKey
            OnPropertyChanged(NameOf(CashDeviceKey))
        End Set
    End Property


    ''' <summary>
    ''' Helper.
    ''' </summary>
    ''' <value>The cash desk.</value>
    Public ReadOnly Property CashDevice() As CashDevice
        Get
            Return DirectCast(Device, CashDevice)
        End Get
    End Property

    Public ReadOnly Property Device() As IDataRowObject Implements IViewModel.Device
        Get
            ' Resolves the device from CashDeviceKey only on first access; an empty key leaves it
            ' Nothing. Assigning the WithEvents field also attaches the device's change handler.
            If Me._cashDevice Is Nothing AndAlso Me.CashDeviceKey <> Guid.Empty Then
                Me._cashDevice = Me.CashDeskManager.CashDevices.Find(Me.CashDeviceKey)
            End If

            Return Me._cashDevice
        End Get
    End Property

    ''' <summary>
    ''' Helper.
    ''' </summary>
    ''' <value>The parts list.</value>
    Public ReadOnly Property DevicePreDefParts() As IDataTableObject Implements IViewModel.DevicePreDefParts
        Get
            ' Nothing without a device, so bindings show no predefined parts.
            Return If(CashDevice Is Nothing, Nothing, CashDevice.PreDefParts)
        End Get
    End Property


    '''<summary>
    ''' The source for the list of parts in the cash desk form.
    ''' </summary>
    Private ReadOnly Property PartsListInternal() As ObjectModel.ObservableCollection(Of Part)
        Get
            Return _partsListInternal
        End Get
    End Property

    Public Property FlatbedScale() As FlatbedScale
        Get
            Return _flatbedScale
        End Get
        Set(ByVal value As FlatbedScale)
            If Object.Equals(value, _flatbedScale) Then Return
            _flatbedScale = value
            OnPropertyChanged("FlatbedScale")
        End Set
    End Property

    Public Property IsFinished() As Boolean
        Get
            Return _isFinished
        End Get
        Set(ByVal value As Boolean)
            If _isFinished = value Then Return
            _isFinished = value
            OnPropertyChanged("IsFinished")
        End Set
    End Property

    Public Property WeighingSearchPartBtnVisibility As Visibility
        Get
            Return _weighingSearchPartBtnVisibility
        End Get
        Set(value As Visibility)
            If _weighingSearchPartBtnVisibility = value Then Return
            _weighingSearchPartBtnVisibility = value
            OnPropertyChanged("WeighingSearchPartBtnVisibility")
        End Set
    End Property

    Public Property CanTakeWeighingData() As Boolean
        Get
            Return _canTakeWeighingData
        End Get
        Set(ByVal value As Boolean)
            If _canTakeWeighingData = value Then Return
            _canTakeWeighingData = value
            OnPropertyChanged("CanTakeWeighingData")
        End Set
    End Property

    Public Property CanCreateReceipt() As Boolean
        Get
            Return _canCreateReceipt
        End Get
        Set(ByVal value As Boolean)
            If _canCreateReceipt = value Then Return
            _canCreateReceipt = value
            OnPropertyChanged("CanCreateReceipt")
        End Set
    End Property

    Public Property CanCreateInvoice() As Boolean
        Get
            Return _canCreateInvoice
        End Get
        Set(ByVal value As Boolean)
            If _canCreateInvoice = value Then Return
            _canCreateInvoice = value
            OnPropertyChanged("CanCreateInvoice")
        End Set
    End Property

    Public Property CanSelectPayMethod() As Boolean
        Get
            Return _canSelectPayMethod
        End Get
        Set(ByVal value As Boolean)
            If _canSelectPayMethod = value Then Return
            _canSelectPayMethod = value
            OnPropertyChanged("CanSelectPayMethod")
        End Set
    End Property

    Public ReadOnly Property FlatbedScaleItems() As DataTable
        Get
            ' Reads the whole scale table on every access, so raising PropertyChanged for this
            ' name (RefreshWeighingData or a weighing device change) re-queries the database. A
            ' fill error yields Nothing instead of an exception, as does a connection found
            ' invalid at construction.
            If HasCorrectSqlConnection Then
                Dim sqlConn = FlatbedScale.GetSqlConnection(WeighingDevice)
                Dim selectQuery As String = $"SELECT * FROM {WeighingDevice.SQLTableName}"
                ' The Using block disposes the connection whether the fill succeeds or the Catch
                ' returns early.
                Using sqlConn
                    Dim adp As New SqlDataAdapter(New SqlCommand(selectQuery, sqlConn))
                    Dim tbl As New DataTable("CashDesk.WeighingDevice.SQLTableName")

                    Try
                        adp.Fill(tbl)
                    Catch
                        Return Nothing
                    End Try

                    Return tbl
                End Using
            End If
            Return Nothing
        End Get
    End Property

    Public ReadOnly Property ConnectionStatus() As String
        Get
            ' Nothing without a weighing device, the literal Connected when the device reports no
            ' error text, otherwise that text.
            If WeighingDevice Is Nothing Then Return Nothing
            Dim errorTxt As String = WeighingDevice.GetConectionError()
            Return If(String.IsNullOrWhiteSpace(errorTxt), "Connected", errorTxt)
        End Get
    End Property

    Public ReadOnly Property Protocol() As String
        Get
            Return _protocol.ToString()
        End Get
    End Property

    Public Property IsEnterReceivedAmtEnabled As Boolean
        Get
            Return _isEnterReceivedAmtEnabled
        End Get
        Set(value As Boolean)
            If _isEnterReceivedAmtEnabled = value Then Return
            _isEnterReceivedAmtEnabled = value
            OnPropertyChanged("IsEnterReceivedAmtEnabled")
        End Set
    End Property

    'The selected tabItem index of the JournalControl TabControl.
    Private _journalTabIndex As Integer

    ''' <summary>
    ''' Switching journal tabs clears DgSelectedJournal through OnPropertyChanged, which disables
    ''' the print-from-journal and storno commands.
    ''' </summary>
    Public Property JournalTabIndex() As Integer
        Get
            Return _journalTabIndex
        End Get
        Set(ByVal value As Integer)
            If _journalTabIndex <> value Then
                _journalTabIndex = value
                OnPropertyChanged("JournalTabIndex")
            End If
        End Set
    End Property

    ''' <summary>
    ''' Helper
    ''' </summary>
    ''' <value>The cash journal.</value>
    Public Property CashJournal() As CashJournal
        Get
            Return _cashJournal
        End Get
        Set(ByVal value As CashJournal)
            If _cashJournal = value Then Return
            _cashJournal = value
            OnPropertyChanged("CashJournal")
        End Set
    End Property

    Private _dgSelectedJournal As CashJournal
    ''' <summary>
    ''' Journal row selected in the grid; print-from-journal and storno are enabled only while one
    ''' is selected.
    ''' </summary>
    Public Property DgSelectedJournal() As CashJournal
        Get
            Return _dgSelectedJournal
        End Get
        Set(ByVal value As CashJournal)
            If Object.Equals(_dgSelectedJournal, value) Then Return
            _dgSelectedJournal = value
            OnPropertyChanged("DgSelectedJournal")
        End Set
    End Property

    Private _DaysParameter As Integer

    Public ReadOnly Property DaysParameter() As Integer
        Get
            Return _DaysParameter
        End Get
    End Property

    ''' <summary>
    ''' Lower bound for CashJournalsJrnlized. A DaysParameter of -1, or DisplayAll, gives
    ''' DateTime.MinValue, which admits every entry. Otherwise it is now minus that many days, e.g.
    ''' 30 at 14:00 gives 14:00 thirty days earlier, so the cutoff moves with the clock.
    ''' </summary>
    Public ReadOnly Property LastDaysDate() As DateTime
        Get
            Select Case DaysParameter
                Case -1
                    Return DateTime.MinValue
                Case Else
                    If Me.DisplayAll Then
                        Return DateTime.MinValue
                    Else
                        Return DateTime.Now.AddDays(-DaysParameter)
                    End If
            End Select
        End Get
    End Property

    ''' <summary>
    ''' The collection of entries in the cash journal for the selected cash desk.
    ''' </summary>
    ''' <value>The cash journals.</value>
    Public ReadOnly Property CashJournalsJrnlized() As IEnumerable(Of CashJournal)
        Get
            If CashDevice Is Nothing Then
                Return Nothing
            End If
            ' A deferred query: it runs when the binding enumerates it, so LastDaysDate is read at
            ' that moment, and raising this property name makes the view re-enumerate.
            Return From itm In CashDevice.CashJournals
                   Where itm.Journalized AndAlso itm.JournalDate >= LastDaysDate
        End Get
    End Property

    Private _displayAll As Boolean
    ''' <summary>
    ''' Changing it re-raises CashJournalsJrnlized so the list applies or drops the day limit.
    ''' </summary>
    Public Property DisplayAll() As Boolean
        Get
            Return _displayAll
        End Get
        Set(ByVal value As Boolean)
            If _displayAll = value Then Return
            _displayAll = value
            OnPropertyChanged("DisplayAll")
        End Set
    End Property

    ''' <summary>
    ''' The collection of entries in the cash journal for the selected cash desk.
    ''' </summary>
    ''' <value>The cash journals.</value>
    Public ReadOnly Property CashJournalsActual() As IEnumerable(Of CashJournal)
        Get
            If CashDevice Is Nothing Then
                Return Nothing
            End If
            ' Entries not yet journalized, with no date limit.
            Return CashDevice.CashJournals.Where(Function(itm) Not itm.Journalized)
        End Get
    End Property

    ''' <summary>
    ''' Indicates if journal for given receipt has boon created.
    ''' </summary>
    Public Property IsJournalCreated() As Boolean
        Get
            Return _isJournalCreated
        End Get
        Set(ByVal value As Boolean)
            If _isJournalCreated = value Then Return
            _isJournalCreated = value
            OnPropertyChanged("IsJournalCreated")
        End Set
    End Property

    Public Property HideOptionTab() As Boolean
        Get
            Return _hideOptionTab
        End Get
        Set(ByVal value As Boolean)
            If _hideOptionTab = value Then Return
            _hideOptionTab = value
            OnPropertyChanged("HideOptionTab")
        End Set
    End Property

    ''' <summary>
    ''' Holds Parts grouped by PartGroupName and sorted by SortNbr.
    ''' </summary>
    ''' <value>The pre def parts groups.</value>
    Public ReadOnly Property PreDefPartsGroups As ObjectModel.ObservableCollection(Of PreDefPartsGroup) Implements IViewModel.PreDefPartsGroups
        Get
            ' Built once from GetGroups and kept until ResetPreDefPartsGroups clears the cache.
            If _preDefPartsGroups Is Nothing Then
                _preDefPartsGroups = New ObjectModel.ObservableCollection(Of PreDefPartsGroup)
                For Each grp In GetGroups()
                    _preDefPartsGroups.Add(grp)
                Next
            End If
            Return _preDefPartsGroups
        End Get
    End Property

    ''' <summary>
    ''' Helper.
    ''' </summary>
    ''' <value>The receipt details.</value>
    Public Property ReceiptData() As ReceiptData
        Get
            Return _receiptData
        End Get
        Set(value As ReceiptData)
            ' Replacing the object rewires the WithEvents handler to the new instance.
            If Object.Equals(_receiptData, value) Then Return
            _receiptData = value
            OnPropertyChanged("ReceiptData")
        End Set
    End Property

    Private ReadOnly Property ReceiptDetailsInternal() As ObjectModel.ObservableCollection(Of ReceiptDataDetails)
        Get
            ' Nothing when no receipt is set, so callers that read Count rely on ReceiptData being
            ' present.
            Return If(ReceiptData Is Nothing, Nothing, ReceiptData.ReceiptDataDetails)
        End Get
    End Property

    Private _popUpReceiptData As ReceiptData
    Public Property PopUpReceiptData() As ReceiptData
        Get
            ' Recreated whenever the field is Nothing, so the getter does not return Nothing.
            If _popUpReceiptData Is Nothing Then
                _popUpReceiptData = New ReceiptData(CashDeskManager)
            End If
            Return _popUpReceiptData
        End Get
        Set(value As ReceiptData)
            If Object.Equals(value, _popUpReceiptData) Then Return
            _popUpReceiptData = value
            OnPropertyChanged("PopUpReceiptData")
        End Set
    End Property

    Public Property IsVatIncluded() As Boolean
        Get
            Return _isVatIncluded
        End Get
        Set(ByVal value As Boolean)
            ' Toggling it recalculates every receipt line and the sums in the new mode through
            ' OnPropertyChanged.
            If _isVatIncluded = value Then Return
            _isVatIncluded = value
            OnPropertyChanged("IsVatIncluded")
        End Set
    End Property

    Public Property WeighingNbrEntered() As Integer
        Get
            Return _weighingNbrEntered
        End Get
        Set(ByVal value As Integer)
            If _weighingNbrEntered = value Then Return
            _weighingNbrEntered = value
            OnPropertyChanged("WeighingNbrEntered")
        End Set
    End Property


    Public Property NbrStart() As Integer Implements IViewModel.NbrStart
        Get
            ' -1 signals that there is no cash device. The setter writes straight to the device
            ' without saving; the save happens on a later tab change or in ResetReceiptNbr.
            Return If(CashDevice Is Nothing, -1, CashDevice.ReceiptNbrStart)
        End Get
        Set(ByVal value As Integer)
            If Not CashDevice Is Nothing Then
                If Not Object.Equals(value, CashDevice.ReceiptNbrStart) Then
                    CashDevice.ReceiptNbrStart = value
                    OnPropertyChanged("NbrStart")
                End If
            End If
        End Set
    End Property

    Public Property NbrEnd() As Integer Implements IViewModel.NbrEnd
        Get
            Return If(CashDevice Is Nothing, -1, CashDevice.ReceiptNbrEnd)
        End Get
        Set(ByVal value As Integer)
            If Not CashDevice Is Nothing Then
                If Not Object.Equals(value, CashDevice.ReceiptNbrEnd) Then
                    CashDevice.ReceiptNbrEnd = value
                    OnPropertyChanged("NbrEnd")
                End If
            End If
        End Set
    End Property

    Public ReadOnly Property NbrActual() As Integer Implements IViewModel.NbrActual
        Get
            ' Advanced by CreateJournal and set back to the start number by ResetReceiptNbr.
            Return If(CashDevice Is Nothing, -1, CashDevice.ReceiptNbrActual)
        End Get
    End Property

    Public ReadOnly Property NbrGenBtnText As String Implements IViewModel.NbrGenBtnText
        Get
            ' Reset while the range is locked, Speichern while it is being edited; raised together
            ' with IsNbrGenDisabled.
            Return If(IsNbrGenDisabled, "Reset", "Speichern")
        End Get
    End Property

    Public Property IsNbrGenDisabled As Boolean Implements IViewModel.IsNbrGenDisabled
        Get
            Return _IsNbrGenDisabled
        End Get
        Set(ByVal value As Boolean)
            If _IsNbrGenDisabled = value Then Return
            _IsNbrGenDisabled = value
            OnPropertyChanged("IsNbrGenDisabled")
            OnPropertyChanged("NbrGenBtnText")
        End Set
    End Property


    Public Property IsStorno() As Boolean
        Get
            Return _isStorno
        End Get
        Set(ByVal value As Boolean)
            ' While True most editing commands are disabled and CreateJournal flags the new
            ' journal as a storno; ClearCashDesk turns it off again.
            If _isStorno = value Then Return
            _isStorno = value
            OnPropertyChanged("IsStorno")
        End Set
    End Property

    ''' <summary>
    ''' Helper.
    ''' </summary>
    ''' <value>The selected parts list view.</value>
    Public Property SelectedReceiptItem() As ReceiptDataDetails
        Get
            Return _selReceiptItem
        End Get
        Set(ByVal value As ReceiptDataDetails)
            ' A new selection copies its units into NewPartUnits through OnPropertyChanged, ready
            ' for editing.
            If Object.Equals(_selReceiptItem, value) Then Return
            _selReceiptItem = value
            OnPropertyChanged("SelectedReceiptItem")
        End Set
    End Property

    Private _newPartUnits As Single
    Public Property NewPartUnits() As Single
        Get
            Return _newPartUnits
        End Get
        Set(ByVal value As Single)
            ' Staging value that ModifyPartUnits applies to the selected line.
            If _newPartUnits = value Then Return
            _newPartUnits = value
            OnPropertyChanged("NewPartUnits")
        End Set
    End Property

    Public Property OpenTemporary() As Boolean
        Get
            Return _openTemporary
        End Get
        Set(value As Boolean)
            If _openTemporary = value Then Return

            _openTemporary = value
            OnPropertyChanged("OpenTemporary")
        End Set
    End Property

    Private _cashDeskWindow As Window
    Public Property CashDeskWindow() As Window
        Get
            Return _cashDeskWindow
        End Get
        Set(value As Window)
            ' Finish uses this window to close the dialog itself in temporary mode.
            If Object.Equals(_cashDeskWindow, value) Then Return

            _cashDeskWindow = value
            OnPropertyChanged("CashDeskWindow")
        End Set
    End Property

#End Region

#Region "Methods"

    Private Function CheckSqlConnection() As Boolean
        ' Returns False without a message in temporary mode or without a scale. Otherwise the
        ' device's connection error, if any, is shown in a message box, so constructing the model
        ' can open a dialog.
        If OpenTemporary Then Return False
        If WeighingDevice Is Nothing Then Return False
        Dim errorTxt As String = WeighingDevice.GetConectionError()

        If String.IsNullOrWhiteSpace(errorTxt) Then
            Return True
        Else
            MessageBox.Show($"{CashDeskStrings.MsgNotCorrectSglConn} {vbCrLf} {vbCrLf} {errorTxt}", CashDeskStrings.CashDeskWindowTitle, MessageBoxButton.OK, MessageBoxImage.Error)
            Return False
        End If
    End Function

    Private Sub GoToMainTab()
        ' Clears pending selections, returns to tab 0 and rebuilds the part groups so the tile
        ' selection marks disappear.
        SelInTreeParts.Clear()
        TabSelectedIndex = 0
        ResetPreDefPartsGroups()
    End Sub

    Friend Sub CloseCashDesk(e As CancelEventArgs)
        ' Closing handler; temporary mode checks nothing. With an open transaction, Yes discards
        ' it through CashDeskCancel and lets the window close, while No (the default) keeps it
        ' open. The predefined-part check runs afterwards in both cases and can still cancel the
        ' close.
        If Not OpenTemporary Then
            If Not IsFinished Then
                Select Case MessageBox.Show(CashDeskStrings.MsgQstSaveCashDeskChanges, CashDeskStrings.CashDeskWindowTitle, MessageBoxButton.YesNo, MessageBoxImage.Question, MessageBoxResult.No)
                    Case MessageBoxResult.Yes
                        CashDeskCancel()
                    Case MessageBoxResult.No
                        e.Cancel = True
                End Select
            End If

            CheckPreDefPartsCahnges(e)
        End If
    End Sub

    Private Sub CheckPreDefPartsCahnges(e As CancelEventArgs)
        ' Asks only when the device's predefined parts have unsaved changes. Yes saves them,
        ' unless errors exist and a part has a zero net price: then the changes are discarded and
        ' closing goes on. No discards, and Cancel keeps the window open.
        If CashDevice Is Nothing OrElse Not CashDevice.PreDefParts.HasChanges Then Return

        Select Case MessageBox.Show(CashDeskStrings.MsgTxtSaveChangesInPreDefParts, CashDeskStrings.CashDeskWindowTitle, MessageBoxButton.YesNoCancel, MessageBoxImage.Question)
            Case MessageBoxResult.Yes
                If CashDevice.PreDefParts.HasErrors Then
                    ' Only the first part with a zero net price is reported.
                    Dim wrongPart = CashDevice.PreDefParts.Where(Function(itm) itm.Part2 IsNot Nothing AndAlso itm.Part2.EndPriceExcl = 0).FirstOrDefault()
                    If wrongPart IsNot Nothing Then
                        MessageBox.Show(String.Format(CashDeskStrings.MsgTxtPartPriceNotDefined, wrongPart.Part2.PartToString), CashDeskStrings.CashDeskWindowTitle, MessageBoxButton.OK, MessageBoxImage.Exclamation)
                        CashDevice.PreDefParts.Cancel()
                        Return
                    End If
                End If
                CashDevice.PreDefParts.Save(False)

            Case MessageBoxResult.No
                CashDevice.PreDefParts.Cancel()

            Case MessageBoxResult.Cancel
                e.Cancel = True
        End Select
    End Sub

    ''' <summary>
    ''' Builds the groups of predefined parts of the current cash device.
    ''' </summary>
    Private Function GetGroups() As List(Of PreDefPartsGroup)
        ' Ungrouped parts of this device form one group first, followed by one group per named
        ' group. Each group takes its name and picture from its member with the lowest SortNbr and
        ' lists its members in SortNbr order.
        Dim groups As New List(Of PreDefPartsGroup)

        ' Group By over items already sorted by SortNbr keeps that order inside each group, so
        ' First yields the member with the lowest SortNbr as the group's representative.
        Dim noGroupParts = From itm In CashDeskManager.PreDefParts
                           Where String.IsNullOrWhiteSpace(itm.PartGrpName) AndAlso itm.CashDeviceKey = CashDeviceKey
                           Order By itm.SortNbr
                           Group By itm.PartGrpName Into grp = Group
                           Select grp.First()

        Dim groupedParts = From itm In CashDeskManager.PreDefParts
                           Where Not String.IsNullOrWhiteSpace(itm.PartGrpName) AndAlso Not String.IsNullOrWhiteSpace(itm.PartGrpName) AndAlso itm.CashDeviceKey = CashDeviceKey
                           Order By itm.SortNbr
                           Group By itm.PartGrpName Into grp = Group
                           Select grp.First()

        Dim firstParts As New List(Of PreDefPart)
        firstParts.AddRange(noGroupParts)
        firstParts.AddRange(groupedParts)

        For Each grpPart In firstParts
            ' VB's = on strings treats Nothing and an empty string as equal, so parts with a
            ' missing or empty group name gather in the same ungrouped set.
            Dim partsInGroup = From part In CashDeskManager.PreDefParts
                               Where part.PartGrpName = grpPart.PartGrpName AndAlso part.CashDeviceKey = CashDeviceKey
                               Order By part.SortNbr

            ' The group gets its own PreDefParts collection built over the member query, together
            ' with the representative's name and picture.
            Dim newGroup As New PreDefPartsGroup(grpPart.PartGrpName, grpPart.PartGrpPic, New PreDefParts(CashDeskManager, partsInGroup))
            groups.Add(newGroup)
        Next

        Return groups
    End Function

#End Region

#Region "CashDevice Helper Methods"

    ''' <summary>
    ''' Sets cancelLoad to True if there isn't CashDeviceKey
    ''' </summary>
    Private Sub GetCashDevice()

        ' Prefers the device registered for this computer; otherwise the user may choose one, and
        ' if none is chosen cancelLoad is set so loading can be abandoned. Each assignment to
        ' CashDeviceKey runs the PropertyChanging hook.
        Dim currCashDeviceKey As Guid = Guid.Empty

        ' Check wether there is a cashdevice for the current pc
        Dim loadedCashDevice = CashDeskManager.CashDevices.FindOnCurrentPC()

        If loadedCashDevice IsNot Nothing Then
            currCashDeviceKey = loadedCashDevice.Key
        End If

        If currCashDeviceKey <> Guid.Empty Then
            ' There is ...
            CashDeviceKey = currCashDeviceKey
        Else
            ' Check if the user wants to choose another cashdevice
            currCashDeviceKey = CashDeviceHelper.SelectCashDevice(App)

            If currCashDeviceKey <> Guid.Empty Then
                ' The user wants so...
                CashDeviceKey = currCashDeviceKey
            Else
                ' The user does not want, so load was canceled, kind of RollBack
                cancelLoad = True
            End If

        End If

    End Sub

#End Region

#Region "Commands"

    Public ReadOnly Property PartsOkCommand() As System.Windows.Input.ICommand
        Get
            If _PartsOk Is Nothing Then
                ' Each command is created on first access and cached, so every binding gets the
                ' same instance; the type name and command name are passed with the action and
                ' can-execute check.
                _PartsOk = New UMRelayCommand(Me.GetType().Name, AddressOf PartsOk, Function() True, NameOf(PartsOkCommand))
            End If
            Return _PartsOk
        End Get
    End Property

    Private Sub GetSelectedParts()
        ' Nothing converts to zero in these comparisons, so this asks whether the receipt already
        ' holds a negative-priced part, and the next line asks about positive prices. A zero price
        ' counts as neither.
        Dim newSelPart As Boolean = PartsListInternal.Where(Function(itm) itm.EndPriceIncl < Nothing).FirstOrDefault IsNot Nothing
        Dim newSelPo As Boolean = PartsListInternal.Where(Function(itm) itm.EndPriceIncl > Nothing).FirstOrDefault IsNot Nothing

        ' A receipt holds parts of one price sign only. A selection that mixes signs is rejected
        ' outright; rejection clears the selection and the group marks and returns without
        ' RefreshSum.
        If SelInTreeParts.Where(Function(itm) itm.EndPriceIncl > Nothing).FirstOrDefault() IsNot Nothing AndAlso
           SelInTreeParts.Where(Function(itm) itm.EndPriceIncl < Nothing).FirstOrDefault() IsNot Nothing Then
            MessageBox.Show(CashDeskStrings.MsgSelPartsHasPoAndNeg, CashDeskStrings.CashDeskWindowTitle, MessageBoxButton.OK, MessageBoxImage.Error)
            ResetPreDefPartsGroups()
            SelInTreeParts.Clear()
            Return
        End If


        For Each part In SelInTreeParts
            'Making sure that you can't sel Pos and Neg part at the same time.

            If part.EndPriceIncl > Nothing Then
                ' A positive part cannot join a receipt that already has negative parts, and the
                ' reverse is checked below.
                If newSelPart Then
                    MessageBox.Show(CashDeskStrings.MsgChoseOnlyNeg, CashDeskStrings.CashDeskWindowTitle, MessageBoxButton.OK, MessageBoxImage.Error)
                    ResetPreDefPartsGroups()
                    SelInTreeParts.Clear()
                    Return
                End If
            End If
            If part.EndPriceIncl < Nothing Then
                If newSelPo Then
                    MessageBox.Show(CashDeskStrings.MsgChoseOnlyPo, CashDeskStrings.CashDeskWindowTitle, MessageBoxButton.OK, MessageBoxImage.Error)
                    ResetPreDefPartsGroups()
                    SelInTreeParts.Clear()
                    Return
                End If
            End If

            Dim rcptDtValue As ReceiptDataDetails

            ' A part not yet on the receipt gets a new line of one unit. A repeated part adds one
            ' unit to its existing line, e.g. a line of 2 becomes 3, and the line is recalculated
            ' in the current VAT mode.
            If Not PartsListInternal.Contains(part) Then
                PartsListInternal.Add(part)

                rcptDtValue = New ReceiptDataDetails(CashDeskManager, ReceiptData) With {
                    .Part = part,
                    .Partunits = 1
                }

                rcptDtValue.CalculateHorizontal(rcptDtValue, IsVatIncluded)
            Else
                ' Matched by part, so the first line that holds this part is the one incremented.
                rcptDtValue = ReceiptDetailsInternal.Where(Function(itm) itm.Part = part).FirstOrDefault()

                If Not rcptDtValue Is Nothing Then
                    rcptDtValue.Partunits = rcptDtValue.Partunits + 1
                    rcptDtValue.CalculateHorizontal(rcptDtValue, IsVatIncluded)
                End If
            End If

        Next

        ' Totals are recomputed once after the loop; receipt and invoice creation are then enabled
        ' even when the selection was empty.
        RefreshSum()

        CanCreateReceipt = True
        CanCreateInvoice = True
        SelInTreeParts.Clear()

    End Sub

    ''' <summary>
    ''' Sub for PartsOkCommand. Adds the selected parts to the receipt and returns to the main tab.
    ''' </summary>
    Friend Sub PartsOk()
        ' Parts are added before GoToMainTab, which clears the selection again and rebuilds the
        ' groups.
        GetSelectedParts()
        GoToMainTab()
    End Sub

    <ComponentModel.DisplayName("Artikel Abbrechen")>
    Public ReadOnly Property PartsCancelCommand() As System.Windows.Input.ICommand
        Get
            If _PartsCancel Is Nothing Then
                _PartsCancel = New UMRelayCommand(Me.GetType().Name, AddressOf PartsCancel, Function() True, NameOf(PartsCancelCommand))
            End If
            Return _PartsCancel
        End Get
    End Property

    Private Sub PartsCancel()
        ' Discards the selection without touching the receipt.
        SelInTreeParts.Clear()
        GoToMainTab()
    End Sub

    <ComponentModel.DisplayName("Artikel Suchen")>
    Public ReadOnly Property SearchPartCommand() As System.Windows.Input.ICommand
        Get
            If _SearchPart Is Nothing Then
                ' Enabled only once an address is selected.
                _SearchPart = New UMRelayCommand(Me.GetType().Name, AddressOf SearchPart, Function() Address IsNot Nothing, NameOf(SearchPartCommand))
            End If
            Return _SearchPart
        End Get
    End Property

    ''' <summary>
    ''' Offers the parts valid for the cash register in a browser dialog. A confirmed choice goes
    ''' through PartsOk, so it gets the same sign checks and unit counting as tree selections.
    ''' </summary>
    Private Sub SearchPart()
        Dim viewer = New BrowserWindow()

        viewer.ItemsSource = App.PartsManager.CashRgstValidParts

        If viewer.ShowDialog.GetValueOrDefault() Then
            SelInTreeParts.Add(viewer.SelectedItem)
            PartsOk()
        End If
    End Sub

    <ComponentModel.DisplayName("Zum Artikel gehen")>
    Public ReadOnly Property GoToPartTabCommand() As System.Windows.Input.ICommand
        Get
            If _GoToPartTab Is Nothing Then
                _GoToPartTab = New UMRelayCommand(Me.GetType().Name, AddressOf GoToPartTab, Function()
                                                                                                ' The parts tab stays closed for storno receipts and
                                                                                                ' until an address is chosen.
                                                                                                If IsStorno Then Return False
                                                                                                If Address Is Nothing Then Return False
                                                                                                Return True
                                                                                            End Function, NameOf(GoToPartTabCommand))
            End If
            Return _GoToPartTab
        End Get
    End Property

    <ComponentModel.DisplayName("Ändern Artikel (Ok)")>
    Public ReadOnly Property ModifyPartUnitsCommand() As System.Windows.Input.ICommand
        Get
            If _ModifyPartUnits Is Nothing Then
                _ModifyPartUnits = New UMRelayCommand(Me.GetType().Name, AddressOf ModifyPartUnits, Function()
                                                                                                      ' Editing units is refused for the minimum-amount
                                                                                                      ' line, lines without a part, and lines that came
                                                                                                      ' from the scale, whose units derive from the
                                                                                                      ' measured weight.
                                                                                                      If SelectedReceiptItem Is Nothing Then Return False
                                                                                                      If SelectedReceiptItem.Part Is Nothing Then Return False
                                                                                                      If SelectedReceiptItem.IsMinAmountDetails Then Return False
                                                                                                      If SelectedReceiptItem.WeighingNbr IsNot Nothing Then Return False
                                                                                                      Return True
                                                                                                  End Function, NameOf(ModifyPartUnitsCommand))
            End If
            Return _ModifyPartUnits
        End Get
    End Property

    ''' <summary>
    ''' Helper. Applies the new units and calculates the sum.
    ''' </summary>
    Friend Sub ModifyPartUnits()

        ' ModifyPartUnits recalculates in the current VAT mode.
        SelectedReceiptItem.Partunits = NewPartUnits

        ' The line is recalculated before RefreshSum so the receipt totals include its new amount.
        SelectedReceiptItem.CalculateHorizontal(SelectedReceiptItem, IsVatIncluded)

        RefreshSum()
    End Sub

    ''' <summary>
    ''' Helper. Change TabIndex to get tab with all parts as command handler.
    ''' </summary>
    Private Sub GoToPartTab()

        ' Index 1 is the parts tab; leaving the current tab may save pending device changes
        ' through OnPropertyChanged.
        TabSelectedIndex = 1
    End Sub

    Public ReadOnly Property SelectPictureCommand() As System.Windows.Input.ICommand
        Get
            If _SelectPicture Is Nothing Then
                ' The command parameter is the clicked predefined part. A null parameter disables
                ' the command; a parameter of another type reaches SelectPicture as Nothing and
                ' raises ArgumentNullException.
                _SelectPicture = New UMRelayCommand(Of Object)(Me.GetType().Name, Sub(itm) SelectPicture(TryCast(itm, PreDefPart)), Function(itm) If(itm Is Nothing, False, True), NameOf(SelectPictureCommand))
            End If
            Return _SelectPicture
        End Get
    End Property

    Public Sub SelectPicture(selectedPart As PreDefPart)
        ' Lets the user pick a PNG and stores its bytes as the group picture of every predefined
        ' part that shares the selected part's group name. The last folder is remembered in
        ' settings and falls back to the Documents folder when unset or gone; cancelling the
        ' dialog changes nothing.
        If selectedPart Is Nothing Then
            Throw New ArgumentNullException(NameOf(selectedPart))
        End If

        Dim openFileDialog = New Microsoft.Win32.OpenFileDialog With {
            .Filter = "Image Files (*.png)|*.png",
            .FilterIndex = 1
        }

        ' Load the path for the current dialog
        If String.IsNullOrWhiteSpace(Settings.Default.LastImgPath) OrElse Not IO.Directory.Exists(Settings.Default.LastImgPath) Then
            openFileDialog.InitialDirectory = Environment.GetFolderPath(Environment.SpecialFolder.Personal)
        Else
            openFileDialog.InitialDirectory = Settings.Default.LastImgPath
        End If

        ' Show the dialog and retrieve the path
        If openFileDialog.ShowDialog().GetValueOrDefault() Then

            ' Save the path for the current dialog
            Settings.Default.LastImgPath = IO.Path.GetDirectoryName(openFileDialog.FileName)

            ' Read the selected image
            Dim imageBytes = File.ReadAllBytes(openFileDialog.FileName)

            ' Apply to all other parts in the same group
            For Each prt In CashDeskManager.PreDefParts.FindAllInGroup(selectedPart.PartGrpName)
                ' The same byte array is assigned to every part in the group.
                prt.PartGrpPic = imageBytes
            Next

        End If

    End Sub

    <ComponentModel.DisplayName("Gen-Nummer zurücksetzen")>
    Public ReadOnly Property ResetNbrGenCommand() As System.Windows.Input.ICommand Implements IViewModel.ResetNbrGenCommand
        Get
            If _ResetReceiptNbr Is Nothing Then
                _ResetReceiptNbr = New UMRelayCommand(Me.GetType().Name, AddressOf ResetReceiptNbr, Function() True, NameOf(ResetNbrGenCommand))
            End If
            Return _ResetReceiptNbr
        End Get
    End Property

    Private Sub ResetReceiptNbr()
        ' Two-step button. The first press unlocks the number range for editing. The second asks
        ' for confirmation, relocks the range, sets the actual number back to the start number and
        ' saves the device. Declining leaves the range unlocked.
        If IsNbrGenDisabled Then
            IsNbrGenDisabled = False
        Else
            Dim answer As MessageBoxResult = MessageBox.Show(CashDeskStrings.MsgQstReallyResetReceipNbr, CashDeskStrings.CashDeskWindowTitle, MessageBoxButton.YesNo, MessageBoxImage.Question)

            If answer = MessageBoxResult.Yes Then
                IsNbrGenDisabled = True
                CashDevice.ReceiptNbrActual = CashDevice.ReceiptNbrStart
                CashDevice.Save(False)
            End If
        End If
    End Sub

    <ComponentModel.DisplayName("Adresse auswählen")>
    Public ReadOnly Property SelectDefAddressCommand() As System.Windows.Input.ICommand
        Get
            If _SelectDefAddress Is Nothing Then
                ' The parameter must be a Guid address key; disabled in storno and temporary mode.
                _SelectDefAddress = New UMRelayCommand(Of Object)(Me.GetType().Name, Sub(itm) SelectDefAddress(CType(itm, Guid)), Function(itm) Not IsStorno AndAlso Not OpenTemporary, NameOf(SelectDefAddressCommand))
            End If
            Return _SelectDefAddress
        End Get
    End Property

    ''' <summary>
    ''' Sets default Adr.
    ''' </summary>
    Private Sub SelectDefAddress(adrId As Guid)
        Dim defAdr As Api.Address.Address = CashDeskManager.Application.AddressManager.Addresses.Find(adrId)

        ' An unknown key leaves the current address unchanged.
        If Not defAdr Is Nothing Then
            Address = defAdr
        End If
    End Sub

    Public ReadOnly Property SearchAddressCommand() As System.Windows.Input.ICommand
        Get
            If _SearchAddress Is Nothing Then
                _SearchAddress = New UMRelayCommand(Me.GetType().Name, AddressOf SearchAddress, Function() (Not (IsStorno OrElse OpenTemporary)), NameOf(SearchAddressCommand))
            End If
            Return _SearchAddress
        End Get
    End Property

    Private Sub SearchAddress()
        ' Browses all addresses; choosing one marks the transaction unfinished through the Address
        ' setter.
        Dim viewer = New BrowserWindow()

        viewer.ItemsSource = CashDeskManager.Application.AddressManager.Addresses

        If viewer.ShowDialog.GetValueOrDefault() Then
            If viewer.SelectedItem IsNot Nothing Then Address = viewer.SelectedItem
        End If
    End Sub

    <ComponentModel.DisplayName("Quittung erstellen")>
    Public ReadOnly Property CreateReceiptCommand() As System.Windows.Input.ICommand
        Get
            If _CreateReceipt Is Nothing Then
                _CreateReceipt = New UMRelayCommand(Me.GetType().Name, AddressOf CreateReceipt, Function() (Not (IsStorno OrElse OpenTemporary)), NameOf(CreateReceiptCommand))
            End If
            Return _CreateReceipt
        End Get
    End Property

    ''' <summary>
    ''' Only changes visibility of li buttons.
    ''' </summary>
    Friend Sub CreateReceipt()
        ' Nothing is persisted here; the journal is written later by PrintReceipt or Finish once a
        ' payment is chosen.
        CanCreateInvoice = False
        CanSelectPayMethod = True
    End Sub

    Public ReadOnly Property CreateInvoiceCommand() As System.Windows.Input.ICommand
        Get
            If _CreateInvoice Is Nothing Then
                _CreateInvoice = New UMRelayCommand(Me.GetType().Name, Sub() CreateInvoice(), Function() (Not (IsStorno OrElse OpenTemporary)), NameOf(CreateInvoiceCommand))
            End If
            Return _CreateInvoice
        End Get
    End Property


    Public ReadOnly Property OpenWeighingWinCommand() As System.Windows.Input.ICommand
        Get
            If _OpenWeighingWin Is Nothing Then
                ' Needs the calling window as parameter and is disabled in storno mode.
                _OpenWeighingWin = New UMRelayCommand(Of Object)(Me.GetType().Name, Sub(MainWin) OpenWeighingWin(TryCast(MainWin, Window)), Function(MainWin) If(MainWin Is Nothing, False, If(IsStorno, False, True)), NameOf(OpenWeighingWinCommand))
            End If
            Return _OpenWeighingWin
        End Get
    End Property

    Private Sub OpenWeighingWin(MainWin As Window)

        If MainWin Is Nothing Then Return

        ' The full weighing window goes with the full cash desk window and the small one with any
        ' other caller; both share this view model.
        If TypeOf MainWin Is CashDeskWindow Then
            UI.Common.WindowsManager.OpenWindow(Of WeighingDataWindow)(Me, False, "", Nothing, Nothing)
        Else
            UI.Common.WindowsManager.OpenWindow(Of WeighingDataWindowSmall)(Me, False, "", Nothing, Nothing)
        End If

    End Sub

    Public ReadOnly Property ReadWeighingDataCommand() As System.Windows.Input.ICommand
        Get
            If _ReadWeighingData Is Nothing Then
                ' Needs the calling window and a positive weighing number.
                _ReadWeighingData = New UMRelayCommand(Of Object)(Me.GetType().Name, Sub(win) ReadWeighingData(TryCast(win, Window)), Function(win) If(win Is Nothing, False, WeighingNbrEntered > 0), NameOf(ReadWeighingDataCommand))
            End If
            Return _ReadWeighingData
        End Get
    End Property

    ''' <summary>
    ''' Helper.
    ''' </summary>
    Friend Sub ReadWeighingData(win As Window)
        If win Is Nothing Then Return
        ' Works in two presses. With no record loaded, an unconfirmed part, or a typed number that
        ' differs from the loaded record, it fetches; otherwise it takes the record and closes the
        ' window. E.g. typing 42 fetches record 42 and, when its part is known, the next press
        ' takes it; typing 43 instead fetches again.
        If Not CanTakeWeighingData OrElse
           FlatbedScale Is Nothing OrElse
           WeighingNbrEntered <> FlatbedScale.RunningNbr Then

            GetFlatbedScaleData()
        Else
            TakeWeighingData(win)
        End If
    End Sub

    ''' <summary>
    ''' Helper. Closes pop up window(GetWeighingDataFromFlatbedScale).
    ''' </summary>
    Private Sub TakeWeighingData(win As Window)
        If win Is Nothing OrElse FlatbedScale Is Nothing Then Return
        Dim item = GetWeighingData()
        ' When the part cannot be found the window stays open so the user can pick one.
        If Not item Then Return
        ' Cleared so that the next press fetches a new record.
        CanTakeWeighingData = False
        win.Close()
    End Sub

    <ComponentModel.DisplayName("Kasse Abbrechen")>
    Public ReadOnly Property CashDeskCancelCommand() As System.Windows.Input.ICommand
        Get
            If _CashDeskCancel Is Nothing Then
                _CashDeskCancel = New UMRelayCommand(Me.GetType().Name, AddressOf CashDeskCancel, Function() Not OpenTemporary, NameOf(CashDeskCancelCommand))
            End If
            Return _CashDeskCancel
        End Get
    End Property

    Private Sub CashDeskCancel()
        ' Discards the open transaction: it clears the receipt, forgets the loaded scale record
        ' and empties the pending deletions, so no scale rows are removed. IsFinished is set last
        ' because clearing the address in ClearCashDesk marks the transaction unfinished.
        ClearCashDesk()
        IsEnterReceivedAmtEnabled = False
        FlatbedScale = Nothing
        FlatbedScaleToDelete.Clear()
        IsFinished = True
    End Sub

    Public ReadOnly Property FinishCommand() As System.Windows.Input.ICommand
        Get
            If _Finish Is Nothing Then
                _Finish = New UMRelayCommand(Me.GetType().Name, AddressOf Finish,
                                             Function()
                                                 ' A storno can always be finished. Otherwise the
                                                 ' total and the cash received must be nonzero
                                                 ' (Nothing compares as zero) and the change must not
                                                 ' be negative, e.g. a total of 47.50 with 50
                                                 ' received and 2.50 back enables it, while 40
                                                 ' received gives -7.50 and keeps it disabled.
                                                 If IsStorno Then Return True

                                                 Return If(Me.ReceiptData.AmountIncl <> Nothing AndAlso Me.ReceiptData.CashReceived <> Nothing AndAlso Me.ReceiptData.CashBack >= 0, True, False)
                                             End Function, NameOf(FinishCommand))
            End If
            Return _Finish
        End Get
    End Property

    Private Sub Finish()
        ' Skipped when PrintReceipt has already created the journal.
        If Not IsJournalCreated Then CreateJournal()

        ' Scale rows are deleted only after the journal exists and only when the device has
        ' connection data; each taken running number becomes one delete statement against the
        ' device's table.
        If FlatbedScaleToDelete.Count > 0 AndAlso Not Me.WeighingDevice Is Nothing AndAlso Me.WeighingDevice.HasDataForSqlConn Then
            Dim sqlConn = FlatbedScale.GetSqlConnection(WeighingDevice)

            If Not sqlConn Is Nothing Then
                ' Delete alle received parts in current transaction
                For Each rn In FlatbedScaleToDelete
                    FlatbedScale.DeleteEntry(sqlConn, FlatbedScale.GetDeleteQuery(WeighingDevice.SQLTableName, rn))
                Next
            End If
        End If

        ' ClearCashDesk clears the address, which marks the transaction unfinished, so IsFinished
        ' is set to True after it.
        ClearCashDesk()
        IsEnterReceivedAmtEnabled = False
        IsFinished = True

        ' In temporary mode the dialog closes itself after the optional print, because the close
        ' command is disabled there.
        If Me.OpenTemporary Then
            If MessageBox.Show("Wollen Sie einen Wiegeschein ausdrucken?", CashDeskStrings.CashDeskWindowTitle, MessageBoxButton.YesNo, MessageBoxImage.Information) = MessageBoxResult.Yes Then
                ' Passes False so printing does not create another journal.
                PrintReceipt(False)
            End If

            CloseCashDesk(Me.CashDeskWindow)
        End If
    End Sub

    Public ReadOnly Property CloseCashDeskCommand() As System.Windows.Input.ICommand
        Get
            If _CloseCashDesk Is Nothing Then
                ' Needs the window as parameter and is disabled in temporary mode.
                _CloseCashDesk = New UMRelayCommand(Of Object)(Me.GetType().Name, Sub(win) CloseCashDesk(TryCast(win, Window)), Function(win) If(win Is Nothing, False, If(OpenTemporary, False, True)), NameOf(CloseCashDeskCommand))
            End If
            Return _CloseCashDesk
        End Get
    End Property

    Private Sub CloseCashDesk(win As Window)
        If win Is Nothing Then Return
        win.Close()
    End Sub

    <ComponentModel.DisplayName("Suche Artikel Gewicht")>
    Public ReadOnly Property WeighingSearchPartCommand() As System.Windows.Input.ICommand
        Get
            If _WeighingSearchPart Is Nothing Then
                _WeighingSearchPart = New UMRelayCommand(Me.GetType().Name, AddressOf WeighingSearchPart, Function() True, NameOf(WeighingSearchPartCommand))
            End If
            Return _WeighingSearchPart
        End Get
    End Property

    Private Sub WeighingSearchPart()
        ' Assigns a part to the loaded scale record when its part number was not found. Number and
        ' description are copied into FlatbedScale, and the next ReadWeighingData press can take
        ' the record.
        Dim viewer = New BrowserWindow
        viewer.ItemsSource = CashDeskManager.Application.PartsManager.Parts
        If viewer.ShowDialog.GetValueOrDefault Then
            If viewer.SelectedItem IsNot Nothing Then
                Dim SelctedPart As Part = viewer.SelectedItem
                FlatbedScale.PartNbr = SelctedPart.PartNr
                FlatbedScale.PartDesc = SelctedPart.FullDescD
                CanTakeWeighingData = True
            End If
        End If
    End Sub


    Public ReadOnly Property PrintReceiptCommand() As System.Windows.Input.ICommand
        Get
            If _PrintReceipt Is Nothing Then
                _PrintReceipt = New UMRelayCommand(Me.GetType().Name,
                                                   Sub() PrintReceipt(True),
                                                   Function()
                                                       ' Same amount check as Finish, but a storno receipt
                                                       ' cannot be printed from here.
                                                       If IsStorno Then Return False
                                                       Return If(Me.ReceiptData.AmountIncl <> Nothing AndAlso Me.ReceiptData.CashReceived <> Nothing AndAlso Me.ReceiptData.CashBack >= 0, True, False)
                                                   End Function, NameOf(PrintReceiptCommand))
            End If
            Return _PrintReceipt
        End Get
    End Property

    <ComponentModel.DisplayName("Quittungsjournal drucken")>
    Public ReadOnly Property PrintReceiptFromJournalCommand() As System.Windows.Input.ICommand
        Get
            If _PrintReceiptFromJournal Is Nothing Then
                ' Prints the selected journal row as it is, without creating a journal.
                _PrintReceiptFromJournal = New UMRelayCommand(Of Object)(Me.GetType().Name, Sub() PrintReceipt(False, DgSelectedJournal), Function() If(DgSelectedJournal Is Nothing, False, True), NameOf(PrintReceiptFromJournalCommand))
            End If
            Return _PrintReceiptFromJournal
        End Get
    End Property

    Public ReadOnly Property StornoCommand() As System.Windows.Input.ICommand
        Get
            If _Storno Is Nothing Then
                _Storno = New UMRelayCommand(Of Object)(Me.GetType().Name, Sub() Storno(DgSelectedJournal), Function() If(DgSelectedJournal Is Nothing, False, True), NameOf(StornoCommand))
            End If
            Return _Storno
        End Get
    End Property

    ''' <summary>
    ''' Canceled reseipts just keeps amount value and cas back.
    ''' </summary>
    Private Sub Storno(journal As CashJournal)
        ' Loads a journal into the receipt as a reversal. It is refused for journals already
        ' reversed and while a transaction is open, and the default answer is No. The change shows
        ' the original total with nothing received, e.g. a journal of 47.50 gives CashBack 47.50
        ' and CashReceived 0; Finish then writes a new journal flagged as storno.
        If journal.IsStorno Then
            MessageBox.Show(CashDeskStrings.MsgTxtAlreadyCanceled, CashDeskStrings.CashDeskWindowTitle, MessageBoxButton.OK, MessageBoxImage.Exclamation)
            Return
        End If

        If Not IsFinished Then
            MessageBox.Show(CashDeskStrings.MsgTxtEndOrCancelCashDeskProcess, CashDeskStrings.CashDeskWindowTitle, MessageBoxButton.OK, MessageBoxImage.Exclamation)
            Return
        End If

        Dim answer As MessageBoxResult = MessageBox.Show(CashDeskStrings.MsgQstReallyCancel, CashDeskStrings.CashDeskWindowTitle, MessageBoxButton.YesNo, MessageBoxImage.Question, MessageBoxResult.No)

        If answer = MessageBoxResult.No Then
            Return
        End If
        IsStorno = True
        ' Setting the address also marks the transaction unfinished, which blocks another storno
        ' until this one is finished or cancelled.
        Address = App.AddressManager.Addresses.Find(journal.RecAdrKey.GetValueOrDefault())

        ' The lines are rebuilt from the journal's details before the storno flag and the cash
        ' values are overwritten.
        GetRcptDetFromSelectedJournal(journal, ReceiptData)
        ReceiptData.IsStorno = True
        ReceiptData.CashBack = journal.TotAmountIncl
        ReceiptData.CashReceived = 0

        RefreshSum()
        ' Returns to the main tab so the reversal can be finished there.
        TabSelectedIndex = 0
    End Sub

    <ComponentModel.DisplayName("Suchen Storno")>
    Public ReadOnly Property SearchForStornoCommand() As System.Windows.Input.ICommand
        Get
            If _SearchForStorno Is Nothing Then
                ' Available only while no transaction is open.
                _SearchForStorno = New UMRelayCommand(Me.GetType().Name, AddressOf SearchForStorno, Function()
                                                                                                      If Not IsFinished Then Return False
                                                                                                      Return True
                                                                                                  End Function, NameOf(SearchForStornoCommand))
            End If
            Return _SearchForStorno
        End Get
    End Property

    Private Sub SearchForStorno()
        ' Index 3 is the tab this command opens; OnPropertyChanged skips the device save when that
        ' tab is left.
        TabSelectedIndex = 3
    End Sub


    Public ReadOnly Property DeleteReceiptItemCommand() As System.Windows.Input.ICommand
        Get
            If _DeleteReceiptItem Is Nothing Then
                _DeleteReceiptItem = New UMRelayCommand(Me.GetType().Name, AddressOf DeleteReceiptItem, Function()
                                                                                                         ' Deletion is disabled for storno receipts, without
                                                                                                         ' a selection, and for the minimum-amount line.
                                                                                                         If IsStorno Then Return False
                                                                                                         If SelectedReceiptItem Is Nothing Then Return False
                                                                                                         If SelectedReceiptItem.IsMinAmountDetails Then Return False
                                                                                                         Return True
                                                                                                     End Function, NameOf(DeleteReceiptItemCommand))
            End If
            Return _DeleteReceiptItem
        End Get
    End Property

    Public ReadOnly Property RefreshWeighingDataCommand() As System.Windows.Input.ICommand
        Get
            If _RefreshWeighingData Is Nothing Then
                _RefreshWeighingData = New UMRelayCommand(Of Object)(Me.GetType().Name, Sub(Win) RefreshWeighingData(TryCast(Win, Window)), Function() True, NameOf(RefreshWeighingDataCommand))
            End If
            Return _RefreshWeighingData
        End Get
    End Property

    Private Sub RefreshWeighingData(win As Window)
        ' Re-raises the property the calling window shows: the scale table for cash desk windows,
        ' which re-queries SQL, or the connection status for weighing windows.
        If win Is Nothing Then Return
        UIServices.SetBusyState()

        If TypeOf win Is CashDeskWindow OrElse TypeOf win Is CashDeskWindowSmall Then OnPropertyChanged("FlatbedScaleItems")
        If TypeOf win Is WeighingDataWindow OrElse TypeOf win Is WeighingDataWindowSmall Then OnPropertyChanged(NameOf(ConnectionStatus))
    End Sub

    Public ReadOnly Property SelectPaymentOptionCommand() As System.Windows.Input.ICommand
        Get
            If _SelectPaymentOption Is Nothing Then
                _SelectPaymentOption = New UMRelayCommand(Of Object)(Me.GetType().Name, Sub(btn) SelectPaymentOption(TryCast(btn, Button)), Function(btn) True, NameOf(SelectPaymentOptionCommand))
            End If
            Return _SelectPaymentOption
        End Get
    End Property

    Private Sub SelectPaymentOption(btn As Button)
        ' The button's caption becomes the payment type name; a caption that is not text sets it
        ' to Nothing.
        If btn Is Nothing Then Return
        ReceiptData.PaymentTypeName = TryCast(btn.Content, String)
    End Sub


#End Region

#Region "IViewModel Implementation"

    '' Should be setted with IsSelectedOnModel="True"
    Friend Sub SelectGroup(toSelect As PreDefPartsGroup) Implements IViewModel.SelectGroup
        ' Single selection: every cached group is cleared before the given one is marked.
        For Each grp In PreDefPartsGroups
            If Not grp Is Nothing Then
                grp.IsSelected = False
            End If
        Next
        toSelect.IsSelected = True
    End Sub

    Friend Sub ResetPreDefPartsGroups() Implements IViewModel.ResetPreDefPartsGroups
        ' Clears the selection marks of every predefined part in the manager, not only this
        ' device's, then drops the group cache and notifies, so the next read of PreDefPartsGroups
        ' rebuilds from GetGroups.
        For Each part In CashDeskManager.PreDefParts
            part.IsSelected = False
        Next
        _preDefPartsGroups = Nothing
        OnPropertyChanged("PreDefPartsGroups")
    End Sub

    Private Sub SelectPart(obj As Object) Implements IViewModel.SelectPart
        ' Toggles a tile: selecting adds its underlying part to SelInTreeParts and deselecting
        ' removes it. Objects that are not PreDefPart are ignored.
        If obj Is Nothing Then Return
        Dim selPart = TryCast(obj, PreDefPart)
        If selPart Is Nothing Then Return

        If selPart.IsSelected Then
            selPart.IsSelected = False
            SelInTreeParts.Remove(selPart.Part2)
            Return
        End If

        selPart.IsSelected = True
        SelInTreeParts.Add(selPart.Part2)
    End Sub

    Private Sub SelectPartDoubleClick(obj As Object) Implements IViewModel.SelectPartDoubleClick
        ' Makes sure the clicked part is selected, then commits the whole current selection
        ' through PartsOk, so tiles marked earlier are added too.
        If obj Is Nothing Then Return
        Dim selPart = TryCast(obj, PreDefPart)
        If selPart Is Nothing Then Return

        If Not selPart.IsSelected Then
            SelectPart(selPart)
        End If
        PartsOk()
    End Sub

    Private Sub SetSortNbr(obj As Object) Implements IViewModel.SetSortNbr
        Dim newPart = TryCast(obj, PreDefPart)
        ' Only new rows are numbered, taking the next sort number for this device.
        If newPart IsNot Nothing AndAlso newPart.IsNew Then
            newPart.SortNbr = CashDeskManager.PreDefParts.GetNextSortNbr(CashDeviceKey)
        End If
    End Sub

    Private Function CheckPreDefPart() As Boolean Implements IViewModel.CheckPreDefPart
        ' Passes when there are no errors, or when no part has a zero net price; otherwise it
        ' names the first such part and fails. A cash device must be set.
        If Not CashDevice.PreDefParts.HasErrors Then Return True

        Dim wrongPart = CashDevice.PreDefParts.Where(Function(itm) itm.Part2 IsNot Nothing AndAlso itm.Part2.EndPriceExcl = 0).FirstOrDefault()

        If wrongPart Is Nothing Then Return True

        MessageBox.Show(String.Format(CashDeskStrings.MsgTxtPartPriceNotDefined, wrongPart.Part2.PartToString), CashDeskStrings.CashDeskWindowTitle, MessageBoxButton.OK, MessageBoxImage.Exclamation)
        Return False
    End Function

#End Region

#Region "INotifyPropertyChanged"

    '' Implament interface INotifyPropertyChanged for UI binding purposes
    '' Requires Imports System.ComponentModel
    Public Event PropertyChanged As PropertyChangedEventHandler Implements INotifyPropertyChanged.PropertyChanged

    Protected Overridable Sub OnPropertyChanged(propertyName As String)
        ' Dependency hub: before raising the event for a name it clears caches and raises
        ' dependent names, so one change can cascade. E.g. CashDeviceKey clears the device, which
        ' clears the weighing device, which re-queries the scale table. The event for the original
        ' name is raised last, after its dependents.
        Select Case propertyName

            Case NameOf(CashDeviceKey)
                ' Cleared so Device loads the device for the new key.
                _cashDevice = Nothing
                OnPropertyChanged(NameOf(CashDevice))
                ' The part groups are filtered by CashDeviceKey, so they are rebuilt.
                ResetPreDefPartsGroups()

            Case NameOf(CashDevice)
                _weighingDevice = Nothing
                OnPropertyChanged(NameOf(CashJournalsActual))
                OnPropertyChanged(NameOf(CashJournalsJrnlized))
                OnPropertyChanged(NameOf(WeighingDevice))

            Case NameOf(Address)
                OnPropertyChanged(NameOf(SelAdrInfo))
                ' Any address change, clearing included, opens a transaction; code that finishes
                ' one must set IsFinished after changing the address.
                IsFinished = False

            Case NameOf(IsVatIncluded)
                ' Each line is recalculated in the new VAT mode before the receipt sums are
                ' recomputed.
                For Each dtils In ReceiptData.ReceiptDataDetails
                    dtils.CalculateHorizontal(dtils, IsVatIncluded)
                Next
                ReceiptData.CalculateSum()

            Case NameOf(FlatbedScale)
                If FlatbedScale IsNot Nothing Then Exit Select
                ' Only clearing the record resets the typed number, and it resets it to zero.
                WeighingNbrEntered = Nothing

            Case NameOf(TabSelectedIndex)
                If CashDevice Is Nothing Then Exit Select

                ' Leaving tab 3 skips the save; any other tab change saves pending device edits
                ' such as the receipt number range.
                If _oldTabSelectedIndex = 3 Then Exit Select
                If CashDevice.HasChanges Then
                    DataUIHelper.TrySave(CashDevice, "Kasse mit waage", True, False, False)
                End If

            Case NameOf(CashJournal)
                If CashJournal Is Nothing Then Exit Select
                ' Publishes the journal key as a report server variable.
                UpdateActCashJournalKey(CashJournal.Key)

            Case NameOf(IsFinished)
                If CashDevice Is Nothing Then Exit Select
                ' The device is flagged busy while a transaction is open.
                CashDevice.IsBusy = Not IsFinished

            Case NameOf(DisplayAll)
                OnPropertyChanged(NameOf(CashJournalsJrnlized))

            Case NameOf(JournalTabIndex)
                ' The selection from the previous journal tab is dropped.
                DgSelectedJournal = Nothing

            Case NameOf(SelectedReceiptItem)
                If SelectedReceiptItem Is Nothing Then Exit Select
                ' Copies the line's units for editing in ModifyPartUnits.
                NewPartUnits = SelectedReceiptItem.Partunits

            Case NameOf(WeighingDevice)
                ' A new weighing device means a different table, so the scale items are
                ' re-queried.
                OnPropertyChanged(NameOf(FlatbedScaleItems))

        End Select

        RaiseEvent PropertyChanged(Me, New PropertyChangedEventArgs(propertyName))

    End Sub

    Private Sub _cashDevice_PropertyChanged(sender As Object, e As System.ComponentModel.PropertyChangedEventArgs) Handles _cashDevice.PropertyChanged
        ' Runs on the UI dispatcher. A raised CancelProcess flag cancels the open transaction and
        ' lowers the flag again. A new weighing device key drops the cached scale and the loaded
        ' record. Changes to the last use or the last balance date refresh both journal lists.
        WpfRaiseEventHelper.SafeRaiseEventOnDispatcher(
            Sub()
                Select Case e.PropertyName
                    Case NameOf(CashDevice.CancelProcess)
                        If CashDevice.CancelProcess Then
                            CashDeskCancel()
                            ' Lowering the flag can raise the event again, and the If above then
                            ' does nothing.
                            CashDevice.CancelProcess = False

                        End If

                    Case NameOf(CashDevice.WeighingDeviceKey)

                        Me._weighingDevice = Nothing
                        Me.FlatbedScale = Nothing
                        Me.OnPropertyChanged(NameOf(Me.WeighingDevice))

                    Case NameOf(CashDevice.LastTimeUsed),
                     NameOf(CashDevice.CashBalanceLastDate)

                        Me.OnPropertyChanged(NameOf(Me.CashJournalsActual))
                        Me.OnPropertyChanged(NameOf(Me.CashJournalsJrnlized))
                End Select
            End Sub)
    End Sub
#End Region

    Private Sub _receiptData_PropertyChanged(sender As Object, e As System.ComponentModel.PropertyChangedEventArgs) Handles _receiptData.PropertyChanged
        ' Re-raised as ShowTotals when the receipt reports a CalculateSum notification; NameOf
        ' yields only the member name.
        WpfRaiseEventHelper.SafeRaiseEventOnDispatcher(
            Sub()
                Select Case e.PropertyName
                    Case NameOf(ReceiptData.CalculateSum)
                        OnPropertyChanged("ShowTotals")
                End Select
            End Sub)
    End Sub

#Region "INotifyPropertyChanging"
    Public Event PropertyChanging As PropertyChangingEventHandler Implements INotifyPropertyChanging.PropertyChanging

    Protected Overridable Sub OnPropertyChanging(propertyName As String)
        ' Runs through the dispatcher helper. For CashDeviceKey it tries to move the PC assignment
        ' from the current device to the requested one and, on failure, resets _newCashDeviceKey
        ' so the setter keeps the old key. For TabSelectedIndex it records the outgoing index.
        WpfRaiseEventHelper.SafeRaiseEventOnDispatcher(
            Sub()
                Select Case propertyName
                    Case NameOf(CashDeviceKey)
                        If Not CashDeviceHelper.UpdateCashDevicePcName(CashDeskManager.CashDevices.Find(Me._newCashDeviceKey), Me.CashDevice) Then
                            Me._newCashDeviceKey = Me.CashDeviceKey
                        End If

                    Case NameOf(TabSelectedIndex)
                        _oldTabSelectedIndex = TabSelectedIndex
                End Select

                RaiseEvent PropertyChanging(Me, New PropertyChangingEventArgs(propertyName))
            End Sub)

    End Sub
#End Region

#Region "Receipt Processing"

#Region "Journal Methods"

    Private Sub CreateJournal()

        ' Writes the current receipt as a cash journal plus one detail row per line, and advances
        ' the device. The journal is saved first so its key exists for the details, and the device
        ' is saved before the details. A cash device must be set.
        Dim newCashJournal As CashJournal = CashDeskManager.CashJournals.AddNew()

        newCashJournal.CashDeviceKey = CashDevice.Key
        If WeighingDevice IsNot Nothing Then
            newCashJournal.WeighingNbr = Me.ReceiptData.WeighingNbr

        End If

        newCashJournal.ReceiptNbr = CashDevice.GetNextReceiptNumber()
        newCashJournal.ReceiptDate = Me.ReceiptData.ReceiptDate
        If Not Address Is Nothing Then
            newCashJournal.RecAdrKey = Address.Key
        End If

        newCashJournal.JournalNbr = CashDevice.GetNextReceiptNumber()

        newCashJournal.JournalDate = Me.ReceiptData.ReceiptDate

        ' Totals are copied as computed; only the VAT amounts pass through SwissCommercialRound.
        newCashJournal.VatIncl = IsVatIncluded
        newCashJournal.TotAmount = ReceiptData.AmountExcl
        newCashJournal.TotAmountIncl = ReceiptData.AmountIncl
        newCashJournal.TotVatPct1 = ReceiptData.VatPct1
        newCashJournal.TotVatAmt1 = ReceiptData.VatAmt1.SwissCommercialRound()
        newCashJournal.TotVatPct2 = ReceiptData.VatPct2
        newCashJournal.TotVatAmt2 = ReceiptData.VatAmt2.SwissCommercialRound()
        newCashJournal.TotVatPct3 = ReceiptData.VatPct3
        newCashJournal.TotVatAmt3 = ReceiptData.VatAmt3.SwissCommercialRound()

        newCashJournal.ReceiptNote1 = CashDevice.ReceiptNote1
        newCashJournal.ReceiptNote2 = CashDevice.ReceiptNote2

        newCashJournal.CashReceived = ReceiptData.CashReceived
        newCashJournal.CashBack = ReceiptData.CashBack

        newCashJournal.WeighingNbr = ReceiptData.WeighingNbr

        newCashJournal.IsStorno = IsStorno

        newCashJournal.Save(False)
        ' Setting CashJournal publishes its key to the report server through OnPropertyChanged.
        CashJournal = newCashJournal

        ' The device's actual number follows the journal; a missing number becomes 0.
        CashDevice.ReceiptNbrActual = newCashJournal.ReceiptNbr.GetValueOrDefault()
        ' If the device reports this change, its handler refreshes both journal lists.
        CashDevice.LastTimeUsed = Date.Now
        ' Balance dates still at the minimum value are moved forward by 2000 years before the
        ' device is saved.
        If CashDevice.CashBalanceActualDate = Date.MinValue Then CashDevice.CashBalanceActualDate = CashDevice.CashBalanceActualDate.GetValueOrDefault().AddYears(2000)
        If CashDevice.CashBalanceInitDate = Date.MinValue Then CashDevice.CashBalanceInitDate = CashDevice.CashBalanceInitDate.GetValueOrDefault().AddYears(2000)
        If CashDevice.CashBalanceLastDate = Date.MinValue Then CashDevice.CashBalanceLastDate = CashDevice.CashBalanceLastDate.GetValueOrDefault().AddYears(2000)

        CashDevice.Save(False)

        For Each part In ReceiptData.ReceiptDataDetails
            Dim newJournalDetail As CashJournalDetail = CashDeskManager.CashJournalDetails.AddNew
            newJournalDetail.CashJournalKey = newCashJournal.Key
            ' The detail asks for its own next position number.
            newJournalDetail.PosNbr = newJournalDetail.GetNextPosNbr
            newJournalDetail.PartName = part.PartDesc
            newJournalDetail.PartUnits = part.Partunits
            If WeighingDevice IsNot Nothing Then
                newJournalDetail.WeighingDataKey = WeighingDevice.Key
            End If
            If part.Part IsNot Nothing Then
                newJournalDetail.PartKey = part.Part.Key
                If part.Part.SalesUnit IsNot Nothing Then
                    ' The unit code comes from the part's sales unit; lines without a part or
                    ' sales unit get none.
                    newJournalDetail.UnitCode = CType(part.Part.SalesUnit, Api.Base.Unit).UCode
                End If
            End If
            newJournalDetail.RetailPrice = part.RetailPrice
            newJournalDetail.RetailPriceIncl = part.RetailPriceIncl
            newJournalDetail.DiscountPct = part.DiscountPct
            newJournalDetail.DiscountAmt = part.DiscountAmt
            ' Amount stores the unit count, the same value as PartUnits.
            newJournalDetail.Amount = part.Partunits
            newJournalDetail.VatPct = part.VatPct
            newJournalDetail.VatAmt = part.VatAmt.SwissCommercialRound()
            newJournalDetail.RetailPriceTot = part.RetailPriceTot
            newJournalDetail.RetailPriceTotIncl = part.RetailPriceTotIncl
            newJournalDetail.WeighingRecipeNbr = part.WeighingNbr
            ' Lines without a scale date (the default date compares equal to Nothing) get the
            ' current time.
            newJournalDetail.WeighingRecipeDate = If(part.WeighingRecipeDate = Nothing, Date.Now, part.WeighingRecipeDate)

            newJournalDetail.Save(False)
        Next
    End Sub


    ''' <summary>
    ''' Selects actual daily amount on the select of menu option tab
    ''' </summary>
    ''' <param name="journalKey">Guid of the journal to be selected.</param>
    Private Sub UpdateActCashJournalKey(journalKey As Guid)

        App.ReportServer.Variables.Update(RptVariables.ActCashJournalKey, journalKey)

    End Sub


    Private Sub PrintReceipt(createJrnl As Boolean, Optional journal As CashJournal = Nothing)
        'First create journal and after that use that nbr to print the report
        UIServices.SetBusyState()
        If createJrnl Then
            CreateJournal()
            ' Marks the journal as created so Finish does not create another.
            IsJournalCreated = True
        End If

        If journal Is Nothing Then journal = CashJournal

        If Not IO.File.Exists(CashDevice.CrystalRecipeReport) Then
            MessageBox.Show(UI.Common.GlobalStrings.MsgTextReportFileNotFound, CashDeskStrings.CashDeskWindowTitle, MessageBoxButton.OK, MessageBoxImage.Exclamation)
            Return
        End If

        If journal Is Nothing Then
            MessageBox.Show(CashDeskStrings.MsgTxtCashJournalNotFound, CashDeskStrings.CashDeskWindowTitle, MessageBoxButton.OK, MessageBoxImage.Exclamation)
            Return
        End If

        Dim ps As PrinterSettings = App.InvoiceManager.PrintDefsUsers.Find(CashDevice.CDevicePrinterKey.GetValueOrDefault())

        If ps Is Nothing Then
            MessageBox.Show(CashDeskStrings.MsgTxtPrinterSettingNotFound, CashDeskStrings.CashDeskWindowTitle, MessageBoxButton.OK, MessageBoxImage.Exclamation)
            Return
        End If

        If Not ps.IsValid Then
            MessageBox.Show(CashDeskStrings.MsgTxtPrinterNotValid, CashDeskStrings.CashDeskWindowTitle, MessageBoxButton.OK, MessageBoxImage.Exclamation)
            Return
        End If

        Try
            ' The journal key is passed as report parameter fl_p_dockey; the page range comes from
            ' the printer settings.
            CrRepHelpers.Print(App.ReportServer.Reports.FindbyPath(CashDevice.CrystalRecipeReport), ps, ps.FromPage, ps.ToPage, "fl_p_dockey", journal.Key)
        Catch ex As Exception
            MessageBox.Show(ex.Message, "Print Report", MessageBoxButton.OK)
        End Try
    End Sub


#End Region

#Region "Preset methods"

    Friend Sub GetRcptDetFromSelectedJournal(journal As CashJournal, rcptData As ReceiptData)
        ' Rebuilds receipt lines from a journal. A detail without a part is the minimum-amount
        ' difference, negated when the journal is itself a storno (e.g. 3.20 becomes -3.20). Part
        ' details become lines with the stored units and weighing number, recalculated in the
        ' current VAT mode. A Nothing journal leaves rcptData unchanged.
        If Not journal Is Nothing Then
            rcptData.IsStorno = journal.IsStorno
            For Each grp In journal.CashJournalDetails
                If (grp.Part Is Nothing) Then
                    rcptData.MinAmountDetails.MinAmtDiffIncl = If(rcptData.IsStorno, -(grp.RetailPriceTotIncl), grp.RetailPriceTotIncl)
                    rcptData.MinAmountRcptDetails.CalculateHorizontal(rcptData.MinAmountRcptDetails, IsVatIncluded)
                Else
                    Dim rcptDtValue = New ReceiptDataDetails(CashDeskManager, rcptData) With {
                        .Part = grp.Part,
                        .Partunits = grp.PartUnits,
                        .WeighingNbr = grp.WeighingRecipeNbr
                    }

                    rcptDtValue.CalculateHorizontal(rcptDtValue, IsVatIncluded)
                End If
            Next
            ' Header values follow the lines; missing dates and numbers become their defaults, and
            ' the sums are recalculated last.
            rcptData.ReceiptDate = journal.ReceiptDate.GetValueOrDefault()
            rcptData.WeighingNbr = journal.WeighingNbr
            rcptData.ReceiptNbr = journal.ReceiptNbr.GetValueOrDefault()
            rcptData.CashReceived = journal.CashReceived
            rcptData.CashBack = journal.CashBack
            rcptData.CalculateSum()
        End If
    End Sub

    ''' <summary>
    ''' Helper. Deletes From ReceiptDataDetailes selected item from SelectedReceiptItem ListBox
    ''' </summary>
    Friend Sub DeleteReceiptItem()
        ' Removes the selected line and its part after confirmation, with No as the default. Lines
        ' without a part are not deleted. When no lines remain, receipt and invoice creation are
        ' disabled.
        If SelectedReceiptItem Is Nothing Then Return
        If SelectedReceiptItem.Part Is Nothing Then Return
        Dim result = MessageBox.Show(String.Format(CashDeskStrings.MsgQstnDeleteItmFromPeceipt, SelectedReceiptItem.Part), CashDeskStrings.CashDeskWindowTitle, MessageBoxButton.YesNo, MessageBoxImage.Exclamation, MessageBoxResult.No)

        If result = MessageBoxResult.No Then Return

        ' Removes the first occurrence of the part from the part list.
        PartsListInternal.Remove(SelectedReceiptItem.Part)
        ReceiptData.ReceiptDataDetails.Remove(SelectedReceiptItem)

        If ReceiptData.ReceiptDataDetails.Count = 0 Then
            CanCreateReceipt = False
            CanCreateInvoice = False
        End If

        RefreshSum()

        If ReceiptDetailsInternal.Count = 0 Then
            CanCreateReceipt = False
            CanCreateInvoice = False
        End If
    End Sub

#End Region

#Region "Weighing data"

    Private Sub GetFlatbedScaleData()
        ' Loads the scale record for the typed number. It hides the part search button, needs a
        ' scale with complete SQL parameters, and reports a failed query (Nothing) apart from a
        ' number that was not found (an empty record). A found record is kept in FlatbedScale. If
        ' its part number matches no part, the user is told and shown the search button; otherwise
        ' its description is filled in and the record can be taken.
        WeighingSearchPartBtnVisibility = Visibility.Collapsed
        If WeighingDevice Is Nothing Then Return
        If Not CheckDeviceParam() Then
            MessageBox.Show(CashDeskStrings.MsgTxtMissingDevSqlParams, CashDeskStrings.CashDeskWindowTitle, MessageBoxButton.OK, MessageBoxImage.Exclamation)
            Return
        End If

        Dim selectQuery As String = FlatbedScale.GetSelectQuery(WeighingDevice.SQLTableName, WeighingNbrEntered.ToString())
        Dim sqlConn = FlatbedScale.GetSqlConnection(WeighingDevice)
        Dim frmFlatbedScale = Global.Api.StationaryWeighing.FlatbedScale.GetFlatbedScaleData(WeighingDevice.SQLTableName, selectQuery, sqlConn)
        If frmFlatbedScale Is Nothing Then
            MessageBox.Show(CashDeskStrings.MsgTxtConnectionFailed, CashDeskStrings.CashDeskWindowTitle, MessageBoxButton.OK, MessageBoxImage.Exclamation)
            Return
        End If
        If Not frmFlatbedScale.IsEmpty Then
            FlatbedScale = frmFlatbedScale
            ' The first part with that number is used.
            Dim selPart As Part = App.PartsManager.Parts.Where(Function(itm) itm.PartNr = FlatbedScale.PartNbr).FirstOrDefault
            If selPart Is Nothing Then
                SelectPartMessage()
                CanTakeWeighingData = False
            Else
                FlatbedScale.PartDesc = selPart.FullDescD
                CanTakeWeighingData = True
            End If
        Else
            MessageBox.Show(CashDeskStrings.MsqTxtReceiptNumberNotFound, CashDeskStrings.CashDeskWindowTitle, MessageBoxButton.OK, MessageBoxImage.Exclamation)
        End If
    End Sub

    Friend Function CheckDeviceParam() As Boolean
        ' Server, database and table names are always required; login and password only when no
        ' trusted connection is used. WeighingDevice must be set.
        Dim result As Boolean
        If String.IsNullOrWhiteSpace(WeighingDevice.SQLServerName) Then
            result = False
        ElseIf String.IsNullOrWhiteSpace(WeighingDevice.SQLDbName) Then
            result = False
        ElseIf String.IsNullOrWhiteSpace(WeighingDevice.SQLTableName) Then
            result = False
        ElseIf String.IsNullOrWhiteSpace(WeighingDevice.SQLLogin) AndAlso Not WeighingDevice.SQLTrustedConn Then
            result = False
        ElseIf String.IsNullOrWhiteSpace(WeighingDevice.SQLPassword) AndAlso Not WeighingDevice.SQLTrustedConn Then
            result = False
        Else
            result = True
        End If

        Return result
    End Function

    ''' <summary>
    ''' Helper. Searches for part if Part is not in part List.
    ''' </summary>
    Private Function GetWeighingData() As Boolean
        ' Turns the loaded scale record into a receipt line. It returns False when the part cannot
        ' be found, leaving the record loaded, and True when the line was added or there was
        ' nothing to add.
        If FlatbedScale Is Nothing Then Return True

        ' Taking scale data opens a transaction and stamps the receipt with the current time.
        IsFinished = False
        ReceiptData.ReceiptDate = Date.Now

        Dim selectedPart As Part = App.PartsManager.Parts.Where(Function(itm) itm.PartNr = FlatbedScale.PartNbr).FirstOrDefault

        If selectedPart Is Nothing Then
            SelectPartMessage()
            Return False
        End If

        'New implemented is justcalculated weight, Specified weight map directly to units in receipt data details.
        Dim weight As Single = FlatbedScale.Netto

        ' Rounds the net weight to a whole number, halves away from zero, when the part asks for
        ' it; e.g. 12.5 becomes 13 and 12.4 becomes 12.
        If selectedPart.UnitRounding Then
            weight = CSng(Math.Round(FlatbedScale.Netto, MidpointRounding.AwayFromZero))
        End If

        Dim unit As Single = GetPartUnits(selectedPart, weight)

        Dim rcptDtValue As New ReceiptDataDetails(CashDeskManager, ReceiptData) With {
            .Part = selectedPart,
            .Partunits = unit,
            .WeighingNbr = FlatbedScale.RunningNbr.ToString
        }

        ' The date part comes from the weighing date and the time part from the weighing time;
        ' missing values fall back to defaults.
        rcptDtValue.WeighingRecipeDate = FlatbedScale.WeighingDate.GetValueOrDefault().Date + FlatbedScale.WeighingTime.GetValueOrDefault().TimeOfDay
        rcptDtValue.CalculateHorizontal(rcptDtValue, IsVatIncluded)
        PartsListInternal.Add(selectedPart)

        RefreshSum()
        CanCreateReceipt = True
        CanCreateInvoice = True

        ' Queued so Finish deletes the scale row; clearing FlatbedScale also resets the typed
        ' number to zero.
        FlatbedScaleToDelete.Add(FlatbedScale.RunningNbr.ToString)
        FlatbedScale = Nothing
        Return True
    End Function

    ''' <summary>
    ''' Calculates units from part unit rounding and sales art.
    ''' </summary>
    Private Function GetPartUnits(part As Part, weight As Single) As Single
        ' The weight is treated as kilograms: kg passes it through, gr multiplies by 1000 (2.5
        ' becomes 2500), t divides by 1000 (2500 becomes 2.5), and any other sales unit counts as
        ' one piece. Without a part or sales unit the weight is returned unchanged.
        If part Is Nothing Then Return weight
        If part.SalesUnit Is Nothing Then Return weight

        Select Case CType(part.SalesUnit, Api.Base.Unit).UCode
            Case "kg" : Return weight
            Case "gr" : Return weight * 1000
            Case "t" ' gleich einer Tonne 
                Return weight / 1000
            Case Else
                Return 1
        End Select
    End Function


    Private Sub SelectPartMessage()
        ' After the message the search button is shown so the user can assign a part by hand.
        MessageBox.Show(CashDeskStrings.MsgTxtPartNbrNotFoundSelectPart, CashDeskStrings.CashDeskWindowTitle, MessageBoxButton.OK, MessageBoxImage.Exclamation)
        WeighingSearchPartBtnVisibility = Visibility.Visible
    End Sub

#End Region

#Region "Sum calculations - auslagert aber kein neues projekt - nur gliederung der sum methoden"

    Friend Sub RefreshSum()
        ' Recalculates the receipt totals, then raises change notifications for the displayed
        ' fields of every line so bound lists redraw their amounts.
        ReceiptData.CalculateSum()
        For Each rcptd In ReceiptData.ReceiptDataDetails
            rcptd.OnPropertyChanged("Partunits")
            rcptd.OnPropertyChanged("RetailPrice")
            rcptd.OnPropertyChanged("RetailPriceIncl")
            rcptd.OnPropertyChanged("RetailPriceTot")
            rcptd.OnPropertyChanged("RetailPriceTotIncl")
            rcptd.OnPropertyChanged("Part")
        Next
    End Sub
#End Region

#Region "Panel Buttons-Methods"

    Private Sub ClearCashDesk()
        ' Resets the transaction state. Clearing the address marks IsFinished False, so callers
        ' set IsFinished afterwards. A fresh ReceiptData replaces the old one and NewPartUnits
        ' goes back to zero; the scale record and pending deletions are left to the caller.
        Address = Nothing
        PartsListInternal.Clear()
        ReceiptData = New ReceiptData(CashDeskManager)
        CashJournal = Nothing
        IsJournalCreated = False
        CanSelectPayMethod = False
        CanCreateReceipt = False
        CanCreateInvoice = False
        IsStorno = False
        NewPartUnits = Nothing
        RefreshSum()
    End Sub

#End Region

#End Region

End Class
