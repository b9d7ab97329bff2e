' Runs a floor-scale weighing station. It reads live weights from a scale over a serial port or
' TCP socket, keeps first and second weighings as WeighingData records, and turns a closed
' weighing into a cash receipt or an invoice. Reading runs on BackgroundWorkers that loop in
' ReadWeight until the weight is taken or live reading stops; the completion handler then restarts
' reading or takes one more reading, as flags request. OnPropertyChanged links the parts: one
' change there updates dependent properties, record keys and reader restarts. Commands enable
' actions according to PaymentType, which comes from the device flags, the chosen payment method
' and whether a second weighing is running.
Imports Api.AppSettings
Imports Ixtelix.ReportServer.UI
Imports System.ComponentModel
Imports System.IO.Ports
Imports System.Net
Imports System.Net.Sockets
Imports System.Text
Imports System.Windows
Imports System.Windows.Input
Imports Ixtelix.Data
Imports Ixtelix.Data.Windows.Tools
Imports Ixtelix.UserManagement.Api
Imports Ixtelix.Windows.Controls
Imports Ixtelix.Windows.Tools
Imports UI.Common
Imports UI.Invoice
Imports System.Drawing.Printing
Imports Ixtelix.Core.Logging
Imports Api.Parts
Imports Api.AppSettings.AppSettingsHelper
Imports Api.Invoice
Imports Api.CashDesk
Imports Api.StationaryWeighing
Imports Ixtelix.ReportServer.Api

''' <summary>
''' Weights are kept as display strings in WeightBrutto and WeightNetto. Live values carry the "kg"
''' suffix from ParseWeightResponse. The strings are turned into numbers only when saved, when the
''' difference is computed, or when commands and helpers check them.
''' </summary>
Public Class FloorScaleViewModel
    Implements IViewModel, INotifyPropertyChanged, INotifyPropertyChanging
#Region "Fields"
    ''' <summary>
    ''' Name of the registry value under which CashDeviceHelper stores the selected scale's device
    ''' ID. It is written at construction when a device is found, and again whenever
    ''' WeighingDeviceId changes.
    ''' </summary>
    Private ReadOnly regValueName As String = "FloorScaleDeviceId"
    ''' <summary>
    ''' RestartWeighning sets this before it resets state. It stops the IsManualMode handler from
    ''' starting a reader of its own, and it makes BgWorkerMotion_Complete start a fresh motion read
    ''' once a cancelled read ends. StartMotionWeighing clears it again.
    ''' </summary>
    Private IsRestartNeeded As Boolean
    Private _isWeightFixed As Boolean
    Private _isSecondWeighing As Boolean
    ''' <summary>
    ''' Amount that each Increase or Decrease call adds to or takes from the displayed weight.
    ''' </summary>
    Private Const IncreaseDecreaseWeightStep As Single = 93.87F
    ''' <summary>
    ''' Sent to the scale exactly as written. RunBackgroundWorker also uses it to pick the motion
    ''' worker, which runs the repeating read loop.
    ''' </summary>
    Private Const ReadWeightInMotionCommand As String = "<RM>"
    ''' <summary>
    ''' Picks the second worker in RunBackgroundWorker. That worker is started after the weight is
    ''' taken and passes this text to the device.
    ''' </summary>
    Private Const ReadSteadyWeightCommand As String = "<RN>"
    ''' <summary>
    ''' Shared by all instances. Each constructor assigns SimpleLogger.Log to it and empties the log
    ''' file, so the last view model created decides what the log holds.
    ''' </summary>
    Private Shared _log As SimpleLogger
    Private _app As Api.Application
    Private _tabSelectedIndex As Integer
    Private WithEvents _weighingDevice As WeighingDevice
    Private _weighingDeviceId As System.Guid
    Private _isDeviceConnected As Boolean
    Private _isErrorWithConnection As Boolean
    Private _title As String
    Private _address As Api.Address.Address
    Private _part As Api.Parts.Part
    Private _contact As Api.Address.Contact
    Private _weighingData As WeighingData
    Private _weightBrutto As String
    Private _weightNetto As String
    Private _weightDifference As Single
    Private _isWeightSteady As Boolean
    ''' <summary>
    ''' Starts as True, so live reading is on until manual mode is switched on. The IsManualMode
    ''' handler keeps this flag as the opposite of IsManualMode.
    ''' </summary>
    Private _isWeighingActive As Boolean = True
    Private _isManualMode As Boolean
    Private _displayAll As Boolean
    Private _IsNbrGenDisabled As Boolean
    Private _singlePaymentType As PaymentMethod
    Private _carLicenseID As String
    Private _preDefPartsGroups As ObjectModel.ObservableCollection(Of PreDefPartsGroup)
    Private _showPrintPopUp As Boolean
    Private _CustomBtnsViewModel As CustomBtnsViewModel

    ''' <summary>
    ''' Runs the repeating read loop. Only this worker supports cancellation, and both read loops
    ''' check its CancellationPending. Calling CancelAsync on it is how RestartWeighning stops a
    ''' running read.
    ''' </summary>
    Private bgWorkerMotion As New BackgroundWorker() With {
        .WorkerSupportsCancellation = True
    }
    ''' <summary>
    ''' Runs the extra reading started after the weight is taken. It does not support cancellation,
    ''' and its completion handler only unhooks the event handlers.
    ''' </summary>
    Private bgWorkerSteady As New BackgroundWorker()
    ''' <summary>
    ''' Set while the Contact handler copies the contact's address into Address. Without it, the
    ''' Address handler would clear the contact that was just chosen.
    ''' </summary>
    Private changeContactInProgress As Boolean
#End Region

#Region "Ctor"

    ''' <summary>
    ''' Needs a non-null application. It sets up the log, resolves the scale device and seeds both
    ''' weights with "0.00". It then starts a motion read at once, so a worker is already running
    ''' when the view model is handed to a window.
    ''' </summary>
    Public Sub New(app As Api.Application, Optional runningFromCommandLine As Boolean = False,
                   Optional argumentPaymentType As PaymentMethod = PaymentMethod.None)
        If app Is Nothing Then
            Throw New ArgumentNullException(NameOf(app))
        End If
        _app = app
        Me.RunningFromCommandLine = runningFromCommandLine
        Me.ArgumentPaymentType = argumentPaymentType

        _log = SimpleLogger.Log
        ' The log file is named for the floor scale and deleted on every construction, so it only
        ' holds the current session.
        Log.FileName = SimpleLoggerBase.CreateFileName("FloorScaleDevice", True, True)
        Log.DeleteLog()

        Log.Trace("Creating a FloorScaleViewModel. Weighing Device initialization.")

        ' The code below treats Guid.Empty as the result when no device could be found in the
        ' registry or chosen by hand.
        Dim deviceId As Guid = CashDeviceHelper.InitWeighingDevice(app, regValueName)

        If deviceId <> Guid.Empty Then
            ' Assigned to the field, not the property, so the WeighingDeviceId handler (registry
            ' write, payment check, restart) does not run during construction. The next line reads
            ' DeviceID through the lazy Device getter, which looks the device up by this ID.
            _weighingDeviceId = deviceId
            CashDeviceHelper.SaveIdToRegisrty(WeighingDevice.DeviceID, regValueName)
            Log.Trace($"Weighing Device is selected. Connection type - {WeighingDevice.ConnectType}")
        Else
            ' With no device, most properties fall back to defaults: PaymentType is None and the
            ' number properties return -1. ReadWeight also returns at once, so the worker started
            ' below ends without reading.
            Me.IsErrorWithConnection = True
            Log.Trace("Weighing Device key is neither found in Registry nor selected manually.")
        End If

        ' "0.00" is the same empty-looking value that CleanAll restores and that HasChanges and
        ' FixWeightCommand treat as nothing weighed.
        Me._weightBrutto = "0.00"
        Me._weightNetto = "0.00"
        ' Created after the fields above are set, because it receives this instance.
        Me._CustomBtnsViewModel = New CustomBtnsViewModel(Me)
        Me._CashDevice = CashDeskManager.CashDevices.FindOnCurrentPC
        Me._DaysParameter = app.AppSettingsManager.GetNumberOfLastDaysWD

        ' Runs after the device fields are set, because the worker reads WeighingDevice as soon as
        ' it starts.
        StartMotionWeighing()
    End Sub
#End Region

#Region "Properties"
    Public ReadOnly Property CustomBtnsViewModel As CustomBtnsViewModel
        Get
            Return Me._CustomBtnsViewModel
        End Get
    End Property
    Private Property RunningFromCommandLine As Boolean

    Private Property ArgumentPaymentType As PaymentMethod

    Public Shared ReadOnly Property Log As SimpleLogger
        Get
            Return _log
        End Get
    End Property

    Public Property TabSelectedIndex As Integer
        Get
            Return _tabSelectedIndex
        End Get
        Set
            If _tabSelectedIndex <> Value Then
                _tabSelectedIndex = Value
                OnPropertyChanged(NameOf(TabSelectedIndex))
            End If
        End Set
    End Property

    Public ReadOnly Property App As Api.Application
        Get
            Return _app
        End Get
    End Property

    Public ReadOnly Property StatWeighingMngr As StationaryWeighingManager
        Get
            Return App.StationaryWeighingManager
        End Get
    End Property

    Public ReadOnly Property CashDeskManager As CashDeskManager
        Get
            Return App.CashDeskManager
        End Get
    End Property

    Public Property WeighingDeviceId As System.Guid
        Get
            Return _weighingDeviceId
        End Get
        Set(value As System.Guid)
            If _weighingDeviceId <> value Then
                _weighingDeviceId = value
                OnPropertyChanged(NameOf(WeighingDeviceId))
            End If
        End Set
    End Property

    ''' <summary>
    ''' Can be Nothing when no device matches WeighingDeviceId. Most members check for that before
    ''' using it.
    ''' </summary>
    Public ReadOnly Property WeighingDevice As WeighingDevice
        Get
            Return CType(Device, WeighingDevice)
        End Get
    End Property

    Public ReadOnly Property Device() As IDataRowObject Implements IViewModel.Device
        Get
            ' Looked up once by WeighingDeviceId and cached. The WeighingDeviceId handler clears
            ' the cache so the next read finds the new device. Because the field is declared
            ' WithEvents, assigning it here also hooks _weighingDevice_PropertyChanging to the
            ' device found.
            If _weighingDevice Is Nothing Then
                _weighingDevice = CashDeskManager.Application.StationaryWeighingManager.WeighingDevices.Find(WeighingDeviceId)
            End If

            Return _weighingDevice
        End Get
    End Property

    Public ReadOnly Property DevicePreDefParts As IDataTableObject Implements IViewModel.DevicePreDefParts
        Get
            ' Nothing when there is no device.
            Return If(WeighingDevice Is Nothing, Nothing, WeighingDevice.PreDefPartsWDs)
        End Get
    End Property

    Public ReadOnly Property CashDevice As CashDevice
        Get
            Return _CashDevice
        End Get
    End Property

    Private ReadOnly Property IpAddress As IPAddress
        Get
            ' IPAddress.Parse throws on text that is not an IP address. An unusable TcpIp setting
            ' therefore surfaces as an exception in the socket code that reads this property.
            Return If(WeighingDevice Is Nothing, Nothing, IPAddress.Parse(WeighingDevice.TcpIp))
        End Get
    End Property

    Private ReadOnly Property IPEndPoint As IPEndPoint
        Get
            ' A missing TcpPort becomes port 0 through GetValueOrDefault.
            Return If(WeighingDevice Is Nothing OrElse IpAddress Is Nothing, Nothing,
                  New IPEndPoint(IpAddress, WeighingDevice.TcpPort.GetValueOrDefault))
        End Get
    End Property

    Public Property IsDeviceConnected As Boolean
        Get
            Return _isDeviceConnected
        End Get
        Set(value As Boolean)
            If _isDeviceConnected <> value Then
                _isDeviceConnected = value
                OnPropertyChanged(NameOf(IsDeviceConnected))
            End If
        End Set
    End Property

    Public Property IsErrorWithConnection As Boolean
        Get
            Return _isErrorWithConnection
        End Get
        Set(value As Boolean)
            If _isErrorWithConnection <> value Then
                _isErrorWithConnection = value
                OnPropertyChanged(NameOf(IsErrorWithConnection))
            End If
        End Set
    End Property

    Public ReadOnly Property Title As String
        Get
            ' Built once and cached. The WeighingDevice and IsDeviceConnected handlers set the
            ' cache to Nothing, so the next read rebuilds the text with the current device and
            ' connection status.
            If _title Is Nothing Then
                _title = $"Kasse: {If(CashDevice Is Nothing, "Null", CashDevice.DeviceName)} - " &
                $"Waage: {WeighingDevice} - Status: {If(IsDeviceConnected, "Ok", "Not Connected")}"
            End If

            Return _title
        End Get
    End Property

    Public Property Address As Api.Address.Address
        Get
            Return _address
        End Get
        Set(value As Api.Address.Address)
            If Not _address = value Then
                _address = value
                OnPropertyChanged(NameOf(Address))
            End If
        End Set
    End Property

    Public Property Part As Api.Parts.Part
        Get
            Return _part
        End Get
        Set(value As Api.Parts.Part)
            If Not _part = value Then
                _part = value
                OnPropertyChanged(NameOf(Part))
            End If
        End Set
    End Property

    Private ReadOnly Property ContactsItemSource As Api.Address.Contacts
        Get
            ' With no address chosen, the contact search offers every contact of the address
            ' manager. With an address chosen, it offers only that address's contacts.
            Return If(Address Is Nothing, App.AddressManager.Contacts, Address.Contacts)
        End Get
    End Property

    Public Property Contact As Api.Address.Contact
        Get
            Return _contact
        End Get
        Set(value As Api.Address.Contact)
            If Not _contact = value Then
                _contact = value
                OnPropertyChanged(NameOf(Contact))
            End If
        End Set
    End Property

    Public Property WeighingData As WeighingData
        Get
            Return _weighingData
        End Get
        Set(value As WeighingData)
            If Not _weighingData = value Then
                _weighingData = value
                OnPropertyChanged(NameOf(WeighingData))
            End If
        End Set
    End Property

    Public Property WeightBrutto As String
        Get
            Return _weightBrutto
        End Get
        Set(value As String)
            If _weightBrutto <> value Then
                _weightBrutto = value
                OnPropertyChanged(NameOf(WeightBrutto))
            End If
        End Set
    End Property

    Public Property WeightNetto As String
        Get
            Return _weightNetto
        End Get
        Set(value As String)
            If _weightNetto <> value Then
                _weightNetto = value
                OnPropertyChanged(NameOf(WeightNetto))
            End If
        End Set
    End Property

    Public Property WeightDifference As Single
        Get
            Return _weightDifference
        End Get
        Set(value As Single)
            If _weightDifference <> value Then
                _weightDifference = value
                OnPropertyChanged(NameOf(WeightDifference))
            End If
        End Set
    End Property

    Public ReadOnly Property IsWeighingNetto As Boolean
        Get
            ' ZeroOrEmpty treats text that does not parse as zero, so a live reading such as
            ' "1250kg" alone does not turn this on. A second weighing turns it on through
            ' IsSecondWeighing, and so does a plain number above zero in WeightNetto, such as
            ' manual input.
            Return Not ZeroOrEmpty(WeightNetto) OrElse IsSecondWeighing
        End Get
    End Property

    Public Property IsWeightSteady As Boolean
        Get
            Return _isWeightSteady
        End Get
        Set(value As Boolean)
            If _isWeightSteady <> value Then
                _isWeightSteady = value
                OnPropertyChanged(NameOf(IsWeightSteady))
            End If
        End Set
    End Property

    Public Property IsWeighingActive As Boolean
        Get
            Return _isWeighingActive
        End Get
        Set(value As Boolean)
            If _isWeighingActive <> value Then
                _isWeighingActive = value
                OnPropertyChanged(NameOf(IsWeighingActive))
            End If
        End Set
    End Property

    Public ReadOnly Property IsDemo As Boolean
        Get
            ' A demo device skips the real connection. ReadWeight runs StartDemoWeighing for it
            ' instead.
            Return If(WeighingDevice IsNot Nothing, WeighingDevice.DemoWeighing, False)
        End Get
    End Property

    Public ReadOnly Property PreDefPartsGroups As ObjectModel.ObservableCollection(Of PreDefPartsGroup) Implements IViewModel.PreDefPartsGroups
        Get
            ' Built on first read from GetGroups. ResetPreDefPartsGroups sets the field back to
            ' Nothing, so the next read rebuilds the groups from the device's current entries.
            If _preDefPartsGroups Is Nothing Then
                _preDefPartsGroups = New ObjectModel.ObservableCollection(Of PreDefPartsGroup)

                For Each grp In Me.GetGroups()
                    _preDefPartsGroups.Add(grp)
                Next

            End If

            Return _preDefPartsGroups
        End Get
    End Property

    Public Property DisplayAll As Boolean
        Get
            Return _displayAll
        End Get
        Set(value As Boolean)
            If _displayAll <> value Then
                _displayAll = value
                OnPropertyChanged(NameOf(DisplayAll))
            End If
        End Set
    End Property

    Public ReadOnly Property BrowserPartsFiltered As IEnumerable(Of Object)
        Get
            ' If the device has a non-empty sales unit key, only the valid weighing-device parts
            ' of that sales unit are offered. Otherwise every valid part is offered. A part with
            ' no key counts as Guid.Empty because of GetValueOrDefault.
            Return If(WeighingDevice Is Nothing, Nothing,
                   If(WeighingDevice.SalesUnitKey <> Guid.Empty,
                      App.PartsManager.WeighingDevValidParts.
                          Where(Function(itm) itm.SalesUnitKey.GetValueOrDefault = Me.WeighingDevice.SalesUnitKey.GetValueOrDefault),
                      App.PartsManager.WeighingDevValidParts))
        End Get
    End Property

    Public ReadOnly Property DaysParameter As Integer
        Get
            Return _DaysParameter
        End Get
    End Property

    Public ReadOnly Property LastDaysDate As Date
        Get
            ' For example, DaysParameter 30 gives Now minus 30 days, so only records edited in the
            ' last 30 days are shown. A value of -1, or DisplayAll, returns Nothing, which is the
            ' earliest Date, so every record passes the filter.
            Select Case DaysParameter
                Case -1
                    Return Nothing
                Case Else
                    Return If(DisplayAll, Nothing, Date.Now.AddDays(-DaysParameter))
            End Select
        End Get
    End Property

    Public ReadOnly Property FinishedWeighingDatas As IEnumerable
        Get
            ' Re-filtered on every read. Handlers raise its change when the device, the selected
            ' tab (3), DisplayAll or a deletion changes what it should show.
            Return StatWeighingMngr.FinishedWeighingDatas.Where(Function(itm) itm.DateEdited >= LastDaysDate)
        End Get
    End Property

    Public Property IsManualMode As Boolean
        Get
            Return _isManualMode
        End Get
        Set(value As Boolean)
            If _isManualMode <> value Then
                _isManualMode = value
                OnPropertyChanged(NameOf(IsManualMode))
            End If
        End Set
    End Property

    Public Property IsSecondWeighing As Boolean
        Get
            Return _isSecondWeighing
        End Get
        Set(value As Boolean)
            If _isSecondWeighing <> value Then
                _isSecondWeighing = value
                OnPropertyChanged(NameOf(IsSecondWeighing))
            End If
        End Set
    End Property

    Public ReadOnly Property PaymentType As PaymentMethod
        Get
            ' The cases are checked in order. No device gives None. A command-line payment type
            ' comes next. A second weighing gives StationaryWeighingData. A cash-only or
            ' invoice-only device gives the chosen SinglePaymentType, or Undefined until one is
            ' chosen. Any other device gives None. For example, an invoice-only device starts at
            ' Undefined, becomes Invoice after InvoiceMethodCommand, and becomes
            ' StationaryWeighingData once an open weighing is loaded.
            Return If(WeighingDevice Is Nothing, PaymentMethod.None,
                  If(RunningFromCommandLine AndAlso ArgumentPaymentType <> PaymentMethod.None, ArgumentPaymentType,
                  If(IsWeighingNetto, PaymentMethod.StationaryWeighingData,
                  If(WeighingDevice.CashOnly OrElse WeighingDevice.InvoiceOnly, If(SinglePaymentType = PaymentMethod.Cash, PaymentMethod.Cash,
                                                                                If(SinglePaymentType = PaymentMethod.Invoice, PaymentMethod.Invoice, PaymentMethod.Undefined)),
                  PaymentMethod.None))))
        End Get
    End Property

    ''' <summary>
    ''' Set by the cash and invoice commands and cleared by CleanAll. SaveWeightBrutto copies it
    ''' into the record's paid-by flags, and its change handler raises PaymentType.
    ''' </summary>
    Friend Property SinglePaymentType As PaymentMethod
        Get
            Return _singlePaymentType
        End Get
        Set(value As PaymentMethod)
            If _singlePaymentType <> value Then
                _singlePaymentType = value
                OnPropertyChanged(NameOf(SinglePaymentType))
            End If
        End Set
    End Property

    Public Property CarLicenseID As String
        Get
            Return _carLicenseID
        End Get
        Set(value As String)
            ' String.Equals treats Nothing and an empty string as different, so going from Nothing
            ' to "" still raises a change.
            If Not String.Equals(_carLicenseID, value) Then
                _carLicenseID = value
                OnPropertyChanged(NameOf(CarLicenseID))
            End If
        End Set
    End Property

    Private Property IsWeightFixed As Boolean
        Get
            Return _isWeightFixed
        End Get
        Set(value As Boolean)
            ' Set without raising a change event. The read loops check it after every pass and
            ' stop once it is True. The command predicates and the motion completion handler also
            ' read it.
            _isWeightFixed = value
        End Set
    End Property

    Public Property ShowPrintPopUp As Boolean
        Get
            Return _showPrintPopUp
        End Get
        Set(value As Boolean)
            If _showPrintPopUp <> value Then
                _showPrintPopUp = value
                OnPropertyChanged(NameOf(ShowPrintPopUp))
            End If
        End Set
    End Property

    Public Property NbrStart As Integer Implements IViewModel.NbrStart
        Get
            ' The numbering values live on the device, so they read as -1 when there is no device.
            Return If(WeighingDevice Is Nothing, -1, WeighingDevice.WeighingNbrStart)
        End Get
        Set(value As Integer)
            ' Written straight to the device object. The TabSelectedIndex handler saves a changed
            ' device on the next tab switch, and ResetReceiptNbr saves the device itself.
            If WeighingDevice IsNot Nothing AndAlso Not Equals(value, WeighingDevice.WeighingNbrStart) Then
                WeighingDevice.WeighingNbrStart = value
                OnPropertyChanged(NameOf(NbrStart))
            End If
        End Set
    End Property

    Public Property NbrEnd As Integer Implements IViewModel.NbrEnd
        Get
            Return If(WeighingDevice Is Nothing, -1, WeighingDevice.WeighingNbrEnd)
        End Get
        Set(value As Integer)
            If WeighingDevice IsNot Nothing AndAlso Not Equals(value, WeighingDevice.WeighingNbrEnd) Then
                WeighingDevice.WeighingNbrEnd = value
                OnPropertyChanged(NameOf(NbrEnd))
            End If
        End Set
    End Property

    Public ReadOnly Property NbrActual As Integer Implements IViewModel.NbrActual
        Get
            Return If(WeighingDevice Is Nothing, -1, WeighingDevice.WeighingNbrActual)
        End Get
    End Property

    Public ReadOnly Property NbrGenBtnText As String Implements IViewModel.NbrGenBtnText
        Get
            ' One button serves both actions: it shows "Speichern" while number generation is
            ' enabled and "Reset" after a reset. ResetReceiptNbr switches between the two.
            Return If(IsNbrGenDisabled, "Reset", "Speichern")
        End Get
    End Property

    Public Property IsNbrGenDisabled As Boolean Implements IViewModel.IsNbrGenDisabled
        Get
            Return _IsNbrGenDisabled
        End Get
        Set(value As Boolean)
            If _IsNbrGenDisabled <> value Then
                _IsNbrGenDisabled = value
                OnPropertyChanged(NameOf(IsNbrGenDisabled))
                ' NbrGenBtnText is derived from this flag, so its change is raised as well.
                OnPropertyChanged(NameOf(NbrGenBtnText))
            End If
        End Set
    End Property
#End Region

#Region "Methods"

#Region "MotionWeighing"
    Private Sub CheckDeviceConn()
        ' Probes the connection and sets IsErrorWithConnection. ConnectType 1 uses the serial
        ' probe and 2 the Ethernet probe; any other value leaves the flag unchanged. A demo device
        ' is flagged at once, although ReadWeight handles demo devices before it calls this.
        If WeighingDevice Is Nothing Then
            Return
        End If
        If IsDemo Then
            Me.IsErrorWithConnection = True
            Return
        End If
        Try
            Select Case WeighingDevice.ConnectType
                Case 1
                    CheckSerialConn()
                Case 2
                    CheckEthernetConn()
            End Select
        Catch ex As Exception
            ' Any exception from opening the port or socket, including a bad IP text in IpAddress,
            ' is logged and flagged here. It does not reach the worker.
            Log.Error("Error trying connect to device.", ex)
            IsErrorWithConnection = True
        End Try
    End Sub

    Private Sub CheckEthernetConn()
        ' This probe opens a short-lived connection only to test that the scale can be reached.
        ' ReadThroughEthernet opens its own socket afterwards.
        Dim client As New Socket(IpAddress.AddressFamily, SocketType.Stream, ProtocolType.Tcp)
        Try
        client.Connect(IPEndPoint)

        ' Socket.Connect throws when it cannot connect, and CheckDeviceConn catches that. This
        ' branch covers a call that returns without leaving the socket connected.
        If client.Connected = False Then
            Log.Error("Error trying connect to device. Device is not connected or turned off.")
            IsErrorWithConnection = True
            Return
        End If

        IsErrorWithConnection = False

        client.Shutdown(SocketShutdown.Both)
        Finally
            ' The Finally block closes the socket on every path, including the early Return above.
            client.Close()
        End Try
    End Sub

    Private Sub CheckSerialConn()
        Dim serialPort As SerialPort = GetSerialPort()
        ' SerialPort.Open throws when the port cannot be opened, and CheckDeviceConn catches that
        ' and sets the error flag.
        serialPort.Open()
        If serialPort.IsOpen = False Then
            Log.Error("Error trying connect to device. Device is not connected or turned off.")
            IsErrorWithConnection = True
            Return
        End If

        IsErrorWithConnection = False

        serialPort.Close()
    End Sub

    ''' <summary>
    ''' Builds a closed SerialPort from the device settings. The baud rate and timeouts are applied
    ''' only when positive, and unrecognised parity or stop-bit text keeps the SerialPort default.
    ''' Errors are logged and rethrown to the probe or reader that called this.
    ''' </summary>
    Private Function GetSerialPort() As SerialPort
        Log.Trace("Trying to create SerialPort obj with parameters of selected device.")

        If WeighingDevice Is Nothing Then
            Return Nothing
        End If

        Dim serialPort As New SerialPort

        Try
            ' For example, ComPort 3 gives the port name "COM3".
            serialPort.PortName = "COM" & WeighingDevice.ComPort.ToString
            If WeighingDevice.Baudrate > 0 Then
                serialPort.BaudRate = WeighingDevice.Baudrate
            End If
            ' DataBits is always set, so a value SerialPort rejects throws here and is rethrown
            ' below.
            serialPort.DataBits = WeighingDevice.Bits
            ' Only "Odd" and "Even" change the parity. Any other text keeps the port's default.
            Select Case WeighingDevice.Parity
                Case "Odd"
                    serialPort.Parity = System.IO.Ports.Parity.Odd
                Case "Even"
                    serialPort.Parity = System.IO.Ports.Parity.Even
            End Select
            ' Each stop-bit setting accepts several spellings, including "1,5" for locales that
            ' use a decimal comma. Text that matches none of them keeps the default.
            Select Case WeighingDevice.StopBits
                Case "None", ""
                    serialPort.StopBits = System.IO.Ports.StopBits.None
                Case "One", "1"
                    serialPort.StopBits = System.IO.Ports.StopBits.One
                Case "OnePointFive", "1.5", "1,5"
                    serialPort.StopBits = System.IO.Ports.StopBits.OnePointFive
                Case "Two", "2"
                    serialPort.StopBits = System.IO.Ports.StopBits.Two
            End Select
            ' The device Timeout is in milliseconds. It serves here as the read and write timeout,
            ' and in the read loops as how long a value must stay unchanged before it counts as
            ' steady.
            If CInt(WeighingDevice.Timeout) > 0 Then
                serialPort.ReadTimeout = CInt(WeighingDevice.Timeout)
                serialPort.WriteTimeout = CInt(WeighingDevice.Timeout)
            End If
        Catch ex As Exception
            Log.Error("Error trying to create SerialPort obj.", ex)
            Throw
        End Try

        Return serialPort
    End Function

    Private Sub ReadWeight(e As DoWorkEventArgs)
        ' Runs on the worker thread. e.Argument carries the command text that RunBackgroundWorker
        ' passed in.
        If WeighingDevice Is Nothing Then
            Return
        End If
        If IsDemo Then
            StartDemoWeighing()
            Return
        End If
        ' The connection is probed first. If that fails, the displayed weights go back to "0.00"
        ' and the worker ends; BgWorkerMotion_Complete then decides whether to restart.
        CheckDeviceConn()
        If IsErrorWithConnection Then
            IsDeviceConnected = False
            WeightBrutto = "0.00"
            WeightNetto = "0.00"
            Return
        End If
        Try
            Select Case WeighingDevice.ConnectType
                Case 1
                    ReadThroughSerial(e)
                Case 2
                    ReadThroughEthernet(e)
            End Select

        Catch ex As Exception
            Log.Error("Error in ReadWeight.", ex)
            ' The wrapped exception reaches RunWorkerCompleted as e.Error, where the motion
            ' handler marks the device as disconnected and in error.
            Throw New InvalidOperationException("Error trying ReadWeight from scale device.", ex)
        End Try
    End Sub

    ''' <summary>
    ''' Sets IsWeightSteady while the weight for the current step is not blank. It repeats with no
    ''' pause between passes until the weight is taken, the device stops being a demo device, or
    ''' IsDeviceConnected turns False.
    ''' </summary>
    Private Sub StartDemoWeighing()
        Do
            If IsWeighingNetto Then
                If Not String.IsNullOrWhiteSpace(WeightNetto) Then
                    IsWeightSteady = True
                End If
            Else
                If Not String.IsNullOrWhiteSpace(WeightBrutto) Then
                    IsWeightSteady = True
                End If
            End If

        Loop Until IsWeightFixed = True OrElse IsDemo = False OrElse IsDeviceConnected = False
    End Sub

    Private Sub ReadThroughEthernet(e As DoWorkEventArgs)
        If WeighingDevice Is Nothing Then
            Return
        End If

        ' The command text from RunWorkerAsync, which is one of the two constants above.
        Dim _command As String = CStr(e.Argument)
        ' In VB the array bound is the highest index, so this buffer holds 1025 bytes. A longer
        ' reply stays in the socket and is picked up by the next Receive.
        Dim bytes(1024) As Byte
        Dim socket As New Socket(IpAddress.AddressFamily, SocketType.Stream, ProtocolType.Tcp)
        Try
        socket.Connect(IPEndPoint)
        IsDeviceConnected = socket.Connected
        Dim timerValue As Long = 0
        Dim curRespond As String = ""
        Dim sameWeight As Boolean
        Dim timer As New Stopwatch
        Log.Trace("Start reading data from the device.")

        ' Each pass sends the command once and waits for one reply, so the scale is polled as fast
        ' as it answers.
        Do
            If bgWorkerMotion.CancellationPending Then
                e.Cancel = True
                Exit Do
            End If

            socket.Send(Encoding.ASCII.GetBytes(_command))
            Dim bytesRead As Integer = socket.Receive(bytes)
            Dim response As String = Encoding.ASCII.GetString(bytes, 0, bytesRead)

            If Not String.IsNullOrWhiteSpace(response) Then
                ' During a second weighing the value goes into WeightNetto; otherwise it goes into
                ' WeightBrutto. curRespond keeps the previous text so that a change can be
                ' detected.
                If IsWeighingNetto Then
                    curRespond = WeightNetto
                    WeightNetto = ParseWeightResponse(response)
                    sameWeight = String.Equals(curRespond, WeightNetto)
                Else
                    curRespond = WeightBrutto
                    WeightBrutto = ParseWeightResponse(response)
                    sameWeight = String.Equals(curRespond, WeightBrutto)
                End If

                ' The stopwatch restarts on every change, so while the value repeats, timerValue
                ' is the time since the last change. The stopwatch starts out stopped and only
                ' begins counting at the first change.
                If sameWeight Then
                    timerValue = timer.ElapsedMilliseconds
                Else
                    timerValue = 0
                    timer.Restart()
                End If

                ' For example, with Timeout 2000 a value of "1250kg" that repeats for 2.1 s gives
                ' timerValue 2100 and makes the weight steady; the next different value clears the
                ' flag at once. Requiring a non-blank previous value stops the flag from being set
                ' for repeated empty results.
                If WeighingDevice.Timeout < timerValue AndAlso Not String.IsNullOrWhiteSpace(curRespond) Then
                    IsWeightSteady = True
                Else
                    IsWeightSteady = False
                End If

            End If

        Loop Until IsWeightFixed = True OrElse IsWeighingActive = False

        timer.Stop()
        ' If an exception ends the loop, Shutdown is skipped. The Finally block still closes the
        ' socket and updates IsDeviceConnected from it.
        socket.Shutdown(SocketShutdown.Both)
        Finally
            socket.Close()
            IsDeviceConnected = socket.Connected
        End Try
        Log.Trace("Reading data from the device is finished.")
    End Sub

    Private Sub ReadThroughSerial(e As DoWorkEventArgs)
        ' Works like ReadThroughEthernet, but line by line. WriteLine sends the command followed
        ' by the port's NewLine. ReadLine waits up to ReadTimeout and throws TimeoutException if
        ' the scale stays silent; ReadWeight wraps that exception for the worker.
        If WeighingDevice Is Nothing Then
            Return
        End If

        Dim _command As String = CStr(e.Argument)
        Dim serialPort As SerialPort = GetSerialPort()
        Try
        serialPort.Open()
        IsDeviceConnected = serialPort.IsOpen
        Dim timerValue As Long = 0
        Dim curRespond As String = ""
        Dim sameWeight As Boolean
        Dim timer As New Stopwatch
        Log.Trace("Start reading data from the device.")

        Do
            If bgWorkerMotion.CancellationPending Then
                e.Cancel = True
                Exit Do
            End If

            serialPort.WriteLine(_command)
            Dim response As String = serialPort.ReadLine
            ' Every serial reply is written to the log, which the Ethernet path does not do.
            Log.Trace($"Response {response} was received from the device.")

            If Not String.IsNullOrWhiteSpace(response) Then
                If IsWeighingNetto Then
                    curRespond = WeightNetto
                    WeightNetto = ParseWeightResponse(response)
                    sameWeight = String.Equals(curRespond, WeightNetto)
                Else
                    curRespond = WeightBrutto
                    WeightBrutto = ParseWeightResponse(response)
                    sameWeight = String.Equals(curRespond, WeightBrutto)
                End If

                If sameWeight Then
                    timerValue = timer.ElapsedMilliseconds
                Else
                    timerValue = 0
                    timer.Restart()
                End If

                If WeighingDevice.Timeout < timerValue AndAlso Not String.IsNullOrWhiteSpace(curRespond) Then
                    IsWeightSteady = True
                Else
                    IsWeightSteady = False
                End If

            End If

        Loop Until IsWeightFixed = True OrElse IsWeighingActive = False

        timer.Stop()
        Finally
            ' The port is closed even when a read throws, and IsDeviceConnected then reflects that
            ' the port is closed.
            serialPort.Close()
            IsDeviceConnected = serialPort.IsOpen
        End Try
        Log.Trace("Reading data from the device is finished.")
    End Sub

    ''' <summary>
    ''' Returns the first space-separated token that contains "kg", with the suffix included, or
    ''' Nothing if there is none. For example, "ST 1250kg" gives "1250kg", while "12.50 kg" gives
    ''' just "kg" because the space separates the number from the unit.
    ''' </summary>
    Private Function ParseWeightResponse(msg As String) As String
        If String.IsNullOrWhiteSpace(msg) Then
            Return Nothing
        End If
        Dim splitStr = msg.Split(" "c)
        Return splitStr.Where(Function(itm)
                                  Return itm.Contains("kg")
                              End Function).FirstOrDefault
    End Function

    ''' <summary>
    ''' Clears the steady and taken flags before starting, because a True IsWeightFixed would end
    ''' the new loop after one pass. If the motion worker is still busy, RunBackgroundWorker returns
    ''' and nothing new starts.
    ''' </summary>
    Public Sub StartMotionWeighing()
        IsRestartNeeded = False
        IsWeightSteady = False
        IsWeightFixed = False
        RunBackgroundWorker(ReadWeightInMotionCommand)
    End Sub

#End Region

#Region "WeightSave"
    ''' <summary>
    ''' Saves a first weighing as a new record. All four first-weight fields get the same rounded
    ''' value. The chosen payment method is stored on the record, and CloseWeighning later uses it
    ''' to choose a receipt or an invoice.
    ''' </summary>
    Private Sub SaveWeightBrutto()
        If WeighingDevice Is Nothing OrElse String.IsNullOrEmpty(WeightBrutto) Then
            Return
        End If
        WeighingData = CreateWeighingData()
        ' Only a trailing "g" is checked, and then two characters are cut, which matches the "kg"
        ' suffix from ParseWeightResponse. For example, "1250kg" becomes "1250". WeightBrutto
        ' itself is overwritten with the bare number, and manual values without a unit pass
        ' through unchanged.
        If String.Equals(WeightBrutto.Last, "g") Then
            WeightBrutto = WeightBrutto.Substring(0, WeightBrutto.Length - 2)
        End If
        ' CSng uses the current culture and throws on text that is still not a number.
        Dim weight As Single = CSng(WeightBrutto)
        Dim roundedWeight As Single = RoundUpTo(weight, WeighingDevice.RoundingValue)
        WeighingData.GrossWeight1 = roundedWeight
        WeighingData.NetWeightRounded1 = roundedWeight
        WeighingData.NetWeight1 = roundedWeight
        WeighingData.TarWeight1 = roundedWeight
        If Me.SinglePaymentType = PaymentMethod.Cash Then
            WeighingData.PaidbyCash = True
        ElseIf Me.SinglePaymentType = PaymentMethod.Invoice Then
            WeighingData.PaidbyInvoice = True
        End If
        WeighingData.Save(False)
    End Sub

    ''' <summary>
    ''' Completes the second weighing on the loaded or new record.
    ''' </summary>
    Private Sub SaveWeightNetto()
        If WeighingDevice Is Nothing OrElse String.IsNullOrWhiteSpace(WeightNetto) Then
            Return
        End If
        ' In manual mode no record exists yet, so the first weighing is saved first from
        ' WeightBrutto.
        If WeighingData Is Nothing Then
            SaveWeightBrutto()
        End If

        Dim validWeightNettoStr As String
        ' Strips the "kg" suffix into a separate variable, so WeightNetto keeps its displayed
        ' text.
        If String.Equals(WeightNetto.Last, "g") Then
            validWeightNettoStr = WeightNetto.Substring(0, WeightNetto.Length - 2)
        Else
            validWeightNettoStr = WeightNetto
        End If

        Dim weight As Single = CSng(validWeightNettoStr)
        Dim roundedWeight As Single = RoundUpTo(weight, WeighingDevice.RoundingValue)
        WeighingData.NetWeightRounded2 = roundedWeight
        WeighingData.GrossWeight2 = roundedWeight
        WeighingData.NetWeight2 = roundedWeight
        ' The result is the difference between the two gross weights. For example, 12500 coming in
        ' and 4300 going out gives TarWeight2 8200. That value is shown as WeightDifference and
        ' becomes the quantity on the receipt or invoice.
        WeighingData.TarWeight2 = WeighingData.GrossWeight1 - WeighingData.GrossWeight2
        WeightDifference = WeighingData.TarWeight2
        WeighingData.WeighingDateOutcome = Date.Now
        ' The record is marked closed, given its outgoing date above, and saved in one call.
        WeighingData.Closed = True
        WeighingData.Save(False)
    End Sub

    Private Sub SaveWeight(weightNumber As Integer)
        ' 1 means the first weighing and 2 the second. Any other number does nothing.
        Select Case weightNumber
            Case 1
                SaveWeightBrutto()
            Case 2
                SaveWeightNetto()
        End Select
    End Sub

    ''' <summary>
    ''' Loads an open first weighing so that its second weighing can be taken.
    ''' </summary>
    Friend Sub SelectOpenWeight(itm As WeighingData)
        If itm Is Nothing Then
            Return
        End If
        WeighingData = itm
        ' During live reading the gross weight gets the "kg" suffix that live values carry. In
        ' manual or demo mode it stays a plain number.
        If IsWeighingActive AndAlso Not IsDemo Then
            WeightBrutto = itm.GrossWeight1.ToString & "kg"
        Else
            WeightBrutto = itm.GrossWeight1.ToString
        End If

        ' The order matters. Setting Address makes its handler clear Contact; setting Contact
        ' afterwards puts the contact back and copies its address. Assigning Contact first would
        ' lose it.
        Me.Address = WeighingData.Address
        Me.Part = WeighingData.Part
        Me.Contact = WeighingData.Contact
        ' This turns IsWeighingNetto on, so live readings now go into WeightNetto and PaymentType
        ' becomes StationaryWeighingData.
        Me.IsSecondWeighing = True
        Me.TabSelectedIndex = 0
        ' With live reading off (manual mode), no reader is started.
        If IsWeighingActive Then
            StartMotionWeighing()
        End If
    End Sub

    ''' <summary>
    ''' Resets the form to an empty first weighing. Setting IsManualMode to False runs its handler
    ''' when it was on: that handler turns live reading back on, resets both weights and starts a
    ''' reader unless IsRestartNeeded is set.
    ''' </summary>
    Private Sub CleanAll()
        IsManualMode = False
        WeighingData = Nothing
        Address = Nothing
        Part = Nothing
        Contact = Nothing
        WeightBrutto = "0.00"
        WeightNetto = "0.00"
        WeightDifference = 0
        IsSecondWeighing = False
        IsWeighingActive = True
        SinglePaymentType = PaymentMethod.None
        CarLicenseID = String.Empty
    End Sub

    ''' <summary>
    ''' Sets IsRestartNeeded before CleanAll, so the manual-mode handler does not start its own
    ''' reader. A running motion worker is cancelled, and BgWorkerMotion_Complete then starts the
    ''' new read; if no worker is running, the read starts here.
    ''' </summary>
    Private Sub RestartWeighning()
        If IsDemo Then
            WeightBrutto = String.Empty
        End If
        IsErrorWithConnection = False
        IsRestartNeeded = True
        CleanAll()
        If bgWorkerMotion.IsBusy Then
            bgWorkerMotion.CancelAsync()
        Else
            StartMotionWeighing()
        End If
    End Sub

    ''' <summary>
    ''' Adds a new row to the weighing manager's collection and fills it with the current address,
    ''' part, contact and licence plate. GetNextWeighingNumber is called once, and the same number
    ''' is stored as both weight IDs.
    ''' </summary>
    Private Function CreateWeighingData() As WeighingData
        Dim newItm = App.StationaryWeighingManager.WeighingDatas.AddNew
        newItm.WeighingDeviceKey = WeighingDeviceId
        newItm.WeighingDateIncome = Date.Now

        If Address IsNot Nothing Then
            newItm.AdressIDKey = Address.Key
        End If
        If Part IsNot Nothing Then
            newItm.PartsNbrKey = Part.Key
        End If
        If Contact IsNot Nothing Then
            newItm.ContactIDKey = Contact.Key
        End If
        newItm.CarLicenseID = CarLicenseID
        If WeighingDevice IsNot Nothing Then
            newItm.WeightID1 = WeighingDevice.GetNextWeighingNumber().ToString
            newItm.WeightID2 = newItm.WeightID1
            newItm.ReceiptNote1 = WeighingDevice.ReceiptNote1
            newItm.ReceiptNote2 = WeighingDevice.ReceiptNote2
        End If
        StatWeighingMngr.ResetOpenWeighing()

        Return newItm
    End Function
#End Region

#Region "Increase/DecreaseWeight"

    Friend Sub IncreaseBrutto()
        Dim weight As Single
        ' If parsing fails, the weight counts as 0. For example, "100" becomes "193.87", but
        ' "1250kg" becomes "93.87". CStr formats the result in the current culture.
        Single.TryParse(WeightBrutto, weight)
        WeightBrutto = CStr(weight + IncreaseDecreaseWeightStep)
    End Sub

    Friend Sub DecreaseBrutto()
        Dim weight As Single
        Single.TryParse(WeightBrutto, weight)
        WeightBrutto = CStr(weight - IncreaseDecreaseWeightStep)
    End Sub

    Friend Sub IncreaseNetto()
        Dim weight As Single
        ' The netto adjustments also update WeightDifference. GetWeightDifference returns 0 while
        ' either value does not parse.
        Single.TryParse(WeightNetto, weight)
        WeightNetto = CStr(weight + IncreaseDecreaseWeightStep)
        WeightDifference = GetWeightDifference()
    End Sub

    Friend Sub DecreaseNetto()
        Dim weight As Single
        Single.TryParse(WeightNetto, weight)
        WeightNetto = CStr(weight - IncreaseDecreaseWeightStep)
        WeightDifference = GetWeightDifference()
    End Sub

    ''' <summary>
    ''' For example, brutto "12500" and netto "4300" give 8200. A value such as "12500kg" does not
    ''' parse, so the result is 0.
    ''' </summary>
    Private Function GetWeightDifference() As Single
        Dim brutto As Single
        Dim netto As Single
        If Single.TryParse(WeightBrutto, brutto) AndAlso Single.TryParse(WeightNetto, netto) Then
            Return brutto - netto
        End If
        Return 0
    End Function
#End Region

#Region "Groups"
    ''' <summary>
    ''' Builds one PreDefPartsGroup for each group name among the device's predefined parts. Entries
    ''' with a blank group name come first, then named groups in order of their lowest SortNbr.
    ''' </summary>
    Private Function GetGroups() As List(Of PreDefPartsGroup)
        Dim tmpList As New List(Of PreDefPartsGroup)

        Dim noGroupSorted = WeighingDevice.PreDefPartsWDs.Where(Function(itm) String.IsNullOrWhiteSpace(itm.PartGrpName)).
                                                          OrderBy(Function(itm) itm.SortNbr)

        ' Grouping by name keeps the first item of each name, in order of first appearance. That
        ' item supplies the group's name and picture. Each different blank value (Nothing, "",
        ' spaces) gives its own item here.
        Dim grouped As IEnumerable(Of PreDefPartsWD) =
            noGroupSorted.GroupBy(Function(itm) itm.PartGrpName, Function(itm) itm).Select(
                Function(itm) itm.First
                )

        Dim obj As IEnumerable(Of PreDefPartsWD) = WeighingDevice.PreDefPartsWDs.Where(
            Function(itm)
                Return Not String.IsNullOrWhiteSpace(itm.PartGrpName)
            End Function
            ).OrderBy(
            Function(itm)
                Return itm.SortNbr
            End Function).GroupBy(Function(itm)
                                      Return itm.PartGrpName
                                  End Function,
                                  Function(itm)
                                      Return itm
                                  End Function,
                                  Function(PartGrpName, e)
                                      Return New With {PartGrpName, Key .grp = e}
                                  End Function).Select(Function(itm)
                                                           Return itm.grp.First
                                                       End Function)

        ' Blank-named groups are added before named ones, which sets the tab order the groups
        ' appear in.
        Dim list As New List(Of PreDefPartsWD)
        list.AddRange(grouped)
        list.AddRange(obj)

        For Each itm In list
            Dim id = itm
            ' VB's = operator on strings treats Nothing and "" as equal, so both kinds of entry
            ' fall into the same blank group. Each group lists its parts ordered by SortNbr.
            Dim partsOfGroup = WeighingDevice.PreDefPartsWDs.Where(Function(part) part.PartGrpName = id.PartGrpName).OrderBy(Function(part) part.SortNbr)
            tmpList.Add(New PreDefPartsGroup(itm.PartGrpName, itm.PartGrpPic, New PreDefPartsWDs(StatWeighingMngr, partsOfGroup)))
        Next

        Return tmpList
    End Function

    Private Sub GoToMainTab()
        TabSelectedIndex = 0
    End Sub

#End Region

#Region "SelectPart"
    Private Sub GetSelectedPart()
        ' The Part2 of the selected entry becomes Part. With no selection, Part stays as it was.
        Dim selPart = WeighingDevice.PreDefPartsWDs.Where(Function(part) part.IsSelected).FirstOrDefault
        If selPart IsNot Nothing Then
            Me.Part = selPart.Part2
        End If
    End Sub

    ''' <summary>
    ''' Rounds up to the next multiple of roundval; 0 leaves the weight as it is. For example, 123
    ''' with 5 gives 125, and 117 with 10 gives 120. When roundval is 5 and the weight is a multiple
    ''' of 10, another 5 is added, so 120 gives 125.
    ''' </summary>
    Private Function RoundUpTo(weight As Single, roundval As Integer) As Single
        If roundval = 0 Then
            Return weight
        End If
        Dim res As Double = Math.Ceiling(weight / roundval) * roundval
        Dim difference As Single = weight Mod 10
        If difference = 0 AndAlso roundval = 5 Then
            res += 5
        End If
        Return CSng(res)
    End Function
#End Region

    ''' <summary>
    ''' True when anything is loaded, chosen or entered. A demo weight other than "0.00" counts, as
    ''' does manual mode, because it sets IsWeighingActive to False.
    ''' </summary>
    Private Function HasChanges() As Boolean
        If WeighingData IsNot Nothing Then
            Return True
        End If
        If (IsDemo AndAlso Not String.Equals(WeightBrutto, "0.00")) Then
            Return True
        End If
        If Address IsNot Nothing Then
            Return True
        End If
        If Contact IsNot Nothing Then
            Return True
        End If
        If Part IsNot Nothing Then
            Return True
        End If
        If IsWeighingActive = False Then
            Return True
        End If
        If SinglePaymentType <> PaymentMethod.None Then
            Return True
        End If
        Return False
    End Function

    ''' <summary>
    ''' Called while the window is closing. Yes runs Cancel, which clears the state and starts a new
    ''' read, and lets the window close. No is the default answer and sets e.Cancel, which keeps the
    ''' window open.
    ''' </summary>
    Friend Sub CloseFloorScale(e As CancelEventArgs)
        If Not HasChanges() Then
            Return
        End If

        Dim result As MessageBoxResult =
            MessageBox.Show(CashDeskStrings.MsgQstSaveFloorScaleChanges, CashDeskStrings.FloorScaleWindowTitle,
                            MessageBoxButton.YesNo, MessageBoxImage.Question, MessageBoxResult.No)

        Select Case result
            Case MessageBoxResult.Yes
                Cancel()
                Exit Select
            Case MessageBoxResult.No
                e.Cancel = True
        End Select
    End Sub

    Private Sub OpenInvoiceWindow(docHdr As DocHdr)
        WindowsManager.OpenWindow(Of InvoiceWindow)(New InvoiceViewModel(App) With {.SelDoc = docHdr}, False, "", Nothing, Nothing)
    End Sub

    ''' <summary>
    ''' True for blank text, text that does not parse as Single, or zero. A reading such as "1250kg"
    ''' therefore counts as zero here.
    ''' </summary>
    Private Function ZeroOrEmpty(str As String) As Boolean
        If String.IsNullOrWhiteSpace(str) Then
            Return True
        End If

        Dim zeroCheck As Single
        If Not Single.TryParse(str, zeroCheck) Then
            Return True
        End If

        If zeroCheck = 0 Then
            Return True
        End If

        Return False
    End Function

    ''' <summary>
    ''' An invoice needs an address, and every weighing needs a part. The first missing item is
    ''' reported and False is returned, which stops ParkWeight before anything is saved.
    ''' </summary>
    Private Function CheckForInfoDetails() As Boolean
        If PaymentType = PaymentMethod.Invoice AndAlso Address Is Nothing Then
            MessageBox.Show(CashDeskStrings.MsgTxtSelectAddress,
                            CashDeskStrings.FloorScaleWindowTitle, MessageBoxButton.OK, MessageBoxImage.Exclamation)
            Return False
        End If

        If Part Is Nothing Then
            MessageBox.Show(CashDeskStrings.MsgTxtSelectPart, CashDeskStrings.FloorScaleWindowTitle,
                            MessageBoxButton.OK, MessageBoxImage.Exclamation)
            Return False
        End If

        Return True
    End Function

    ''' <summary>
    ''' Clicking a selected entry deselects it. Otherwise any other selected entry is cleared first,
    ''' so at most one address is selected.
    ''' </summary>
    Friend Sub SelectAddressClick(preDefAdr As PreDefAddressWD)
        If WeighingDevice Is Nothing OrElse preDefAdr Is Nothing Then
            Return
        End If

        If preDefAdr.IsSelected Then
            preDefAdr.IsSelected = False
            Return
        End If

        Dim selAdr = WeighingDevice.PreDefAddressWDs.Where(Function(adr) adr.IsSelected).FirstOrDefault

        If selAdr IsNot Nothing Then
            selAdr.IsSelected = False
        End If

        preDefAdr.IsSelected = True
    End Sub

    Friend Sub SelectAddressDoubleClick(preDefAdr As PreDefAddressWD)
        ' A double-click takes the address over only when PaymentType is Invoice or
        ' StationaryWeighingData.
        If preDefAdr Is Nothing OrElse PaymentType = PaymentMethod.None OrElse PaymentType = PaymentMethod.Undefined OrElse PaymentType = PaymentMethod.Cash Then
            Return
        End If

        If preDefAdr.IsSelected = False Then
            SelectAddressClick(preDefAdr)
        End If

        TakeAddressOver()
    End Sub

    Friend Sub GetSelectedAddress()
        If WeighingDevice Is Nothing Then
            Return
        End If

        ' Only the first selected entry is used, and Address stays as it was if nothing is
        ' selected.
        Dim selAdr = WeighingDevice.PreDefAddressWDs.Where(Function(itm) itm.IsSelected).FirstOrDefault
        If selAdr IsNot Nothing Then
            Address = CType(selAdr.Address, Api.Address.Address)
        End If
    End Sub

    Friend Sub ResetPreDefAddressWDs()
        If WeighingDevice Is Nothing Then
            Return
        End If

        For Each itm In WeighingDevice.PreDefAddressWDs
            itm.IsSelected = False
        Next
    End Sub

    Friend Sub CheckPaymentMethod()
        ' PaymentType is None when there is no device, or when the device is neither cash-only nor
        ' invoice-only. Most commands are then disabled, so the user is told why.
        If PaymentType = PaymentMethod.None Then
            MessageBox.Show(CashDeskStrings.MsgNoPaymentType, CashDeskStrings.FloorScaleWindowTitle,
                            MessageBoxButton.OK, MessageBoxImage.Information)
        End If
    End Sub

    Private Sub CloseWeighning()
        If WeighingData Is Nothing Then
            Return
        End If

        UIServices.SetBusyState()

        ' If both paid-by flags are set, cash is handled and the invoice is skipped. If neither is
        ' set, nothing is created.
        If WeighingData.PaidbyCash Then
            CreateReceipt()
            Return
        End If

        If WeighingData.PaidbyInvoice Then
            CreateInvoice()
        End If
    End Sub

    Private Sub CreateInvoice()
        If WeighingData Is Nothing Then
            Return
        End If

        UIServices.SetBusyState()

        ' Collects every missing requirement (part, address, document parameters) into one
        ' message, separated by blank lines, and stops before the invoice is created.
        Dim msg As New StringBuilder
        If Part Is Nothing Then
            msg.Append(CashDeskStrings.MsgTxtSelectPart)
        End If
        If Address Is Nothing Then
            If msg.Length > 0 Then
                msg.AppendLine()
                msg.AppendLine()
            End If
            msg.Append(CashDeskStrings.MsgTxtSelectAddress)
        End If
        If WeighingDevice Is Nothing OrElse WeighingDevice.DocParamKey = Guid.Empty Then
            If msg.Length > 0 Then
                msg.AppendLine()
                msg.AppendLine()
            End If
            msg.Append(String.Format(CashDeskStrings.MsgTxtSelectDocParamForDevice, WeighingDevice))
        End If

        If msg.Length > 0 Then
            MessageBox.Show(msg.ToString, CashDeskStrings.FloorScaleWindowTitle, MessageBoxButton.OK, MessageBoxImage.Exclamation)
            Return
        End If

        ' The weighing slip is offered for printing before the invoice is built.
        If MessageBox.Show(CashDeskStrings.MsgQstPrintJournal, CashDeskStrings.FloorScaleWindowTitle,
                           MessageBoxButton.YesNo, MessageBoxImage.Information) = MessageBoxResult.Yes Then
            PrintWeighingData(WeighingData, True)
        End If

        Dim invoiceParam As DocParam = CType(WeighingDevice.DocParam, DocParam)
        Dim contactName As String = Nothing
        ' A contact name is passed only when the record's address has an invoice contact.
        If Not String.IsNullOrWhiteSpace(WeighingData.Address.InvContactFullName) Then
            contactName = WeighingData.Address.InvContactFullName
        End If

        Dim invoiceDoc As DocHdr = App.InvoiceManager.CreateInvoice(invoiceParam, Date.Now, 4, WeighingData.AdressIDKey, contactName, False)

        Dim partLine As DocDetail = invoiceDoc.DocDetails.AddNew
        partLine.DetailDate = Date.Now
        partLine.PartKey = WeighingData.PartsNbrKey
        partLine.PartName = WeighingData.Part.FullDescD
        ' The quantity is TarWeight2, the difference between the two gross weights from
        ' SaveWeightNetto.
        partLine.PartUnits = Convert.ToSingle(CDec(WeighingData.TarWeight2))

        ' Remarks become an extra text line with zero units.
        If Not String.IsNullOrWhiteSpace(WeighingData.Remarks) Then
            Dim remarkLine As DocDetail = invoiceDoc.DocDetails.AddNew
            remarkLine.LineType = LineType.Text
            remarkLine.DetailDate = Date.Now
            remarkLine.PartName = WeighingData.Remarks
            remarkLine.PartUnits = 0
        End If

        ' The document parameters and the device are saved only if creating the invoice changed
        ' the parameters.
        If invoiceParam.HasChanges Then
            invoiceParam.Save(False)
            WeighingDevice.Save(False)
        End If

        invoiceDoc.Save(False)

        If MessageBox.Show(CashDeskStrings.MsgQstOpenInvoiceWindow, CashDeskStrings.FloorScaleWindowTitle,
                           MessageBoxButton.YesNo, MessageBoxImage.Information) = MessageBoxResult.Yes Then
            OpenInvoiceWindow(invoiceDoc)
        End If
    End Sub

    Private Sub CreateReceipt()
        If WeighingData Is Nothing Then
            Return
        End If

        UIServices.SetBusyState()

        If MessageBox.Show(CashDeskStrings.MsgQstPrintJournal, CashDeskStrings.FloorScaleWindowTitle,
                           MessageBoxButton.YesNo, MessageBoxImage.Information) = MessageBoxResult.Yes Then
            PrintWeighingData(WeighingData, True)
        End If

        ' The receipt is not finished here. A new cash desk view model gets the part, address and
        ' cash device of this weighing, with TarWeight2 as the quantity and VAT included, and
        ' opens in its own window.
        Dim receiptVm As New CashDeskViewModel(App, True)
        receiptVm._partsListInternal.Add(Part)
        receiptVm.CanCreateReceipt = True
        receiptVm.CreateReceipt()
        If WeighingDevice IsNot Nothing Then
            receiptVm.CashDeviceKey = WeighingDevice.CashDeviceKey.GetValueOrDefault
        End If
        receiptVm.Address = WeighingData.Address
        receiptVm.IsVatIncluded = True

        Dim receiptDetail As New ReceiptDataDetails(CashDeskManager, receiptVm.ReceiptData) With {
            .Part = WeighingData.Part,
            .Partunits = WeighingData.TarWeight2
        }
        receiptDetail.CalculateHorizontal(receiptDetail, receiptVm.IsVatIncluded)
        receiptVm.RefreshSum()
        receiptVm.CashDeskWindow = WindowsManager.OpenWindow(Of CashDeskWindow)(receiptVm, False, "", Nothing, Nothing)
    End Sub

    ''' <summary>
    ''' False for blank text. A value that parses as 0, or does not parse at all (such as one ending
    ''' in "kg"), brings up a confirmation whose default is No. Any other value returns True.
    ''' </summary>
    Private Function CheckZeroWeight(weight As String) As Boolean
        If String.IsNullOrWhiteSpace(weight) Then
            Return False
        End If

        Dim parsedWeight As Single
        Single.TryParse(weight, parsedWeight)

        If parsedWeight = 0 Then
            If MessageBox.Show("Wollen Sie die Wägung mit einem Nettogewicht von 0 wirklich auslösen?", CashDeskStrings.FloorScaleWindowTitle,
                               MessageBoxButton.YesNo, MessageBoxImage.Question, MessageBoxResult.No) = MessageBoxResult.Yes Then
                Return True
            Else
                Return False
            End If
        End If

        Return True
    End Function
#End Region

#Region "Commands"
    ''' <summary>
    ''' These two backing fields are set once in the constructor and only read afterwards.
    ''' </summary>
    Private _DaysParameter As Integer
    Private _CashDevice As CashDevice
    Private _FixWeight As ICommand
    Public ReadOnly Property FixWeightCommand As ICommand
        Get
            If _FixWeight Is Nothing Then
                ' Enabled only when a payment type is settled, live reading is on, and
                ' WeightBrutto is neither empty, "0.00" nor "0".
                _FixWeight = New UMRelayCommand(Me.GetType().Name, AddressOf FixWeight,
                    Function()
                        If PaymentType = PaymentMethod.None Then
                            Return False
                        End If
                        If PaymentType = PaymentMethod.Undefined Then
                            Return False
                        End If
                        If IsManualMode Then
                            Return False
                        End If
                        If String.IsNullOrEmpty(WeightBrutto) Then
                            Return False
                        End If
                        If String.Equals(WeightBrutto, "0.00") Then
                            Return False
                        End If
                        If String.Equals(WeightBrutto, "0") Then
                            Return False
                        End If
                        Return True
                    End Function,
                    NameOf(FixWeightCommand))
            End If

            Return _FixWeight
        End Get
    End Property

    Private Sub FixWeight()
        ' In a second weighing, a net weight of zero must be confirmed first.
        If IsWeighingNetto AndAlso Not CheckZeroWeight(WeightNetto) Then
            Return
        End If

        ' The running read loop checks this flag after its current pass and ends. If the motion
        ' worker is already idle, the extra reading starts here; otherwise BgWorkerMotion_Complete
        ' starts it.
        IsWeightFixed = True

        If IsWeighingActive AndAlso Not bgWorkerMotion.IsBusy Then
            ' The steady read loop checks its exit condition after the body, and IsWeightFixed is
            ' already True, so it makes exactly one pass.
            RunBackgroundWorker(ReadSteadyWeightCommand)
        End If
    End Sub

    Private _ParkWeight As ICommand
    Public ReadOnly Property ParkWeightCommand As ICommand
        Get
            If _ParkWeight Is Nothing Then
                ' Needs a settled payment type and a gross weight. In manual mode any non-zero
                ' gross weight is enough. Otherwise the weight must have been taken, and with live
                ' reading off a net weight is needed too.
                _ParkWeight = New UMRelayCommand(Me.GetType().Name, AddressOf ParkWeight,
                    Function()
                        If PaymentType = PaymentMethod.None Then
                            Return False
                        End If
                        If PaymentType = PaymentMethod.Undefined Then
                            Return False
                        End If
                        If String.IsNullOrWhiteSpace(WeightBrutto) Then
                            Return False
                        End If
                        If IsManualMode Then
                            If ZeroOrEmpty(WeightBrutto) Then
                                Return False
                            End If
                        Else
                            If IsWeightFixed = False Then
                                Return False
                            Else
                                If IsWeighingActive = False AndAlso ZeroOrEmpty(WeightNetto) Then
                                    Return False
                                End If
                            End If
                        End If
                        Return True
                    End Function,
                    NameOf(ParkWeightCommand))
            End If
            Return _ParkWeight
        End Get
    End Property

    ''' <summary>
    ''' Manual mode saves both weighings at once. A first weighing is only stored. A second weighing
    ''' is completed and then billed through CloseWeighning. Every path ends by resetting for the
    ''' next vehicle.
    ''' </summary>
    Private Sub ParkWeight()
        UIServices.SetBusyState()

        If CheckForInfoDetails() = False Then
            Return
        End If

        If IsManualMode Then
            SaveWeight(1)
            SaveWeight(2)
            RestartWeighning()
        Else
            If Not IsWeighingNetto Then
                SaveWeight(1)
                RestartWeighning()
            Else
                If IsWeighingNetto Then
                    SaveWeight(2)
                    CloseWeighning()
                    RestartWeighning()
                End If
            End If
        End If
    End Sub

    Private _InvoiceMethod As ICommand
    Public ReadOnly Property InvoiceMethodCommand As ICommand
        Get
            If _InvoiceMethod Is Nothing Then
                ' Enabled only on an invoice-only device. While PaymentType is Undefined it is
                ' always enabled; Cash and StationaryWeighingData disable it. When Invoice is
                ' already chosen, it also needs a net weight in manual mode, or a taken weight and
                ' a loaded record in live mode.
                _InvoiceMethod = New UMRelayCommand(Me.GetType().Name,
                    Sub()
                        Me.SinglePaymentType = PaymentMethod.Invoice
                    End Sub,
                    Function()
                        If WeighingDevice Is Nothing Then
                            Return False
                        End If
                        If WeighingDevice.InvoiceOnly = False Then
                            Return False
                        End If
                        If PaymentType = PaymentMethod.Undefined Then
                            Return True
                        End If
                        If PaymentType = PaymentMethod.None Then
                            Return False
                        End If
                        If PaymentType = PaymentMethod.Cash Then
                            Return False
                        End If
                        If PaymentType = PaymentMethod.StationaryWeighingData Then
                            Return False
                        End If
                        If IsManualMode Then
                            If ZeroOrEmpty(WeightNetto) Then
                                Return False
                            End If
                        Else
                            If IsWeightFixed = False Then
                                Return False
                            Else
                                If WeighingData Is Nothing Then
                                    Return False
                                End If
                            End If
                        End If
                        Return True
                    End Function,
                    NameOf(InvoiceMethodCommand))
            End If

            Return _InvoiceMethod
        End Get
    End Property

    Private _CashMethod As ICommand
    Public ReadOnly Property CashMethodCommand As ICommand
        Get
            If _CashMethod Is Nothing Then
                ' Mirrors InvoiceMethodCommand for cash-only devices, with Invoice as the type
                ' that disables it.
                _CashMethod = New UMRelayCommand(Me.GetType().Name,
                    Sub()
                        Me.SinglePaymentType = PaymentMethod.Cash
                    End Sub,
                    Function()
                        If WeighingDevice Is Nothing Then
                            Return False
                        End If
                        If WeighingDevice.CashOnly = False Then
                            Return False
                        End If
                        If PaymentType = PaymentMethod.Undefined Then
                            Return True
                        End If
                        If PaymentType = PaymentMethod.None Then
                            Return False
                        End If
                        If PaymentType = PaymentMethod.Invoice Then
                            Return False
                        End If
                        If PaymentType = PaymentMethod.StationaryWeighingData Then
                            Return False
                        End If
                        If IsManualMode Then
                            If ZeroOrEmpty(WeightNetto) Then
                                Return False
                            End If
                        Else
                            If IsWeightFixed = False Then
                                Return False
                            Else
                                If WeighingData Is Nothing Then
                                    Return False
                                End If
                            End If
                        End If
                        Return True
                    End Function,
                    NameOf(CashMethodCommand))
            End If
            Return _CashMethod
        End Get
    End Property

    Private _SearchContact As ICommand
    Public ReadOnly Property SearchContactCommand As ICommand
        Get
            If _SearchContact Is Nothing Then
                _SearchContact = New UMRelayCommand(Me.GetType().Name, AddressOf SearchContact,
                    Function()
                        If PaymentType = PaymentMethod.None Then
                            Return False
                        End If
                        If PaymentType = PaymentMethod.Undefined Then
                            Return False
                        End If
                        If PaymentType = PaymentMethod.StationaryWeighingData Then
                            Return False
                        End If
                        Return True
                    End Function,
                    NameOf(SearchContactCommand))
            End If
            Return _SearchContact
        End Get
    End Property

    Private Sub SearchContact()
        ' Picks a contact from ContactsItemSource. Setting Contact also copies its address through
        ' the Contact handler.
        Dim wdw As New BrowserWindow With {
            .ItemsSource = ContactsItemSource
        }

        If wdw.ShowDialog = True Then
            Contact = CType(wdw.SelectedItem, Api.Address.Contact)
        End If
    End Sub

    Private _ClearContact As ICommand
    <DisplayName("Klare Kontakt")>
    Public ReadOnly Property ClearContactCommand As ICommand
        Get
            If _ClearContact Is Nothing Then
                _ClearContact = New UMRelayCommand(Me.GetType().Name, AddressOf ClearContact,
                    Function()
                        ' With cash payment it stays enabled even without a contact, because
                        ' ClearContact then clears CarLicenseID instead. During a second weighing
                        ' it is disabled.
                        If PaymentType <> PaymentMethod.Cash AndAlso Contact Is Nothing Then
                            Return False
                        End If
                        If PaymentType = PaymentMethod.StationaryWeighingData Then
                            Return False
                        End If
                        Return True
                    End Function,
                    NameOf(ClearContactCommand))
            End If
            Return _ClearContact
        End Get
    End Property

    Private Sub ClearContact()
        If PaymentType = PaymentMethod.Cash Then
            CarLicenseID = String.Empty
        Else
            Contact = Nothing
        End If
    End Sub

    Private _Cancel As ICommand
    Public ReadOnly Property CancelCommand As ICommand
        Get
            If _Cancel Is Nothing Then
                ' Needs a settled payment type and something for HasChanges to report.
                _Cancel = New UMRelayCommand(Me.GetType().Name, AddressOf Cancel,
                    Function()
                        If PaymentType = PaymentMethod.None Then
                            Return False
                        End If
                        If PaymentType = PaymentMethod.Undefined Then
                            Return False
                        End If
                        If HasChanges() Then
                            Return True
                        Else
                            Return False
                        End If
                    End Function,
                    NameOf(CancelCommand))
            End If
            Return _Cancel
        End Get
    End Property

    ''' <summary>
    ''' CleanAll may already start a reader through the manual-mode handler. If a worker is then
    ''' busy, this StartMotionWeighing only resets the flags and returns inside RunBackgroundWorker.
    ''' </summary>
    Private Sub Cancel()
        CleanAll()
        StartMotionWeighing()
    End Sub


    Private _Close As ICommand
    Public ReadOnly Property CloseCommand As ICommand
        Get
            If _Close Is Nothing Then
                ' The window comes in as the command parameter, and the predicate disables the
                ' command when the parameter is missing.
                _Close = New UMRelayCommand(Of Object)(Me.GetType().Name,
                    Sub(win As Object)
                        Call Me.Close(TryCast(win, Window))
                    End Sub,
                    Function(win As Object)
                        If win Is Nothing Then
                            Return False
                        End If
                        Return True
                    End Function,
                    NameOf(CloseCommand))
            End If
            Return _Close
        End Get
    End Property

    Private Sub Close(window As Window)
        If window IsNot Nothing Then
            window.Close()
        End If
    End Sub

    Private _DeleteOpenWeight As ICommand
    Public ReadOnly Property DeleteOpenWeightCommand As ICommand
        Get
            If _DeleteOpenWeight Is Nothing Then
                _DeleteOpenWeight = New UMRelayCommand(Of Object)(Me.GetType().Name,
                    Sub(itm As Object)
                        Call Me.DeleteOpenWeight(TryCast(itm, WeighingData))
                    End Sub,
                    Function(itm As Object)
                        If itm Is Nothing Then
                            Return False
                        End If
                        Return True
                    End Function,
                    NameOf(DeleteOpenWeightCommand))
            End If
            Return _DeleteOpenWeight
        End Get
    End Property

    Private Sub DeleteOpenWeight(weighingData As WeighingData)
        If weighingData Is Nothing Then
            Return
        End If

        ' DataUIHelper.DeleteWithMsg handles the deletion with its message. After it returns, the
        ' open weighings are reset and the finished list is raised again.
        DataUIHelper.DeleteWithMsg(weighingData, CashDeskStrings.FloorScaleWindowTitle)
        StatWeighingMngr.ResetOpenWeighing()
        OnPropertyChanged(NameOf(FinishedWeighingDatas))
    End Sub

    Private _CancelGetOpenWeight As ICommand
    <DisplayName("Abbrechen Offenes Gewicht erhalten")>
    Public ReadOnly Property CancelGetOpenWeightCommand As ICommand
        Get
            If _CancelGetOpenWeight Is Nothing Then
                _CancelGetOpenWeight = New UMRelayCommand(Me.GetType().Name, AddressOf CancelGetOpenWeight,
                    Function() True,
                    NameOf(CancelGetOpenWeightCommand))
            End If
            Return _CancelGetOpenWeight
        End Get
    End Property

    Private Sub CancelGetOpenWeight()
        TabSelectedIndex = 0
    End Sub

    Private _GetOpenWeight As ICommand
    <DisplayName("Offenes Gewicht übernehmen")>
    Public ReadOnly Property GetOpenWeightCommand As ICommand
        Get
            If _GetOpenWeight Is Nothing Then
                _GetOpenWeight = New UMRelayCommand(Of Object)(Me.GetType().Name,
                    Sub(itm As Object)
                        Call Me.GetOpenWeight(TryCast(itm, WeighingData))
                    End Sub,
                    Function(itm As Object)
                        If itm Is Nothing Then
                            Return False
                        End If
                        Return True
                    End Function,
                    NameOf(GetOpenWeightCommand))
            End If
            Return _GetOpenWeight
        End Get
    End Property

    Private Sub GetOpenWeight(itm As WeighingData)
        SelectOpenWeight(itm)
    End Sub

    Private _PrintWeighingData As ICommand
    Public ReadOnly Property PrintWeighingDataCommand As ICommand
        Get
            If _PrintWeighingData Is Nothing Then
                _PrintWeighingData = New UMRelayCommand(Of Object)(Me.GetType().Name,
                    Sub(weighingdata As Object)
                        Call Me.PrintWeighingData(TryCast(weighingdata, WeighingData), False)
                    End Sub,
                    Function(weighingdata As Object)
                        If weighingdata Is Nothing Then
                            Return False
                        End If
                        Return True
                    End Function,
                    NameOf(PrintWeighingDataCommand))
            End If
            Return _PrintWeighingData
        End Get
    End Property

    ''' <summary>
    ''' Each missing requirement (report file, printer setting, valid printer) shows a warning and
    ''' stops. With withPopUp, ShowPrintPopUp is on only during the print call and is switched off
    ''' again on error. The record key goes to the report as the parameter "fl_p_dockey".
    ''' </summary>
    Private Sub PrintWeighingData(weighingdata As WeighingData, Optional withPopUp As Boolean = False)

        If weighingdata Is Nothing OrElse WeighingDevice Is Nothing Then
            Return
        End If

        UIServices.SetBusyState()

        If System.IO.File.Exists(WeighingDevice.CrystalRecipeReport) = False Then
            MessageBox.Show(GlobalStrings.MsgTextReportFileNotFound, CashDeskStrings.FloorScaleWindowTitle,
                        MessageBoxButton.OK, MessageBoxImage.Warning)
            Return
        End If

        Dim printSettings = App.InvoiceManager.PrintDefsUsers.Find(WeighingDevice.DevicePrinterKey.GetValueOrDefault)
        If printSettings Is Nothing Then
            MessageBox.Show(CashDeskStrings.MsgTxtPrinterSettingNotFound, CashDeskStrings.FloorScaleWindowTitle,
                            MessageBoxButton.OK, MessageBoxImage.Warning)
            Return
        End If
        If printSettings.IsValid = False Then
            MessageBox.Show(CashDeskStrings.MsgTxtPrinterNotValid, CashDeskStrings.FloorScaleWindowTitle,
                            MessageBoxButton.OK, MessageBoxImage.Warning)
            Return
        End If

        Try
            If withPopUp Then
                ShowPrintPopUp = True
            End If

            CrRepHelpers.Print(App.ReportServer.Reports.FindbyPath(WeighingDevice.CrystalRecipeReport), printSettings,
                                    printSettings.FromPage, printSettings.ToPage, "fl_p_dockey", weighingdata.Key)

            If withPopUp Then
                ShowPrintPopUp = False
            End If
        Catch ex As Exception
            If withPopUp Then ShowPrintPopUp = False
            MessageBox.Show(ex.Message, "Print Weighing Slip", MessageBoxButton.OK)
        End Try
    End Sub

    Private _ResetReceiptNbr As ICommand
    <DisplayName("Gen-Nummer zurücksetzen")>
    Public ReadOnly Property ResetNbrGenCommand As ICommand Implements IViewModel.ResetNbrGenCommand
        Get
            If _ResetReceiptNbr Is Nothing Then
                _ResetReceiptNbr = New UMRelayCommand(Me.GetType().Name, AddressOf ResetReceiptNbr, Function() True, NameOf(ResetNbrGenCommand))
            End If

            Return _ResetReceiptNbr
        End Get
    End Property

    ''' <summary>
    ''' Works as a toggle. If generation is disabled, it is enabled again without asking. Otherwise,
    ''' after a Yes, generation is disabled and the current number goes back to the start number.
    ''' </summary>
    Private Sub ResetReceiptNbr()
        If WeighingDevice Is Nothing Then
            Return
        End If

        If IsNbrGenDisabled Then
            IsNbrGenDisabled = False
            Return
        End If

        Dim result As MessageBoxResult =
            MessageBox.Show(CashDeskStrings.MsgQstReallyResetReceipNbr, CashDeskStrings.FloorScaleWindowTitle,
                            MessageBoxButton.YesNo, MessageBoxImage.Question)

        If result = MessageBoxResult.Yes Then
            IsNbrGenDisabled = True
            WeighingDevice.WeighingNbrActual = WeighingDevice.WeighingNbrStart
            ' Saved at once, so the reset does not wait for the tab-switch save.
            WeighingDevice.Save(False)
        End If
    End Sub

    Private _SearchAddress As ICommand
    Public ReadOnly Property SearchAddressCommand As ICommand
        Get
            If _SearchAddress Is Nothing Then
                _SearchAddress = New UMRelayCommand(Me.GetType().Name, AddressOf SearchAddress,
                    Function()
                        If PaymentType = PaymentMethod.None Then
                            Return False
                        End If
                        If PaymentType = PaymentMethod.Undefined Then
                            Return False
                        End If
                        If PaymentType = PaymentMethod.StationaryWeighingData Then
                            Return False
                        End If
                        Return True
                    End Function,
                    NameOf(SearchAddressCommand))
            End If
            Return _SearchAddress
        End Get
    End Property

    Private Sub SearchAddress()
        Dim wdw As New BrowserWindow With {
            .ItemsSource = App.AddressManager.Addresses
        }

        If wdw.ShowDialog = True Then
            ' Setting Address clears Contact through the Address handler, and the view then
            ' returns to the main tab.
            Address = CType(wdw.SelectedItem, Api.Address.Address)
            GoToMainTab()
        End If
    End Sub

    Private _ClearAddress As ICommand
    <DisplayName("Klare Adresse")>
    Public ReadOnly Property ClearAddressCommand As ICommand
        Get
            If _ClearAddress Is Nothing Then
                _ClearAddress = New UMRelayCommand(Me.GetType().Name,
                    Sub()
                        ' The Address handler also clears Contact when the address is cleared.
                        Me.Address = Nothing
                    End Sub,
                    Function()
                        If Address Is Nothing Then
                            Return False
                        End If
                        If PaymentType = PaymentMethod.StationaryWeighingData Then
                            Return False
                        End If
                        Return True
                    End Function,
                    NameOf(ClearAddressCommand))
            End If
            Return _ClearAddress
        End Get
    End Property

    Private _AddressTabCancel As ICommand
    <DisplayName("Addressen Abbrechen")>
    Public ReadOnly Property AddressTabCancelCommand As ICommand
        Get
            If _AddressTabCancel Is Nothing Then
                _AddressTabCancel = New UMRelayCommand(Me.GetType().Name, AddressOf GoToMainTab, Function() True, NameOf(AddressTabCancelCommand))
            End If
            Return _AddressTabCancel
        End Get
    End Property

    Private _TakeAddressOver As ICommand
    <DisplayName("Adresse übernehmen")>
    Public ReadOnly Property TakeAddressOverCommand As ICommand
        Get
            If _TakeAddressOver Is Nothing Then
                _TakeAddressOver = New UMRelayCommand(Me.GetType().Name, AddressOf TakeAddressOver,
                    Function()
                        If PaymentType = PaymentMethod.None Then
                            Return False
                        End If
                        If PaymentType = PaymentMethod.Undefined Then
                            Return False
                        End If
                        Return True
                    End Function,
                    NameOf(TakeAddressOverCommand))
            End If
            Return _TakeAddressOver
        End Get
    End Property

    Private Sub TakeAddressOver()
        ' Copies the selected predefined address into Address and returns to the main tab.
        GetSelectedAddress()
        GoToMainTab()
    End Sub

    Private _SearchPart As ICommand
    Public ReadOnly Property SearchPartCommand As ICommand
        Get
            If _SearchPart Is Nothing Then
                _SearchPart = New UMRelayCommand(Me.GetType().Name, AddressOf SearchPart,
                    Function()
                        If PaymentType = PaymentMethod.None Then
                            Return False
                        End If
                        If PaymentType = PaymentMethod.Undefined Then
                            Return False
                        End If
                        If PaymentType = PaymentMethod.StationaryWeighingData Then
                            Return False
                        End If
                        Return True
                    End Function,
                    NameOf(SearchPartCommand))
            End If
            Return _SearchPart
        End Get
    End Property

    Private Sub SearchPart()
        ' BrowserPartsFiltered is Nothing when there is no device.
        Dim wdw As New BrowserWindow With {
            .ItemsSource = BrowserPartsFiltered
        }

        If wdw.ShowDialog = True Then
            Part = CType(wdw.SelectedItem, Api.Parts.Part)
            GoToMainTab()
        End If
    End Sub

    Private _ClearPart As ICommand
    <DisplayName("Klare Artikel")>
    Public ReadOnly Property ClearPartCommand As ICommand
        Get
            If _ClearPart Is Nothing Then
                _ClearPart = New UMRelayCommand(Me.GetType().Name,
                    Sub()
                        Me.Part = Nothing
                    End Sub,
                    Function()
                        If Part Is Nothing Then
                            Return False
                        End If
                        If PaymentType = PaymentMethod.StationaryWeighingData Then
                            Return False
                        End If
                        Return True
                    End Function,
                    NameOf(ClearPartCommand))
            End If
            Return _ClearPart
        End Get
    End Property

    Private _PartsOk As ICommand
    <DisplayName("Artikel übernehmen")>
    Public ReadOnly Property PartsOkCommand As ICommand
        Get
            If _PartsOk Is Nothing Then
                _PartsOk = New UMRelayCommand(Me.GetType().Name, AddressOf PartsOk,
                    Function()
                        If PaymentType = PaymentMethod.None Then
                            Return False
                        End If
                        If PaymentType = PaymentMethod.Undefined Then
                            Return False
                        End If
                        Return True
                    End Function,
                    NameOf(PartsOkCommand))
            End If
            Return _PartsOk
        End Get
    End Property

    Private Sub PartsOk()
        ' Copies the selected predefined part into Part and returns to the main tab.
        GetSelectedPart()
        GoToMainTab()
    End Sub

    Private _PartsCancel As ICommand
    <DisplayName("Artikel Abbrechen")>
    Public ReadOnly Property PartsCancelCommand As ICommand
        Get
            If _PartsCancel Is Nothing Then
                _PartsCancel = New UMRelayCommand(Me.GetType().Name, AddressOf GoToMainTab, Function() True, NameOf(PartsCancelCommand))
            End If
            Return _PartsCancel
        End Get
    End Property

    Private _SelectPicture As ICommand
    Public ReadOnly Property SelectPictureCommand As ICommand
        Get
            If _SelectPicture Is Nothing Then
                _SelectPicture = New UMRelayCommand(Of Object)(Me.GetType().Name,
                    Sub(itm As Object)
                        Call Me.SelectPicture(TryCast(itm, PreDefPartsWD))
                    End Sub,
                    Function(itm As Object)
                        ' SelectPicture throws on Nothing, so this predicate keeps the command
                        ' disabled without a PreDefPartsWD parameter.
                        If itm Is Nothing Then
                            Return False
                        End If
                        Return True
                    End Function,
                    NameOf(SelectPictureCommand))
            End If
            Return _SelectPicture
        End Get
    End Property

#End Region

#Region "BackgroundWorker"
    ''' <summary>
    ''' DoWork and completion handlers are added for each run and removed by the completion
    ''' handlers, so a run has exactly one DoWork subscription. The IsBusy checks stop a second
    ''' start, which would otherwise add the handlers twice.
    ''' </summary>
    Private Sub RunBackgroundWorker(arg As String)
        Try
            Select Case arg
                Case ReadWeightInMotionCommand
                    If bgWorkerMotion.IsBusy Then
                        Return
                    End If
                    AddHandler bgWorkerMotion.DoWork, AddressOf BgWorker_DoWork
                    AddHandler bgWorkerMotion.RunWorkerCompleted, AddressOf BgWorkerMotion_Complete
                    ' The command text reaches DoWork as e.Argument.
                    bgWorkerMotion.RunWorkerAsync(arg)
                Case ReadSteadyWeightCommand
                    If bgWorkerSteady.IsBusy Then
                        Return
                    End If
                    AddHandler bgWorkerSteady.DoWork, AddressOf BgWorker_DoWork
                    AddHandler bgWorkerSteady.RunWorkerCompleted, AddressOf BgWorkerSteady_Complete
                    bgWorkerSteady.RunWorkerAsync(arg)
            End Select

        Catch ex As Exception
            Log.Error("Error in RunBackgroundWorker.", ex)
            Throw New InvalidOperationException("Error trying run BackgroundWorker.", ex)
        End Try
    End Sub

    Private Sub BgWorker_DoWork(sender As Object, e As DoWorkEventArgs)
        ' Both workers share this handler; the argument decides which command is sent.
        ReadWeight(e)
    End Sub

    Private Sub BgWorkerMotion_Complete(sender As Object, e As RunWorkerCompletedEventArgs)
        ' The handlers are removed first, so the StartMotionWeighing or RunBackgroundWorker calls
        ' below can add them again.
        RemoveHandler bgWorkerMotion.DoWork, AddressOf BgWorker_DoWork
        RemoveHandler bgWorkerMotion.RunWorkerCompleted, AddressOf BgWorkerMotion_Complete
        If e.Error IsNot Nothing Then
            ' An exception in ReadWeight marks the scale as disconnected and in error.
            IsDeviceConnected = False
            IsErrorWithConnection = True
        End If
        ' When reading stopped because manual mode was switched on, the displayed weights are
        ' blanked, except the gross weight of a loaded record.
        If IsWeighingActive = False Then
            If WeighingData Is Nothing Then
                WeightBrutto = String.Empty
            End If
            WeightNetto = String.Empty
        End If
        If IsRestartNeeded Then
            ' The restart that RestartWeighning requested. StartMotionWeighing also clears
            ' IsWeightFixed, so the check below then starts no extra reading.
            StartMotionWeighing()
        End If
        If IsWeightFixed AndAlso IsWeighingActive Then
            ' The weight was taken while the motion loop was still running, so the extra reading
            ' that FixWeight could not start is started here.
            RunBackgroundWorker(ReadSteadyWeightCommand)
        End If
    End Sub

    Private Sub BgWorkerSteady_Complete(sender As Object, e As RunWorkerCompletedEventArgs)
        ' Only unhooks the handlers; nothing is done with the result.
        RemoveHandler bgWorkerSteady.DoWork, AddressOf BgWorker_DoWork
        RemoveHandler bgWorkerSteady.RunWorkerCompleted, AddressOf BgWorkerSteady_Complete
    End Sub

#End Region

#Region "Implement INotifyPropertyChanged"

    ''' <summary>
    ''' Runs the dependent work for a property before raising the event for it. Nested calls raise
    ''' their own events first, so listeners see derived properties change before the one that
    ''' caused them.
    ''' </summary>
    Protected Overridable Sub OnPropertyChanged(propertyName As String)
        Select Case propertyName
            Case NameOf(WeighingDeviceId)
                ' Clearing the cache makes the next WeighingDevice read look up the new ID.
                _weighingDevice = Nothing
                OnPropertyChanged(NameOf(WeighingDevice))
                OnPropertyChanged(NameOf(PaymentType))
                CheckPaymentMethod()
                ResetPreDefPartsGroups()
                ' WeighingDevice here is the newly looked-up device, and its ID becomes the
                ' remembered registry value.
                CashDeviceHelper.SaveIdToRegisrty(WeighingDevice.DeviceID, regValueName)
                ' Resets the form and restarts reading for the new device.
                RestartWeighning()
            Case NameOf(WeighingDevice)
                _title = Nothing
                OnPropertyChanged(NameOf(Title))
                OnPropertyChanged(NameOf(FinishedWeighingDatas))
            Case NameOf(IsDeviceConnected)
                _title = Nothing
                OnPropertyChanged(NameOf(Title))
            Case NameOf(Address)
                ' The loaded record follows the new address key. The contact is cleared unless the
                ' Contact handler is the one setting the address.
                If Address IsNot Nothing AndAlso WeighingData IsNot Nothing Then
                    WeighingData.AdressIDKey = Address.Key
                End If
                If changeContactInProgress Then
                    Exit Select
                End If

                Contact = Nothing
            Case NameOf(Part)
                If Part Is Nothing OrElse WeighingData Is Nothing Then
                    Exit Select
                End If

                ' A loaded record follows a newly chosen part. Clearing the part leaves the
                ' record's key unchanged.
                WeighingData.PartsNbrKey = Part.Key
            Case NameOf(Contact)
                ' The flag stays set while Address is assigned below, so the Address handler keeps
                ' this contact.
                changeContactInProgress = True

                If Contact IsNot Nothing AndAlso WeighingData IsNot Nothing Then
                    WeighingData.ContactIDKey = Contact.Key
                End If

                If Contact IsNot Nothing Then
                    Address = Contact.Adr

                End If

                changeContactInProgress = False
            Case NameOf(WeightBrutto)
                ' The difference is computed only from manual input, and only when both weights
                ' are present.
                If IsWeighingActive OrElse String.IsNullOrWhiteSpace(WeightBrutto) OrElse
                            String.IsNullOrWhiteSpace(WeightNetto) Then
                    Exit Select
                End If

                WeightDifference = GetWeightDifference()
            Case NameOf(WeightNetto)
                If Not IsWeighingActive AndAlso Not String.IsNullOrWhiteSpace(WeightBrutto) AndAlso Not String.IsNullOrWhiteSpace(WeightNetto) Then
                    WeightDifference = GetWeightDifference()
                End If
                ' IsWeighingNetto depends on WeightNetto, so its change is raised each time.
                OnPropertyChanged(NameOf(IsWeighingNetto))
            Case NameOf(TabSelectedIndex)
                ' Any pending device edits are saved on every tab switch. Tab 1 then clears
                ' address selections, tab 2 rebuilds the part groups, and tab 3 refreshes the
                ' finished list.
                If WeighingDevice IsNot Nothing AndAlso WeighingDevice.HasChanges Then
                    DataUIHelper.TrySave(WeighingDevice, CashDeskStrings.FloorScaleWindowTitle, True, False, False)
                End If
                Select Case TabSelectedIndex
                    Case 1
                        ResetPreDefAddressWDs()
                    Case 2
                        ResetPreDefPartsGroups()
                    Case 3
                        OnPropertyChanged(NameOf(FinishedWeighingDatas))
                End Select
            Case NameOf(DisplayAll)
                OnPropertyChanged(NameOf(FinishedWeighingDatas))
            ' Manual mode stops live reading. Brutto is kept when a record is loaded, as the
            ' plain number that manual input uses (without the live "kg"); netto is always
            ' reset.
            Case NameOf(IsManualMode)
                IsWeighingActive = Not IsManualMode
                If WeighingData Is Nothing Then
                    WeightBrutto = "0.00"
                ElseIf IsManualMode Then
                    WeightBrutto = WeighingData.GrossWeight1.ToString
                End If
                WeightNetto = "0.00"
                ' When RestartWeighning is running, it starts the reader itself, so no start
                ' happens here.
                If Not IsManualMode AndAlso Not IsRestartNeeded Then
                    StartMotionWeighing()
                End If
            Case NameOf(SinglePaymentType)
                OnPropertyChanged(NameOf(PaymentType))
            Case NameOf(IsSecondWeighing)
                OnPropertyChanged(NameOf(IsWeighingNetto))
                OnPropertyChanged(NameOf(PaymentType))
        End Select

        RaiseEvent PropertyChanged(Me, New PropertyChangedEventArgs(propertyName))
    End Sub

    Public Event PropertyChanged As PropertyChangedEventHandler Implements INotifyPropertyChanged.PropertyChanged
#End Region

#Region "Implement INotifyPropertyChanging"

    ''' <summary>
    ''' Hooked through WithEvents to whichever device _weighingDevice currently holds. When the
    ''' device's cash device is about to change, the PC name is moved with CashDeviceHelper; if that
    ''' fails, newCashDeviceId is set back to the current CashDeviceId. The event is then forwarded
    ''' under the same name.
    ''' </summary>
    Private Sub _weighingDevice_PropertyChanging(sender As Object, e As PropertyChangingEventArgs) Handles _weighingDevice.PropertyChanging
        Select Case e.PropertyName
            Case NameOf(WeighingDevice.CashDeviceId)
                If Not CashDeviceHelper.UpdateCashDevicePcName(CashDeskManager.CashDevices.Find(_weighingDevice.newCashDeviceId), _weighingDevice.oldCashDevice) Then
                    _weighingDevice.newCashDeviceId = _weighingDevice.CashDeviceId
                End If
            Case NameOf(WeighingDevice.CashOnly), NameOf(WeighingDevice.InvoiceOnly)
                OnPropertyChanged(NameOf(PaymentType))
        End Select

        RaiseEvent PropertyChanging(Me, New PropertyChangingEventArgs(e.PropertyName))
    End Sub

    Public Event PropertyChanging As PropertyChangingEventHandler Implements INotifyPropertyChanging.PropertyChanging
#End Region

#Region "Implements IViewModel"

    ''' <summary>
    ''' Clears every part selection and drops the cached groups. Raising PreDefPartsGroups makes
    ''' bound views read the getter, which rebuilds the groups.
    ''' </summary>
    Friend Sub ResetPreDefPartsGroups() Implements IViewModel.ResetPreDefPartsGroups
        If WeighingDevice Is Nothing Then
            Return
        End If

        For Each itm In WeighingDevice.PreDefPartsWDs
            itm.IsSelected = False
        Next

        _preDefPartsGroups = Nothing
        OnPropertyChanged(NameOf(PreDefPartsGroups))
    End Sub

    Private Sub SetSortNbr(obj As Object) Implements IViewModel.SetSortNbr
        Dim selItm As PreDefPartsWD = TryCast(obj, PreDefPartsWD)
        ' Only new entries get a sort number: the next one for this device, so new parts go to the
        ' end.
        If selItm Is Nothing OrElse selItm.IsNew = False Then
            Return
        End If
        selItm.SortNbr = StatWeighingMngr.PreDefPartsWDs.GetNextSortNbr(WeighingDeviceId)
    End Sub

    Private Function CheckPreDefPart() As Boolean Implements IViewModel.CheckPreDefPart
        If WeighingDevice Is Nothing Then
            Return False
        End If

        ' Returns True when the entries have no errors. Otherwise, only an entry whose part has a
        ' price of zero blocks, with a message; errors of any other kind still return True.
        If WeighingDevice.PreDefPartsWDs.HasErrors = False Then
            Return True
        End If

        Dim invalidItm = WeighingDevice.PreDefPartsWDs.Where(Function(itm) itm.Part2 IsNot Nothing AndAlso itm.Part2.EndPriceExcl = 0).FirstOrDefault

        If invalidItm Is Nothing Then
            Return True
        End If

        MessageBox.Show(String.Format(CashDeskStrings.MsgTxtPartPriceNotDefined, invalidItm.Part2.PartToString), CashDeskStrings.FloorScaleWindowTitle, MessageBoxButton.OK, MessageBoxImage.Exclamation)
        Return False
    End Function

    Friend Sub SelectGroup(toSelect As PreDefPartsGroup) Implements IViewModel.SelectGroup
        ' Leaves only toSelect selected.
        For Each itm In PreDefPartsGroups
            If itm IsNot Nothing Then
                itm.IsSelected = False
            End If
        Next

        toSelect.IsSelected = True
    End Sub

    Public Sub SelectPart(obj As Object) Implements IViewModel.SelectPart
        If obj Is Nothing Then
            Return
        End If

        Dim toSelect As PreDefPartsWD = TryCast(obj, PreDefPartsWD)
        If toSelect Is Nothing Then
            Return
        End If

        ' Clicking a selected part deselects it. Otherwise the other selection is cleared first,
        ' so at most one part is selected.
        If toSelect.IsSelected Then
            toSelect.IsSelected = False
            Return
        End If

        Dim selItm = WeighingDevice.PreDefPartsWDs.Where(Function(part As PreDefPartsWD)
                                                             Return part.IsSelected
                                                         End Function).FirstOrDefault

        If selItm IsNot Nothing Then
            selItm.IsSelected = False
        End If

        toSelect.IsSelected = True
    End Sub

    Private Sub SelectPartDoubleClick(obj As Object) Implements IViewModel.SelectPartDoubleClick
        If obj Is Nothing OrElse PaymentType = PaymentMethod.None OrElse PaymentType = PaymentMethod.Undefined Then
            Return
        End If

        Dim toSelect As PreDefPartsWD = TryCast(obj, PreDefPartsWD)
        If toSelect Is Nothing Then
            Return
        End If

        ' A double-click selects the part if needed and then takes it over through PartsOk, like
        ' the OK button.
        If toSelect.IsSelected = False Then
            SelectPart(toSelect)
        End If

        PartsOk()
    End Sub

#End Region

#Region "ContextMenu"
    Public Sub SelectPicture(selectedPart As PreDefPartsWD)
        If selectedPart Is Nothing Then
            Throw New ArgumentNullException(NameOf(selectedPart))
        End If

        Dim openFileDialog As New Microsoft.Win32.OpenFileDialog()
        openFileDialog.Filter = "Image Files (*.png)|*.png"
        openFileDialog.FilterIndex = 1

        ' Opens in the last used image folder if it still exists, otherwise in the user's
        ' documents folder.
        If String.IsNullOrWhiteSpace(My.Settings.LastImgPath) OrElse IO.Directory.Exists(My.Settings.LastImgPath) = False Then
            openFileDialog.InitialDirectory = Environment.GetFolderPath(Environment.SpecialFolder.Personal)
        Else
            openFileDialog.InitialDirectory = My.Settings.LastImgPath
        End If

        If openFileDialog.ShowDialog() = True Then
            My.Settings.LastImgPath = IO.Path.GetDirectoryName(openFileDialog.FileName)
            Dim pic As Byte() = IO.File.ReadAllBytes(openFileDialog.FileName)

            ' The picture is stored on every entry of the group, because GetGroups takes a group's
            ' picture from its first entry.
            For Each itm In StatWeighingMngr.PreDefPartsWDs.FindAllInGroup(selectedPart.PartGrpName)
                itm.PartGrpPic = pic
            Next
        End If
    End Sub
#End Region

End Class
