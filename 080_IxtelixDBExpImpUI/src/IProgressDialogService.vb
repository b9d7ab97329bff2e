' Internal contract that shows a progress dialog view model over an owner window around an async
' operation, returning a task typed by that operation's result.
Imports System.Threading.Tasks
Imports System.Windows

Friend Interface IProgressDialogService
    Function ShowAsync(Of TResult)(owner As Window, viewModel As ProgressDialogViewModel, operation As Func(Of Task(Of TResult))) As Task(Of TResult)
End Interface
