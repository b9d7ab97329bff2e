' Builds up to ten quick-pick buttons for a cash desk weighing screen and places them in two stack
' panels, five per row. The buttons show either the weighing device's predefined addresses or the
' parts of the unnamed part group. Which kind is shown follows the PaymentType of the wrapped
' FloorScaleViewModel: its PropertyChanged event re-selects CurrentButtonsType, and each change of
' that property rebuilds the panels through OnPropertyChanged. The button commands write the
' chosen address or part back to the floor scale view model, and their CanExecute checks disable
' them for payment types that do not use them.
Option Strict On
Option Explicit On

Imports System.ComponentModel
Imports System.Windows.Controls
Imports System.Windows.Input
Imports Api.CashDesk
Imports Api.Invoice
Imports Api.StationaryWeighing
Imports Ixtelix.UserManagement.Api


Public Class CustomBtnsViewModel
    Implements INotifyPropertyChanged

    ''' <summary>Initializes a new instance of the <see cref="CustomBtnsViewModel"/> class.
    ''' </summary>
    ''' <param name="floorScaleViewModel">The manager.</param>
    ''' <exception cref="System.ArgumentNullException">mngr</exception>
    Public Sub New(floorScaleViewModel As FloorScaleViewModel)
        If floorScaleViewModel Is Nothing Then Throw New ArgumentNullException("mngr")

        Me._floorScaleViewModel = floorScaleViewModel
        ' Setting Part here goes through OnPropertyChanged, but PlaceButtons returns at once
        ' because the row panels are not assigned yet. For any other payment type, the enum's
        ' default value is kept until PaymentType changes.
        If floorScaleViewModel.PaymentType = PaymentMethod.Prepayment_Only Then
            CurrentButtonsType = ButtonsType.Part
        End If
    End Sub

    ''' <summary>
    ''' WithEvents is required so the Handles clause on _floorScaleViewModel_PropertyChanged
    ''' receives the view model's PropertyChanged events.
    ''' </summary>
    Dim WithEvents _floorScaleViewModel As FloorScaleViewModel

    Public ReadOnly Property FloorScaleViewModel() As FloorScaleViewModel
        Get
            Return _floorScaleViewModel
        End Get
    End Property

    ''' <summary>
    ''' Can be Nothing when the floor scale view model has no weighing device, and CreateAddressBtns
    ''' checks for that.
    ''' </summary>
    Friend ReadOnly Property WeighingDevice As WeighingDevice
        Get
            Return FloorScaleViewModel?.WeighingDevice
        End Get
    End Property

    ''' <summary>
    ''' Both row panels are assigned from outside; PlaceButtons does nothing until both are set.
    ''' </summary>
    Friend Property FirstRowBtnsHolder As StackPanel
    Friend Property SecondRowBtnsHolder As StackPanel

    Private _buttonsType As ButtonsType
    Public Property CurrentButtonsType() As ButtonsType
        Get
            Return _buttonsType
        End Get
        Set(ByVal value As ButtonsType)
            ' The equality guard skips the notification, and so the rebuild of both panels, when
            ' the same kind is assigned again.
            If _buttonsType <> value Then
                _buttonsType = value
                OnPropertyChanged("CurrentButtonsType")
            End If
        End Set
    End Property

    Private Function CreateAddressBtns() As List(Of Button)

        ' Returns Nothing rather than an empty list; PlaceButtons has already cleared the rows, so
        ' the panels stay empty.
        If WeighingDevice Is Nothing Then Return Nothing

        Dim addressBtns As New List(Of Button)

        ' Take(10) caps the list at two rows of five. Each address is both the DataContext and the
        ' CommandParameter, so AddressClickCommand receives the address object itself.
        For Each preDefAddress In WeighingDevice.PreDefAddressWDs.Select(Function(adr) adr).Take(10)

            Dim thisBtn As New Button With {.DataContext = preDefAddress,
                                            .Content = preDefAddress.DefButCustName,
                                            .Command = AddressClickCommand,
                                            .CommandParameter = preDefAddress}
            addressBtns.Add(thisBtn)
        Next

        Return addressBtns
    End Function

    Private Function CreatePartsBtns() As List(Of Button)
        If Me.FloorScaleViewModel Is Nothing Then Return Nothing

        ' The default group is the first one whose GroupName is null, empty or whitespace. Parts
        ' in named groups never become buttons here.
        Dim defPartGroup = Me.FloorScaleViewModel.PreDefPartsGroups.Where(Function(itm) String.IsNullOrWhiteSpace(itm.GroupName)).FirstOrDefault

        If defPartGroup Is Nothing Then Return Nothing
        Dim partBtns As New List(Of Button)

        ' Items are taken as Object and labelled with ToString. PartClick receives them through
        ' TryCast to PreDefPartsWD, so an item of another type does nothing when clicked.
        For Each defPart In defPartGroup.PreDefPartsList.Cast(Of Object)().Take(10)

            Dim thisBtn As New Button With {.DataContext = defPart,
                                            .Content = defPart.ToString(),
                                            .Command = PartClickCommand,
                                            .CommandParameter = defPart}
            partBtns.Add(thisBtn)

        Next

        Return partBtns

    End Function

    ''' <summary>
    ''' Any ButtonsType other than Address or Part produces no buttons.
    ''' </summary>
    Private Function GetButtonsList() As List(Of Button)
        Select Case CurrentButtonsType
            Case ButtonsType.Address
                Return CreateAddressBtns()
            Case ButtonsType.Part
                Return CreatePartsBtns()
        End Select

        Return Nothing
    End Function

    ''' <summary>
    ''' Rebuilds both rows from scratch. Example: eight buttons put indices 0 to 4 in the first row
    ''' and 5 to 7 in the second. Because of the Take(10) caps, the second row never gets more than
    ''' five.
    ''' </summary>
    Friend Sub PlaceButtons()
        If FirstRowBtnsHolder Is Nothing OrElse SecondRowBtnsHolder Is Nothing Then Return

        ' The rows are cleared before the list is built, so old buttons disappear even when no new
        ' list comes back.
        FirstRowBtnsHolder.Children.Clear()
        SecondRowBtnsHolder.Children.Clear()

        Dim allBtns = GetButtonsList()
        If allBtns Is Nothing Then Return

        'place buttons
        Dim counter As Integer = 0
        For Each btn In allBtns
            If counter < 5 Then
                FirstRowBtnsHolder.Children.Add(btn)
            Else
                SecondRowBtnsHolder.Children.Add(btn)
            End If
            counter += 1
        Next
    End Sub


    ''' <summary>
    ''' Only PaymentType changes are handled. Prepayment_Only selects parts and every other value
    ''' selects addresses; unlike the constructor, this also sets Address explicitly.
    ''' </summary>
    Private Sub _floorScaleViewModel_PropertyChanged(sender As Object, e As PropertyChangedEventArgs) Handles _floorScaleViewModel.PropertyChanged
        Select Case e.PropertyName
            Case NameOf(_floorScaleViewModel.PaymentType)
                If FloorScaleViewModel.PaymentType = PaymentMethod.Prepayment_Only Then
                    CurrentButtonsType = ButtonsType.Part
                Else
                    CurrentButtonsType = ButtonsType.Address
                End If
        End Select

    End Sub

    Private _SetButtonsType As ICommand
    Public ReadOnly Property SetButtonsTypeCommand() As ICommand
        Get
            ' The command is created once and cached. The parameter is parsed by enum name, for
            ' example "Part" becomes ButtonsType.Part, and Enum.Parse throws for a name that is
            ' not in ButtonsType. CanExecute ignores the parameter and is False for four payment
            ' types, including Prepayment_Only, where the buttons stay on parts.
            If _SetButtonsType Is Nothing Then _SetButtonsType = New UMRelayCommand(Of Object)(Me.GetType().Name,
                                                                                           Sub(obj)
                                                                                               Dim buttonType = CType(System.Enum.Parse(GetType(ButtonsType), obj.ToString()), ButtonsType)
                                                                                               CurrentButtonsType = buttonType
                                                                                           End Sub,
                                                                                           Function()
                                                                                               If FloorScaleViewModel.PaymentType = PaymentMethod.Wiegen_Und_F_hrschein Then Return False
                                                                                               If FloorScaleViewModel.PaymentType = PaymentMethod.F_hrschein_Verwenden Then Return False
                                                                                               If FloorScaleViewModel.PaymentType = PaymentMethod.NoPayment Then Return False
                                                                                               If FloorScaleViewModel.PaymentType = PaymentMethod.Prepayment_Only Then Return False
                                                                                               Return True
                                                                                           End Function, NameOf(SetButtonsTypeCommand))
            Return _SetButtonsType
        End Get
    End Property

    Private _ShowMoreButtons As ICommand
    Public ReadOnly Property ShowMoreButtonsCommand() As ICommand
        Get
            ' Enabled for every payment type except the three listed; Prepayment_Only is allowed
            ' here, unlike in SetButtonsTypeCommand.
            If _ShowMoreButtons Is Nothing Then _ShowMoreButtons = New UMRelayCommand(Me.GetType().Name,
                                                                                           Sub() ShowMoreButtons(),
                                                                                           Function()
                                                                                               If Me.FloorScaleViewModel.PaymentType = PaymentMethod.Wiegen_Und_F_hrschein Then Return False
                                                                                               If Me.FloorScaleViewModel.PaymentType = PaymentMethod.F_hrschein_Verwenden Then Return False
                                                                                               If Me.FloorScaleViewModel.PaymentType = PaymentMethod.NoPayment Then Return False
                                                                                               Return True
                                                                                           End Function, NameOf(ShowMoreButtonsCommand))
            Return _ShowMoreButtons
        End Get
    End Property

    ''' <summary>
    ''' Selects the host tab that matches the current button kind: 1 for addresses, 2 for parts.
    ''' Other kinds leave TabSelectedIndex unchanged.
    ''' </summary>
    Private Sub ShowMoreButtons()
        If FloorScaleViewModel Is Nothing Then Return

        Select Case CurrentButtonsType
            Case ButtonsType.Address
                FloorScaleViewModel.TabSelectedIndex = 1
            Case ButtonsType.Part
                FloorScaleViewModel.TabSelectedIndex = 2
        End Select
    End Sub


    Private _AddressClick As ICommand
    Public ReadOnly Property AddressClickCommand() As ICommand
        Get
            ' A parameter that is not a PreDefAddressWD becomes Nothing and is ignored by
            ' AddressClick. CanExecute blocks the same four payment types as
            ' SetButtonsTypeCommand.
            If _AddressClick Is Nothing Then _AddressClick = New UMRelayCommand(Of Object)(Me.GetType().Name,
                                                                                           Sub(obj) AddressClick(TryCast(obj, PreDefAddressWD)),
                                                                                           Function()
                                                                                               If Me.FloorScaleViewModel.PaymentType = PaymentMethod.NoPayment Then Return False
                                                                                               If Me.FloorScaleViewModel.PaymentType = PaymentMethod.F_hrschein_Verwenden Then Return False
                                                                                               If Me.FloorScaleViewModel.PaymentType = PaymentMethod.Prepayment_Only Then Return False
                                                                                               If Me.FloorScaleViewModel.PaymentType = PaymentMethod.Wiegen_Und_F_hrschein Then Return False
                                                                                               Return True
                                                                                           End Function, NameOf(AddressClickCommand))
            Return _AddressClick
        End Get
    End Property

    ''' <summary>
    ''' Sets the floor scale view model's address from a predefined address button. It can then
    ''' switch the buttons to parts in the same click.
    ''' </summary>
    Private Sub AddressClick(preDefAdr As PreDefAddressWD)
        If FloorScaleViewModel Is Nothing OrElse preDefAdr Is Nothing Then Return

        ' DirectCast throws if the stored Address is not an Api.Address.Address. The follow-up
        ' check only switches to parts when SinglePaymentType is Address_Only and
        ' SetButtonsTypeCommand currently allows switching.
        Me.FloorScaleViewModel.Address = DirectCast(preDefAdr.Address, Api.Address.Address)

        'Only address then switch to Parts.
        If FloorScaleViewModel.SinglePaymentType = PaymentMethod.Address_Only AndAlso SetButtonsTypeCommand.CanExecute(Nothing) Then SetButtonsTypeCommand.Execute("Part")

    End Sub

    Private _PartClick As ICommand
    Public ReadOnly Property PartClickCommand() As ICommand
        Get
            ' The CanExecute function receives the command parameter but decides only on
            ' PaymentType. Unlike the address command, it stays enabled for Prepayment_Only.
            If _PartClick Is Nothing Then _PartClick = New UMRelayCommand(Of Object)(Me.GetType().Name,
                                                                                           Sub(obj) PartClick(TryCast(obj, PreDefPartsWD)),
                                                                                               Function(ob)
                                                                                                   If FloorScaleViewModel.PaymentType = PaymentMethod.NoPayment Then Return False
                                                                                                   If FloorScaleViewModel.PaymentType = PaymentMethod.F_hrschein_Verwenden Then Return False
                                                                                                   If FloorScaleViewModel.PaymentType = PaymentMethod.Wiegen_Und_F_hrschein Then Return False
                                                                                                   Return True
                                                                                               End Function, NameOf(PartClickCommand))
            Return _PartClick
        End Get
    End Property
    ''' <summary>
    ''' Copies the predefined entry's Part2 into the floor scale view model. Null inputs are
    ''' ignored.
    ''' </summary>
    Private Sub PartClick(preDefPrt As PreDefPartsWD)
        If FloorScaleViewModel Is Nothing OrElse preDefPrt Is Nothing Then Return
        Me.FloorScaleViewModel.Part = preDefPrt.Part2
    End Sub

#Region "INotifyPropertyChanged"
    ''' <summary>
    ''' For the WeighingDevice and CurrentButtonsType names, the panels are rebuilt before the event
    ''' is raised, so listeners already see the new buttons. Any other property name only raises the
    ''' event.
    ''' </summary>
    Protected Overridable Sub OnPropertyChanged(propertyName As String)
        Select Case propertyName
            Case NameOf(WeighingDevice), NameOf(CurrentButtonsType)
                PlaceButtons()
        End Select

        RaiseEvent PropertyChanged(Me, New PropertyChangedEventArgs(propertyName))
    End Sub

    ''' <summary>
    ''' Raised by OnPropertyChanged after any button rebuild has finished.
    ''' </summary>
    Public Event PropertyChanged(sender As Object, e As PropertyChangedEventArgs) Implements INotifyPropertyChanged.PropertyChanged
#End Region

End Class
