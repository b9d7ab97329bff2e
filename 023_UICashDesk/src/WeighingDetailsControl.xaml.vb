' Lets the user step the brutto and netto values with four press-and-hold buttons. Pressing any
' button enables a shared 250 ms repeating timer, and each tick, run on the dispatcher, calls the
' matching increase or decrease on the FloorScaleViewModel while the button stays pressed.
' Releasing disables the timer and, if no tick fired during the press, applies one step so a short
' click still counts. timeEventHandled carries that fact from the tick to the release and is
' cleared after every release. Both text boxes get numeric-only validation from a shared helper.
Imports System.Timers
Imports System.Windows.Input
Imports Ixtelix.Core


Partial Public Class WeighingDetailsControl

    ''' <summary>
    ''' A System.Timers timer raises Elapsed on a thread-pool thread, which is why OnTimedEvent
    ''' hands its work to the dispatcher.
    ''' </summary>
    Private aTimer As Timer
    ''' <summary>
    ''' Set by a tick, then read and cleared by whichever mouse-up handler runs; True means the
    ''' current press already produced at least one step.
    ''' </summary>
    Private timeEventHandled As Boolean

    Private ReadOnly Property FloorScaleViewModel() As FloorScaleViewModel
        Get
            Return TryCast(DataContext, FloorScaleViewModel)
        End Get
    End Property

    Public Sub New()

        InitializeComponent()

        ' The timer is created disabled; only a mouse-down on one of the four buttons enables it.
        SetTimer()

        Common.TextBoxValidations.AssignValidation(txbBrutto, Common.TextBoxValidations.TxbValidationType.ValidateOnlyNumbersSng)
        Common.TextBoxValidations.AssignValidation(txbNetto, Common.TextBoxValidations.TxbValidationType.ValidateOnlyNumbersSng)

    End Sub

    Private Sub SetTimer()

        ' Create a timer with a 0.25 second interval.
        aTimer = New Timer(250)
        ' Hook up the Elapsed event for the timer.  
        AddHandler aTimer.Elapsed, AddressOf OnTimedEvent
        ' AutoReset keeps firing every 250 ms while enabled. For example, holding for 600 ms gives
        ' ticks at about 250 and 500 ms, so two steps.
        aTimer.AutoReset = True
        aTimer.Enabled = False

    End Sub

    Private Sub OnTimedEvent(sender As Object, e As Timers.ElapsedEventArgs)

        ' Button state and the view model belong to the UI thread, so they are read and called
        ' only inside the dispatcher callback.
        WpfRaiseEventHelper.SafeRaiseEventOnDispatcher(
            Sub()
                ' Only one step per tick, taken from the first pressed button in this order.
                ' Records that at least one tick fired during the current press.
                If BruttoIncreaseBtn.IsPressed Then
                    FloorScaleViewModel.IncreaseBrutto()
                    timeEventHandled = True
                    Exit Sub
                End If
                If BruttoDecreaseBtn.IsPressed Then
                    FloorScaleViewModel.DecreaseBrutto()
                    timeEventHandled = True
                    Exit Sub
                End If
                If NettoIncreaseBtn.IsPressed Then
                    FloorScaleViewModel.IncreaseNetto()
                    timeEventHandled = True
                    Exit Sub
                End If
                If NettoDecreaseBtn.IsPressed Then
                    FloorScaleViewModel.DecreaseNetto()
                    timeEventHandled = True
                    Exit Sub
                End If
            End Sub)

    End Sub

    Private Sub BruttoIncreaseBtn_PreviewMouseLeftButtonDown(sender As Object, e As MouseButtonEventArgs) Handles BruttoIncreaseBtn.PreviewMouseLeftButtonDown

        aTimer.Enabled = True

    End Sub

    Private Sub BruttoIncreaseBtn_PreviewMouseLeftButtonUp(sender As Object, e As MouseButtonEventArgs) Handles BruttoIncreaseBtn.PreviewMouseLeftButtonUp

        ' For example, a 100 ms click fires no tick, the flag stays False and this line applies
        ' the single step. After a 600 ms hold, the ticks have already stepped, so nothing is
        ' added here.
        aTimer.Enabled = False

        If Not timeEventHandled Then
            FloorScaleViewModel.IncreaseBrutto()
        End If

        ' Cleared so the next press starts with no recorded tick.
        timeEventHandled = False

    End Sub

    Private Sub BruttoDecreaseBtn_PreviewMouseLeftButtonDown(sender As Object, e As MouseButtonEventArgs) Handles BruttoDecreaseBtn.PreviewMouseLeftButtonDown

        aTimer.Enabled = True

    End Sub

    Private Sub BruttoDecreaseBtn_PreviewMouseLeftButtonUp(sender As Object, e As MouseButtonEventArgs) Handles BruttoDecreaseBtn.PreviewMouseLeftButtonUp

        ' Same pattern as the brutto increase button, with a single decrease step on a short
        ' click.
        aTimer.Enabled = False

        If Not timeEventHandled Then
            FloorScaleViewModel.DecreaseBrutto()
        End If

        timeEventHandled = False

    End Sub

    Private Sub NettoIncreaseBtn_PreviewMouseLeftButtonDown(sender As Object, e As MouseButtonEventArgs) Handles NettoIncreaseBtn.PreviewMouseLeftButtonDown

        aTimer.Enabled = True

    End Sub

    Private Sub NettoIncreaseBtn_PreviewMouseLeftButtonUp(sender As Object, e As MouseButtonEventArgs) Handles NettoIncreaseBtn.PreviewMouseLeftButtonUp

        ' Same pattern, stepping netto upward.
        aTimer.Enabled = False

        If Not timeEventHandled Then
            FloorScaleViewModel.IncreaseNetto()
        End If

        timeEventHandled = False

    End Sub

    Private Sub NettoDecreaseBtn_PreviewMouseLeftButtonDown(sender As Object, e As MouseButtonEventArgs) Handles NettoDecreaseBtn.PreviewMouseLeftButtonDown

        aTimer.Enabled = True

    End Sub

    Private Sub NettoDecreaseBtn_PreviewMouseLeftButtonUp(sender As Object, e As MouseButtonEventArgs) Handles NettoDecreaseBtn.PreviewMouseLeftButtonUp

        ' Same pattern, stepping netto downward.
        aTimer.Enabled = False

        If Not timeEventHandled Then
            FloorScaleViewModel.DecreaseNetto()
        End If

        timeEventHandled = False

    End Sub

End Class
