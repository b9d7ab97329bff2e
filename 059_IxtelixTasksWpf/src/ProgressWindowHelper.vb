Imports System.Runtime.ExceptionServices
Imports System.Threading
Imports System.Windows

''' <summary>
''' Provides helper methods to run tasks with a delayed progress windows.
''' </summary>
Public Module ProgressWindowHelper
    ''' <summary>
    ''' The progress window is created on the calling thread, so this must run on a thread that
    ''' can own WPF windows. Its dispatcher is then used to show and close it.
    ''' </summary>
    Private Async Function RunWithDelayedProgressWindowCoreAsync(Of TResult)(ByVal owner As Window, ByVal title As String, ByVal dataContext As Object, ByVal configure As Action(Of ProgressInfoWindow), ByVal showDelayMs As Integer, ByVal action As Func(Of Task(Of TResult))) As Task(Of TResult)
        If action Is Nothing Then
            Throw New ArgumentNullException(NameOf(action))
        End If
        ' A negative delay becomes zero. Task.Delay treats -1 as an endless wait and throws
        ' for other negative values.
        If showDelayMs < 0 Then
            showDelayMs = 0
        End If

        Dim infoWin As New ProgressInfoWindow With {
            .Owner = owner,
            .Title = title,
            .DataContext = dataContext
        }
        ' Runs before any show, so these settings are in place before the window can appear.
        configure?.Invoke(infoWin)

        ' Set only inside actionShowWindow on the window's dispatcher. A continuation set up in
        ' the Finally block reads it after the show task has ended to decide whether a close is needed.
        Dim actionShowWindowShown = False
        Dim actionShowWindow As Action = Sub()
                                             If Not actionShowWindowShown Then
                                                 infoWin.Show()
                                                 actionShowWindowShown = True
                                             End If
                                         End Sub

        Dim closeProgressWindowAsync As Task = Task.CompletedTask
        Dim methodException As ExceptionDispatchInfo = Nothing
        Dim actionResult As TResult = Nothing

        ' Start task in background that automatically shows the window if process takes "longer"
        Using cts As New CancellationTokenSource
            ' The delay runs apart from the action. With showDelayMs 500, an action taking 200
            ' ms cancels the delay and no window is shown. An action taking 2 s shows the
            ' window at about 500 ms and closes it afterwards.
            Dim taskShowWindow As Task = Task.Run(
                Async Function()
                    Try
                        ' Cancelling the token ends this delay with a TaskCanceledException,
                        ' which the Catch below ignores.
                        Await Task.Delay(showDelayMs, cts.Token).ConfigureAwait(False)
                        ' The window belongs to the dispatcher thread, so Show is marshalled
                        ' there instead of running on this pool thread.
                        Await infoWin.Dispatcher.InvokeAsync(actionShowWindow).Task.ConfigureAwait(False)

                    Catch ex As TaskCanceledException
                    End Try
                End Function)

            ' Execute action
            Try
                ' Because of ConfigureAwait(False), the rest of the method may run off the UI
                ' thread. That is why the close below goes through the dispatcher.
                actionResult = Await action.Invoke().ConfigureAwait(False)
                ' success
            Catch ex As Exception
                ' Capture keeps the original stack trace for the rethrow after the window is
                ' closed.
                methodException = ExceptionDispatchInfo.Capture(ex)
            Finally
                ' Cancel background window show task
                cts.Cancel()
                ' stop waiting for window creation
                ' Close end wait for parent task
                closeProgressWindowAsync = taskShowWindow.ContinueWith(
                    Function(t As Task) As Task
                        If actionShowWindowShown Then
                            ' Closing is marshalled to the window's dispatcher and only happens when
                            ' the window was shown.
                            Return infoWin.Dispatcher.InvokeAsync(
                                Sub()
                                    infoWin.AllowAndClose()
                                End Sub).Task
                        Else
                            Return Task.CompletedTask
                        End If
                    End Function, TaskScheduler.Default).Unwrap()
            End Try

            ' Wait for the show task so nothing from it is still pending when the method
            ' returns. Any exception from it is ignored.
            Try
                Await taskShowWindow.ConfigureAwait(False)
                ' now all tasks shold be done, 
                ' wraped into try-catch if execution has been really fast
                ' and taskshowwindow is not yet started 
            Catch ex As Exception
            End Try

            ' The window is closed before the result is returned or the action's exception is
            ' rethrown.
            Await closeProgressWindowAsync.ConfigureAwait(False)

            ' throw exception that as occured in action invoke
            methodException?.Throw()
            ' When the action failed, this still holds the default value, but the Throw above
            ' leaves first.
            Return actionResult
        End Using
    End Function

    ''' <summary>
    ''' Runs the <paramref name="action"/> and shows an auto-closing <see cref="ProgressInfoWindow"/>
    ''' if the action runtime is longer than <paramref name="showDelayMs"/> milliseconds.
    ''' </summary>
    ''' <param name="owner">The owner window of the <see cref="ProgressInfoWindow"/>.</param>
    ''' <param name="title">The title of the <see cref="ProgressInfoWindow"/>.</param>
    ''' <param name="dataContext">The data-context (view-model) to bind to a UI.</param>
    ''' <param name="configure">A method to configure more options for the <see cref="ProgressInfoWindow"/> before it gets displayed.</param>
    ''' <param name="showDelayMs">The delay time in milliseconds before showing the <see cref="ProgressInfoWindow"/>.</param>
    ''' <param name="action">The long running operation that gets executed.</param>
    Public Function RunWithDelayedProgressWindowAsync(ByVal owner As Window, ByVal title As String, ByVal dataContext As Object,
                                                      ByVal configure As Action(Of ProgressInfoWindow),
                                                      ByVal showDelayMs As Integer,
                                                      ByVal action As Func(Of Task)) _
                                                        As Task
        ' Checked here as well so the ArgumentNullException is thrown at the call itself. The
        ' Async core would only report it through the returned task.
        If action Is Nothing Then
            Throw New ArgumentNullException(NameOf(action))
        End If

        ' The result type is Object and always Nothing; the caller only sees a Task.
        Return RunWithDelayedProgressWindowCoreAsync(Of Object)(
            owner, title, dataContext, configure, showDelayMs,
            Async Function()
                Await action().ConfigureAwait(False)
                Return Nothing
            End Function)
    End Function

    ''' <summary>
    ''' Runs the <paramref name="action"/> and shows an auto-closing <see cref="ProgressInfoWindow"/>
    ''' if the action runtime is longer than <paramref name="showDelayMs"/> milliseconds.
    ''' </summary>
    ''' <typeparam name="TResult">The result type of the long running process.</typeparam>
    ''' <param name="owner">The owner window of the <see cref="ProgressInfoWindow"/>.</param>
    ''' <param name="title">The title of the <see cref="ProgressInfoWindow"/>.</param>
    ''' <param name="dataContext">The data-context (view-model) to bind to a UI.</param>
    ''' <param name="configure">A method to configure more options for the <see cref="ProgressInfoWindow"/> before it gets displayed.</param>
    ''' <param name="showDelayMs">The delay time in milliseconds before showing the <see cref="ProgressInfoWindow"/>.</param>
    ''' <param name="action">The long running operation that gets executed.</param>
    Public Function RunWithDelayedProgressWindowAsync(Of TResult)(ByVal owner As Window, ByVal title As String, ByVal dataContext As Object,
                                                        ByVal configure As Action(Of ProgressInfoWindow),
                                                        ByVal showDelayMs As Integer,
                                                        ByVal action As Func(Of Task(Of TResult))) _
                                                            As Task(Of TResult)
        ' Checked here so the ArgumentNullException is thrown at the call, not stored in the
        ' returned task.
        If action Is Nothing Then
            Throw New ArgumentNullException(NameOf(action))
        End If

        Return RunWithDelayedProgressWindowCoreAsync(owner, title, dataContext, configure, showDelayMs, action)
    End Function
End Module
