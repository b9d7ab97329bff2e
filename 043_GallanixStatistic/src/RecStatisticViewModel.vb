' Holds the state of one rating session for the device record assigned to this machine. The
' constructor finds that record, or asks the user to pick one and stamps it with the machine name,
' then sets the end popup timer from its settings. The view stores the chosen smiley here. Running
' SelectDefAddressCommand with an address key writes a new statistic record and sets IsFinished,
' which the view uses to stop or reset its timers. Changes to the device's popup time are passed
' on to the timer through the dispatcher.
Imports System.ComponentModel
Imports System.Timers
Imports System.Windows.Input
Imports Api
Imports Api.Statistic
Imports Ixtelix.Data
Imports Ixtelix.Data.Core
Imports Ixtelix.Windows.Controls.Core
Imports Ixtelix.Windows.Tools
Imports UI.Common
Public Class RecStatisticViewModel
    Implements INotifyPropertyChanged

    Friend RecyclingStatistic As Api.Statistic.RecyclingStatistic
    ''' <summary>
    ''' Set when no device was found or chosen; the constructor then skips timer setup, and
    ''' RecStatisticDevice stays Nothing because the key is empty.
    ''' </summary>
    Friend CancelLoad As Boolean
    Friend Restart As Boolean
    Private _isFinished As Boolean
    ''' <summary>
    ''' WithEvents lets _recStatisticDevice_PropertyChanged follow the device record once the
    ''' property getter has loaded it.
    ''' </summary>
    Private WithEvents _recStatisticDevice As RecStatisticDevice
    Private _manager As StatisticManager
    Private _addressKey As Guid
    Private _selectedSmiley As Smiley
    Private _app As Api.Application
    Public FinishedTimer As New Timers.Timer

    Public Sub New(ByVal manager As StatisticManager)

        If manager Is Nothing Then

            Throw New ArgumentNullException(NameOf(manager))

        End If

        _manager = manager

        _app = MainApp.Instance.Application

        GetRecDevice()

        If Not CancelLoad Then

            ' TimerPopUpEnd is in seconds, so 5 gives 5000 ms. When it is 0 or empty, the timer
            ' keeps the System.Timers default interval of 100 ms.
            If RecStatisticDevice.TimerPopUpEnd <> 0 Then
                FinishedTimer.Interval = RecStatisticDevice.TimerPopUpEnd.GetValueOrDefault() * 1000
            End If

            ' Fires once per Start, so each opening of the end popup resets the screen a single
            ' time.
            FinishedTimer.AutoReset = False

        End If

    End Sub

#Region "Properties"

    Public ReadOnly Property RecStatManager As StatisticManager
        Get
            Return _manager
        End Get
    End Property

    Public ReadOnly Property App As Api.Application
        Get
            Return _app
        End Get
    End Property

    Public ReadOnly Property RecStatisticDevice As RecStatisticDevice
        Get
            ' Loads the record lazily from the manager by key and caches it; with an empty key the
            ' result is Nothing.
            If _recStatisticDevice Is Nothing _
              AndAlso RecStatisticDeviceKey <> Guid.Empty Then

                _recStatisticDevice = RecStatManager.RecStatisticDevices.ItemByPk(RecStatisticDeviceKey)

            End If

            Return _recStatisticDevice

        End Get

    End Property

    Public Property IsFinished As Boolean
        Get
            Return _isFinished
        End Get
        Set(value As Boolean)

            If _isFinished <> value Then
                _isFinished = value

                OnPropertyChanged("IsFinished")

            End If

        End Set
    End Property

    Private Property AddressKey As Guid
        Get
            Return _addressKey
        End Get
        Set(value As Guid)

            _addressKey = value

        End Set
    End Property

    ''' <summary>
    ''' The number stored in the statistic record: -1 means no smiley was chosen, otherwise it is
    ''' the smiley's SmileyFace value.
    ''' </summary>
    Public ReadOnly Property SmileyNum As Integer
        Get
            If SelectedSmiley Is Nothing Then
                Return -1

            Else
                Return SelectedSmiley.SmileyFace
            End If

        End Get
    End Property

    Public Property SelectedSmiley As Smiley
        Get
            Return _selectedSmiley
        End Get
        Set(value As Smiley)

            ' Unlike IsFinished, this raises no change notification; the value is only read when a
            ' record is saved.
            If Not Equals(_selectedSmiley, value) Then
                _selectedSmiley = value

            End If

        End Set
    End Property

#End Region

    ''' <summary>
    ''' A record already found for this device wins, and the user is asked to choose only when none
    ''' is found.
    ''' </summary>
    Private Sub GetRecDevice()

        Dim recId As Guid = Guid.Empty

        Dim recDevice As RecStatisticDevice = RecStatManager.RecStatisticDevices.FindOnCurrentDevice()

        If recDevice IsNot Nothing Then

            recId = recDevice.Key

        End If

        If recId <> Guid.Empty Then

            RecStatisticDeviceKey = recId

        Else

            recId = SelectRecStatDevice(App)

            If recId <> Guid.Empty Then

                RecStatisticDeviceKey = recId

                ' Stamping the machine name on the chosen record and saving it persists the choice
                ' of device.
                RecStatisticDevice.UsedOnDevice = Environment.MachineName
                RecStatisticDevice.Save(False)

            Else

                CancelLoad = True

            End If

        End If

    End Sub

    Private Function SelectRecStatDevice(ByVal apiApp As Api.Application) As Guid

        Dim retval As Guid

        Dim dg As New SelectObjectWindow() With {
                .Title = "RecyclingDevice",
                .Description = "Gerät auswählen",
                .ItemsSource = apiApp.StatisticManager.RecStatisticDevices,
                .SelectedValuePath = "Key"
            }

        dg.ShowDialog()

        If dg.SelectedItem Is Nothing Then
            ' Nothing assigned to a Guid gives Guid.Empty, which GetRecDevice treats as no choice.
            retval = Nothing
        Else
            retval = CType(dg.SelectedItem, RecStatisticDevice).Key
        End If

        Return retval

    End Function

    Private Sub Finished()

        If RecStatisticDevice IsNot Nothing Then

            ' Each finished rating adds one new child record to the device, and that record is
            ' saved before IsFinished is set.
            Dim rcyclingStat As RecyclingStatistic = RecStatisticDevice.RecyclingStatistics.AddNew()
            'fill the new record
            rcyclingStat.RecStatisticDeviceKey = RecStatisticDevice.Key
            rcyclingStat.JournalDate = DateTime.Now
            rcyclingStat.AdressKey = AddressKey
            rcyclingStat.Smiley = SmileyNum
            rcyclingStat.Notes = RecStatisticDevice.DevNotes
            rcyclingStat.Save(False)

            IsFinished = True

        End If

    End Sub

    Private _SelectDefAddress As ICommand
    Public ReadOnly Property SelectDefAddressCommand() As ICommand
        Get
            If _SelectDefAddress Is Nothing Then

                ' The command parameter must be a boxed Guid address key, and the command can
                ' always execute.
                _SelectDefAddress = New RelayCommand(Of Object)(Sub(itm) SelectDefAddress(CType(itm, Guid)), Function(itm) True)

            End If

            Return _SelectDefAddress
        End Get
    End Property

    Public Property RecStatisticDeviceKey As Guid

    Private Sub SelectDefAddress(adrId As Guid)

        ' The order matters because Finished reads AddressKey when it fills the record.
        AddressKey = adrId

        Finished()

    End Sub

#Region "INotifyPropertyChanged"

    Protected Overridable Overloads Sub OnPropertyChanged(ByVal propertyName As String)

        ' OnPropertyChanged logic
        RaiseEvent PropertyChanged(Me, New PropertyChangedEventArgs(propertyName))

    End Sub

    Public Event PropertyChanged As PropertyChangedEventHandler Implements INotifyPropertyChanged.PropertyChanged

    Private Sub _recStatisticDevice_PropertyChanged(sender As Object, e As PropertyChangedEventArgs) Handles _recStatisticDevice.PropertyChanged

        ' The interval update runs through the dispatcher helper. A TimerPopUpEnd of 0 sets 1000
        ' ms, so the finished timer still fires after one second, and a value of 8 gives 8000 ms.
        Ixtelix.Core.WpfRaiseEventHelper.SafeRaiseEventOnDispatcher(Sub()

                                                                     If e.PropertyName = NameOf(RecStatisticDevice.TimerPopUpEnd) Then

                                                                         If RecStatisticDevice.TimerPopUpEnd = 0 Then
                                                                             'no countdown
                                                                             FinishedTimer.Interval = 1000

                                                                         Else
                                                                             FinishedTimer.Interval = RecStatisticDevice.TimerPopUpEnd.GetValueOrDefault() * 1000

                                                                         End If

                                                                     End If

                                                                 End Sub)


    End Sub

#End Region

End Class
