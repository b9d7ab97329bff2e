' Orders the dump tables so that each table comes after the tables it references by foreign key,
' so parent rows exist before child rows are inserted. Foreign keys are read from the run
' context's DatabaseInfo, so the context must be opened first. A depth-first walk adds each table
' only after its parents. A cycle is logged as a warning and broken instead of failing the run.
Imports Ixtelix.Core.Logging
Imports Ixtelix.Data.Info

Friend NotInheritable Class ImportTableOrder

    Private ReadOnly context As ImportRunContext
    Private ReadOnly log As SimpleLoggerBase


    Friend Sub New(context As ImportRunContext)
        If context Is Nothing Then Throw New ArgumentNullException("context")

        Me.context = context
        log = If(context.Log, DbExpImpLogging.Log)
    End Sub


    Friend Function OrderForDataImport(tables As IEnumerable(Of DumpTable)) As List(Of DumpTable)
        If tables Is Nothing Then Throw New ArgumentNullException("tables")

        Dim orderedTables = tables.ToList()
        ' ToDictionary throws on two tables whose names differ only in case.
        Dim tableByName = orderedTables.ToDictionary(Function(table) table.TableName, StringComparer.CurrentCultureIgnoreCase)
        Dim dependencies = LoadDependencies(tableByName)
        Dim result = New List(Of DumpTable)
        Dim permanentMarks = New HashSet(Of String)(StringComparer.CurrentCultureIgnoreCase)
        Dim temporaryMarks = New HashSet(Of String)(StringComparer.CurrentCultureIgnoreCase)

        ' Tables are visited in input order, so tables without any dependencies keep their
        ' original relative order.
        For Each table In orderedTables
            Visit(table.TableName, tableByName, dependencies, permanentMarks, temporaryMarks, result)
        Next

        Return result
    End Function

    ''' <summary>
    ''' Runs the ordering only for its effects, which are exceptions and cycle warnings, and
    ''' discards the list.
    ''' </summary>
    Friend Sub ValidateForDataImport(tables As IEnumerable(Of DumpTable))
        OrderForDataImport(tables)
    End Sub

    Private Function LoadDependencies(tableByName As Dictionary(Of String, DumpTable)) As Dictionary(Of String, List(Of String))
        Dim dependencies = tableByName.Keys.ToDictionary(Function(tableName) tableName,
                                                        Function(tableName) New List(Of String),
                                                        StringComparer.CurrentCultureIgnoreCase)
        ' Only foreign keys whose child and parent tables are both in the set are kept. Each one
        ' becomes an edge from the child to the parent.
        Dim foreignKeys = context.DatabaseInfo.GetForeignKeys(tableByName.Keys.ToArray())

        For Each foreignKey In foreignKeys
            If tableByName.ContainsKey(foreignKey.FKTableName) AndAlso tableByName.ContainsKey(foreignKey.PKTableName) Then
                dependencies(foreignKey.FKTableName).Add(foreignKey.PKTableName)
            End If
        Next

        Return dependencies
    End Function

    Private Sub Visit(tableName As String, tableByName As Dictionary(Of String, DumpTable), dependencies As Dictionary(Of String, List(Of String)), permanentMarks As HashSet(Of String), temporaryMarks As HashSet(Of String), result As List(Of DumpTable))
        If permanentMarks.Contains(tableName) Then
            Return
        End If

        ' A temporary mark means the table is on the current path, so this edge closes a cycle and
        ' is not followed. Example: if A and B reference each other and A is visited first, the
        ' result is B, then A.
        If temporaryMarks.Contains(tableName) Then
            log.WarningFormat(GlobalStrings.MsgCyclicForeignKeyDependency, tableName)
            Return
        End If

        temporaryMarks.Add(tableName)
        For Each parentTableName In dependencies(tableName)
            Visit(parentTableName, tableByName, dependencies, permanentMarks, temporaryMarks, result)
        Next
        temporaryMarks.Remove(tableName)
        permanentMarks.Add(tableName)
        ' Added after all of its parents, which is what puts parents first in the result.
        result.Add(tableByName(tableName))
    End Sub

End Class
