' Public import entry point: it validates the request, runs ImportWorkflow on a pool thread and
' turns the workflow's counts into an ImportResult. Progress travels two ways. Report posts the
' start and completion messages directly, while CreateProgressCallbacks maps the workflow's
' extract, table, preparation, copy and cleanup events onto ExportImportPhase values. A null
' progress receiver is allowed and silences every report.
Imports System.Threading
Imports System.Threading.Tasks

''' <summary>
''' Stellt die öffentliche Import-API bereit.
''' </summary>
Public NotInheritable Class ImportService

    ''' <summary>
    ''' Importiert Tabellendaten und optional verschlüsselte zusätzliche Inhalte in eine Datenbank.
    ''' </summary>
    ''' <param name="request">Importauftrag mit Verbindungsdaten und Dump-Zielen.</param>
    ''' <param name="progress">Optionaler Progress-Empfänger.</param>
    ''' <param name="cancellationToken">Optionaler Abbruchtoken.</param>
    Public Function ExecuteAsync(request As ImportRequest,
                                 progress As IProgress(Of ExportImportProgress),
                                 cancellationToken As CancellationToken) As Task(Of ImportResult)
        If request Is Nothing Then
            Throw New ArgumentNullException(NameOf(request))
        End If

        ' Validation runs before Task.Run, so an invalid request throws to the caller rather than
        ' faulting the task.
        request.Validate()

        Return Task.Run(Function()
                            cancellationToken.ThrowIfCancellationRequested()
                            Report(progress, ExportImportPhase.Initializing, GlobalStrings.ProgressImportStarted)

                            ' The workflow gets the raw progress receiver as well as the callback
                            ' set built from it.
                            Dim workflowResult As ImportWorkflowResult = ImportWorkflow.Run(request, progress, DbExpImpLogging.Log, CreateProgressCallbacks(progress), cancellationToken)
                            ' An unsuccessful workflow becomes an exception, so its partial counts
                            ' are never returned to the caller.
                            If Not workflowResult.IsSuccessful Then
                                Throw New InvalidOperationException(GlobalStrings.ErrImportUnsuccessful)
                            End If

                            Report(progress, ExportImportPhase.Completing, GlobalStrings.ProgressImportCompleted)

                            Return New ImportResult() With {
                                .ImportedTableCount = workflowResult.ImportedTableCount,
                                .ImportedRowCount = workflowResult.ImportedRowCount,
                                .SkippedTableCount = workflowResult.SkippedTableCount,
                                .ImportedBinaryFileCount = workflowResult.ImportedBinaryFileCount,
                                .AdditionalContentCount = workflowResult.AdditionalContentCount,
                                .ReferentialCleanupDeletedRowCount = workflowResult.ReferentialCleanupDeletedRowCount
                            }
                        End Function, cancellationToken)
    End Function

    'API-spezifische Progress-Brücke der öffentlichen Import-Fassade.
    Private Shared Function CreateProgressCallbacks(progress As IProgress(Of ExportImportProgress)) As ImportWorkflowCallbacks
        Return New ImportWorkflowCallbacks() With {
            .ReportExtractStart = Sub(archivePath) Report(progress, ExportImportPhase.ExtractingArchive, IO.Path.GetFileName(archivePath)),
            .ReportExtractFile = Sub(currentFile, fileCount, fileName) Report(progress, ExportImportPhase.ExtractingArchive, IO.Path.GetFileName(fileName), New ProgressValue(currentFile, Math.Max(fileCount, 1), Nothing, False)),
            .ReportFilterTable = Sub(tableName, currentTable, tableCount) Report(progress, ExportImportPhase.ProcessingTables, tableName, New ProgressValue(currentTable, Math.Max(tableCount, 1), Nothing, False)),
            .ReportPrepareDataStart = Sub(unusedDirectoryName) Report(progress, ExportImportPhase.ProcessingTables, GlobalStrings.ProgressImportPreparingData),
            .ReportCopyDirectoryStart = Sub(directoryName) Report(progress, ExportImportPhase.ProcessingAdditionalContent, IO.Path.GetFileName(directoryName)),
            .ReportDeleteTempFilesStart = Sub(unusedDirectoryName) Report(progress, ExportImportPhase.Completing, GlobalStrings.ProgressDeleteTempFiles)
        }
    End Function

    'API-lokaler Progress-Adapter für öffentliche Rückmeldungen.
    Private Shared Sub Report(progress As IProgress(Of ExportImportProgress),
                              phase As ExportImportPhase,
                              message As String,
                              Optional overall As ProgressValue = Nothing,
                              Optional detail As ProgressValue = Nothing)
        If progress Is Nothing Then
            Return
        End If

        ' Omitted overall or detail values are replaced by a zero ProgressValue with its last flag
        ' True, so the receiver never gets Nothing for either.
        progress.Report(New ExportImportProgress(phase, message, If(overall, New ProgressValue(0, 0, Nothing, True)), If(detail, New ProgressValue(0, 0, Nothing, True))))
    End Sub

End Class
