' Runs one import of a dump file into a target database on a background task and returns counts of
' what was loaded. StartImport drives a fixed sequence inside one run context and one transaction:
' read the dump structure, merge the request's table selections, map to the target schema,
' validate, disable foreign keys, delete data for overwrite tables, load keys, write rows table by
' table, check parent keys, run referential cleanup, re-enable foreign keys and commit. The
' progress reporter is shared state that each Prepare helper reconfigures for the next phase, so
' any report depends on the phase set just before it. On cancellation or any failure the
' transaction is rolled back, foreign keys this run disabled are re-enabled, and the exception is
' rethrown.
Imports System.Collections.Generic
Imports System.Data.SqlClient
Imports System.Linq
Imports System.Threading
Imports Ixtelix.Core.Logging
Imports Ixtelix.Data.Info

Friend Class ImportTask
    Private ReadOnly request As ImportRequest
    Private ReadOnly dumpFilePath As String
    Private ReadOnly log As SimpleLoggerBase
    ''' <summary>
    ''' Single reporter reused by every phase; phase, counters and text formats are overwritten step
    ''' by step rather than recreated.
    ''' </summary>
    Private ReadOnly progressReporter As ExportImportProgressReporter
    ''' <summary>
    ''' Passed to Task.Run and to the run context, and checked between steps and inside per-table
    ''' loops; a default token is never canceled.
    ''' </summary>
    Private ReadOnly importCancellationToken As CancellationToken

    ''' <summary>
    ''' The request and path are required, but log is stored without a check. The reporter starts in
    ''' the row phase with table and row texts, which the Prepare helpers replace once the import
    ''' runs.
    ''' </summary>
    Public Sub New(request As ImportRequest, dumpFilePath As String, progress As IProgress(Of ExportImportProgress), log As SimpleLoggerBase, Optional ct As CancellationToken = Nothing)
        If request Is Nothing Then
            Throw New ArgumentNullException(NameOf(request))
        End If
        If String.IsNullOrWhiteSpace(dumpFilePath) Then
            Throw New ArgumentException(GlobalStrings.ErrFilePathIsEmpty, NameOf(dumpFilePath))
        End If

        Me.request = request
        Me.dumpFilePath = dumpFilePath
        Me.log = log
        importCancellationToken = ct
        progressReporter = New ExportImportProgressReporter(progress) With {
            .Phase = ExportImportPhase.ProcessingRows,
            .ProgressTextFormat = GlobalStrings.ProgressImportTable,
            .SubProgressTextFormat = GlobalStrings.ProgressImportRow
        }
    End Sub

    Public Function StartImp() As Task(Of ImportTaskResult)
        ' If the token is already canceled when Task.Run is called, the task ends canceled without
        ' running StartImport; later cancellation is seen only at the explicit
        ' ThrowIfCancellationRequested checks.
        Return Task.Run(Of ImportTaskResult)(AddressOf StartImport, importCancellationToken)
    End Function

    Private ReadOnly Property IsCancellationRequested As Boolean
        Get
            Return importCancellationToken.IsCancellationRequested
        End Get
    End Property

    Private Function StartImport() As ImportTaskResult
        ' True only while this run has disabled foreign keys and still owes re-enabling them; the
        ' catch blocks read it to decide whether to re-enable.
        Dim foreignKeysDisabled As Boolean
        ' The Using block disposes the context after either Commit or the rollback in the catch
        ' blocks.
        Using context = CreateRunContext()
            Try
                log.Info(String.Format(GlobalStrings.MsgImportStartedAt, DateTime.Now.ToString("G")))
                progressReporter.IsIndeterminate = True
                progressReporter.SubIsIndeterminate = False
                ' First report carries no texts and -1 for every count, with only the overall bar
                ' indeterminate.
                progressReporter.Report(Nothing, -1, Nothing, -1, -1, Nothing, Nothing, -1, Nothing, -1, -1, Nothing)
                PreparePreparationProgress(GlobalStrings.MsgImportDumpStructureReadStarted)
                ' Open reads the dump structure; the log line then reports how many tables were
                ' read.
                context.Open()
                log.InfoFormat(GlobalStrings.MsgImportDumpStructureReadCompleted, context.DumpReader.Tables.Count)

                ' Request selections are merged before the transaction and the target mapping, so
                ' tables, filters, load types and overrides added by the request take part in
                ' every later step.
                ApplyRequestTableSelections(context.DumpReader)
                Dim dataFile As DumpReader
                ' Everything from here to Commit runs in this transaction, which both catch blocks
                ' roll back.
                context.BeginTransaction()
                dataFile = context.DumpReader
                PreparePreparationProgress(GlobalStrings.MsgImportTargetSchemaMappingStarted)
                ' Mapping runs before the checks below that read ExistsInTargetDatabase on tables
                ' and columns.
                dataFile.UpdateTargetInfos(context.DatabaseInfo)
                log.Info(GlobalStrings.MsgImportTargetSchemaMappingCompleted)
                ValidateImportValueColumns(dataFile)
                Dim tableOrder = New ImportTableOrder(context)
                PreparePreparationProgress(GlobalStrings.MsgImportTableOrderValidationStarted)
                tableOrder.ValidateForDataImport(dataFile.Tables)
                log.Info(GlobalStrings.MsgImportTableOrderValidationCompleted)

                PrepareValidationProgress(GlobalStrings.MsgImportIntegrityCheckStarted)
                ' Integrity is checked before any data is changed, so a failure here leaves
                ' nothing to undo but the open transaction.
                context.DatabaseContext.ValidateImportIntegrityBeforeDataChange(dataFile.TableSelections, request.IntegrityCheck, log)

                PrepareProcessingRowsProgress()
                Dim cleanupService = New ReferentialCleanupService(context, dataFile)
                ' Prepared before any delete or load and executed only after all rows are in; its
                ' deleted row count goes into the result.
                cleanupService.Prepare()
                ' The overall bar counts one step per dump table; SetNextProgress advances it.
                progressReporter.MaxCount = dataFile.Tables.Count

                ' Foreign keys are disabled before existing data is deleted and rows are loaded;
                ' the returned flag records whether re-enabling is owed.
                foreignKeysDisabled = DisableForeignKeysForDataImport(context, dataFile)
                DeleteExistingDataIfNeeded(context, dataFile)

                log.Info(GlobalStrings.MsgDataIsBeingImported)
                Dim loader = New ImportKeyLoader(context)
                ' LoadKeys receives SetNextProgress as its step callback and ConfigureKeyProgress
                ' to switch the progress texts to key setup.
                loader.LoadKeys(dataFile, Sub()
                                              SetNextProgress()
                                          End Sub, AddressOf ConfigureKeyProgress)

                importCancellationToken.ThrowIfCancellationRequested()
                Dim result = LoadDataToTables(context, dataFile)
                importCancellationToken.ThrowIfCancellationRequested()

                log.Info(GlobalStrings.MsgValidateForeignKeyParents)
                PrepareFinalizingProgress(GlobalStrings.MsgValidateForeignKeyParents)
                ' Runs while foreign keys are still disabled, checking imported child values
                ' against existing parents.
                ValidateImportedForeignKeyParents(context, dataFile)
                importCancellationToken.ThrowIfCancellationRequested()

                log.Info(GlobalStrings.MsgRunReferentialCleanup)
                PrepareFinalizingProgress(GlobalStrings.MsgRunReferentialCleanup)
                result.ReferentialCleanupDeletedRowCount = cleanupService.Execute()
                importCancellationToken.ThrowIfCancellationRequested()

                log.Info(GlobalStrings.MsgEnableRelations)
                PrepareFinalizingProgress(GlobalStrings.MsgEnableRelations)
                EnableForeignKeysForDataImport(context, dataFile, foreignKeysDisabled)
                ' Cleared right after re-enabling so a failure in revalidation or Commit does not
                ' try to enable the keys a second time.
                foreignKeysDisabled = False
                ' Revalidation runs after keys are back on and before Commit, so a violation it
                ' reports throws and the whole import is rolled back.
                ValidateRevalidatedForeignKeysIfRequested(context, dataFile)
                context.Commit()
                log.Info(GlobalStrings.MsgDataImported)
                Return result
            Catch ex As OperationCanceledException
                log.Info(GlobalStrings.MsgImportCanceled)
                RollbackAndEnableForeignKeysAfterFailedImport(context, context.DumpReader, foreignKeysDisabled)
                Throw
            Catch ex As Exception
                ' SQL errors get extra logging that includes the target database info before the
                ' shared rollback.
                If TypeOf ex Is SqlException Then
                    ImportSqlExceptionHandler.LogSqlImportException(log, context.DatabaseInfo, CType(ex, SqlException))
                End If
                RollbackAndEnableForeignKeysAfterFailedImport(context, context.DumpReader, foreignKeysDisabled)
                Throw
            End Try
        End Using
    End Function

    Private Sub DeleteExistingDataIfNeeded(context As ImportRunContext, dataFile As DumpReader)
        ' Only when at least one table's effective load type is Overwrite; otherwise no delete
        ' step runs and the progress texts stay as they are.
        If dataFile.Tables.Any(Function(table) context.GetEffectiveLoadType(table) = LoadType.Overwrite) Then
            progressReporter.ProgressTextFormat = GlobalStrings.ProgressDeleteDataFromTable
            progressReporter.MaxCount = dataFile.Tables.Count
            DeleteSelectedTablesForOverwrite(context, dataFile)
            log.Info(GlobalStrings.MsgExistingDataDeleted)
        End If
    End Sub

    ''' <summary>
    ''' Each value override must name a column that is in the dump table and also in the target
    ''' table. Tables without a selection, without overrides or missing from the target are skipped.
    ''' For example, an override for a column the dump table lacks throws
    ''' ErrImportValueColumnMissingInDump before any data changes.
    ''' </summary>
    Private Sub ValidateImportValueColumns(dataFile As DumpReader)
        If dataFile Is Nothing Then Throw New ArgumentNullException(NameOf(dataFile))
        For Each table In dataFile.Tables
            Dim selection = table.GetImportSelection()
            If selection Is Nothing OrElse selection.ValueOverrides.Count = 0 OrElse table.ExistsInTargetDatabase = False Then
                Continue For
            End If
            For Each valueOverride In selection.ValueOverrides
                Dim dumpColumn = table.Find(valueOverride.ColumnName)
                If dumpColumn Is Nothing Then
                    Throw New InvalidOperationException(String.Format(GlobalStrings.ErrImportValueColumnMissingInDump, valueOverride.ColumnName, table.TableName))
                End If
                If dumpColumn.ExistsInTargetDatabase = False Then
                    Throw New InvalidOperationException(String.Format(GlobalStrings.ErrImportValueColumnMissingInTarget, valueOverride.ColumnName, table.TableName))
                End If
            Next
        Next
    End Sub

    Private Sub DeleteSelectedTablesForOverwrite(context As ImportRunContext, dataFile As DumpReader)
        progressReporter.IsIndeterminate = True
        log.Info(GlobalStrings.MsgOverwriteExistingData)
        PrepareDeleteProgress()
        DeleteSelectedTables(context, dataFile)
    End Sub

    ''' <summary>
    ''' Returns what DisableForeignKeys reports, which StartImport keeps to know whether re-enabling
    ''' is owed.
    ''' </summary>
    Private Function DisableForeignKeysForDataImport(context As ImportRunContext, dataFile As DumpReader) As Boolean
        If context Is Nothing Then Throw New ArgumentNullException(NameOf(context))
        If dataFile Is Nothing Then Throw New ArgumentNullException(NameOf(dataFile))

        log.Info(GlobalStrings.MsgDisableRelations)
        Return context.DatabaseContext.DisableForeignKeys(dataFile.TableSelections)
    End Function

    ''' <summary>
    ''' Does nothing unless keys were disabled. A missing IntegrityCheck counts as both options
    ''' False.
    ''' </summary>
    Private Sub EnableForeignKeysForDataImport(context As ImportRunContext, dataFile As DumpReader, foreignKeysDisabled As Boolean)
        If foreignKeysDisabled Then
            If context Is Nothing Then Throw New ArgumentNullException(NameOf(context))
            If dataFile Is Nothing Then Throw New ArgumentNullException(NameOf(dataFile))

            Dim integrityCheck = request.IntegrityCheck
            context.DatabaseContext.EnableForeignKeys(
                dataFile.TableSelections,
                integrityCheck IsNot Nothing AndAlso integrityCheck.AllowImportWithReferentialViolations,
                integrityCheck IsNot Nothing AndAlso integrityCheck.RevalidateConstraintsAfterImport,
                log)
        End If
    End Sub

    ''' <summary>
    ''' Failure path: uses EnableForeignKeysIfStillDisabled and turns any error into a warning, so
    ''' the exception the caller rethrows is not replaced.
    ''' </summary>
    Private Sub EnableForeignKeysAfterFailedImport(context As ImportRunContext, dataFile As DumpReader, foreignKeysDisabled As Boolean)
        If foreignKeysDisabled AndAlso context IsNot Nothing AndAlso dataFile IsNot Nothing Then
            Try
                Dim integrityCheck = request.IntegrityCheck
                context.DatabaseContext.EnableForeignKeysIfStillDisabled(
                    dataFile.TableSelections,
                    integrityCheck IsNot Nothing AndAlso integrityCheck.AllowImportWithReferentialViolations,
                    integrityCheck IsNot Nothing AndAlso integrityCheck.RevalidateConstraintsAfterImport,
                    log)
            Catch enableEx As Exception
                log.Warning(New LogEntry(String.Format(GlobalStrings.MsgRelationsCouldNotBeReenabledAfterFailedImport, enableEx.Message), enableEx))
            End Try
        End If
    End Sub

    ''' <summary>
    ''' Rollback comes first; enabling sits in Finally so it is still attempted when rollback
    ''' throws, and a rollback error is only logged.
    ''' </summary>
    Private Sub RollbackAndEnableForeignKeysAfterFailedImport(context As ImportRunContext, dataFile As DumpReader, foreignKeysDisabled As Boolean)
        Try
            context.Rollback()
        Catch rollbackEx As Exception
            log.Warning(New LogEntry(String.Format(GlobalStrings.MsgRollbackFailedAfterImportFailure, rollbackEx.Message), rollbackEx))
        Finally
            EnableForeignKeysAfterFailedImport(context, dataFile, foreignKeysDisabled)
        End Try
    End Sub

    Private Sub PrepareDeleteProgress()
        progressReporter.Phase = ExportImportPhase.ProcessingTables
        progressReporter.CurrentCount = 0
        progressReporter.IsIndeterminate = False
        log.Info(GlobalStrings.MsgDeletingExistingData)
        ' Resets the table counter to zero so the delete loop's steps start from the beginning.
        progressReporter.Report(GlobalStrings.MsgDeletingExistingData, -1, GlobalStrings.MsgDeletingExistingData, -1, -1, Nothing, Nothing, -1, Nothing, -1, -1, Nothing)
    End Sub

    ''' <summary>
    ''' Walks every dump table in dump order and advances progress for each one, deleted or not, so
    ''' the counter ends at the table count. Data is deleted only for Overwrite tables present in
    ''' the target.
    ''' </summary>
    Private Sub DeleteSelectedTables(context As ImportRunContext, dataFile As DumpReader)
        For Each table In dataFile.Tables
            importCancellationToken.ThrowIfCancellationRequested()
            SetNextProgress(table.TableName)
            If context.GetEffectiveLoadType(table) = LoadType.Overwrite AndAlso table.ExistsInTargetDatabase() Then
                context.DatabaseContext.DeleteTableData(table.GetImportSelection(), log)
            End If
        Next
    End Sub

    ''' <summary>
    ''' Resets the overall counter and switches texts for key setup.
    ''' </summary>
    Private Sub ConfigureKeyProgress()
        log.Info(GlobalStrings.MsgLoadingKeys)
        progressReporter.CurrentCount = 0
        progressReporter.ProgressTextFormat = GlobalStrings.ProgressWaitForKeySetup
        progressReporter.SubProgressTextFormat = GlobalStrings.ProgressSetupKeys
    End Sub

    ''' <summary>
    ''' Tables are written in the order ImportTableOrder returns. Each table takes one progress
    ''' step, including skipped ones. A table rejected by ImportTableRules counts as skipped only
    ''' when SkipMissingTables is on and it is missing from the target; an OnlyIfTableIsEmpty table
    ''' whose target has rows is logged but counted neither as skipped nor imported.
    ''' </summary>
    Private Function LoadDataToTables(context As ImportRunContext, dataFile As DumpReader) As ImportTaskResult
        progressReporter.Phase = ExportImportPhase.ProcessingRows
        progressReporter.CurrentCount = 0
        progressReporter.SubCurrentCount = 0
        progressReporter.ProgressTextFormat = GlobalStrings.ProgressImportDataIntoTable
        progressReporter.SubProgressTextFormat = GlobalStrings.ProgressImportRowShort
        progressReporter.Report(Nothing, 0, Nothing, -1, -1, Nothing, Nothing, 0, Nothing, -1, -1, Nothing)
        Dim result = New ImportTaskResult
        Dim sqlTableWriter As New SqlImportTableWriter(context)
        Dim commandTableWriter As New CommandImportTableWriter(context)
        Dim loadStrategy As New ImportLoadStrategy(context)
        Dim tableOrder As New ImportTableOrder(context)
        For Each table As DumpTable In tableOrder.OrderForDataImport(dataFile.Tables)
            importCancellationToken.ThrowIfCancellationRequested()
            SetNextProgress()

            If Not ImportTableRules.ShouldImportTable(dataFile, table, request.SkipMissingTables, log) Then
                If request.SkipMissingTables AndAlso Not table.ExistsInTargetDatabase() Then
                    result.SkippedTableCount += 1
                End If
                Continue For
            End If
            ' OnlyIfTableIsEmpty leaves a target table that holds rows as it is.
            If context.GetEffectiveLoadType(table) = LoadType.OnlyIfTableIsEmpty AndAlso context.DatabaseContext.GetRowCount(New TableSelectionState(table.TableName)) > 0 Then
                log.WarningFormat(GlobalStrings.MsgSkippedDataImportForTable, table.TableName)
                Continue For
            End If

            ' Keeps the row bar range above zero: a table with RowCount 0 gets SubMaxCount 1.
            progressReporter.SubMaxCount = Math.Max(table.RowCount, 1)
            progressReporter.SubCurrentCount = 0
            progressReporter.Report(table.TableName, -1, Nothing, -1, -1, Nothing, table.TableName, 0, Nothing, progressReporter.SubMaxCount, -1, Nothing)
            ' Batch size depends on the row count and on whether the table holds binary data.
            Dim batchSize As Integer = ImportBatchSize.GetBatchSize(table.RowCount, If(table.HasBinaryData, ImportRowDataType.Binary, ImportRowDataType.DataRows))
            ' Both writers take the same batch size and report rows written through
            ' SetSubProgress.
            If loadStrategy.ShouldUseSqlBulkCopy(table) Then
                sqlTableWriter.ImportTable(dataFile, table, batchSize, AddressOf SetSubProgress)
            Else
                commandTableWriter.ImportTable(dataFile, table, batchSize, AddressOf SetSubProgress)
            End If
            ' The counts use the dump's RowCount and binary file names for the table, not a count
            ' of rows read back from the target.
            log.InfoFormat(GlobalStrings.MsgRowsImported, table.RowCount)
            result.ImportedTableCount += 1
            result.ImportedRowCount += table.RowCount
            result.ImportedBinaryFileCount += table.BinaryFileNames.Count
        Next
        Return result
    End Function

    Private Sub PrepareFinalizingProgress(Optional message As String = Nothing)
        progressReporter.Phase = ExportImportPhase.FinalizingImport
        progressReporter.ResetProgressValues()
        progressReporter.ProgressTextFormat = GlobalStrings.ProgressImportFinalizingOverall
        progressReporter.SubProgressTextFormat = GlobalStrings.ProgressImportFinalizingDetail
        progressReporter.IsIndeterminate = True
        progressReporter.SubIsIndeterminate = True
        ' A Nothing message falls back to MsgFinalizeImport.
        progressReporter.Report(If(message, GlobalStrings.MsgFinalizeImport), -1, GlobalStrings.ProgressImportFinalizingOverall, -1, -1, Nothing, Nothing, -1, GlobalStrings.ProgressImportFinalizingDetail, -1, -1, Nothing)
    End Sub

    ''' <summary>
    ''' Collects foreign keys of the selected tables that ShouldValidateForeignKeyParents accepts,
    ''' then validates each target-present dump table against the keys whose FKTableName matches it,
    ''' compared case-insensitively in the current culture. With no keys to check it returns at
    ''' once.
    ''' </summary>
    Private Sub ValidateImportedForeignKeyParents(context As ImportRunContext, dataFile As DumpReader)
        If context Is Nothing Then Throw New ArgumentNullException(NameOf(context))
        If dataFile Is Nothing Then Throw New ArgumentNullException(NameOf(dataFile))

        Dim foreignKeysToValidate As List(Of ForeignKey) = context.DatabaseInfo.GetForeignKeys(dataFile.TableSelections.ToTableNameArray()).
            Where(
            Function(fk)
                Return ShouldValidateForeignKeyParents(fk, request.IntegrityCheck)
            End Function).
            ToList()

        If foreignKeysToValidate.Count = 0 Then
            Return
        End If

        For Each table In dataFile.Tables
            importCancellationToken.ThrowIfCancellationRequested()
            If Not (table.ExistsInTargetDatabase()) Then
                Continue For
            End If
            Dim tableForeignKeys As List(Of ForeignKey) = foreignKeysToValidate.Where(Function(fk) String.Equals(fk.FKTableName, table.TableName, StringComparison.CurrentCultureIgnoreCase)).ToList()
            If tableForeignKeys.Count = 0 Then
                Continue For
            End If
            ValidateImportedForeignKeyParents(context, dataFile, table, tableForeignKeys)
        Next
    End Sub

    ''' <summary>
    ''' Reads the table's rows from the dump again in batches of the import batch size and passes
    ''' each batch's values of every key column to ValidateForeignKeyParentValues. Keys whose column
    ''' is not in the batch are skipped. The check happens before Loop Until, so the last batch,
    ''' read when ReadDataNextRows returns True, is still validated.
    ''' </summary>
    Private Sub ValidateImportedForeignKeyParents(context As ImportRunContext, dataFile As DumpReader, table As DumpTable, foreignKeys As IEnumerable(Of ForeignKey))
        Dim maxNumOfRows As Integer = ImportBatchSize.GetBatchSize(table.RowCount, If(table.HasBinaryData, ImportRowDataType.Binary, ImportRowDataType.DataRows))
        Using rowReader As New ImportDumpRowBatchReader(dataFile.CreateRowReader(table), table, context.DatabaseInfo.GetForeignKeys(dataFile.TableSelections.ToTableNameArray()), Nothing)
            rowReader.ReadDataStart()
            Dim isEof As Boolean = False
            Do
                importCancellationToken.ThrowIfCancellationRequested()
                isEof = rowReader.ReadDataNextRows(maxNumOfRows)
                For Each fk In foreignKeys
                    If rowReader.DataTable.Columns.Contains(fk.FKColumnName) Then
                        Dim foreignKeyValue As List(Of Object) = rowReader.DataTable.Rows.Cast(Of DataRow)().Select(Function(row) row(fk.FKColumnName)).ToList()
                        context.DatabaseContext.ValidateForeignKeyParentValues(fk, foreignKeyValue)
                    End If
                Next
            Loop Until isEof
            rowReader.ReadDataEnd()
        End Using
    End Sub

    ''' <summary>
    ''' With AllowImportWithReferentialViolations True and RevalidateConstraintsAfterImport False
    ''' nothing is checked. Otherwise, including when options is Nothing, a key is checked only if
    ''' it is neither disabled nor untrusted.
    ''' </summary>
    Private Shared Function ShouldValidateForeignKeyParents(fk As ForeignKey, options As ImportIntegrityCheckOptions) As Boolean
        If fk Is Nothing Then
            Return False
        End If
        If options IsNot Nothing AndAlso options.AllowImportWithReferentialViolations AndAlso options.RevalidateConstraintsAfterImport = False Then
            Return False
        End If
        Return fk.IsDisabled = False AndAlso fk.IsNotTrusted = False
    End Function

    ''' <summary>
    ''' Only when the request asks for revalidation; otherwise the import commits without this
    ''' check.
    ''' </summary>
    Private Sub ValidateRevalidatedForeignKeysIfRequested(context As ImportRunContext, dataFile As DumpReader)
        If request.IntegrityCheck IsNot Nothing AndAlso request.IntegrityCheck.RevalidateConstraintsAfterImport Then
            If context Is Nothing Then Throw New ArgumentNullException(NameOf(context))
            If dataFile Is Nothing Then Throw New ArgumentNullException(NameOf(dataFile))

            PrepareFinalizingProgress(GlobalStrings.MsgImportIntegrityRevalidationStarted)
            log.Info(GlobalStrings.MsgImportIntegrityRevalidationStarted)
            context.DatabaseContext.ValidateNoForeignKeyViolations(dataFile.TableSelections)
        End If
    End Sub

    Private Sub PrepareValidationProgress(message As String)
        progressReporter.Phase = ExportImportPhase.Validating
        progressReporter.ResetProgressValues()
        progressReporter.IsIndeterminate = True
        progressReporter.SubIsIndeterminate = True
        progressReporter.Report(message, -1, Nothing, -1, -1, Nothing, Nothing, -1, Nothing, -1, -1, Nothing)
        log.Info(message)
    End Sub

    Private Sub PreparePreparationProgress(message As String)
        progressReporter.Phase = ExportImportPhase.ReadingSchema
        progressReporter.ResetProgressValues()
        progressReporter.IsIndeterminate = True
        progressReporter.SubIsIndeterminate = True
        progressReporter.Report(message, -1, Nothing, -1, -1, Nothing, Nothing, -1, Nothing, -1, -1, Nothing)
        log.Info(message)
    End Sub

    Private Sub PrepareProcessingRowsProgress()
        progressReporter.Phase = ExportImportPhase.ProcessingRows
        progressReporter.IsIndeterminate = False
        progressReporter.SubIsIndeterminate = False
    End Sub

    ''' <summary>
    ''' Only stores the row counter; it sends no report itself.
    ''' </summary>
    Private Sub SetSubProgress(value As Integer)
        progressReporter.SubCurrentCount = value
    End Sub

    Private Sub SetNextProgress(Optional additionalProgressText As String = Nothing, Optional [step] As Integer = 1)
        progressReporter.SetNextProgress(additionalProgressText, [step])
    End Sub

    Private Function CreateRunContext() As ImportRunContext
        Return New ImportRunContext(request, dumpFilePath, log, importCancellationToken)
    End Function

    ''' <summary>
    ''' Merges the request's selections into the dump's. A table with no dump selection gets a new
    ''' one with the request's filter, source and load type. For an existing one, a non-blank
    ''' request filter replaces the dump filter, the load type is always replaced, and value
    ''' overrides are updated by column name or added. With no request selections the dump is left
    ''' unchanged.
    ''' </summary>
    Private Sub ApplyRequestTableSelections(dataFile As DumpReader)
        If dataFile Is Nothing Then Throw New ArgumentNullException(NameOf(dataFile))

        Dim requestSelections = RequestTableSelectionMapper.ToStateCollection(request, TableSelectionSource.Argument)
        If requestSelections.Count = 0 Then
            Return
        End If

        For Each requestSelection In requestSelections
            Dim dumpSelection = dataFile.TableSelections.Find(requestSelection.TableName)
            If dumpSelection Is Nothing Then
                dumpSelection = New TableSelectionState(
                    requestSelection.TableName,
                    requestSelection.Where,
                    requestSelection.Source,
                    requestSelection.LoadType)
                dataFile.TableSelections.Add(dumpSelection)
            ElseIf String.IsNullOrWhiteSpace(requestSelection.Where) = False Then
                dumpSelection.Where = requestSelection.Where
            End If

            dumpSelection.LoadType = requestSelection.LoadType
            For Each valueOverride In requestSelection.ValueOverrides
                Dim dumpOverride = dumpSelection.ValueOverrides.Find(valueOverride.ColumnName)
                If dumpOverride Is Nothing Then
                    dumpSelection.ValueOverrides.Add(New ColumnValueOverride(valueOverride.ColumnName, valueOverride.ReplaceValueWith))
                Else
                    dumpOverride.ReplaceValueWith = valueOverride.ReplaceValueWith
                End If
            Next
        Next
    End Sub
End Class
