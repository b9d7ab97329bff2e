' Coalesces progress reports from any thread onto the dispatcher thread. Report stores only the
' newest value and queues at most one Flush at a time. Flush then hands that value to the view
' model's ApplyProgress. Reports that arrive while a Flush is pending overwrite the stored value,
' so intermediate values never reach the view model.
Imports System.Windows.Threading
Imports Ixtelix.DBExpImp.Api

Friend NotInheritable Class ProgressViewModelProgress
    Implements IProgress(Of ExportImportProgress)

    Private ReadOnly dispatcher As Dispatcher
    Private ReadOnly syncRoot As New Object
    Private ReadOnly viewModel As ProgressDialogViewModel

    ''' <summary>
    ''' True from the moment a Flush is queued until it runs; it is read and written only under
    ''' syncRoot, together with latestValue.
    ''' </summary>
    Private isDispatchQueued As Boolean
    Private latestValue As ExportImportProgress

    Friend Sub New(viewModel As ProgressDialogViewModel, dispatcher As Dispatcher)
        If viewModel Is Nothing Then Throw New ArgumentNullException(NameOf(viewModel))
        If dispatcher Is Nothing Then Throw New ArgumentNullException(NameOf(dispatcher))

        Me.viewModel = viewModel
        Me.dispatcher = dispatcher

    End Sub

    Public Sub Report(value As ExportImportProgress) Implements IProgress(Of ExportImportProgress).Report
        If value Is Nothing Then Return

        SyncLock syncRoot
            latestValue = value
            If isDispatchQueued Then Return
            isDispatchQueued = True
        End SyncLock

        ' Posted outside the lock at DataBind priority. Once Flush clears the flag, the next
        ' Report queues a fresh Flush.
        dispatcher.BeginInvoke(New Action(AddressOf Flush), DispatcherPriority.DataBind)

    End Sub

    Private Sub Flush()
        Dim progress As ExportImportProgress
        SyncLock syncRoot
            progress = latestValue
            latestValue = Nothing
            isDispatchQueued = False
        End SyncLock

        If progress Is Nothing Then Return

        viewModel.ApplyProgress(progress)

    End Sub

End Class
