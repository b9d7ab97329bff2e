' Drives the smiley rating screen: three smileys start blinking one after another, a click selects
' one and hands it to the view model, and on two-step devices a second panel appears after the
' choice. The System.Timers timers fire on pool threads, so each of their handlers moves its work
' onto the dispatcher before touching controls or the view model. The second-screen timer resets
' an unfinished rating after the device's idle time. The view model's finished timer is started
' when the end popup opens and resets the screen once it fires. Both timer paths end in
' ResetScreen.
Imports System.ComponentModel
Imports System.Timers
Imports System.Windows
Imports System.Windows.Input

Public Class RecStatisticMainControl
    Implements INotifyPropertyChanged
    Private _selectedSmiley As Smiley
    ''' <summary>
    ''' Fires every 500 ms, and count decides which smiley starts blinking next.
    ''' </summary>
    Private SmileyBlinkingStartTimer As Timers.Timer
    ''' <summary>
    ''' Created only when the device has a non-zero TimerSC2Restart and stays Nothing otherwise, so
    ''' each use checks for it first.
    ''' </summary>
    Private SecondScreenTimer As Timers.Timer
    'var for smiley blink start
    Private count As Integer

    Public Sub New()

        InitializeComponent()

    End Sub

#Region "Properties"

    Private ReadOnly Property RecStatisticViewModel As RecStatisticViewModel
        Get
            Return TryCast(DataContext, RecStatisticViewModel)
        End Get
    End Property

    Private ReadOnly Property RecStatisticDevice As Api.Statistic.RecStatisticDevice
        Get
            Return If(RecStatisticViewModel Is Nothing, Nothing, RecStatisticViewModel.RecStatisticDevice)
        End Get
    End Property

    Private Property SelectedSmiley As Smiley
        Get
            Return _selectedSmiley
        End Get
        Set(value As Smiley)

            If Not Equals(_selectedSmiley, value) Then
                _selectedSmiley = value

                OnPropertyChanged("SelectedSmiley")

            End If

        End Set
    End Property

#End Region

    Private Sub RatingControl_Loaded(sender As Object, e As RoutedEventArgs) Handles MyBase.Loaded


        ' The view model must already be the DataContext here; it owns the finished timer, and
        ' this control only reacts to its ticks.
        AddHandler RecStatisticViewModel.FinishedTimer.Elapsed, AddressOf FinishedTimerElapsed

        'init the second screen timer
        If RecStatisticDevice IsNot Nothing Then

            If Me.RecStatisticViewModel.RecStatisticDevice.TimerSC2Restart <> 0 Then

                ' TimerSC2Restart is in seconds, so a value of 30 gives a 30000 ms interval.
                ' AutoReset keeps its default of true, so the timer repeats until stopped.
                SecondScreenTimer = New Timers.Timer(RecStatisticDevice.TimerSC2Restart.GetValueOrDefault() * 1000)
                AddHandler SecondScreenTimer.Elapsed, AddressOf SecondScreenTimer_elapsed

            End If

        End If

        AddHandler sGood.MouseLeftButtonDown, AddressOf SelectSmiley
        AddHandler sAvg.MouseLeftButtonDown, AddressOf SelectSmiley
        AddHandler sBad.MouseLeftButtonDown, AddressOf SelectSmiley

        SmileyBlinkingStartTimer = New Timers.Timer(500)
        AddHandler SmileyBlinkingStartTimer.Elapsed, AddressOf Blinking_Handler
        SmileyBlinkingStartTimer.Start()

        SmileyBlinkingStartTimer.AutoReset = True

    End Sub

    Private Sub SecondScreenTimer_elapsed(sender As Object, e As ElapsedEventArgs)

        Dispatcher.BeginInvoke(
       Sub()

           ' Once the rating has been saved the idle reset is not needed and the timer is stopped;
           ' the end popup path resets the screen instead.
           If RecStatisticViewModel.IsFinished Then

               SecondScreenTimer.Stop()

           Else
               'reset Screen
               ResetScreen()

           End If

       End Sub)

    End Sub

    Private Sub gdSecondScreen_Loaded(sender As Object, e As RoutedEventArgs) Handles gdSecondScreen.Loaded

        If RecStatisticDevice IsNot Nothing Then

            ' Two-step devices start with the second panel hidden, and it is shown only after a
            ' smiley is chosen.
            If RecStatisticDevice.TwoStepScreen Then

                gdSecondScreen.Visibility = Visibility.Hidden

            End If

        End If

    End Sub

    Private Sub Blinking_Handler(source As Object, ByVal e As ElapsedEventArgs)

        Dispatcher.BeginInvoke(
       Sub()

           count += 1

           ' Ticks 1 to 3 start the good, average and bad smiley at 0.5 s, 1.0 s and 1.5 s; the
           ' fourth tick at 2.0 s stops the timer.
           If count > 3 Then

               SmileyBlinkingStartTimer.Stop()

           Else

               Select Case count

                   Case 1
                       sGood.StartBlinking()

                   Case 2
                       sAvg.StartBlinking()

                   Case 3
                       sBad.StartBlinking()

               End Select

           End If

       End Sub)


    End Sub

    ''' <summary>
    ''' Runs once per popup opening, because the view model sets AutoReset to false on this timer.
    ''' </summary>
    Private Sub FinishedTimerElapsed(sender As Object, e As ElapsedEventArgs)

        Dispatcher.BeginInvoke(
       Sub()

           'stop second screen timer if it exists
           If Not SecondScreenTimer Is Nothing Then

               SecondScreenTimer.Stop()

           End If

           ResetScreen()

       End Sub)

    End Sub

    Private Sub ResetScreen()
        'must be done on ui thread

        If RecStatisticDevice IsNot Nothing Then
            'reset stuff
            Me.RecStatisticViewModel.IsFinished = False

            ' Clears both the view model's selection and this control's selection, so the next
            ' click starts a fresh rating.
            Me.RecStatisticViewModel.SelectedSmiley = Nothing

            If Not SelectedSmiley Is Nothing Then

                SelectedSmiley.IsSelected = False

            End If

            SelectedSmiley = Nothing

            ' Restarting the idle timer here means an unattended second panel is reset again after
            ' the same interval.
            If (RecStatisticDevice.TwoStepScreen) Then
                If Not SecondScreenTimer Is Nothing Then

                    SecondScreenTimer.Start()

                End If

                gdSecondScreen.Visibility = Visibility.Hidden

            End If

        End If

    End Sub

    Private Sub SelectSmiley(sender As Object, e As MouseButtonEventArgs)

        If RecStatisticViewModel IsNot Nothing Then

            Dim s As Smiley = TryCast(sender, Smiley)

            Dim listSmileys As Smiley() = New Smiley() {sGood, sAvg, sBad}

            For Each item As Smiley In listSmileys

                ' Deselects the other smileys so that at most one is selected; clicking the
                ' selected one again toggles it off.
                If Not item.Equals(s) Then
                    item.IsSelected = False
                End If

            Next

            s.IsSelected = Not s.IsSelected

            If s.IsSelected Then
                SelectedSmiley = s
                Me.RecStatisticViewModel.SelectedSmiley = SelectedSmiley

                If (RecStatisticDevice.TwoStepScreen) Then
                    gdSecondScreen.Visibility = Visibility.Visible
                End If

            Else
                SelectedSmiley = Nothing
                Me.RecStatisticViewModel.SelectedSmiley = Nothing

                If (RecStatisticDevice.TwoStepScreen) Then
                    gdSecondScreen.Visibility = Visibility.Hidden
                End If


            End If

            ' Stop followed by Start restarts the countdown, so the idle interval is measured from
            ' the last click.
            If (RecStatisticDevice.TwoStepScreen) Then

                If Not SecondScreenTimer Is Nothing Then
                    SecondScreenTimer.Stop()
                    SecondScreenTimer.Start()
                End If

            End If

        End If

    End Sub

    Private Sub EndPopUp_Opened(sender As Object, e As EventArgs) Handles EndPopUp.Opened

        ' Blocks input while the end popup shows, and starts the finished timer that later resets
        ' the screen.
        Me.IsEnabled = False

        Me.RecStatisticViewModel.FinishedTimer.Start()
        EndPopUpControl.StartTicker()

    End Sub

    Private Sub EndPopUp_Closed(sender As Object, e As EventArgs) Handles EndPopUp.Closed

        ' Stopping the timer when the popup closes keeps a pending tick from resetting the screen
        ' afterwards.
        Me.IsEnabled = True

        Me.RecStatisticViewModel.FinishedTimer.Stop()
        EndPopUpControl.StopTicker()

    End Sub

    Protected Overridable Overloads Sub OnPropertyChanged(ByVal propertyName As String)

        Select Case propertyName

            Case NameOf(SelectedSmiley)

        End Select


        ' OnPropertyChanged logic
        RaiseEvent PropertyChanged(Me, New PropertyChangedEventArgs(propertyName))

    End Sub

    Public Event PropertyChanged As PropertyChangedEventHandler Implements INotifyPropertyChanged.PropertyChanged
End Class
