' Decides per table whether the data import phase and the key preparation phase process it. Both
' run the same checks in the same order: parameter-file filtering, existence in the target, then
' row count. They differ in logging: the key check skips filtered tables silently and logs debug
' instead of info on success. A missing target table either logs a warning or throws, depending on
' skipMissingTables.
Imports Ixtelix.Core.Logging
Imports Ixtelix.Data.Info

Friend NotInheritable Class ImportTableRules

    Private Sub New()
    End Sub


    Friend Shared Function ShouldImportTable(dataFile As DumpReader, table As DumpTable, skipMissingTables As Boolean, log As SimpleLoggerBase) As Boolean
        If dataFile Is Nothing Then Throw New ArgumentNullException("dataFile")
        If table Is Nothing Then Throw New ArgumentNullException("table")
        If log Is Nothing Then log = DbExpImpLogging.Log

        ' While table filtering is active, only tables that come from the parameter file pass.
        If dataFile.TableFilteringActive AndAlso Not table.IsFromParameterFile() Then
            log.WarningFormat(GlobalStrings.MsgSkippedDataImportForTable, table.TableName)
            Return False
        End If

        If Not TargetDatabaseState.ExistsInTargetDatabase(table) Then
            HandleMissingTargetTable(table, skipMissingTables, log)
            Return False
        End If

        ' Checked after the existence test, so a missing target table is still reported or thrown
        ' even when it holds no rows.
        If table.RowCount = 0 Then
            log.InfoFormat(GlobalStrings.MsgNoRowsToImportForTable, table.TableName)
            Return False
        End If

        log.InfoFormat(GlobalStrings.MsgImportDataForTable, table.TableName)
        Return True
    End Function

    Friend Shared Function ShouldPrepareKeys(dataFile As DumpReader, table As DumpTable, skipMissingTables As Boolean, log As SimpleLoggerBase) As Boolean
        If dataFile Is Nothing Then Throw New ArgumentNullException("dataFile")
        If table Is Nothing Then Throw New ArgumentNullException("table")
        If log Is Nothing Then log = DbExpImpLogging.Log

        If dataFile.TableFilteringActive AndAlso Not table.IsFromParameterFile() Then
            Return False
        End If

        If Not TargetDatabaseState.ExistsInTargetDatabase(table) Then
            HandleMissingTargetTable(table, skipMissingTables, log)
            Return False
        End If

        If table.RowCount = 0 Then
            log.InfoFormat(GlobalStrings.MsgNoRowsToImportForTable, table.TableName)
            Return False
        End If

        log.DebugFormat(GlobalStrings.MsgPrepareKeysForTable, table.TableName)
        Return True
    End Function

    Private Shared Sub HandleMissingTargetTable(table As DumpTable, skipMissingTables As Boolean, log As SimpleLoggerBase)
        Dim message = String.Format(GlobalStrings.ErrTableMissingInTargetDatabase, table.TableName)

        ' With skipMissingTables, the table is only warned about and skipped. Otherwise the whole
        ' run stops with the same message.
        If skipMissingTables Then
            log.Warning(message)
        Else
            Throw New InvalidOperationException(message)
        End If
    End Sub

End Class
