' Runs an asynchronous operation while a non-modal progress window bound to the view model is on
' screen. When the operation ends, the view model is marked succeeded, canceled or failed, the
' window is closed and a matching message box is shown over the owner. Closing the window while
' the operation runs becomes a cancellation request rather than a close. Cancellation and other
' exceptions are rethrown to the caller after the message has been shown.
Imports System.Threading.Tasks
Imports System.Windows
Imports System.Windows.Threading

Friend NotInheritable Class WpfProgressDialogService
    Implements IProgressDialogService

    Public Async Function ShowAsync(Of TResult)(owner As Windows.Window, viewModel As ProgressDialogViewModel, operation As Func(Of Task(Of TResult))) As Task(Of TResult) Implements IProgressDialogService.ShowAsync
        If viewModel Is Nothing Then Throw New ArgumentNullException(NameOf(viewModel))
        If operation Is Nothing Then Throw New ArgumentNullException(NameOf(operation))

        Dim window = CreateWindow(viewModel)
        If owner IsNot Nothing Then window.Owner = owner
        ' Runs after the window's own confirmation handler. If that handler did not veto the
        ' close, this one still refuses it while IsRunning is True and asks the view model to
        ' cancel.
        AddHandler window.Closing, Sub(sender, e)
                                       If viewModel.IsRunning AndAlso Not e.Cancel Then
                                           e.Cancel = True
                                           viewModel.Cancel()
                                       End If
                                   End Sub
        window.Show()
        ' Awaiting an empty callback at Render priority lets the window draw before the operation
        ' starts.
        Await window.Dispatcher.InvokeAsync(Sub()
                                            End Sub, DispatcherPriority.Render)

        Try
            ' ConfigureAwait(True) resumes on the UI thread, which the view model, window and
            ' message box calls below need.
            Dim result = Await operation().ConfigureAwait(True)
            viewModel.MarkSucceeded()
            CloseWindow(window)

            If viewModel.ShowSuccessMessage Then
                ShowSucceededMessage(owner, viewModel)
            End If

            Return result
        Catch ex As OperationCanceledException
            viewModel.MarkCanceled()
            CloseWindow(window)

            If viewModel.ShowCancellationMessage Then
                ShowCanceledMessage(owner, viewModel)
            End If

            ' Rethrows the cancellation so the caller sees the operation did not complete.
            Throw
        Catch ex As Exception
            viewModel.MarkFailed(ex)
            CloseWindow(window)
            ShowFailedMessage(owner, viewModel)
            Throw
        Finally
            ' Repeated after each branch's own close; the IsVisible check makes this second call
            ' do nothing.
            CloseWindow(window)
        End Try

    End Function

    Private Shared Function CreateWindow(viewModel As ProgressDialogViewModel) As Windows.Window
        SharedStyleAssemblyLoader.EnsureLoaded()

        Return New ProgressWindow() With {
            .DataContext = viewModel
        }
    End Function

    Private Shared Sub CloseWindow(window As Windows.Window)
        If window.IsVisible Then
            window.Close()
        End If
    End Sub

    Private Shared Sub ShowSucceededMessage(owner As Windows.Window, viewModel As ProgressDialogViewModel)
        ShowMessage(owner,
                    GlobalStrings.MsgOperationSucceeded,
                    $"{viewModel.Title} {GlobalStrings.TitleSuffixCompleted}",
                    MessageBoxImage.Information)
    End Sub

    Private Shared Sub ShowCanceledMessage(owner As Windows.Window, viewModel As ProgressDialogViewModel)
        ShowMessage(owner,
                    GlobalStrings.MsgOperationCanceled,
                    $"{viewModel.Title} {GlobalStrings.TitleSuffixCanceled}",
                    MessageBoxImage.Information)
    End Sub

    Private Shared Sub ShowFailedMessage(owner As Windows.Window, viewModel As ProgressDialogViewModel)
        ' Falls back to the generic failure text when the view model's error message is null or
        ' blank.
        Dim message = If(String.IsNullOrWhiteSpace(viewModel.ErrorMessage),
                         GlobalStrings.MsgOperationFailed,
                         viewModel.ErrorMessage)
        ShowMessage(owner,
                    message,
                    $"{viewModel.Title} {GlobalStrings.TitleSuffixFailed}",
                    MessageBoxImage.Error)
    End Sub

    Private Shared Sub ShowMessage(owner As Windows.Window, message As String, title As String, icon As MessageBoxImage)
        If owner Is Nothing Then
            MessageBox.Show(message, title, MessageBoxButton.OK, icon)
        Else
            MessageBox.Show(owner, message, title, MessageBoxButton.OK, icon)
            ' Activating the owner returns focus to it after the message box closes.
            owner.Activate()
        End If
    End Sub

End Class
