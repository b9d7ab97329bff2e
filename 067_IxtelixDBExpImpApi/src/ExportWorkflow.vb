' Runs a database export from start to finish: it clears a working directory, opens a database
' context, resolves and checks the tables to export, writes them through an ExportTask, copies
' additional content next to them, and packs that directory into a ZIP archive, optionally
' encrypted. Run is the only non-private member. The private helpers share no fields; they receive
' the request, the working directory path and the callbacks as arguments. The order of phases
' matters: tables are written before additional content is copied, and the directory is cleaned up
' before it is zipped. Deletion of the working directory is attempted in the Finally block,
' whatever the outcome.
Option Strict On

Imports System.Data
Imports System.IO
Imports Ixtelix.Core.Logging
Imports Ixtelix.Coding

''' <summary>
''' Orchestrates database export phases without public API wrapper concerns.
''' </summary>
Friend NotInheritable Class ExportWorkflow
    ''' <summary>
    ''' Prevents instantiation of the internal static workflow facade.
    ''' </summary>
    Private Sub New()
    End Sub
    ''' <summary>
    ''' Runs the requested export through an internal workflow boundary.
    ''' </summary>
    ''' <param name="request">Internal export request.</param>
    ''' <param name="progress">Structured progress reporter.</param>
    ''' <param name="callbacks">Legacy callback bridge for incremental migration.</param>
    ''' <param name="ct">Cancellation token.</param>
    ''' <returns>Lightweight export result.</returns>
    Friend Shared Function Run(request As ExportRequest, progress As IProgress(Of ExportImportProgress), callbacks As ExportWorkflowCallbacks, Optional ct As System.Threading.CancellationToken = Nothing) As ExportWorkflowResult
        ' The request is validated before anything touches the disk or the database.
        If request Is Nothing Then Throw New ArgumentNullException(NameOf(request))
        request.Validate()
        ' An empty callback set replaces a missing one, so every later callback can be invoked
        ' with ?.Invoke without checking callbacks itself.
        If callbacks Is Nothing Then callbacks = New ExportWorkflowCallbacks()

        ' A non-blank WorkingDirectory in the request wins; otherwise the shared temp directory
        ' from FileSystemHelper is used.
        Dim exportDirectory = GetWorkingDirectory(request)
        Dim runStopwatch = Stopwatch.StartNew()
        ' It stays Nothing until ExportTables returns; it is only read on paths after that call.
        Dim tableResult As ExportTaskResult = Nothing

        ' Every log line of the run, including the total time written in Finally, falls inside
        ' this run scope.
        Using DbExpImpLogging.BeginRun()
            Try
                LogStart(request)
                ' The export is built in a temporary directory first so no archive is published before all
                ' selected tables were written.
                DbExpImpLogging.Log.Info(String.Format(GlobalStrings.MsgTempDirectoryDeleteStarted, exportDirectory))
                ' Leftovers from an earlier run are removed so the archive can only contain output
                ' of this run.
                FileSystemHelper.DeleteDirectoryForce(exportDirectory, True)
                DbExpImpLogging.Log.Info(String.Format(GlobalStrings.MsgTempDirectoryDeleteCompleted, exportDirectory))
                ' The context stays open until the archive is written, so the connection is held
                ' through the copy and archive phases.
                Using databaseContext = New DbExpImpDatabaseContext(request.Connection, True, False)
                    ' The source database remains the preflight truth.
                    Dim exportTables = PrepareExportTables(request, databaseContext)

                    ' PrepareExportTables already replaces an empty request selection with all
                    ' database tables, so a count of zero here means there is nothing left to
                    ' export.
                    If exportTables.Count = 0 Then
                        Throw New InvalidOperationException(GlobalStrings.ErrNoExportTableSelected)
                    End If

                    ' The row total is only used for the scope log line.
                    Dim importRows = databaseContext.GetRowCount(exportTables)
                    DbExpImpLogging.Log.Info(String.Format(GlobalStrings.MsgExportScope, exportTables.Count, importRows))
                    If IsExportIntegrityCheckEnabled(request.IntegrityCheck) Then
                        ReportProgress(progress, ExportImportPhase.Validating, GlobalStrings.MsgExportIntegrityCheckStarted)
                        DbExpImpLogging.Log.Info(GlobalStrings.MsgExportIntegrityCheckStarted)
                    End If
                    ' This is called even when no check flag is set; the options are passed
                    ' through, and the progress and log lines above only appear when at least one
                    ' flag is on.
                    databaseContext.ValidateExportIntegrity(exportTables, request.IntegrityCheck, DbExpImpLogging.Log, ct)

                    Dim tableExportTask As New ExportTask(request, databaseContext, exportDirectory, progress, DbExpImpLogging.Log, ct)
                    ' Only ReportTable and SetCurrentDataReader reach the table task; the other
                    ' callbacks are used by this class itself.
                    tableResult = tableExportTask.ExportTables(exportTables, callbacks.ToExportTaskCallbacks(), 0)
                    ' Abort before archive creation after a table-level failure so no misleading complete
                    ' package is produced.
                    If Not tableResult.IsSuccessful Then Return ExportWorkflowResult.Failed()

                    ' Cancellation is checked between phases, so a cancel after the table export
                    ' stops before any content is copied or any archive is written.
                    ct.ThrowIfCancellationRequested()
                    ' Content is copied into the working directory before zipping, so it ends up
                    ' inside the archive.
                    CopyAdditionalContent(request, exportDirectory, callbacks, ct)
                    ct.ThrowIfCancellationRequested()
                    CreateArchive(exportDirectory, request, callbacks, ct)
                End Using

                ' The additional content count is the number of request entries, not the number of
                ' files copied from them.
                DbExpImpLogging.Log.Info(String.Format(GlobalStrings.MsgExportCompleted, tableResult.ExportedTableCount, tableResult.ExportedRowCount, tableResult.ExportedBinaryFileCount, request.AdditionalContents.Count))
                Return ExportWorkflowResult.Succeeded(tableResult.ExportedTableCount, tableResult.ExportedRowCount, tableResult.ExportedBinaryFileCount, request.AdditionalContents.Count)

            Catch exOperationCanceled As OperationCanceledException
                ' This catch is placed before the general one, so a cancellation is logged as info
                ' instead of fatal; Throw rethrows it with its original stack.
                DbExpImpLogging.Log.Info(GlobalStrings.MsgExportCanceled)
                Throw
            Catch ex As Exception
                DbExpImpLogging.Log.Fatal(GlobalStrings.ErrExportUnsuccessful, ex)
                Throw
            Finally
                ' Finally also runs on the early Return after a failed table export, so the total
                ' time is logged and the working directory is cleaned up in that case too.
                runStopwatch.Stop()
                DbExpImpLogging.Log.Info(String.Format(GlobalStrings.MsgTotalTime, DbExpImpTextConversion.FormatDuration(runStopwatch.Elapsed)))
                TryDeleteTempDirectory(exportDirectory, callbacks)
            End Try
        End Using
    End Function

    ''' <summary>
    ''' Copies file, directory and regular-expression based additional content plans.
    ''' </summary>
    Private Shared Sub CopyAdditionalContent(request As ExportRequest, dumpRootDirectoryName As String, callbacks As ExportWorkflowCallbacks, ct As System.Threading.CancellationToken)
        ' Each plan either lists explicit files or names a source directory; copiedItemCount
        ' counts the files in either case.
        For Each copyPlan In DumpAdditionalContentCopyPlanner.CreateExportPlans(request, dumpRootDirectoryName)
            ct.ThrowIfCancellationRequested()

            DbExpImpLogging.Log.Info(String.Format(GlobalStrings.MsgExportAdditionalContentCopyStarted, copyPlan.ArchiveDirectoryName, copyPlan.SourceDirectoryName))
            Dim copiedItemCount As Integer = 0

            If copyPlan.HasExplicitFiles Then
                Dim fileNumber As Integer = 0
                ' The total is reported first, then each file with a 1-based number; for three
                ' files that is start(3), then 1, 2 and 3.
                callbacks.ReportCopyFilesStart?.Invoke(copyPlan.Files.Count)
                For Each sourceFileName In copyPlan.Files
                    ct.ThrowIfCancellationRequested()
                    fileNumber += 1
                    callbacks.ReportCopyFile?.Invoke(fileNumber, sourceFileName)
                    CopyFile(sourceFileName, copyPlan)
                    copiedItemCount += 1
                Next
            Else
                ' The directory branch only reports its start; single files inside it are only
                ' logged.
                callbacks.ReportCopyDirectoryStart?.Invoke(copyPlan.SourceDirectoryName)
                copiedItemCount += CopyDirectory(copyPlan, ct)
            End If

            DbExpImpLogging.Log.Info(String.Format(GlobalStrings.MsgExportAdditionalContentCopyCompleted, copyPlan.ArchiveDirectoryName, copiedItemCount))
        Next
    End Sub

    Private Shared Sub CopyFile(sourceFileName As String, copyPlan As DumpAdditionalContentCopyPlan)
        ' An explicit DestinationFileName overrides the plan directory; otherwise the source name
        ' is kept, so C:\in\a.txt with destination directory D becomes D\a.txt.
        Dim destinationFileName = If(copyPlan.DestinationFileName,
            Path.Combine(copyPlan.DestinationDirectoryName, Path.GetFileName(sourceFileName)))
        ' The parent directory is created first, because File.Copy does not create missing
        ' directories; an existing target is overwritten.
        Directory.CreateDirectory(Path.GetDirectoryName(destinationFileName))
        File.Copy(sourceFileName, destinationFileName, True)
        DbExpImpLogging.Log.Info(String.Format(GlobalStrings.MsgAdditionalContentFileCopied, sourceFileName, destinationFileName))
    End Sub

    Private Shared Function CopyDirectory(copyPlan As DumpAdditionalContentCopyPlan, ct As System.Threading.CancellationToken) As Integer
        If copyPlan Is Nothing Then Throw New ArgumentNullException(NameOf(copyPlan))
        ' IncludeSubdirectories decides whether nested files are taken or only the top level.
        Dim fileSearchOption = If(copyPlan.IncludeSubdirectories, SearchOption.AllDirectories, SearchOption.TopDirectoryOnly)
        Directory.CreateDirectory(copyPlan.DestinationDirectoryName)
        Dim copiedFileCount As Integer
        ' GetFiles builds the full list before copying starts; cancellation is then checked before
        ' each file.
        For Each sourceFileName As String In Directory.GetFiles(copyPlan.SourceDirectoryName, "*", fileSearchOption)
            ct.ThrowIfCancellationRequested()
            ' The source directory prefix and any leading separators are removed to keep the tree
            ' layout: source C:\data with file C:\data\sub\f.txt gives sub\f.txt, copied to
            ' destination\sub\f.txt.
            Dim relativeFileName = sourceFileName.Substring(copyPlan.SourceDirectoryName.Length).
                TrimStart(Path.DirectorySeparatorChar, Path.AltDirectorySeparatorChar)
            Dim destinationFileName = Path.Combine(copyPlan.DestinationDirectoryName, relativeFileName)
            ' Nested relative paths need their own subdirectory under the destination before
            ' copying.
            Directory.CreateDirectory(Path.GetDirectoryName(destinationFileName))
            File.Copy(sourceFileName, destinationFileName, True)
            DbExpImpLogging.Log.Info(String.Format(GlobalStrings.MsgAdditionalContentFileCopied, sourceFileName, destinationFileName))
            copiedFileCount += 1
        Next
        Return copiedFileCount
    End Function

    Private Shared Sub CreateArchive(exportDirectory As String, request As ExportRequest, callbacks As ExportWorkflowCallbacks, ct As System.Threading.CancellationToken)
        ' The start callback fires before the cancellation check, so a caller may see a start
        ' without an archive.
        callbacks.ReportArchiveStart?.Invoke(request.ArchivePath)
        ct.ThrowIfCancellationRequested()
        ' Cleanup must happen before archive creation so the package reflects the selected export tables only.
        DumpArchiveWriter.CleanupSourceDirectory(exportDirectory)
        DbExpImpLogging.Log.Info(String.Format(GlobalStrings.MsgExportArchiveCreationStarted, request.ArchivePath))
        If request.Encryption Is Nothing Then
            DumpArchiveWriter.SaveDirectoryToZip(exportDirectory, request.ArchivePath, callbacks.ReportArchiveFile, ct)
            DbExpImpLogging.Log.Info(String.Format(GlobalStrings.MsgExportArchiveCreated, request.ArchivePath))
            Return
        End If

        ' Encryption happens after the archive is complete. The plain ZIP is never a requested output and
        ' exists only as intermediate state in a sibling temporary file.
        Dim archiveDirectory = Path.GetDirectoryName(Path.GetFullPath(request.ArchivePath))
        ' GetDirectoryName returns Nothing for a root path, in which case the system temp path is
        ' used.
        Dim workingDirectory = If(String.IsNullOrWhiteSpace(archiveDirectory), Path.GetTempPath(), archiveDirectory)
        ' Both temporary names are new GUIDs in the N format, so they cannot clash with each other
        ' or with existing files.
        Dim plainArchiveFile = Path.Combine(workingDirectory, Guid.NewGuid().ToString("N") & ".tmp")
        Dim encryptedArchiveFile = Path.Combine(workingDirectory, Guid.NewGuid().ToString("N") & ".tmp")
        Try
            DumpArchiveWriter.SaveDirectoryToZip(exportDirectory, plainArchiveFile, callbacks.ReportArchiveFile, ct)
            DumpEncryptionContainer.EncryptZipFile(plainArchiveFile, encryptedArchiveFile, request.Encryption.Password, ct)
            ' Only the encrypted file is moved to the requested path; the plain ZIP is never
            ' placed there.
            DumpArchiveWriter.ReplaceFile(encryptedArchiveFile, request.ArchivePath)
            DbExpImpLogging.Log.Info(String.Format(GlobalStrings.MsgExportArchiveCreated, request.ArchivePath))
        Finally
            ' Whichever temporary file still exists is deleted, whether encryption succeeded,
            ' failed or was canceled.
            If File.Exists(plainArchiveFile) Then
                File.Delete(plainArchiveFile)
            End If
            If File.Exists(encryptedArchiveFile) Then
                File.Delete(encryptedArchiveFile)
            End If
        End Try
    End Sub

    Private Shared Sub DeleteTempDirectory(exportDirectory As String, callbacks As ExportWorkflowCallbacks)
        DbExpImpLogging.Log.Info(String.Format(GlobalStrings.MsgTempDirectoryDeleteStarted, exportDirectory))
        callbacks.ReportDeleteTempFilesStart?.Invoke(exportDirectory)
        ' The second argument differs from the one used in Run at the start of the export.
        FileSystemHelper.DeleteDirectoryForce(exportDirectory, False)
        DbExpImpLogging.Log.Info(String.Format(GlobalStrings.MsgTempDirectoryDeleteCompleted, exportDirectory))
    End Sub

    Private Shared Sub TryDeleteTempDirectory(exportDirectory As String, callbacks As ExportWorkflowCallbacks)
        Try
            ' Temporary output cleanup is best-effort final hygiene; it must not hide the export result.
            DeleteTempDirectory(exportDirectory, callbacks)
        Catch ex As Exception
            ' TryDeleteTempDirectory runs in Run's Finally block, so an exception escaping here
            ' would replace the export's result or original exception; it is logged as a warning
            ' with its message and exception object instead.
            DbExpImpLogging.Log.Warning(New LogEntry(String.Format(GlobalStrings.MsgExportTempDirectoryDeleteFailed, exportDirectory, ex.Message), ex))
        End Try
    End Sub

    Private Shared Sub LogStart(request As ExportRequest)
        DbExpImpLogging.Log.Info(GlobalStrings.MsgExportStarted)
        DbExpImpLogging.Log.Info(RequestLogFormatter.FormatExport(request))
        DbExpImpLogging.Log.Info(String.Format(GlobalStrings.MsgExportSelectedTables, GetSelectedTablesText(request)))
        DbExpImpLogging.Log.Info(String.Format(GlobalStrings.MsgPathExport, request.ArchivePath))
        DbExpImpLogging.Log.Debug(GlobalStrings.MsgStartingAsyncTaskExport)
    End Sub

    Private Shared Function GetSelectedTablesText(request As ExportRequest) As String
        ' An empty table list means all tables, matching the fallback in PrepareExportTables.
        Return If(request.Tables.Count = 0,
            GlobalStrings.MsgAllTablesSelectedForExport,
            DbExpImpTextConversion.ConvertListToString(request.Tables.Select(Function(table) table.ToString()).ToList(), ", "))
    End Function

    Private Shared Function PrepareExportTables(request As ExportRequest, databaseContext As DbExpImpDatabaseContext) As TableSelectionStateCollection
        ' The source database is the authoritative preflight view for exports. Only existing
        ' tables may end up in the dump package.
        Dim exportTables = RequestTableSelectionMapper.ToStateCollection(request, TableSelectionSource.Argument)

        If exportTables.Count = 0 Then
            ' When the request names no tables, every table of the source database is exported.
            exportTables = databaseContext.GetTables()
        End If

        ' Missing tables are collected rather than reported one at a time, so a single error names
        ' all of them.
        Dim missingTables As New List(Of String)

        For Each table In exportTables
            If Not databaseContext.ExistsTable(table.TableName) Then
                missingTables.Add(table.TableName)
                Continue For
            End If
            ' Column names are only added for tables that exist in the database.
            AddColumnInfos(databaseContext, table)
        Next

        If missingTables.Count > 0 Then
            Throw New InvalidOperationException($"The following tables do not exist in the database: {String.Join(", ", missingTables)}")
        End If

        Return exportTables.Optimize()
    End Function

    Private Shared Sub ReportProgress(progress As IProgress(Of ExportImportProgress), phase As ExportImportPhase, message As String)
        ' A missing reporter is ignored, so progress is optional for Run.
        progress?.Report(New ExportImportProgress(
            phase,
            message,
            New ProgressValue(0, 0, Nothing, True),
            New ProgressValue(0, 0, Nothing, True)))
    End Sub

    Private Shared Function IsExportIntegrityCheckEnabled(options As ExportIntegrityCheckOptions) As Boolean
        ' Null options mean no check; any one of the three flags is enough to report the
        ' validation phase.
        Return Not options Is Nothing AndAlso
            (options.CheckForeignKeyTrust OrElse options.CheckDisabledForeignKeys OrElse options.CheckExistingForeignKeyViolations)
    End Function

    ''' <summary>
    ''' Column names are added in the order GetColumns returns them.
    ''' </summary>
    Private Shared Sub AddColumnInfos(databaseContext As DbExpImpDatabaseContext, table As TableSelectionState)
        ' The runtime state receives the column layout of the source table.
        Dim shemaColumns = databaseContext.GetColumns(table.TableName)

        For Each shemaColumn In shemaColumns
            table.AddColumnName(shemaColumn.ColumnName)
        Next
    End Sub

    Private Shared Function GetWorkingDirectory(request As ExportRequest) As String
        ' A blank or whitespace-only working directory counts as not set.
        If Not String.IsNullOrWhiteSpace(request.WorkingDirectory) Then Return request.WorkingDirectory
        Return FileSystemHelper.GetIxtelixTempDir()
    End Function
End Class
