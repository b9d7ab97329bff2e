' Runs an export on a thread-pool task and reports its course to an optional IProgress.
' ExecuteAsync checks and validates the request on the calling thread. Inside the task it reports
' the start and hands the request to ExportWorkflow.Run, together with callbacks that map workflow
' events to progress phases. It then packs the workflow counts into an ExportResult. Report is the
' single place that builds snapshots, and it fills missing progress values with indeterminate
' ones.
Imports System.Threading

Public NotInheritable Class ExportService

    Public Function ExecuteAsync(ByVal request As ExportRequest,
                                 ByVal progress As IProgress(Of ExportImportProgress),
                                 ByVal cancellationToken As CancellationToken) As Task(Of ExportResult)
        ' The null check and Validate run before Task.Run, so anything they throw reaches the
        ' caller directly rather than through the returned task.
        If request Is Nothing Then
            Throw New ArgumentNullException(NameOf(request))
        End If

        request.Validate()

        Return Task.Run(
            Function() As ExportResult
                ' Passing the token to Task.Run cancels a task that has not started yet. This
                ' check also ends the task as cancelled if cancellation was requested just before
                ' the body ran.
                cancellationToken.ThrowIfCancellationRequested()

                Report(progress, ExportImportPhase.Initializing, GlobalStrings.ProgressExportStarted)

                Dim workflowResult As ExportWorkflowResult = ExportWorkflow.Run(request, progress,
                                                                                CreateProgressCallbacks(progress),
                                                                                cancellationToken)

                ' An unsuccessful workflow faults the task with an InvalidOperationException, so
                ' no ExportResult is returned.
                If Not workflowResult.IsSuccessful Then
                    Throw New InvalidOperationException(GlobalStrings.ErrExportUnsuccessful)
                End If

                Report(progress, ExportImportPhase.Completing, GlobalStrings.ProgressExportCompleted)

                Return New ExportResult() With {
                    .OutputFilePath = request.OutputFilePath,
                    .ExportedTableCount = workflowResult.ExportedTableCount,
                    .ExportedRowCount = workflowResult.ExportedRowCount,
                    .ExportedBinaryFileCount = workflowResult.ExportedBinaryFileCount,
                    .AdditionalContentCount = workflowResult.AdditionalContentCount
                }
            End Function, cancellationToken)
    End Function

    Private Shared Function CreateProgressCallbacks(ByVal progress As IProgress(Of ExportImportProgress)) As ExportWorkflowCallbacks
        Return New ExportWorkflowCallbacks() With {
            .ReportCopyFilesStart = Sub(fileCount)
                                        ' Math.Max keeps the maximum at least 1, so a copy of 0
                                        ' files shows as 0 of 1.
                                        Report(progress, ExportImportPhase.ProcessingAdditionalContent, GlobalStrings.ProgressAdditionalFilesExported,
                                               New ProgressValue(0, Math.Max(fileCount, 1), Nothing, False), Nothing)
                                    End Sub,
            .ReportCopyFile = Sub(currentFile, fileName)
                                  ' The maximum follows the current file number, so each file
                                  ' shows as complete; for example, file 3 gives 3 of 3 and file 0
                                  ' gives 0 of 1.
                                  Report(progress, ExportImportPhase.ProcessingAdditionalContent, IO.Path.GetFileName(fileName),
                                         New ProgressValue(currentFile, Math.Max(currentFile, 1), Nothing, False), Nothing)
                              End Sub,
            .ReportCopyDirectoryStart = Sub(directoryName)
                                            Report(progress, ExportImportPhase.ProcessingAdditionalContent, IO.Path.GetFileName(directoryName))
                                        End Sub,
            .ReportArchiveStart = Sub(archivePath)
                                      Report(progress, ExportImportPhase.CreatingArchive, IO.Path.GetFileName(archivePath))
                                  End Sub,
            .ReportArchiveFile = Sub(currentFile, fileCount, fileName)
                                     Report(progress, ExportImportPhase.CreatingArchive, IO.Path.GetFileName(fileName),
                                            New ProgressValue(currentFile, Math.Max(fileCount, 1), Nothing, False), Nothing)
                                 End Sub,
            .ReportDeleteTempFilesStart = Sub(unusedDirectoryName) Report(progress, ExportImportPhase.Completing, GlobalStrings.ProgressDeleteTempFiles)
        }
    End Function

    Private Shared Sub Report(ByVal progress As IProgress(Of ExportImportProgress), ByVal phase As ExportImportPhase, ByVal message As String,
                           Optional ByVal overall As ProgressValue = Nothing, Optional ByVal detail As ProgressValue = Nothing)
        If progress IsNot Nothing Then
            ' Missing values become 0 of 0 marked indeterminate, so snapshots from this method
            ' always carry both readings. With no progress given, nothing is built.
            progress.Report(New ExportImportProgress(phase, message, If(overall, New ProgressValue(0, 0, Nothing, True)), If(detail, New ProgressValue(0, 0, Nothing, True))))
        End If
    End Sub

End Class
