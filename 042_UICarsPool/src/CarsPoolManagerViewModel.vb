' Drives the drivers maintenance screen. DriversViewModel keeps its own CurrentDriver in step with
' the base model's Current, and runs create, save, cancel and delete on that driver. It also
' offers two DataGrid commands that edit the driver's qualification links. Selecting a driver
' pushes its key to the report server's variables. DriversWindow and VehiclesWindow restore their
' size and position when initialized and store it when closing, and VehiclesWindow can refuse to
' close while its Vehicles data fails validation.
Imports System.ComponentModel
Imports System.Linq
Imports System.Windows.Controls
Imports System.Windows.Input
Imports Api
Imports Api.CarsPool
Imports Ixtelix.Data
Imports Ixtelix.Data.Windows.Tools
Imports Ixtelix.ReportServer.Api
Imports Ixtelix.UserManagement.Api
Imports Ixtelix.UserManagement.UI
Imports Ixtelix.Windows.Controls
Imports Ixtelix.Windows.Controls.Core
Imports Ixtelix.Windows.Tools
Imports UI.Common

Public Class DriversViewModel
    Inherits MainViewModel

    Dim _app As Api.Application
    Dim _carsPoolManager As CarsPoolManager
    Dim _currentDriver As Driver

    Sub New(app As Api.Application)
        MyBase.New(app.CarsPoolManager.Drivers)
        If app Is Nothing Then Throw New ArgumentException(NameOf(app))
        _app = app
        _carsPoolManager = _app.CarsPoolManager
    End Sub

    Public ReadOnly Property App As Api.Application
        Get
            Return _app
        End Get
    End Property

    Public ReadOnly Property CarsPoolManager As CarsPoolManager
        Get
            Return _carsPoolManager
        End Get
    End Property

    Public Property CurrentDriver As Driver
        Get
            ' Until a driver is assigned, the getter falls back to the base Current and caches it.
            If _currentDriver Is Nothing Then _currentDriver = DirectCast(Current, Driver)
            Return _currentDriver
        End Get
        Set(value As Driver)
            ' Assigning the driver already held, as the CurrentChanged handler may do, neither
            ' writes Current back nor raises PropertyChanged.
            If Not Object.Equals(_currentDriver, value) Then
                _currentDriver = value
                CurrentDriverChanged()
            End If
        End Set
    End Property

    ''' <summary>
    ''' Pushes the cached driver into the base Current and announces CurrentDriver, so bindings
    ''' refresh even when only the driver object itself changed.
    ''' </summary>
    Friend Sub CurrentDriverChanged()
        Current = _currentDriver
        OnPropertyChanged(NameOf(CurrentDriver))
    End Sub

    ''' <summary>
    ''' Runs whenever the base selection moves; only a non-null driver updates the ActDriver report
    ''' variable with its key.
    ''' </summary>
    Private Sub DriversViewModel_CurrentChanged(Sender As Object, e As EventArgs) Handles Me.CurrentChanged
        CurrentDriver = DirectCast(Current, Driver)
        If CurrentDriver IsNot Nothing Then
            CarsPoolManager.Application.ReportServer.Variables.Update(RptVariables.ActDriver, CurrentDriver.Key)
        End If
    End Sub

    Public Overrides Function CreateNew() As Boolean
        ' The Drivers collection serving as ItemsSource creates the new driver, which becomes
        ' current at once; success is reported unconditionally.
        Dim driver As Driver = CType(ItemsSource, Drivers).AddNew()
        CurrentDriver = driver
        Return True
    End Function

    Public Overrides Function Save() As Boolean
        If CurrentDriver Is Nothing Then Return False
        ' Validation runs first, so invalid data is never saved; after a successful save the
        ' driver is re-announced so bound views refresh.
        If DataUIHelper.CheckData(CurrentDriver, CarsPoolStrings.DriversWindowTitle, False, False) Then
            UIServices.SetBusyState()
            Dim saved = CurrentDriver.Save(False)
            If saved Then CurrentDriverChanged()
            Return saved
        End If
        Return False
    End Function

    Public Overrides Function Cancel() As Boolean
        If CurrentDriver Is Nothing Then Return False
        CurrentDriver.Cancel()
        Return True
    End Function

    Public Overrides Function Delete() As Boolean
        If CurrentDriver Is Nothing Then Return False
        If DataUIHelper.DeleteWithMsg(CurrentDriver, CarsPoolStrings.DriversWindowTitle) Then
            ' After a confirmed delete the selection moves to the first remaining driver, or to
            ' Nothing when none remain.
            CurrentDriver = CarsPoolManager.Drivers.FirstOrDefault
            Return True
        End If
        Return False
    End Function

    Private _AddDriverToDriverQualis As ICommand
    Public ReadOnly Property AddDriverToDriverQualisCommand As ICommand
        Get
            If _AddDriverToDriverQualis Is Nothing Then
                ' Built once and cached; it can execute only when a command parameter is given,
                ' which is expected to be the links DataGrid.
                _AddDriverToDriverQualis = New UMRelayCommand(Of Object)(Me.GetType().Name,
                    Sub(dg) AddDriverToDriverQualis(TryCast(dg, DataGrid)),
                    Function(dg) If(dg Is Nothing, False, True),
                    NameOf(AddDriverToDriverQualisCommand))
            End If
            Return _AddDriverToDriverQualis
        End Get
    End Property

    Private Sub AddDriverToDriverQualis(dg As DataGrid)
        If CurrentDriver Is Nothing Then Exit Sub
        ' A row without a qualification is reused before a new one is added: with rows A
        ' (qualification set) and B (none), B is selected and focused and nothing is added.
        For Each dtq As DriverToDriverquali In dg.Items
            If dtq.Quali Is Nothing Then
                dg.SelectedItem = dtq
                DataGridExtensions.TrySetFocusAndSelectCell(dg)
                Exit Sub
            End If
        Next
        Dim dtdq = CurrentDriver.DriverToDriverqualis.AddNew
        ' The new link is tied to the current driver by key before it is selected for editing.
        dtdq.DriverKey = CurrentDriver.Key
        dg.SelectedItem = dtdq
        DataGridExtensions.TrySetFocusAndSelectCell(dg)
    End Sub

    Private _RemoveDriverToDriverQualis As ICommand
    Public ReadOnly Property RemoveDriverToDriverQualisCommand As ICommand
        Get
            If _RemoveDriverToDriverQualis Is Nothing Then
                _RemoveDriverToDriverQualis = New UMRelayCommand(Of Object)(Me.GetType().Name,
                    Sub(dg) RemoveDriverToDriverQualis(TryCast(dg, DataGrid)),
                    Function(dg) If(dg Is Nothing, False, True),
                    NameOf(RemoveDriverToDriverQualisCommand))
            End If
            Return _RemoveDriverToDriverQualis
        End Get
    End Property

    Private Sub RemoveDriverToDriverQualis(dg As DataGrid)
        If CurrentDriver Is Nothing Then Exit Sub
        ' Only the selected row is removed; with no selection nothing happens.
        If dg.SelectedItem Is Nothing Then Exit Sub
        CurrentDriver.DriverToDriverqualis.Remove(CType(dg.SelectedItem, DriverToDriverquali))
    End Sub

End Class

<Ixtelix.ReportServer.UI.RptButtonsSupport(True, "DriversWindowTitle", GetType(ResMngr))>
Public Class DriversWindow
    Inherits UMWindowRights

    Private Sub DriversWindow_Initialized(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Me.Initialized
        WinStateSaver.Current.GetWindowSizeAndPosition(Me)
        ' The tag joins a number, the menu group text and the menu item text with pipes.
        Tag = $"6|{MenuStrings.MenuGrpBaseData}|{MenuStrings.MenuItmDrivers}"
    End Sub

    Private Sub DriversWindow_Closing(sender As Object, e As CancelEventArgs) Handles Me.Closing
        WinStateSaver.Current.SetWindowSizeAndPosition(Me)
    End Sub

End Class

<Ixtelix.ReportServer.UI.RptButtonsSupport(True, "VehiclesWindowTitle", GetType(ResMngr))>
Public Class VehiclesWindow
    Inherits UMWindowRights

    Private Sub VehiclesWindow_Initialized(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Me.Initialized
        WinStateSaver.Current.GetWindowSizeAndPosition(Me)
        Tag = $"7|{MenuStrings.MenuGrpBaseData}|{MenuStrings.MenuItmVehicles}"
    End Sub

    Private Sub VehiclesWindow_Closing(sender As Object, e As CancelEventArgs) Handles Me.Closing
        WinStateSaver.Current.SetWindowSizeAndPosition(Me)
        ' Layout is stored first; closing is cancelled only when the DataContext is a Vehicles
        ' collection that fails validation.
        Dim currentVehicles As Vehicles = TryCast(DataContext, Vehicles)
        If currentVehicles IsNot Nothing Then
            If Not DataUIHelper.CheckData(currentVehicles, Title, True, True) Then e.Cancel = True
        End If
    End Sub

End Class
