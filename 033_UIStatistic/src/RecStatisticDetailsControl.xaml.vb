' Lets the user step three device timer values up or down with six buttons, once per click or
' repeatedly while a button is held. Pressing any of these buttons starts one shared 250 ms timer.
' Each tick runs on the UI dispatcher, finds the button that is still pressed, and applies one
' step through the view model. Releasing stops the timer and applies a single step only if no tick
' has run, so a quick click still counts once.
Imports System.Timers
Imports System.Windows
Imports System.Windows.Controls
Imports System.Windows.Input
Imports Ixtelix.Core
Imports Api
Imports UI.Common
Imports UI.Statistic.API

Public Class RecStatisticDetailsControl
    ''' <summary>
    ''' One timer serves all six buttons, and only the mouse-down and mouse-up handlers switch it on
    ''' and off.
    ''' </summary>
    Private aTimer As Timer
    ''' <summary>
    ''' Set after a tick to tell the mouse-up handler that holding has already stepped the value, so
    ''' it must not add another step. Every release clears it.
    ''' </summary>
    Private timeEventHandled As Boolean


    Public Sub New()
        ' Dieser Aufruf ist für den Designer erforderlich.
        InitializeComponent()

        ' Fügen Sie Initialisierungen nach dem InitializeComponent()-Aufruf hinzu.
        SetTimer()
    End Sub

#Region "Design"
    Private ReadOnly Property StatisticViewModel() As StatisticViewModel
        Get
            ' Returns Nothing when there is no DataContext or it is another type, and every caller
            ' checks for that before stepping.
            Return TryCast(Me.DataContext, StatisticViewModel)
        End Get
    End Property
#End Region

#Region "Timer"
    Private Sub SetTimer()
        ' Create a timer with a 250 millisecond interval.
        aTimer = New Timer(250)
        ' Hook up the Elapsed event for the timer. 
        AddHandler aTimer.Elapsed, AddressOf OnTimedEvent
        ' AutoReset keeps the timer ticking every 250 ms while a button stays down. For example,
        ' holding for one second gives about four steps and no extra step on release.
        aTimer.AutoReset = True
        ' Starts disabled, so nothing happens until a mouse-down enables it.
        aTimer.Enabled = False
    End Sub

    ''' <summary>
    ''' Elapsed is raised on a thread-pool thread, so button state and the view model are read
    ''' inside the dispatcher call and not here.
    ''' </summary>
    Private Sub OnTimedEvent(ByVal sender As Object, ByVal e As ElapsedEventArgs)
        WpfRaiseEventHelper.SafeRaiseEventOnDispatcher(New Action(
            Sub()
                If Me.StatisticViewModel IsNot Nothing Then
                    ' The first pressed button in this order decides which value moves and in
                    ' which direction. If no button is pressed, the tick changes nothing.
                    If btnRestartTimerInc.IsPressed Then
                        ' The device's property itself is passed, so the step lands in it; unset counts as 0.
                        Me.StatisticViewModel.IncreaseTimer(Me.StatisticViewModel.RecStatisticDevice.TimerSC2Restart)
                    ElseIf btnRestartTimerDec.IsPressed Then
                        Me.StatisticViewModel.DecreaseTimer(Me.StatisticViewModel.RecStatisticDevice.TimerSC2Restart)
                    ElseIf btnTimerPopUpEndInc.IsPressed Then
                        Me.StatisticViewModel.IncreaseTimer(Me.StatisticViewModel.RecStatisticDevice.TimerPopUpEnd)
                    ElseIf btnTimerPopUpEndDec.IsPressed Then
                        Me.StatisticViewModel.DecreaseTimer(Me.StatisticViewModel.RecStatisticDevice.TimerPopUpEnd)
                    ElseIf btnSmileyTimerInc.IsPressed Then
                        Me.StatisticViewModel.IncreaseTimer(Me.StatisticViewModel.RecStatisticDevice.SmileyTimer)
                    ElseIf btnSmileyTimerDec.IsPressed Then
                        Me.StatisticViewModel.DecreaseTimer(Me.StatisticViewModel.RecStatisticDevice.SmileyTimer)
                    End If
                End If
            End Sub))
        ' Set even when the view model was missing, so the following release skips its single
        ' step.
        timeEventHandled = True
    End Sub

    ''' <summary>
    ''' Each mouse-down handler only enables the shared timer. The step itself comes from a tick or
    ''' from the matching release.
    ''' </summary>
    Private Sub btnRestartTimerInc_PreviewMouseLeftButtonDown(sender As Object, e As MouseButtonEventArgs) Handles btnRestartTimerInc.PreviewMouseLeftButtonDown
        aTimer.Enabled = True
    End Sub

    Private Sub btnRestartTimerInc_PreviewMouseLeftButtonUp(sender As Object, e As MouseButtonEventArgs) Handles btnRestartTimerInc.PreviewMouseLeftButtonUp
        aTimer.Enabled = False
        ' A 100 ms click ends before the first 250 ms tick, so the flag is still False and exactly
        ' one increase is applied here.
        If Not timeEventHandled AndAlso Me.StatisticViewModel IsNot Nothing AndAlso Me.StatisticViewModel.RecStatisticDevice IsNot Nothing Then
            Me.StatisticViewModel.IncreaseTimer(Me.StatisticViewModel.RecStatisticDevice.TimerSC2Restart)
        End If
        ' Reset so the next press starts with no ticks counted.
        timeEventHandled = False
    End Sub

    Private Sub btnRestartTimerDec_PreviewMouseLeftButtonDown(sender As Object, e As MouseButtonEventArgs) Handles btnRestartTimerDec.PreviewMouseLeftButtonDown
        aTimer.Enabled = True
    End Sub

    Private Sub btnRestartTimerDec_PreviewMouseLeftButtonUp(sender As Object, e As MouseButtonEventArgs) Handles btnRestartTimerDec.PreviewMouseLeftButtonUp
        aTimer.Enabled = False
        ' Same rule as the increase release, applied as one decrease of the restart value.
        If Not timeEventHandled AndAlso Me.StatisticViewModel IsNot Nothing AndAlso Me.StatisticViewModel.RecStatisticDevice IsNot Nothing Then
            Me.StatisticViewModel.DecreaseTimer(Me.StatisticViewModel.RecStatisticDevice.TimerSC2Restart)
        End If
        timeEventHandled = False
    End Sub

    Private Sub btnTimerPopUpEndInc_PreviewMouseLeftButtonDown(sender As Object, e As MouseButtonEventArgs) Handles btnTimerPopUpEndInc.PreviewMouseLeftButtonDown
        aTimer.Enabled = True
    End Sub

    Private Sub btnTimerPopUpEndInc_PreviewMouseLeftButtonUp(sender As Object, e As MouseButtonEventArgs) Handles btnTimerPopUpEndInc.PreviewMouseLeftButtonUp
        aTimer.Enabled = False
        If Not timeEventHandled AndAlso Me.StatisticViewModel IsNot Nothing AndAlso Me.StatisticViewModel.RecStatisticDevice IsNot Nothing Then
            Me.StatisticViewModel.IncreaseTimer(Me.StatisticViewModel.RecStatisticDevice.TimerPopUpEnd)
        End If
        timeEventHandled = False
    End Sub

    Private Sub btnTimerPopUpEndDec_PreviewMouseLeftButtonDown(sender As Object, e As MouseButtonEventArgs) Handles btnTimerPopUpEndDec.PreviewMouseLeftButtonDown
        aTimer.Enabled = True
    End Sub

    Private Sub btnTimerPopUpEndDec_PreviewMouseLeftButtonUp(sender As Object, e As MouseButtonEventArgs) Handles btnTimerPopUpEndDec.PreviewMouseLeftButtonUp
        aTimer.Enabled = False
        ' A quick click lowers the pop-up end value by one step, while a long hold has already
        ' lowered it on each tick.
        If Not timeEventHandled AndAlso Me.StatisticViewModel IsNot Nothing AndAlso Me.StatisticViewModel.RecStatisticDevice IsNot Nothing Then
            Me.StatisticViewModel.DecreaseTimer(Me.StatisticViewModel.RecStatisticDevice.TimerPopUpEnd)
        End If
        timeEventHandled = False
    End Sub

    Private Sub btnSmileyTimerInc_PreviewMouseLeftButtonDown(sender As Object, e As MouseButtonEventArgs) Handles btnSmileyTimerInc.PreviewMouseLeftButtonDown
        aTimer.Enabled = True
    End Sub

    Private Sub btnSmileyTimerInc_PreviewMouseLeftButtonUp(sender As Object, e As MouseButtonEventArgs) Handles btnSmileyTimerInc.PreviewMouseLeftButtonUp
        aTimer.Enabled = False
        If Not timeEventHandled AndAlso Me.StatisticViewModel IsNot Nothing AndAlso Me.StatisticViewModel.RecStatisticDevice IsNot Nothing Then
            Me.StatisticViewModel.IncreaseTimer(Me.StatisticViewModel.RecStatisticDevice.SmileyTimer)
        End If
        timeEventHandled = False
    End Sub

    Private Sub btnSmileyTimerDec_PreviewMouseLeftButtonDown(sender As Object, e As MouseButtonEventArgs) Handles btnSmileyTimerDec.PreviewMouseLeftButtonDown
        aTimer.Enabled = True
    End Sub

    Private Sub btnSmileyTimerDec_PreviewMouseLeftButtonUp(sender As Object, e As MouseButtonEventArgs) Handles btnSmileyTimerDec.PreviewMouseLeftButtonUp
        aTimer.Enabled = False
        ' The last of the six release handlers. It also stops the timer before deciding, so no
        ' further tick can be enabled by this button.
        If Not timeEventHandled AndAlso Me.StatisticViewModel IsNot Nothing AndAlso Me.StatisticViewModel.RecStatisticDevice IsNot Nothing Then
            Me.StatisticViewModel.DecreaseTimer(Me.StatisticViewModel.RecStatisticDevice.SmileyTimer)
        End If
        timeEventHandled = False
    End Sub


#End Region

End Class
