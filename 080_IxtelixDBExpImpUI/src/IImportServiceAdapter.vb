' Import counterpart of the export adapter: it runs an ImportRequest asynchronously with progress
' reports and cancellation, and returns an ImportResult.
Imports Ixtelix.DBExpImp.Api
Imports System.Threading
Imports System.Threading.Tasks

Friend Interface IImportServiceAdapter
    Function ExecuteAsync(request As ImportRequest, progress As IProgress(Of ExportImportProgress), cancellationToken As CancellationToken) As Task(Of ImportResult)
End Interface
