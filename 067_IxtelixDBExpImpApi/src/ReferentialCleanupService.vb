' Applies referential cleanup rules from the import request to the target database. Prepare must
' run first: it validates each rule against the database schema and the dump. For
' ChildrenOfRemovedParents rules it also records which parent key values exist in the target but
' not in the dump. Because it reads the target's parent keys as they are at that moment, it has to
' run while the old parent rows are still present. Execute then walks the same rules in order,
' deletes either orphaned child rows or children of the recorded keys, and returns the total
' deleted.
Imports System
Imports Ixtelix.Core.Logging
Imports System.Collections.Generic
Imports Ixtelix.Data.Info
Imports System.Linq

Friend NotInheritable Class ReferentialCleanupService
    Private ReadOnly context As ImportRunContext
    Private ReadOnly dataFile As DumpReader
    Private ReadOnly log As SimpleLoggerBase

    ''' <summary>
    ''' Prepare fills this only for ChildrenOfRemovedParents rules, keyed by rule. Execute throws
    ''' for such a rule without an entry, so both passes must see the same rules.
    ''' </summary>
    Private ReadOnly removedParentKeys As New Dictionary(Of ReferentialCleanupRule, IReadOnlyList(Of String))

    Public Sub New(ByVal context As ImportRunContext, ByVal dataFile As DumpReader)
        If context Is Nothing Then Throw New ArgumentNullException("context")
        If dataFile Is Nothing Then Throw New ArgumentNullException("dataFile")

        Me.context = context
        Me.dataFile = dataFile
        ' Falls back to the shared logger when the run context has none.
        log = If(context.Log, DbExpImpLogging.Log)
    End Sub

    Friend Sub Prepare()
        For Each cleanup As ReferentialCleanupRule In context.Request.ReferentialCleanups
            context.CancellationToken.ThrowIfCancellationRequested()

            ValidateRule(cleanup)
            ' Only this mode needs precomputed keys. OrphansWithoutParent works entirely against
            ' the database when Execute runs.
            If cleanup.CleanupMode = ReferentialCleanupMode.ChildrenOfRemovedParents Then
                removedParentKeys(cleanup) = CollectRemovedParentKeys(cleanup)
            End If
        Next
    End Sub

    Friend Function Execute() As Long
        Dim deletedRows As Long

        For Each cleanup As ReferentialCleanupRule In context.Request.ReferentialCleanups
            context.CancellationToken.ThrowIfCancellationRequested()

            ' Counted as Integer for each rule, but added up into a Long total across all rules.
            Dim cleanupDeletedRows As Integer
            Select Case cleanup.CleanupMode
                Case ReferentialCleanupMode.OrphansWithoutParent
                    cleanupDeletedRows = context.DatabaseContext.DeleteOrphanRows(cleanup.ChildTableName, cleanup.ChildColumnName, cleanup.ParentTableName, cleanup.ParentColumnName)

                Case ReferentialCleanupMode.ChildrenOfRemovedParents
                    Dim removedKeys As IReadOnlyList(Of String) = Nothing
                    ' A missing entry means Prepare was not run, or it ran for different rule
                    ' objects.
                    If Not removedParentKeys.TryGetValue(cleanup, removedKeys) Then
                        Throw New InvalidOperationException("Die entfernten Parent-Schlüssel für die referenzielle Bereinigung wurden nicht vorbereitet.")
                    End If
                    cleanupDeletedRows = context.DatabaseContext.DeleteRowsByColumnValues(cleanup.ChildTableName, cleanup.ChildColumnName, removedKeys)
            End Select

            deletedRows += cleanupDeletedRows
            LogCleanup(cleanup, cleanupDeletedRows)
        Next

        Return deletedRows
    End Function

    ''' <summary>
    ''' Checks in this order: both tables exist, both columns exist, exactly one matching foreign
    ''' key, then the dump-side requirements for ChildrenOfRemovedParents. The first failure throws
    ''' and stops Prepare.
    ''' </summary>
    Private Sub ValidateRule(ByVal rule As ReferentialCleanupRule)
        If rule Is Nothing Then Throw New ArgumentNullException("rule")

        ValidateTable(rule.ChildTableName, "Child")
        ValidateTable(rule.ParentTableName, "Parent")
        ValidateColumn(rule.ChildTableName, rule.ChildColumnName, "Child")
        ValidateColumn(rule.ParentTableName, rule.ParentColumnName, "Parent")
        ValidateRelationship(rule)

        If rule.CleanupMode = ReferentialCleanupMode.ChildrenOfRemovedParents Then
            ValidateRemovedParentKeyMode(rule)
        End If
    End Sub

    Private Sub ValidateTable(ByVal tableName As String, ByVal roleName As String)
        If Not context.DatabaseContext.ExistsTable(tableName) Then
            Throw New InvalidOperationException($"{roleName}-Tabelle der referenziellen Bereinigungsregel fehlt: {tableName}")
        End If
    End Sub

    Private Sub ValidateColumn(ByVal tableName As String, ByVal columnName As String, ByVal roleName As String)
        ' Column names are compared case-insensitively under the current culture, as are table and
        ' key names elsewhere in this class.
        Dim columnExists = context.DatabaseContext.GetColumns(tableName).Any(Function(column As ShemaColumn) String.Equals(column.ColumnName, columnName, StringComparison.CurrentCultureIgnoreCase))
        If Not columnExists Then
            Throw New InvalidOperationException($"{roleName}-Spalte der referenziellen Bereinigungsregel fehlt: {tableName}.{columnName}")
        End If
    End Sub

    Private Sub ValidateRelationship(ByVal rule As ReferentialCleanupRule)
        ' Fetches the foreign keys for both tables and keeps only those whose child table, child
        ' column, parent table and parent column all match the rule.
        Dim relationships = context.DatabaseInfo.GetForeignKeys(New String() {rule.ChildTableName, rule.ParentTableName}) _
            .Where(Function(fk As ForeignKey) String.Equals(fk.FKTableName, rule.ChildTableName, StringComparison.CurrentCultureIgnoreCase)) _
            .Where(Function(fk As ForeignKey) String.Equals(fk.FKColumnName, rule.ChildColumnName, StringComparison.CurrentCultureIgnoreCase)) _
            .Where(Function(fk As ForeignKey) String.Equals(fk.PKTableName, rule.ParentTableName, StringComparison.CurrentCultureIgnoreCase)) _
            .Where(Function(fk As ForeignKey) String.Equals(fk.PKColumnName, rule.ParentColumnName, StringComparison.CurrentCultureIgnoreCase)) _
            .ToList()

        ' Requires exactly one match. Both cases throw: no declared foreign key, or several
        ' matches such as duplicate constraints over the same columns.
        If relationships.Count <> 1 Then
            Throw New InvalidOperationException($"Die Beziehung der referenziellen Bereinigungsregel ist technisch nicht eindeutig prüfbar: {rule.ChildTableName}.{rule.ChildColumnName} -> {rule.ParentTableName}.{rule.ParentColumnName}")
        End If
    End Sub

    Private Sub ValidateRemovedParentKeyMode(ByVal rule As ReferentialCleanupRule)
        Dim parentTable = FindDumpTable(rule.ParentTableName)
        If parentTable Is Nothing Then
            Throw New InvalidOperationException($"ChildrenOfRemovedParents kann entfernte Parent-Schlüssel nicht bestimmen, weil die Parent-Tabelle nicht im Dump enthalten ist: {rule.ParentTableName}")
        End If

        ' Removed keys are only well defined when the parent table is replaced as a whole. With
        ' other load types old rows may remain, so "target minus dump" would not name deleted
        ' parents.
        If context.GetEffectiveLoadType(parentTable) <> LoadType.Overwrite Then
            Throw New InvalidOperationException("ChildrenOfRemovedParents ist nur für Overwrite-Importe der Parent-Tabelle eindeutig bestimmbar.")
        End If

        ' The key column must exist in the dump so its values can be read back.
        If parentTable.Find(rule.ParentColumnName) Is Nothing Then
            Throw New InvalidOperationException($"ChildrenOfRemovedParents kann entfernte Parent-Schlüssel nicht bestimmen, weil die Parent-Spalte nicht im Dump enthalten ist: {rule.ParentTableName}.{rule.ParentColumnName}")
        End If
    End Sub

    Private Function CollectRemovedParentKeys(ByVal rule As ReferentialCleanupRule) As IReadOnlyList(Of String)
        ' There is no null check, because Prepare has just passed ValidateRemovedParentKeyMode for
        ' this rule, which ensures the table and column are in the dump.
        Dim parentTable = FindDumpTable(rule.ParentTableName)
        Dim parentColumn = parentTable.Find(rule.ParentColumnName)
        Dim selection = parentTable.GetImportSelection()
        ' Passes the import selection's Where clause, or Nothing when the table has no selection,
        ' to the target read.
        Dim targetParentKeys = context.DatabaseContext.ReadDistinctColumnValues(rule.ParentTableName, rule.ParentColumnName, selection?.Where)
        Dim sourceParentKeys = ReadDumpColumnValues(parentTable, parentColumn)

        ' Returns target keys minus dump keys. For example, if the target holds 1, 2, 3 and the
        ' dump holds 2, 3, 4, only 1 is returned, since 4 is new rather than removed. Matching
        ' uses the dump set's case-insensitive comparer.
        Return targetParentKeys.Where(Function(targetKey As String) Not sourceParentKeys.Contains(targetKey)).ToList()
    End Function

    Private Function ReadDumpColumnValues(ByVal table As DumpTable, ByVal column As DumpColumn) As HashSet(Of String)
        ' Blank values and the literal text NULL in any case are never added, so the dump
        ' contributes no key for such rows.
        Dim values As New HashSet(Of String)(StringComparer.CurrentCultureIgnoreCase)

        Using rowReader = dataFile.CreateRowReader(table)
            rowReader.ReadDataStart()
            Try
                Do
                    context.CancellationToken.ThrowIfCancellationRequested()

                    ' Reads blocks of 250 rows, and an empty block ends the loop.
                    Dim rows As IReadOnlyList(Of DumpValueRow) = rowReader.ReadNextRows(250)
                    If rows.Count = 0 Then Exit Do

                    For Each row As DumpValueRow In rows
                        Dim value As String = row.ValueList(column.Index)
                        If Not String.IsNullOrWhiteSpace(value) AndAlso Not String.Equals(value, "NULL", StringComparison.OrdinalIgnoreCase) Then
                            values.Add(value)
                        End If
                    Next
                Loop
            Finally
                ' Ends reading only while it is still in progress, so the reader's state is closed
                ' even after cancellation or a read error, before it is disposed.
                If rowReader.ReadingInProgress Then rowReader.ReadDataEnd()
            End Try
        End Using

        Return values
    End Function

    Private Function FindDumpTable(ByVal tableName As String) As DumpTable
        ' Returns the first case-insensitive match, or Nothing when the dump has no such table.
        Return dataFile.Tables.FirstOrDefault(Function(table As DumpTable) String.Equals(table.TableName, tableName, StringComparison.CurrentCultureIgnoreCase))
    End Function

    Private Sub LogCleanup(ByVal rule As ReferentialCleanupRule, ByVal deletedRows As Integer)
        log.InfoFormat("Referenzielle Bereinigung {0}: {1}.{2} -> {3}.{4}; gelöschte Zeilen: {5}",
                       rule.CleanupMode, rule.ChildTableName, rule.ChildColumnName,
                       rule.ParentTableName, rule.ParentColumnName, deletedRows)
    End Sub

End Class
