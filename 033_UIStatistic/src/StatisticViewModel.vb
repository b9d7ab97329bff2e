Imports System.Windows.Input
Imports Api.Statistic
Imports Ixtelix.Windows.Controls.Core

''' <summary>
''' View model of the kiosk device editor (StatisticWindow): the devices of the statistic
''' manager, the current one as RecStatisticDevice, and the steps of the timer +/- buttons.
''' </summary>
Public Class StatisticViewModel
    Inherits MainViewModel

    ''' <summary>
    ''' Bounds of the kiosk timers (seconds) that IncreaseTimer and DecreaseTimer keep.
    ''' </summary>
    Public Const TimerMin As Integer = 0
    Public Const TimerMax As Integer = 999

    Private ReadOnly _app As Api.Application

    Public Sub New(app As Api.Application)
        MyBase.New(If(app Is Nothing, Nothing, app.StatisticManager.RecStatisticDevices))
        If app Is Nothing Then Throw New ArgumentNullException(NameOf(app))
        _app = app
    End Sub

    ''' <summary>
    ''' The application; the address buttons (DefineAdrButtonsControl) list its addresses.
    ''' </summary>
    Public ReadOnly Property App As Api.Application
        Get
            Return _app
        End Get
    End Property

    Public ReadOnly Property RecStatisticDevice As RecStatisticDevice
        Get
            Return TryCast(Current, RecStatisticDevice)
        End Get
    End Property

    Private Sub StatisticViewModel_CurrentChanged(sender As Object, e As EventArgs) Handles Me.CurrentChanged
        OnPropertyChanged(NameOf(RecStatisticDevice))
    End Sub

    ''' <summary>
    ''' One step up, not past TimerMax; an empty timer counts as 0.
    ''' </summary>
    Public Sub IncreaseTimer(ByRef timer As Integer?)
        timer = Math.Min(timer.GetValueOrDefault() + 1, TimerMax)
    End Sub

    ''' <summary>
    ''' One step down, not below TimerMin; an empty timer counts as 0.
    ''' </summary>
    Public Sub DecreaseTimer(ByRef timer As Integer?)
        timer = Math.Max(timer.GetValueOrDefault() - 1, TimerMin)
    End Sub

    ''' <summary>
    ''' The current device becomes the kiosk of this computer (the kiosk program finds it by
    ''' the machine name).
    ''' </summary>
    Public Sub UseOnThisPc()
        If RecStatisticDevice IsNot Nothing Then RecStatisticDevice.UsedOnDevice = Environment.MachineName
    End Sub

    Private _useOnThisPcCommand As ICommand
    Public ReadOnly Property UseOnThisPcCommand As ICommand
        Get
            If _useOnThisPcCommand Is Nothing Then _useOnThisPcCommand = New RelayCommand(Of Object)(Sub(o) UseOnThisPc(), Function(o) RecStatisticDevice IsNot Nothing)
            Return _useOnThisPcCommand
        End Get
    End Property

End Class
