Imports System.Threading
Imports System.Windows
Imports System.Windows.Threading
Imports Ixtelix.DBExpImp.Api

''' <summary>
''' Runs one export with the progress window, as ImportUiRunner does for imports.
''' </summary>
Public NotInheritable Class ExportUiRunner
    ''' <summary>
    ''' Both dependencies are checked for Nothing in the Friend constructor, so the methods below
    ''' use them without further checks.
    ''' </summary>
    Private ReadOnly exportService As IExportServiceAdapter
    Private ReadOnly progressDialogService As IProgressDialogService

    ''' <summary>
    ''' Wraps the concrete ExportService in its adapter and uses the WPF progress dialog; the Friend
    ''' constructor takes both as interfaces so either can be replaced.
    ''' </summary>
    Public Sub New(ByVal exportService As ExportService)
        Me.New(New ExportServiceAdapter(exportService), New WpfProgressDialogService())
    End Sub

    Friend Sub New(ByVal exportService As IExportServiceAdapter, ByVal progressDialogService As IProgressDialogService)
        If exportService Is Nothing Then Throw New ArgumentNullException(NameOf(exportService))
        If progressDialogService Is Nothing Then Throw New ArgumentNullException(NameOf(progressDialogService))

        Me.exportService = exportService
        Me.progressDialogService = progressDialogService
    End Sub

    Public Function ExecuteAsync(ByVal request As ExportRequest, ByVal owner As Window) As Task(Of ExportResult)
        ' True turns on both the success and the cancellation message; failure messages are shown
        ' in either case.
        Return ExecuteWithProgressAsync(request, owner, True)
    End Function

    ''' <summary>
    ''' Neither the success nor the cancellation message is shown; failures still are.
    ''' </summary>
    Public Function ExecuteWithoutCompletionMessagesAsync(ByVal request As ExportRequest, ByVal owner As Window) As Task(Of ExportResult)
        Return ExecuteWithProgressAsync(request, owner, False)
    End Function

    Private Async Function ExecuteWithProgressAsync(ByVal request As ExportRequest, ByVal owner As Window, ByVal showMessages As Boolean) As Task(Of ExportResult)
        If request Is Nothing Then Throw New ArgumentNullException(NameOf(request))

        ' The Using block disposes the source only after the awaited dialog task has finished, so
        ' the token passed to the export stays valid for the whole run. The view model is given
        ' the same source whose token goes to the export.
        Using cancellationTokenSource As New CancellationTokenSource()
            Dim viewModel As New ProgressDialogViewModel(GlobalStrings.TitleExport, cancellationTokenSource) With {
                .ShowSuccessMessage = showMessages,
                .ShowCancellationMessage = showMessages
            }
            ' Takes the dispatcher of the thread that calls ExecuteAsync. On a thread that has
            ' none, CurrentDispatcher creates a new one.
            Dim progress As New ProgressViewModelProgress(viewModel, Dispatcher.CurrentDispatcher)

            ' The export is passed as a function, so it starts only when the dialog service calls
            ' it. ConfigureAwait(True) resumes on the captured context before the token source is
            ' disposed.
            Return Await progressDialogService.ShowAsync(Of ExportResult)(
                owner,
                viewModel,
                Function() exportService.ExecuteAsync(request, progress, cancellationTokenSource.Token)
            ).ConfigureAwait(True)
        End Using
    End Function
End Class
