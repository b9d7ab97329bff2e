' Deletes the rows of a table that match a WHERE condition, together with every row in child
' tables that refers to them through foreign keys, by first building an ordered list of DELETE
' statements and then running it. GetDelSqlStmnts walks the relations depth-first. For a table
' that is a parent in some relation, it reads the key values of the matching rows and turns each
' child relation into a WHERE expression with those values. It recurses into the child before
' appending the table's own DELETE, so child statements are listed ahead of their parent's.
' DeleteDataWithDependencies runs the list in order inside a transaction, and commits or rolls
' back only when it began that transaction itself. Each method that queries the database opens the
' connection only if it was closed and closes it again afterwards.
Imports System.Collections.ObjectModel
Imports System.Text
Imports Ixtelix.Core.Logging

Public Module DelDataWithDependencies

    ''' <summary>
    ''' Löscht Daten aus einer Tabelle, unter berücksichtigung aller abhängigen Daten (Child Daten).
    ''' </summary>
    ''' <param name="dbInfo">DB Info Objekt</param>
    ''' <param name="tableName">Die Tabelle deren Daten gelöscht werden</param>
    ''' <param name="whereExpression">Die Where-Bedingung (ohne das Wort WHERE)</param>
    ''' <param name="transaction">Transaction Objekt</param>
    ''' <param name="log">Logging Objekt</param>
    ''' <param name="debug">Debugging Modus</param>
    ''' <returns>True on success, otherwise false</returns>
    ''' <exception cref="System.ArgumentNullException">
    ''' Wird geworfen wenn der Paramter dbInfo, tableName oder whereExpression nicht angegeben ist (nullorempty)
    ''' </exception>
    Public Function DeleteDataWithDependencies(dbInfo As DatabaseInfo, tableName As String, whereExpression As String, Optional transaction As Common.DbTransaction = Nothing, Optional log As SimpleLogger = Nothing, Optional debug As Boolean = False) As Boolean
        ' These checks also reject whitespace-only names and expressions, and they run outside the
        ' Try, so the ArgumentNullException reaches the caller unwrapped.
        If dbInfo Is Nothing Then Throw New ArgumentNullException("dbInfo")
        If String.IsNullOrWhiteSpace(tableName) Then Throw New ArgumentNullException("tableName")
        If String.IsNullOrWhiteSpace(whereExpression) Then Throw New ArgumentNullException("whereExpression")
        ' Without a caller logger, InitLog configures the shared logger and deletes its file, so
        ' each such call starts a fresh log.
        If log Is Nothing Then log = InitLog(debug)
        dbInfo.Transaction = transaction

        log.InfoFormat("Lösche Daten aus der Tabelle ""{0}"" inklusive aller abhängigen Daten die den Kriterien ""{1}"" entsprechen", tableName, whereExpression)
        log.Info(StrDup(80, "="c))
        Try
            log.Trace("Generiere erforderliche DELETE-Statements...")
            ' Every SELECT needed to build the list runs before any DELETE, so the statements
            ' reflect the data as it was at this point.
            Dim stmnts As List(Of String) = GetDelSqlStmnts(dbInfo, tableName, whereExpression)

            ' At the top level the visited set is still empty, so an empty list means the
            ' condition matched no rows, which counts as success.
            If stmnts.Count = 0 Then
                log.Info("Keine Daten zum löschen gefunden.")
                Return True
            End If

            ' The debug script is written before execution, so it exists even if a statement later
            ' fails.
            If debug Then WriteSqlFile(stmnts)
            log.InfoFormat("{0} DELETE-Statements erstellt", stmnts.Count)

            ' The state is captured here so the Finally closes the connection only when this call
            ' opened it.
            Dim connState As ConnectionState = dbInfo.Connection.State
            If Not connState.HasFlag(ConnectionState.Open) Then dbInfo.Connection.Open()

            Dim tran As Common.DbTransaction = transaction
            ' A caller transaction is used as given, and its commit or rollback is left to the
            ' caller; otherwise a local one groups all statements so they succeed or fail
            ' together.
            If tran Is Nothing Then tran = dbInfo.Connection.BeginTransaction

            Try
                log.Info("Lösche Daten, resp. führe die DELETE-Statements aus...")

                Dim rowsDeleted As Integer = 0
                ' One command object is reused for all statements; only its text changes per
                ' iteration.
                Using dbCommand As Common.DbCommand = dbInfo.CreateDbCommand(60)
                    If dbCommand Is Nothing Then Throw New InvalidOperationException("Command konnte nicht erstellt werden.")
                    dbCommand.CommandType = CommandType.Text
                    dbCommand.Transaction = tran

                    Dim rowCnt As Integer
                    For Each stmnt As String In stmnts
                        log.TraceFormat("Führe das Statement ""{0}"" aus...", stmnt)
                        dbCommand.CommandText = stmnt
                        rowCnt = dbCommand.ExecuteNonQuery
                        ' Only positive counts are added. Example: statements reporting 2, 0 and 5
                        ' rows give a total of 7.
                        If rowCnt > 0 Then
                            rowsDeleted += rowCnt
                            log.TraceFormat("{0} Zeilen gelöscht", rowCnt)
                        End If
                    Next
                End Using

                If transaction Is Nothing Then tran.Commit()
                log.InfoFormat("Insgesamt {0} Zeilen gelöscht", rowsDeleted)
                Return True
            Catch ex As Exception
                log.Fatal(ex)
                If transaction Is Nothing Then tran.Rollback()
                Return False
            Finally
                If Not connState.HasFlag(ConnectionState.Open) Then dbInfo.Connection.Close()
            End Try
        Catch ex As Exception
            log.Fatal(ex)
            Throw New InvalidOperationException(String.Concat("DeleteDataWithDependencies - Error: ", ex.Message), ex)
        End Try
    End Function

#Region " private properties / functions "

    ''' <summary>
    ''' Works on the shared SimpleLogger.Log instance, so the file name, the level and the cleared
    ''' file apply to everyone using that instance.
    ''' </summary>
    Private Function InitLog(debug As Boolean) As SimpleLogger
        Dim Log As SimpleLogger = SimpleLogger.Log
        Log.FileName = SimpleLogger.CreateFileName("DeleteDataWithDependencies", True, True)
        If debug Then Log.WriteLogLevel = LogLevel.ALL
        Log.DeleteLog()
        Return Log
    End Function

    ''' <summary>
    ''' Overwrites one fixed file in the temp folder and writes a GO line after each statement, so
    ''' the file can be run as a batch script.
    ''' </summary>
    Private Sub WriteSqlFile(stmnts As List(Of String))
        If stmnts Is Nothing OrElse stmnts.Count = 0 Then Return
        Dim fileName As String = IO.Path.Combine(IO.Path.GetTempPath, "DeleteDataWithRels.sql")
        IO.File.Delete(fileName)
        Using sw As New IO.StreamWriter(fileName, False, Encoding.UTF8)
            For Each stmnt As String In stmnts
                sw.WriteLine(stmnt)
                sw.WriteLine("GO")
            Next
            sw.Flush()
        End Using
    End Sub

#End Region

#Region " Helper "

    ''' <summary>
    ''' Pairs a child table with the WHERE expression that selects the child rows to delete; the
    ''' constructor rejects empty values.
    ''' </summary>
    Private Structure FkTblDelWhereExpr
        Public Sub New(fkTableName As String, delWhereExpr As String)
            If String.IsNullOrWhiteSpace(fkTableName) Then Throw New ArgumentNullException("fkTableName")
            If String.IsNullOrWhiteSpace(delWhereExpr) Then Throw New ArgumentNullException("delStmnt")
            _FkTableName = fkTableName
            _DelWhereExpr = delWhereExpr
        End Sub

        Public ReadOnly Property FkTableName As String
            Get
                Return _FkTableName
            End Get
        End Property
        Private _FkTableName As String

        Public ReadOnly Property DelWhereExpr As String
            Get
                Return _DelWhereExpr
            End Get
        End Property
        Private _DelWhereExpr As String
    End Structure

#End Region

#Region " generate sql statments "

    ''' <summary>
    ''' Each public call starts with a fresh visited set, so cycle tracking never carries over
    ''' between calls; the set compares keys case-sensitively.
    ''' </summary>
    Public Function GetDelSqlStmnts(dbInfo As DatabaseInfo, tableName As String, whereExpression As String) As List(Of String)
        Return GetDelSqlStmnts(dbInfo, tableName, whereExpression, New HashSet(Of String)(StringComparer.Ordinal))
    End Function

    Private Function GetDelSqlStmnts(dbInfo As DatabaseInfo, tableName As String, whereExpression As String, visited As HashSet(Of String)) As List(Of String)
        If dbInfo Is Nothing Then Throw New ArgumentNullException("dbInfo")
        If String.IsNullOrWhiteSpace(tableName) Then Throw New ArgumentNullException("tableName")
        If String.IsNullOrWhiteSpace(whereExpression) Then Throw New ArgumentNullException("whereExpression")
        ' The schema check runs before the visited check, so it applies to every child table
        ' reached by recursion as well.
        If dbInfo.ShemaTables.Find(tableName) Is Nothing Then Throw New InvalidOperationException(String.Format("Die Tabelle {0} konnte nicht gefunden werden.", tableName))

        Dim stmnts As New List(Of String)
        ' A table and expression already visited add no statements again, so rows that reference
        ' themselves or form a cycle do not recurse endlessly.
        If Not visited.Add(String.Concat(tableName, vbNullChar, whereExpression)) Then Return stmnts
        ' A condition that matches no rows contributes nothing and is not followed into child
        ' tables.
        If Not HasRows(dbInfo, tableName, whereExpression) Then Return stmnts

        ' A table that is not a parent in any relation is a leaf and needs only its own DELETE.
        If Not DependencySorting.IsPKTable(dbInfo, tableName) Then
            stmnts.Add(CreateDelStmnt(tableName, whereExpression))
            Return stmnts
        End If

        ' Example: deleting an order whose lines refer to it yields the DELETE for the lines
        ' first, then the DELETE for the order, as the foreign keys require.
        Dim fkDatas As List(Of FkTblDelWhereExpr) = GetFkTblDelWhereExpr(dbInfo, tableName, whereExpression)
        For Each fkData As FkTblDelWhereExpr In fkDatas
            stmnts.AddRange(GetDelSqlStmnts(dbInfo, fkData.FkTableName, fkData.DelWhereExpr, visited))
        Next

        stmnts.Add(CreateDelStmnt(tableName, whereExpression))
        Return stmnts
    End Function

    ''' <summary>
    ''' Selects the parent key columns of the matching rows and builds, for each row and each child
    ''' relation, the WHERE expression that finds the referring child rows.
    ''' </summary>
    Private Function GetFkTblDelWhereExpr(dbInfo As DatabaseInfo, tableName As String, whereExpression As String) As List(Of FkTblDelWhereExpr)
        If dbInfo Is Nothing Then Throw New ArgumentNullException("dbInfo")
        If String.IsNullOrWhiteSpace(tableName) Then Throw New ArgumentNullException("tableName")
        If String.IsNullOrWhiteSpace(whereExpression) Then Throw New ArgumentNullException("whereExpression")

        Dim delCmds As New List(Of FkTblDelWhereExpr)

        Dim relList As ReadOnlyCollection(Of ForeignKey) = dbInfo.GetForeignKeysChild(tableName)
        ' This throws when dbInfo reports no child relations for a table that the caller treated
        ' as a parent.
        If relList.Count = 0 Then Throw New InvalidOperationException("Keine Relationen zu untergeordneten Tabellen gefunden.")

        ' The order of pkCols fixes both the column order in the SELECT and the reader ordinals
        ' looked up below.
        Dim pkCols As List(Of String) = GetPkCols(relList)
        If pkCols Is Nothing Then Throw New InvalidOperationException("Keine PK Spalten gefunden.")

        Dim fkTbls As List(Of String) = GetFkTables(relList)
        If fkTbls Is Nothing Then Throw New InvalidOperationException("Keine Untergeordneten Tabellen gefunden.")

        Using dbCommand As Common.DbCommand = dbInfo.CreateDbCommand(60)
            If dbCommand Is Nothing Then Throw New InvalidOperationException("Command konnte nicht erstellt werden.")
            dbCommand.CommandType = CommandType.Text
            dbCommand.CommandText = GetSelStmnt(tableName, whereExpression, pkCols)

            ' The same open-only-if-closed pattern keeps a connection opened by the caller open.
            Dim connState As ConnectionState = dbInfo.Connection.State
            Try
                If Not connState.HasFlag(ConnectionState.Open) Then dbInfo.Connection.Open()
                Using rdr As Common.DbDataReader = dbCommand.ExecuteReader
                    While rdr.Read
                        For Each fkTbl As String In fkTbls
                            ' The columns of one relation are ANDed into a single expression,
                            ' so a composite key matches as one unit; each relation of a child
                            ' table gets its own expression. Example: 3 selected parent rows and
                            ' 2 child tables with one relation each give 6 entries in delCmds,
                            ' each recursed separately.
                            For Each fkName As String In relList.Where(Function(itm) String.Equals(itm.FKTableName, fkTbl, StringComparison.CurrentCultureIgnoreCase)).Select(Function(itm) itm.Name).Distinct
                                ' These are all entries with the same child table and constraint
                                ' name, i.e. the column pairs of one possibly composite relation.
                                Dim fkRels As List(Of ForeignKey) = relList.Where(Function(itm) String.Equals(itm.FKTableName, fkTbl, StringComparison.CurrentCultureIgnoreCase) AndAlso itm.Name = fkName).ToList
                                Dim colVals As New Dictionary(Of ShemaColumn, Object)
                                For Each fkRel As ForeignKey In fkRels
                                    ' The position in pkCols equals the reader ordinal because
                                    ' GetSelStmnt emits the columns in this order; the lookup is
                                    ' case-sensitive.
                                    Dim pkColIdx As Integer = pkCols.IndexOf(fkRel.PKColumnName)
                                    If pkColIdx < 0 Then Throw New InvalidOperationException("PK Column index nicht gefunden.")
                                    ' Values are read as returned, DBNull included, and formatting
                                    ' them is left to SqlGetValueString.
                                    Dim pkval As Object = rdr.GetValue(pkColIdx)

                                    ' Dictionary.Add throws if a key comparing equal is already
                                    ' present for this relation.
                                    colVals.Add(dbInfo.GetColumn(fkTbl, fkRel.FKColumnName), pkval)
                                Next

                                Dim delWhereExpr As String = CreateDelWhereExpression(dbInfo, colVals)
                                delCmds.Add(New FkTblDelWhereExpr(fkTbl, delWhereExpr))
                            Next
                        Next
                    End While
                    rdr.Close()
                End Using
            Finally
                If Not connState.HasFlag(ConnectionState.Open) Then dbInfo.Connection.Close()
            End Try
        End Using

        Return delCmds
    End Function

    ''' <summary>
    ''' Counts the matching rows with COUNT(*); a Nothing or DBNull result leaves the count at 0,
    ''' which gives False.
    ''' </summary>
    Private Function HasRows(dbInfo As DatabaseInfo, tableName As String, whereExpression As String) As Boolean
        If dbInfo Is Nothing Then Throw New ArgumentNullException("dbInfo")
        If String.IsNullOrWhiteSpace(tableName) Then Throw New ArgumentNullException("tableName")
        If String.IsNullOrWhiteSpace(whereExpression) Then Throw New ArgumentNullException("whereExpression")

        Dim rowCnt As Integer
        Dim sql As New StringBuilder
        With sql
            .Append("SELECT COUNT(*) AS Cnt FROM ")
            .Append("[").Append(tableName).Append("]")
            If Not String.IsNullOrWhiteSpace(whereExpression) Then
                .Append(" WHERE ")
                .Append(whereExpression)
            End If
        End With
        Using dbCommand As Common.DbCommand = dbInfo.CreateDbCommand(60)
            If dbCommand Is Nothing Then Throw New InvalidOperationException("Command konnte nicht erstellt werden.")
            dbCommand.CommandType = CommandType.Text
            dbCommand.CommandText = sql.ToString

            Dim connState As ConnectionState = dbInfo.Connection.State
            Try
                If Not connState.HasFlag(ConnectionState.Open) Then dbInfo.Connection.Open()

                Dim result As Object = dbCommand.ExecuteScalar
                If result IsNot Nothing AndAlso Not DBNull.Value.Equals(result) Then rowCnt = CInt(result)
            Finally
                If Not connState.HasFlag(ConnectionState.Open) Then dbInfo.Connection.Close()
            End Try
        End Using

        Return rowCnt > 0
    End Function

    ''' <summary>
    ''' Example: two relations referencing Id and one referencing Code give [Id, Code].
    ''' </summary>
    Private Function GetPkCols(relList As ReadOnlyCollection(Of ForeignKey)) As List(Of String)
        If relList Is Nothing Then Throw New ArgumentNullException("relList")

        If relList.Count = 0 Then Return Nothing
        Return relList.Select(Function(itm) itm.PKColumnName).Distinct.ToList
    End Function

    ''' <summary>
    ''' The names are distinct under the default case-sensitive string comparison.
    ''' </summary>
    Private Function GetFkTables(relList As ReadOnlyCollection(Of ForeignKey)) As List(Of String)
        If relList Is Nothing Then Throw New ArgumentNullException("relList")

        If relList.Count = 0 Then Return Nothing
        Return relList.Select(Function(itm) itm.FKTableName).Distinct.ToList
    End Function

    ''' <summary>
    ''' Example: table Orders, expression "Id = 5" and columns [Id, Code] give SELECT [Id], [Code]
    ''' FROM [Orders] WHERE Id = 5.
    ''' </summary>
    Private Function GetSelStmnt(tableName As String, whereExpression As String, pkCols As List(Of String)) As String
        Dim selCols As New StringBuilder
        For Each pkCol As String In pkCols
            If selCols.Length > 0 Then selCols.Append(", ")
            selCols.Append("[").Append(pkCol).Append("]")
        Next

        Dim selStmnt As New StringBuilder
        With selStmnt
            .Append("SELECT ")
            .Append(selCols.ToString)
            .Append(" FROM ")
            .Append("[").Append(tableName).Append("]")
            If Not String.IsNullOrWhiteSpace(whereExpression) Then
                .Append(" WHERE ")
                .Append(whereExpression)
            End If
        End With
        Return selStmnt.ToString
    End Function

    ''' <summary>
    ''' Each column and value becomes a bracketed equality, and these are joined with AND. Example:
    ''' OrderId and Pos give ([OrderId] = v1) AND ([Pos] = v2), where each value is formatted for
    ''' the column's provider type.
    ''' </summary>
    Private Function CreateDelWhereExpression(dbInfo As DatabaseInfo, colVals As Dictionary(Of ShemaColumn, Object)) As String
        If colVals Is Nothing Then Throw New ArgumentNullException("colvals")
        If colVals.Count = 0 Then Throw New ArgumentException("Es wurden keine Spalten und Werte für das WHERE Statment angegeben.", "colVals")

        Dim whereExpr As New StringBuilder
        For Each colVal As KeyValuePair(Of ShemaColumn, Object) In colVals
            If whereExpr.Length > 0 Then whereExpr.Append(" AND ")
            whereExpr.Append("(")
            whereExpr.Append("[").Append(colVal.Key.ColumnName).Append("]")
            whereExpr.Append(" = ")
            whereExpr.Append(Ixtelix.Core.SqlSringHelper.SqlGetValueString(colVal.Value, dbInfo.GetProviderDotNetType(colVal.Key.DataType)))
            whereExpr.Append(")")
        Next
        Return whereExpr.ToString
    End Function

    ''' <summary>
    ''' Example: Orders and "Id = 5" give DELETE [Orders] WHERE Id = 5; with an empty expression no
    ''' WHERE clause is added.
    ''' </summary>
    Private Function CreateDelStmnt(tableName As String, whereExpression As String) As String
        If String.IsNullOrWhiteSpace(tableName) Then Throw New ArgumentNullException("tableName")

        Dim delStmnt As New StringBuilder
        With delStmnt
            .Append("DELETE ")
            .Append("[").Append(tableName).Append("]")
            If Not String.IsNullOrWhiteSpace(whereExpression) Then
                .Append(" WHERE ")
                .Append(whereExpression)
            End If
        End With
        Return delStmnt.ToString
    End Function

#End Region

End Module
