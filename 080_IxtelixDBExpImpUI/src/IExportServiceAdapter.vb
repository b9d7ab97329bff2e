' Internal contract for running an export request asynchronously, with progress reports and
' cancellation, and returning an ExportResult.
Imports Ixtelix.DBExpImp.Api
Imports System.Threading
Imports System.Threading.Tasks

Friend Interface IExportServiceAdapter
    Function ExecuteAsync(request As ExportRequest, progress As IProgress(Of ExportImportProgress), cancellationToken As CancellationToken) As Task(Of ExportResult)
End Interface
