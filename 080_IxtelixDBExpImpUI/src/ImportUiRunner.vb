' Runs a database import from a WPF window, optionally first asking the user to confirm and choose
' integrity-check options, then showing a progress dialog while the import service works. Both
' public entry points funnel into ExecuteWithProgressAsync. That method owns a cancellation token
' source shared by two sides: the progress view model cancels it, and the import call receives its
' token. The public constructor wires in the WPF dialog services, and the Friend constructor lets
' other implementations of the three services be supplied.
Imports System.Threading
Imports System.Windows
Imports System.Windows.Threading
Imports Ixtelix.DBExpImp.Api

Public NotInheritable Class ImportUiRunner
    Private ReadOnly importService As IImportServiceAdapter
    Private ReadOnly confirmationDialogService As IImportConfirmationDialogService
    Private ReadOnly progressDialogService As IProgressDialogService

    ''' <summary>
    ''' Wraps the concrete service in an adapter and uses the WPF dialog implementations, so callers
    ''' outside the assembly need to supply only the import service.
    ''' </summary>
    Public Sub New(ByVal importService As Api.ImportService)
        Me.New(
            New ImportServiceAdapter(importService),
            New WpfImportConfirmationDialogService(),
            New WpfProgressDialogService()
        )
    End Sub

    Friend Sub New(
        ByVal importService As IImportServiceAdapter,
        ByVal confirmationDialogService As IImportConfirmationDialogService,
        ByVal progressDialogService As IProgressDialogService
    )
        ' All three dependencies are required, and rejecting a null here keeps it from surfacing
        ' later inside a dialog or the import task.
        If importService Is Nothing Then Throw New ArgumentNullException(NameOf(importService))
        If confirmationDialogService Is Nothing Then Throw New ArgumentNullException(NameOf(confirmationDialogService))
        If progressDialogService Is Nothing Then Throw New ArgumentNullException(NameOf(progressDialogService))

        Me.importService = importService
        Me.confirmationDialogService = confirmationDialogService
        Me.progressDialogService = progressDialogService
    End Sub

    ''' <summary>
    ''' Not declared Async, so a null request throws synchronously to the caller rather than inside
    ''' the returned task. Success and cancellation messages are suppressed in the progress dialog.
    ''' </summary>
    Public Function ExecuteWithoutConfirmationAsync(ByVal request As Api.ImportRequest, ByVal owner As Window) As Task(Of Api.ImportResult)
        If request Is Nothing Then Throw New ArgumentNullException(NameOf(request))

        Return ExecuteWithProgressAsync(
            request,
            owner,
            showSuccessMessage:=False,
            showCancellationMessage:=False
        )
    End Function

    ''' <summary>
    ''' Writes the dialog's choices into the caller's own request object, replacing any existing
    ''' IntegrityCheck. When the section is hidden, the request's existing value is left as it was.
    ''' </summary>
    Private Shared Sub ApplyIntegrityCheckSelection(ByVal request As Api.ImportRequest,
                                                    ByVal viewModel As ImportConfirmationViewModel)
        If viewModel.IsIntegrityCheckVisible Then
            request.IntegrityCheck = New Api.ImportIntegrityCheckOptions() With {
                .AllowUntrustedConstraints = viewModel.AllowUntrustedConstraints,
                .AllowImportWithReferentialViolations = viewModel.AllowImportWithReferentialViolations,
                .RevalidateConstraintsAfterImport = viewModel.RevalidateConstraintsAfterImport
            }
        End If
    End Sub

    Public Async Function ExecuteAsync(ByVal request As Api.ImportRequest,
                                       ByVal confirmation As ImportConfirmationModel,
                                       ByVal owner As Window) As Task(Of Api.ImportResult)
        If request Is Nothing Then Throw New ArgumentNullException(NameOf(request))
        If confirmation Is Nothing Then Throw New ArgumentNullException(NameOf(confirmation))

        Dim viewModel As New ImportConfirmationViewModel(confirmation)
        ' A declined confirmation throws before the request is changed or any import starts, so
        ' callers handle it like any other cancellation.
        If Not confirmationDialogService.ShowDialog(owner, viewModel) Then
            Throw New OperationCanceledException(GlobalStrings.ErrImportCanceledBeforeStart)
        End If

        ApplyIntegrityCheckSelection(request, viewModel)

        ' ConfigureAwait(True) resumes on the captured UI context, so the caller can keep working
        ' with WPF objects after the await.
        Return Await ExecuteWithProgressAsync(
            request,
            owner,
            showSuccessMessage:=True,
            showCancellationMessage:=True
        ).ConfigureAwait(True)
    End Function

    Private Async Function ExecuteWithProgressAsync(ByVal request As Api.ImportRequest,
                                                    ByVal owner As Window,
                                                    ByVal showSuccessMessage As Boolean,
                                                    ByVal showCancellationMessage As Boolean) As Task(Of Api.ImportResult)
        ' The token source lives only while the dialog task is awaited and is disposed once
        ' ShowAsync's task completes, so it must not be cancelled or used after that.
        Using cancellationTokenSource As New CancellationTokenSource()
            Dim viewModel As New ProgressDialogViewModel(
                GlobalStrings.TitleImport,
                cancellationTokenSource
            ) With {
                .ShowSuccessMessage = showSuccessMessage,
                .ShowCancellationMessage = showCancellationMessage
            }
            ' Dispatcher.CurrentDispatcher captures the dispatcher of the thread calling this
            ' method, which is the thread the dialog is opened from.
            Dim progress As New ProgressViewModelProgress(
                viewModel,
                Dispatcher.CurrentDispatcher
            )

            ' The import is passed as a factory, so the dialog service decides when to start it.
            ' The same token source feeds the import's token and the view model's Cancel.
            Return Await progressDialogService.ShowAsync(Of Api.ImportResult)(
                owner,
                viewModel,
                Function() importService.ExecuteAsync(request, progress, cancellationTokenSource.Token)
            ).ConfigureAwait(True)
        End Using
    End Function
End Class
