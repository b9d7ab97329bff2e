' Forwards export requests to a wrapped ExportService through the IExportServiceAdapter interface.
' The request, progress sink and cancellation token are passed through unchanged, and the
' service's task is returned as is.
Imports System.Threading
Imports System.Threading.Tasks
Imports Ixtelix.DBExpImp.Api

Friend NotInheritable Class ExportServiceAdapter
    Implements IExportServiceAdapter

    Private ReadOnly exportService As ExportService

    Public Sub New(exportService As ExportService)
        ' A null service is rejected here, so ExecuteAsync never has to check for it.
        If exportService Is Nothing Then Throw New ArgumentNullException(NameOf(exportService))
        Me.exportService = exportService
    End Sub

    Public Function ExecuteAsync(request As ExportRequest, progress As IProgress(Of ExportImportProgress), cancellationToken As CancellationToken) As Task(Of ExportResult) Implements IExportServiceAdapter.ExecuteAsync
        Return exportService.ExecuteAsync(request, progress, cancellationToken)
    End Function

End Class
