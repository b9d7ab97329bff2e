' Forwards import requests to a wrapped ImportService through the IImportServiceAdapter interface.
' The request, progress sink and cancellation token are passed through unchanged, and the
' service's task is returned as is.
Imports System.Threading
Imports System.Threading.Tasks
Imports Ixtelix.DBExpImp.Api

Friend NotInheritable Class ImportServiceAdapter
    Implements IImportServiceAdapter

    Private ReadOnly importService As ImportService

    Public Sub New(importService As ImportService)
        ' A null service is rejected here, so ExecuteAsync never has to check for it.
        If importService Is Nothing Then Throw New ArgumentNullException(NameOf(importService))
        Me.importService = importService
    End Sub

    Public Function ExecuteAsync(request As ImportRequest, progress As IProgress(Of ExportImportProgress), cancellationToken As CancellationToken) As Task(Of ImportResult) Implements IImportServiceAdapter.ExecuteAsync
        Return importService.ExecuteAsync(request, progress, cancellationToken)
    End Function

End Class
