''' <summary>
''' Prepares key mappings for the tables of a dump before their rows are imported. Tables must pass
''' both ImportTableRules and the load strategy. Each table is streamed in batches through
''' ImportDumpRowBatchReader, which calls back into HasPrimaryKeyConflict to ask the target database
''' whether a source key is already taken. Cancellation is checked before each table and each batch.
''' </summary>
Friend NotInheritable Class ImportKeyLoader

    Private ReadOnly context As ImportRunContext
    Private ReadOnly strategy As ImportLoadStrategy

    Friend Sub New(context As ImportRunContext)
        If context Is Nothing Then Throw New ArgumentNullException(NameOf(context))

        Me.context = context
        strategy = New ImportLoadStrategy(context)
    End Sub

    Friend Sub LoadKeys(dataFile As DumpReader, setNextTableProgress As Action, configureProgress As Action)
        If dataFile Is Nothing Then Throw New ArgumentNullException(NameOf(dataFile))

        Dim keyTables = dataFile.Tables.
            Where(Function(table) ImportTableRules.ShouldPrepareKeys(dataFile, table, context.Request.SkipMissingTables, context.Log)).
            Where(Function(table) strategy.ShouldPrepareKeys(table)).
            ToList
        ' Progress is configured only when at least one table needs keys.
        If keyTables.Count = 0 Then Return

        configureProgress?.Invoke()

        For Each table In keyTables
            context.CancellationToken.ThrowIfCancellationRequested()
            setNextTableProgress?.Invoke()

            Using batchReader As New ImportDumpRowBatchReader(dataFile.CreateRowReader(table),
                                                              table,
                                                              context.DatabaseInfo.GetForeignKeys(dataFile.TableSelections.ToTableNameArray),
                                                              AddressOf HasPrimaryKeyConflict)
                batchReader.ReadDataStart()
                Dim allRowsLoaded As Boolean = False
                ' The batch size is chosen from the table's row count for key-only reads, and the
                ' loop repeats until the reader reports all rows loaded.
                Dim batchSize As Integer = ImportBatchSize.GetBatchSize(table.RowCount, ImportRowDataType.Keys)
                Do
                    context.CancellationToken.ThrowIfCancellationRequested()
                    allRowsLoaded = batchReader.ReadKeysNextRows(batchSize)
                Loop Until allRowsLoaded

                batchReader.ReadDataEnd()
            End Using
        Next
    End Sub

    Private Function HasPrimaryKeyConflict(table As DumpTable, sourceKey As String) As Boolean
        If table Is Nothing Then Throw New ArgumentNullException(NameOf(table))
        If String.IsNullOrWhiteSpace(sourceKey) Then Return False
        ' Tables without a primary key, or with a composite one, never report a conflict, so only
        ' single-column keys can be remapped.
        If Not table.HasPrimaryKey OrElse table.PrimaryKey.Length <> 1 Then Return False

        ' A conflict means the source key value already exists in that key column of the target
        ' table.
        Return context.DatabaseContext.ContainsColumnValue(table.TableName, table.PrimaryKey(0), sourceKey)
    End Function

End Class
