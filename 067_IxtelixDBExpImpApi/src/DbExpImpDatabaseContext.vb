Imports System
Imports System.Collections.Generic
Imports System.Collections.ObjectModel
Imports System.Data
Imports System.Globalization
Imports System.Linq
Imports System.Threading
Imports Ixtelix.Core.Logging
Imports Ixtelix.Coding
Imports Ixtelix.Data.Core
Imports Ixtelix.Data.Info

''' <summary>
''' Wraps a DatabaseInfo built from a validated connection request. It offers the query, schema,
''' integrity-check, row-delete and foreign-key disable/enable operations used by export and import.
''' Foreign keys that DisableForeignKeys switches off are remembered by name in
''' foreignKeysDisabledByImport, so the enable methods act only on those keys. The integrity and
''' cleanup queries use SQL Server syntax such as TOP, COUNT_BIG, THROW and NOCHECK, and the
''' validation methods branch on DBAppType.MSSql.
''' </summary>
Friend NotInheritable Class DbExpImpDatabaseContext
    Implements IDisposable

    ''' <summary>
    ''' Timeout in seconds for DeleteTableData. At one hour, it is far above the 30-second default
    ''' of CreateTextCommand, because a DELETE without a Where text can affect every row of a table.
    ''' </summary>
    Private Const DeleteTableDataCommandTimeoutSeconds As Integer = 3600
    ''' <summary>
    ''' Passed as maxCount to ReadForeignKeyViolationSampleValues, where it becomes TOP (n). A
    ''' violation message therefore lists at most 20 distinct orphan values.
    ''' </summary>
    Private Const ForeignKeyViolationSampleLimit As Integer = 20

    ''' <summary>
    ''' Result of one orphan check for a foreign key: the count from CountForeignKeyViolations plus
    ''' the sample values. CreateForeignKeyViolationMessage turns it into a log and exception
    ''' message.
    ''' </summary>
    Private NotInheritable Class ForeignKeyViolationDiagnostic
        Friend Sub New(ByVal foreignKey As ForeignKey, ByVal violationCount As Long, ByVal sampleValues As IReadOnlyList(Of Object))
            _ForeignKey = foreignKey
            _ViolationCount = violationCount
            ' A null sample list becomes an empty array, so FormatSampleValues can read Count
            ' without a null check.
            _SampleValues = If(sampleValues, Array.Empty(Of Object)())
        End Sub

        Friend ReadOnly Property ForeignKey As ForeignKey

        Friend ReadOnly Property ViolationCount As Long

        Friend ReadOnly Property SampleValues As IReadOnlyList(Of Object)

        Friend Function FormatSampleValues() As String
            ' "-" stands in for the list when no samples were read, for example when the violation
            ' count is zero.
            If SampleValues.Count = 0 Then Return "-"
            ' Each value is formatted on its own and the results are joined with ", ". For
            ' example, samples 7 and Nothing give "7, <NULL>".
            Return String.Join(", ", SampleValues.Select(AddressOf FormatDiagnosticValue))
        End Function

        ''' <summary>
        ''' Turns one sample value into single-line text of at most 123 characters (120 plus "...")
        ''' for messages.
        ''' </summary>
        Private Shared Function FormatDiagnosticValue(ByVal value As Object) As String
            If value Is Nothing OrElse Convert.IsDBNull(value) Then Return "<NULL>"
            ' Binary key values are shown as Base64. For example, bytes 1, 2, 3 give "AQID".
            If TypeOf value Is Byte() Then Return Convert.ToBase64String(DirectCast(value, Byte()))

            ' Invariant culture keeps numbers and dates independent of the thread culture. For
            ' example, 1.5 prints as "1.5" and not "1,5".
            Dim text = Convert.ToString(value, CultureInfo.InvariantCulture)
            If text Is Nothing Then Return String.Empty

            ' CR and LF become spaces so a multi-line value cannot break the one-line message. "a"
            ' CR LF "b" becomes "a  b" before trimming.
            text = text.Replace(ControlChars.Cr, " "c).Replace(ControlChars.Lf, " "c).Trim()
            ' Example: a 200-character value is cut to its first 120 characters followed by "...".
            If text.Length <= 120 Then Return text

            Return text.Substring(0, 120) & "..."
        End Function
    End Class

    ''' <summary>
    ''' Validates the request, keeps its connection for disposal and hands it, closed, to a new
    ''' DatabaseInfo. forceInitLists and keepOpenConnection are passed through unchanged. A null
    ''' request throws ArgumentNullException.
    ''' </summary>
    Public Sub New(ByVal connectionRequest As DbConnectionRequest, Optional ByVal forceInitLists As Boolean = True, Optional ByVal keepOpenConnection As Boolean = False)
        If connectionRequest Is Nothing Then
            Throw New ArgumentNullException(NameOf(connectionRequest))
        End If

        ' Validation runs before any member of the connection is read.
        connectionRequest.Validate()
        ' The same connection object is kept so Dispose can release it after DatabaseInfo.
        connectionToDispose = connectionRequest.Connection

        ' An already open connection is closed, so DatabaseInfo always starts from a closed
        ' connection. It is opened later through OpenConnection.
        If connectionRequest.Connection.State <> ConnectionState.Closed Then
            connectionRequest.Connection.Close()
        End If

        _DatabaseInfo = New DatabaseInfo(connectionRequest.Provider, connectionRequest.Connection, forceInitLists, keepOpenConnection)
    End Sub

    ''' <summary>
    ''' Set only in the constructor. Every command and metadata call in this class goes through it.
    ''' </summary>
    Public ReadOnly Property DatabaseInfo As DatabaseInfo

    Friend ReadOnly Property Provider As ProviderName
        Get
            Return DatabaseInfo.Provider
        End Get
    End Property

    Friend ReadOnly Property DBAppType As DBAppType
        Get
            Return DatabaseInfo.DBAppType
        End Get
    End Property

    ''' <summary>
    ''' Opens the active ADO.NET connection used by this context.
    ''' </summary>
    Friend Sub OpenConnection()
        ' ExecuteReader and ExecuteScalarString call this before creating their command. Methods
        ' that build commands through CreateCommand directly do not call it.
        DatabaseInfo.OpenConnectionWithValidation()
    End Sub

    ''' <summary>
    ''' Begins a transaction on the active ADO.NET connection used by this context.
    ''' </summary>
    Friend Sub BeginTransaction()
        ' Transaction state is held by DatabaseInfo, not by this class, so commit and rollback
        ' must go through the same context.
        DatabaseInfo.BeginTransaction()
    End Sub

    ''' <summary>
    ''' Commits the transaction active on the context-owned ADO.NET connection.
    ''' </summary>
    Friend Sub CommitTransaction()
        DatabaseInfo.CommitTransaction()
    End Sub

    ''' <summary>
    ''' Rolls back the transaction active on the context-owned ADO.NET connection.
    ''' </summary>
    Friend Sub RollbackTransaction()
        DatabaseInfo.RollbackTransaction()
    End Sub

    ''' <summary>
    ''' Creates a command on the active ADO.NET connection used by this context.
    ''' </summary>
    ''' <param name="timeout">Command timeout in seconds.</param>
    ''' <returns>The configured command owned by the caller.</returns>
    Friend Function CreateCommand(Optional ByVal timeout As Integer = 30) As IDbCommand
        ' Every command in this class, parameterised or not, comes from here, so all of them use
        ' the DatabaseInfo connection. The timeout defaults to 30 seconds.
        Return DatabaseInfo.CreateDbCommand(timeout)
    End Function

    ''' <summary>
    ''' Executes one provider-neutral reader query using the context-owned ADO.NET connection.
    ''' </summary>
    ''' <param name="query">Provider-neutral query.</param>
    ''' <returns>The returned data reader owned by the caller.</returns>
    Friend Function ExecuteReader(ByVal query As String) As IDataReader
        ' Null, empty and whitespace-only queries are rejected before the connection is opened.
        If String.IsNullOrWhiteSpace(query) Then
            Throw New ArgumentException(GlobalStrings.ErrQueryIsEmpty, NameOf(query))
        End If

        OpenConnection()

        ' CommandBehavior.CloseConnection closes the connection when the reader is closed, so the
        ' caller must dispose the reader to release it.
        Return CreateTextCommand(query).ExecuteReader(CommandBehavior.CloseConnection)
    End Function

    ''' <summary>
    ''' Executes one provider-neutral scalar query using the context-owned ADO.NET connection.
    ''' </summary>
    ''' <param name="query">Provider-neutral query.</param>
    ''' <returns>String representation of the scalar result.</returns>
    Friend Function ExecuteScalarString(ByVal query As String) As String
        If String.IsNullOrWhiteSpace(query) Then
            Throw New ArgumentException(GlobalStrings.ErrQueryIsEmpty, NameOf(query))
        End If

        OpenConnection()

        Using command = CreateTextCommand(query)
            Dim result = command.ExecuteScalar()

            ' No result row and a database NULL both map to an empty string, so callers cannot
            ' tell them from an empty text value.
            If result Is Nothing OrElse Object.Equals(result, DBNull.Value) Then
                Return String.Empty
            End If

            ' For COUNT(*) this gives plain digits such as "42", which GetRowCount converts back
            ' with CInt.
            Return result.ToString()
        End Using
    End Function

    ''' <summary>
    ''' Reads all schema tables through database-neutral metadata.
    ''' </summary>
    ''' <returns>All schema tables.</returns>
    Friend Function GetTables() As TableSelectionStateCollection
        ' Returns base tables only. Every name in DatabaseInfo.Tables that also appears in
        ' DatabaseInfo.Views is skipped.
        Dim tables As New TableSelectionStateCollection()
        ' The comparison ignores case under the current culture, so a view "Orders" also excludes
        ' a table listed as "ORDERS".
        Dim views As New HashSet(Of String)(StringComparer.CurrentCultureIgnoreCase)

        ' A null Views list counts as no views. Tables is read without such a check.
        If DatabaseInfo.Views IsNot Nothing Then
            For Each viewName As String In DatabaseInfo.Views
                views.Add(viewName)
            Next
        End If

        For Each tableName As String In DatabaseInfo.Tables
            If views.Contains(tableName) Then
                Continue For
            End If

            ' Each entry is marked as coming from the database, with its other arguments left as
            ' Nothing.
            tables.Add(New TableSelectionState(tableName, Nothing, TableSelectionSource.Database, Nothing))
        Next

        Return tables
    End Function

    Friend Function ExistsTable(ByVal tableName As String) As Boolean
        ' Empty and whitespace names also raise ArgumentNullException, not ArgumentException,
        ' before DatabaseInfo is asked.
        If String.IsNullOrWhiteSpace(tableName) Then
            Throw New ArgumentNullException(NameOf(tableName))
        End If

        Return DatabaseInfo.ExistsTable(tableName)
    End Function

    Friend Function GetColumns(ByVal tableName As String) As ReadOnlyCollection(Of ShemaColumn)
        If String.IsNullOrWhiteSpace(tableName) Then
            Throw New ArgumentNullException(NameOf(tableName))
        End If

        Return DatabaseInfo.GetColumns(tableName)
    End Function

    ''' <summary>
    ''' Reads the primary key column names for one table as a string array.
    ''' </summary>
    ''' <param name="tableName">Table name.</param>
    ''' <returns>Primary key column names.</returns>
    Friend Function GetPrimaryKeyColumnNames(ByVal tableName As String) As String()
        If String.IsNullOrWhiteSpace(tableName) Then
            Throw New ArgumentNullException(NameOf(tableName))
        End If

        ' ToPkColArray flattens the primary key info from DatabaseInfo into a plain array of
        ' column names.
        Return DatabaseInfo.GetPrimaryKeys(tableName).ToPkColArray()
    End Function

    Friend Function GetRowCount(ByVal table As TableSelectionState) As Integer
        If table Is Nothing Then
            Throw New ArgumentNullException(NameOf(table))
        End If

        ' Counts rows over the clause that DatabaseQueryFormatting.GetTableClause builds for the
        ' table. The text result goes through CInt, so an empty result or a count above
        ' Integer.MaxValue throws.
        Return CInt(ExecuteScalarString($"SELECT COUNT(*) FROM {DatabaseQueryFormatting.GetTableClause(table)}"))
    End Function

    Friend Function GetRowCount(ByVal tables As TableSelectionStateCollection) As Integer
        If tables Is Nothing Then
            Throw New ArgumentNullException(NameOf(tables))
        End If

        ' Runs one COUNT query per table and adds the results. Tables of 10 and 32 rows give 42,
        ' and an empty collection gives 0.
        Return tables.Sum(Function(table) GetRowCount(table))
    End Function

    ''' <summary>
    ''' Validates export-side database integrity before the export document is delegated to
    ''' provider-specific export handler factories.
    ''' </summary>
    Friend Sub ValidateExportIntegrity(
        ByVal tableInfos As TableSelectionStateCollection,
        ByVal options As ExportIntegrityCheckOptions,
        ByVal log As SimpleLoggerBase,
        ByVal cancellationToken As CancellationToken)

        If tableInfos Is Nothing Then
            Throw New ArgumentNullException(NameOf(tableInfos))
        End If

        ' Returns at once when options are missing or none of the three checks is on.
        ' TreatWarningsAsErrors alone does not enable checking.
        If options Is Nothing OrElse Not IsExportIntegrityCheckEnabled(options) Then Return

        ' Collects error messages. Warnings are added only when TreatWarningsAsErrors is set.
        ' Every key is examined first, and a single exception then lists all entries.
        Dim problems As New List(Of String)()

        ' On providers other than SQL Server no key is checked. One provider warning is logged, or
        ' it becomes the only problem and throws when warnings count as errors.
        If Me.DBAppType <> DBAppType.MSSql Then
            HandleIntegrityWarning(GlobalStrings.MsgExportIntegrityProviderNotFullySupported, options.TreatWarningsAsErrors, log, problems)
            ThrowIfExportIntegrityProblemsFound(problems)
            Return
        End If

        ' Materialised once. A key name appears once even when several selected tables return it.
        Dim foreignKeys = DistinctForeignKeys(tableInfos).ToList()

        For Each foreignKey In foreignKeys
            ' Cancellation is checked only between keys, so a running violation query for one key
            ' is not interrupted.
            cancellationToken.ThrowIfCancellationRequested()

            ' A disabled key only produces a log warning here, even when TreatWarningsAsErrors is
            ' set.
            If options.CheckDisabledForeignKeys AndAlso foreignKey.IsDisabled Then
                log?.Warning(CreateForeignKeyStateMessage(GlobalStrings.MsgExportIntegrityForeignKeyDisabled, foreignKey))
            End If

            ' Disabled keys skip the trust and violation checks. An untrusted key goes through
            ' HandleIntegrityWarning and becomes either a warning or a problem.
            If Not foreignKey.IsDisabled AndAlso options.CheckForeignKeyTrust AndAlso foreignKey.IsNotTrusted Then
                HandleIntegrityWarning(CreateForeignKeyStateMessage(GlobalStrings.MsgExportIntegrityForeignKeyNotTrusted, foreignKey), options.TreatWarningsAsErrors, log, problems)
            End If

            If Not foreignKey.IsDisabled AndAlso options.CheckExistingForeignKeyViolations Then
                ' Runs both the count query and the sample query for this key.
                Dim violation = CreateForeignKeyViolationDiagnostic(foreignKey)

                ' Orphan rows are recorded as a problem regardless of TreatWarningsAsErrors.
                If violation.ViolationCount > 0 Then
                    AddExportIntegrityProblem(CreateForeignKeyViolationMessage(violation), log, problems)
                End If
            End If
        Next

        ' Throws InvalidOperationException if at least one problem was recorded; otherwise the
        ' export proceeds.
        ThrowIfExportIntegrityProblemsFound(problems)
    End Sub

    ''' <summary>
    ''' Performs relation-state checks that must run before the import reads or changes target table rows.
    ''' These checks cannot fix or filter broken referential integrity before data is replaced.
    ''' </summary>
    Friend Sub ValidateImportIntegrityBeforeDataChange(
        ByVal tableInfos As TableSelectionStateCollection,
        ByVal options As ImportIntegrityCheckOptions,
        ByVal log As SimpleLoggerBase)

        If tableInfos Is Nothing Then
            Throw New ArgumentNullException(NameOf(tableInfos))
        End If

        ' On other providers none of the import options can be honoured. Any option that is
        ' switched on throws, and with all options off the method returns without checks.
        If Me.DBAppType <> DBAppType.MSSql Then
            If options IsNot Nothing AndAlso IsImportIntegrityOptionEnabled(options) Then
                Throw New InvalidOperationException(GlobalStrings.ErrImportIntegrityProviderNotSupported)
            End If

            Return
        End If

        ' Missing options fall back to defaults for the flag reads below. The throw for untrusted
        ' keys still requires that real options were supplied.
        Dim importOptions = If(options, New ImportIntegrityCheckOptions())

        For Each foreignKey In DistinctForeignKeys(tableInfos)
            ' Disabled target keys are tolerated with a warning and skip the trust check.
            If foreignKey.IsDisabled Then
                log?.Warning(CreateForeignKeyStateMessage(GlobalStrings.MsgImportIntegrityTargetForeignKeyDisabledTolerated, foreignKey))
                Continue For
            End If

            ' An untrusted key fails only when options were supplied and both
            ' AllowUntrustedConstraints and RevalidateConstraintsAfterImport are false. With
            ' options Nothing, the same key only logs a warning.
            If foreignKey.IsNotTrusted Then
                If options IsNot Nothing AndAlso Not importOptions.AllowUntrustedConstraints AndAlso
                   Not importOptions.RevalidateConstraintsAfterImport Then

                    Throw New InvalidOperationException(CreateForeignKeyStateMessage(GlobalStrings.MsgImportIntegrityTargetForeignKeyNotTrusted, foreignKey))
                End If

                log?.Warning(CreateForeignKeyStateMessage(GlobalStrings.MsgImportIntegrityTargetForeignKeyNotTrustedTolerated, foreignKey))
            End If
        Next
    End Sub

    ''' <summary>
    ''' Verifies final parent-child key values for the foreign key group and fails on actual
    ''' orphan rows in the target database.
    ''' </summary>
    Friend Sub ValidateNoForeignKeyViolations(ByVal tableInfos As TableSelectionStateCollection)
        If tableInfos Is Nothing Then
            Throw New ArgumentNullException(NameOf(tableInfos))
        End If

        ' Unlike the export check, which only warns, this throws on any provider but SQL Server,
        ' because the violation queries use COUNT_BIG and TOP.
        If Me.DBAppType <> DBAppType.MSSql Then
            Throw New InvalidOperationException(GlobalStrings.ErrImportIntegrityRevalidationProviderNotSupported)
        End If

        For Each foreignKey In DistinctForeignKeys(tableInfos)
            ' Disabled keys are not checked.
            If foreignKey.IsDisabled Then
                Continue For
            End If

            ' Stops at the first key with orphan rows and throws with its count and samples. Keys
            ' after it are not examined.
            Dim violation = CreateForeignKeyViolationDiagnostic(foreignKey)

            If violation.ViolationCount > 0 Then
                Throw New InvalidOperationException(CreateForeignKeyViolationMessage(violation))
            End If
        Next
    End Sub

    ''' <summary>
    ''' Deletes all rows, or the rows matching the table's Where text, and returns the affected-row
    ''' count. log must not be Nothing, because it is used without the null-conditional operator.
    ''' </summary>
    Friend Function DeleteTableData(ByVal tableInfo As TableSelectionState, ByVal log As SimpleLoggerBase) As Integer
        If tableInfo Is Nothing Then
            Throw New ArgumentNullException(NameOf(tableInfo))
        End If

        ' Only the table name is quoted; the Where text is inserted as written. Table "Order
        ' Items" with Where "Id > 5" yields "DELETE FROM [Order Items] WHERE Id > 5;".
        Dim query = If(String.IsNullOrWhiteSpace(tableInfo.Where),
            $"DELETE FROM {QuoteIdentifier(tableInfo.TableName)};",
            $"DELETE FROM {QuoteIdentifier(tableInfo.TableName)} WHERE {tableInfo.Where};")

        log.InfoFormat(GlobalStrings.MsgDeletingRowsFromTable, tableInfo.TableName)

        ' Uses the one-hour timeout, because large tables can take far longer than the default.
        Using command = CreateTextCommand(query, DeleteTableDataCommandTimeoutSeconds)
            Dim rowsDeleted = command.ExecuteNonQuery()
            log.InfoFormat(GlobalStrings.MsgDeletedRowsFromTable, rowsDeleted, tableInfo.TableName)
            Return rowsDeleted
        End Using
    End Function

    ''' <summary>
    ''' Reads distinct values that are non-null in the target database for the supplied column.
    ''' </summary>
    ''' <param name="tableName">Target table name.</param>
    ''' <param name="columnName">Target column name.</param>
    ''' <param name="whereCondition">Optional WHERE condition from the import data.</param>
    ''' <returns>Distinct text representation of target column values.</returns>
    Friend Function ReadDistinctColumnValues(
        ByVal tableName As String,
        ByVal columnName As String,
        ByVal whereCondition As String) As HashSet(Of String)

        If String.IsNullOrWhiteSpace(tableName) Then
            Throw New ArgumentNullException(NameOf(tableName))
        End If

        If String.IsNullOrWhiteSpace(columnName) Then
            Throw New ArgumentNullException(NameOf(columnName))
        End If

        ' Converting to nvarchar(4000) in SQL lets every column type be read back with GetString.
        ' The IS NOT NULL filter drops NULLs in the database.
        Dim query =
            $"SELECT DISTINCT CONVERT(nvarchar(4000), {QuoteIdentifier(columnName)}) " &
            $"FROM {QuoteIdentifier(tableName)} " &
            $"WHERE {QuoteIdentifier(columnName)} IS NOT NULL"

        ' The import condition is wrapped in parentheses so an OR inside it cannot bypass the IS
        ' NOT NULL filter. "A=1 OR B=2" becomes "... IS NOT NULL AND (A=1 OR B=2)".
        If Not String.IsNullOrWhiteSpace(whereCondition) Then
            query &= $" AND ({whereCondition})"
        End If

        ' Values that differ only in case under the current culture, such as "abc" and "ABC", are
        ' stored once.
        Dim values As New HashSet(Of String)(StringComparer.CurrentCultureIgnoreCase)

        Using command = CreateTextCommand(query, 600)
            Using reader = command.ExecuteReader()
                While reader.Read()
                    If Not reader.IsDBNull(0) Then
                        values.Add(reader.GetString(0))
                    End If
                End While
            End Using
        End Using

        Return values
    End Function

    Friend Function DeleteOrphanRows(
        ByVal childTableName As String,
        ByVal childColumnName As String,
        ByVal parentTableName As String,
        ByVal parentColumnName As String) As Integer

        ' Removes child rows whose non-null key has no parent row with an equal value, and leaves
        ' NULL keys in place. It uses SQL Server's aliased DELETE ... FROM form and returns the
        ' affected count. A blank name makes QuoteIdentifier throw before any SQL runs.
        Dim query =
            $"DELETE childRows FROM {QuoteIdentifier(childTableName)} childRows " &
            $"WHERE childRows.{QuoteIdentifier(childColumnName)} IS NOT NULL " &
            $"AND NOT EXISTS (SELECT 1 FROM {QuoteIdentifier(parentTableName)} parentRows " &
            $"WHERE parentRows.{QuoteIdentifier(parentColumnName)} = childRows.{QuoteIdentifier(childColumnName)})"

        Using command = CreateTextCommand(query, 600)
            Return command.ExecuteNonQuery()
        End Using
    End Function

    ''' <summary>
    ''' Deletes target rows whose reference column contains one of the supplied values.
    ''' This supports deterministic child-first cleanup before the child table is imported.
    ''' </summary>
    Friend Function DeleteRowsByColumnValues(
        ByVal tableName As String,
        ByVal columnName As String,
        ByVal values As IEnumerable(Of String)) As Integer

        If values Is Nothing Then
            Throw New ArgumentNullException(NameOf(values))
        End If

        ' Blank values are dropped and duplicates removed ignoring case. {"A", "a", " ", "B"}
        ' leaves {"A", "B"}.
        Dim distinctValues = values.Where(Function(value) value IsNot Nothing AndAlso Not String.IsNullOrWhiteSpace(value)).
                                   Distinct(StringComparer.CurrentCultureIgnoreCase).
                                   ToList()

        ' With nothing to delete, 0 is returned without touching the database.
        If distinctValues.Count = 0 Then Return 0

        Dim totalDeleted As Integer

        ' Values go in batches of 500, so each statement carries at most 500 parameters, well
        ' below SQL Server's limit of 2100. For example, 1203 values run as three DELETE
        ' statements of 500, 500 and 203 values.
        For Each batch In SplitValues(distinctValues, 500)
            ' A fresh command per batch, so parameter names restart at @p0 and no parameter
            ' carries over from the previous batch.
            Using command = CreateCommand(600)
                command.CommandType = CommandType.Text

                Dim parameterNames As New List(Of String)()

                For valueIndex As Integer = 0 To batch.Count - 1
                    Dim parameter = command.CreateParameter()
                    ' Names @p0 to @p(n-1) match the placeholders joined into the IN list below.
                    parameter.ParameterName = "@p" & valueIndex.ToString(CultureInfo.InvariantCulture)
                    parameter.Value = batch(valueIndex)
                    command.Parameters.Add(parameter)
                    parameterNames.Add(parameter.ParameterName)
                Next

                ' Values travel only as parameters. Only the table and column names are put into
                ' the text, bracket-quoted.
                command.CommandText =
                    $"DELETE FROM {QuoteIdentifier(tableName)} " &
                    $"WHERE {QuoteIdentifier(columnName)} IS NOT NULL " &
                    $"AND {QuoteIdentifier(columnName)} IN ({String.Join(",", parameterNames)})"

                ' Affected rows from all batches are summed into the return value.
                totalDeleted += command.ExecuteNonQuery()
            End Using
        Next

        Return totalDeleted
    End Function

    Friend Function ContainsColumnValue(
        ByVal tableName As String,
        ByVal columnName As String,
        ByVal value As String) As Boolean

        If String.IsNullOrWhiteSpace(tableName) Then
            Throw New ArgumentNullException(NameOf(tableName))
        End If

        If String.IsNullOrWhiteSpace(columnName) Then
            Throw New ArgumentNullException(NameOf(columnName))
        End If

        ' A blank value returns False without running a query.
        If String.IsNullOrWhiteSpace(value) Then Return False

        Using command = CreateCommand(90)
            command.CommandType = CommandType.Text
            ' "TOP 1 1" returns a single 1 when a matching row exists and no row otherwise, so
            ' ExecuteScalar yields Nothing when nothing matches.
            command.CommandText =
                $"SELECT TOP 1 1 FROM {QuoteIdentifier(tableName)} " &
                $"WHERE {QuoteIdentifier(columnName)} = @value"

            Dim parameter = command.CreateParameter()
            parameter.ParameterName = "@value"
            parameter.Value = value
            command.Parameters.Add(parameter)

            Dim result = command.ExecuteScalar()

            Return result IsNot Nothing AndAlso Not Convert.IsDBNull(result)
        End Using
    End Function

    Friend Function DisableForeignKeys(tableInfos As TableSelectionStateCollection) As Boolean
        If tableInfos Is Nothing Then
            Throw New ArgumentNullException(NameOf(tableInfos))
        End If

        ' Access relations are dropped rather than disabled, so they are saved first. The enable
        ' methods call LoadForeignKeys when DatabaseInfo's list is empty.
        If Me.DBAppType = DBAppType.Access AndAlso Me.DatabaseInfo.ForeignKeys.Count > 0 Then
            Me.DatabaseInfo.SaveForeignKeys()
        End If

        ' Replaces any earlier set, so a second call forgets the keys disabled by the first one.
        Me.foreignKeysDisabledByImport = New HashSet(Of String)(StringComparer.CurrentCultureIgnoreCase)

        ' One command is reused for all keys, and only CommandText changes per key.
        Using command = Me.CreateCommand()
            command.CommandType = CommandType.Text

            For Each foreignKey In Me.DistinctForeignKeys(tableInfos)
                Dim query = Me.CreateDisableForeignKeyQuery(foreignKey)

                ' Keys that are already disabled get no query. They are not recorded, so the
                ' enable methods leave them disabled.
                If String.IsNullOrWhiteSpace(query) Then Continue For

                command.CommandText = query

                ' A key is recorded only when ExecuteNonQuery reports a nonzero result. A zero
                ' result keeps it out of the set the enable methods use.
                If command.ExecuteNonQuery = 0 Then Continue For

                Me.foreignKeysDisabledByImport.Add(foreignKey.Name)
            Next
        End Using

        Return True
    End Function

    Friend Function EnableForeignKeys(tableInfos As TableSelectionStateCollection, Optional allowReferentialViolations As Boolean = False, Optional revalidateConstraints As Boolean = False, Optional log As SimpleLoggerBase = Nothing) As Boolean
        If tableInfos Is Nothing Then
            Throw New ArgumentNullException(NameOf(tableInfos))
        End If

        ' Without an earlier DisableForeignKeys the set is empty, so CreateEnableForeignKeyQuery
        ' returns Nothing for every key and nothing runs.
        If Me.foreignKeysDisabledByImport Is Nothing Then
            Me.foreignKeysDisabledByImport = New HashSet(Of String)(StringComparer.CurrentCultureIgnoreCase)
        End If

        ' Reloads the Access relations saved by DisableForeignKeys when DatabaseInfo's list is
        ' empty.
        If Me.DBAppType = DBAppType.Access AndAlso Me.DatabaseInfo.ForeignKeys.Count = 0 Then
            Me.DatabaseInfo.LoadForeignKeys()
        End If

        Using command = Me.CreateCommand(90)
            command.CommandType = CommandType.Text

            For Each foreignKey In Me.DistinctForeignKeys(tableInfos)
                Dim query = Me.CreateEnableForeignKeyQuery(foreignKey, allowReferentialViolations, revalidateConstraints)

                If String.IsNullOrWhiteSpace(query) Then Continue For

                ' When revalidating, orphan rows are counted before the ALTER runs, so a failure
                ' message can report the count and sample values.
                Me.ThrowIfForeignKeyRevalidationWouldFail(foreignKey, revalidateConstraints, log)

                command.CommandText = query

                Try
                    command.ExecuteNonQuery()
                    ' Logs only when revalidateConstraints is set.
                    Me.LogForeignKeyRevalidated(foreignKey, revalidateConstraints, log)
                Catch exception As Exception When revalidateConstraints
                    Dim message = CreateForeignKeyViolationMessage(CreateForeignKeyViolationDiagnostic(foreignKey))
                    log?.[Error](message)

                    Throw New InvalidOperationException(message, exception)
                End Try
            Next
        End Using

        Return True
    End Function

    Friend Function EnableForeignKeysIfStillDisabled(tableInfos As TableSelectionStateCollection, Optional allowReferentialViolations As Boolean = False, Optional revalidateConstraints As Boolean = False, Optional log As SimpleLoggerBase = Nothing) As Boolean
        If tableInfos Is Nothing Then
            Throw New ArgumentNullException(NameOf(tableInfos))
        End If

        ' If DisableForeignKeys never ran there is nothing to re-enable, and True is returned
        ' without running a query.
        If Me.foreignKeysDisabledByImport Is Nothing Then Return True

        If Me.DBAppType = DBAppType.Access AndAlso Me.DatabaseInfo.ForeignKeys.Count = 0 Then
            Me.DatabaseInfo.LoadForeignKeys()
        End If

        Using command = Me.CreateCommand(90)
            command.CommandType = CommandType.Text

            For Each foreignKey In Me.DistinctForeignKeys(tableInfos)
                Dim enableForeignKeyQuery = Me.CreateEnableForeignKeyQuery(foreignKey, allowReferentialViolations, revalidateConstraints)

                ' A key is skipped unless this context disabled it and SQL Server still reports it
                ' as disabled, so keys already re-enabled by EnableForeignKeys are not touched
                ' again.
                If String.IsNullOrWhiteSpace(enableForeignKeyQuery) OrElse Not Me.IsForeignKeyStillDisabled(foreignKey) Then
                    Continue For
                End If

                Me.ThrowIfForeignKeyRevalidationWouldFail(foreignKey, revalidateConstraints, log)

                command.CommandText = enableForeignKeyQuery

                Try
                    command.ExecuteNonQuery()
                    Me.LogForeignKeyRevalidated(foreignKey, revalidateConstraints, log)
                Catch exception As Exception When revalidateConstraints
                    Dim message = CreateForeignKeyViolationMessage(CreateForeignKeyViolationDiagnostic(foreignKey))
                    log?.[Error](message)

                    Throw New InvalidOperationException(message, exception)
                End Try
            Next
        End Using

        Return True
    End Function

    ''' <summary>
    ''' The returned command is owned by the caller, who must dispose it.
    ''' </summary>
    Private Function CreateTextCommand(ByVal query As String, Optional ByVal timeout As Integer = 30) As IDbCommand
        Dim command = CreateCommand(timeout)
        command.CommandType = CommandType.Text
        command.CommandText = query
        Return command
    End Function

    Private Function DistinctForeignKeys(ByVal tableInfos As TableSelectionStateCollection) As IEnumerable(Of ForeignKey)
        ' Gets the keys for the selected table names, then keeps the first entry per name. Two
        ' entries named FK_A give one key. Grouping uses the default, case-sensitive comparison.
        Dim foreignKeys = DatabaseInfo.GetForeignKeys(tableInfos.ToTableNameArray())
        Dim groupedForeignKeys = foreignKeys.GroupBy(Function(item) item.Name)

        Return groupedForeignKeys.Select(Function(group) group.First())
    End Function

    Private Function CreateDisableForeignKeyQuery(ByVal foreignKey As ForeignKey) As String
        ' Nothing is returned for an already disabled key, so DisableForeignKeys does not record
        ' it.
        If foreignKey.IsDisabled Then Return Nothing

        If Me.DBAppType = DBAppType.Access Then
            ' Access has no disable statement, so the relation is dropped and later recreated by
            ' CreateEnableForeignKeyQuery.
            Return foreignKey.SqlDropRelation(Me.DBAppType)
        End If

        ' NOCHECK CONSTRAINT stops SQL Server from checking the key while keeping its definition.
        Return $"ALTER TABLE {QuoteIdentifier(foreignKey.FKTableName)} NOCHECK CONSTRAINT {QuoteIdentifier(foreignKey.Name)};"
    End Function

    Private Function CreateEnableForeignKeyQuery(ByVal foreignKey As ForeignKey, ByVal allowReferentialViolations As Boolean, ByVal revalidateConstraints As Boolean) As String
        ' Only keys recorded by DisableForeignKeys get a statement, so keys that were disabled
        ' beforehand stay disabled.
        If Not Me.foreignKeysDisabledByImport.Contains(foreignKey.Name) Then Return Nothing

        ' On Access the saved relation is recreated. On other providers WITH CHECK is chosen only
        ' when revalidateConstraints is set, whatever allowReferentialViolations says. Every other
        ' case re-enables WITH NOCHECK, which skips existing rows and leaves the key untrusted.
        If Me.DBAppType = DBAppType.Access Then
            Return foreignKey.SqlCreateRelation(Me.DatabaseInfo, False)
        ElseIf allowReferentialViolations AndAlso Not revalidateConstraints Then
            Return $"ALTER TABLE {QuoteIdentifier(foreignKey.FKTableName)} WITH NOCHECK CHECK CONSTRAINT {QuoteIdentifier(foreignKey.Name)};"
        ElseIf foreignKey.IsNotTrusted AndAlso Not revalidateConstraints Then
            Return $"ALTER TABLE {QuoteIdentifier(foreignKey.FKTableName)} WITH NOCHECK CHECK CONSTRAINT {QuoteIdentifier(foreignKey.Name)};"
        ElseIf Not revalidateConstraints Then
            Return $"ALTER TABLE {QuoteIdentifier(foreignKey.FKTableName)} WITH NOCHECK CHECK CONSTRAINT {QuoteIdentifier(foreignKey.Name)};"
        Else
            Return $"ALTER TABLE {QuoteIdentifier(foreignKey.FKTableName)} WITH CHECK CHECK CONSTRAINT {QuoteIdentifier(foreignKey.Name)};"
        End If
    End Function

    Private Function IsForeignKeyStillDisabled(ByVal foreignKey As ForeignKey) As Boolean
        ' On other providers the key is assumed to be still disabled, so the enable statement is
        ' attempted.
        If Me.DBAppType <> DBAppType.MSSql Then Return True

        Using command = Me.CreateCommand(90)
            command.CommandType = CommandType.Text
            ' Looks up the key by its name and the child table's name, and returns its is_disabled
            ' flag.
            command.CommandText = "SELECT TOP 1 fk.is_disabled FROM sys.foreign_keys fk INNER JOIN sys.tables childTable ON childTable.object_id = fk.parent_object_id WHERE fk.name = @foreignKeyName AND childTable.name = @childTableName"

            Dim parameter = command.CreateParameter()
            parameter.ParameterName = "@foreignKeyName"
            parameter.Value = foreignKey.Name
            command.Parameters.Add(parameter)

            Dim childTableParameter = command.CreateParameter()
            childTableParameter.ParameterName = "@childTableName"
            childTableParameter.Value = foreignKey.FKTableName
            command.Parameters.Add(childTableParameter)

            Dim result = command.ExecuteScalar()
            ' A key not found is treated as disabled, so the enable statement is attempted.
            Return result Is Nothing OrElse Convert.ToBoolean(result)
        End Using
    End Function

    Private Shared Function IsExportIntegrityCheckEnabled(ByVal options As ExportIntegrityCheckOptions) As Boolean
        ' TreatWarningsAsErrors is not part of this test. It only changes how warnings from
        ' enabled checks are handled.
        Return options.CheckForeignKeyTrust OrElse
               options.CheckDisabledForeignKeys OrElse
               options.CheckExistingForeignKeyViolations
    End Function

    Private Shared Function IsImportIntegrityOptionEnabled(ByVal options As ImportIntegrityCheckOptions) As Boolean
        ' Any one of the three flags counts as enabled, which is what makes other providers reject
        ' the import.
        Return options.AllowUntrustedConstraints OrElse
               options.AllowImportWithReferentialViolations OrElse
               options.RevalidateConstraintsAfterImport
    End Function

    Private Shared Sub HandleIntegrityWarning(
        ByVal message As String,
        ByVal treatWarningsAsErrors As Boolean,
        ByVal log As SimpleLoggerBase,
        ByVal problems As List(Of String))

        ' Under TreatWarningsAsErrors a warning becomes a problem that fails the export; otherwise
        ' it is only logged.
        If treatWarningsAsErrors Then
            AddExportIntegrityProblem(message, log, problems)
        Else
            log?.Warning(message)
        End If
    End Sub

    Private Shared Sub AddExportIntegrityProblem(ByVal message As String, ByVal log As SimpleLoggerBase, ByVal problems As List(Of String))
        ' Blank messages are neither logged nor counted.
        If String.IsNullOrWhiteSpace(message) Then Return

        log?.[Error](message)
        problems.Add(message)
    End Sub

    Private Shared Sub ThrowIfExportIntegrityProblemsFound(ByVal problems As List(Of String))
        If problems Is Nothing OrElse problems.Count = 0 Then Return

        ' The format receives the problem count and the messages joined by CRLF, so each problem
        ' appears on its own line.
        Throw New InvalidOperationException(String.Format(GlobalStrings.ErrExportIntegrityProblemsFound, problems.Count, String.Join(vbCrLf, problems)))
    End Sub

    Private Function CountForeignKeyViolations(ByVal foreignKey As ForeignKey) As Long
        If foreignKey Is Nothing Then
            Throw New ArgumentNullException(NameOf(foreignKey))
        End If

        Using command = CreateCommand(600)
            command.CommandType = CommandType.Text
            ' Anti-join: counts child rows whose key column is not NULL and has no parent row with
            ' an equal value. Only the single FKColumnName/PKColumnName pair is compared.
            command.CommandText =
                $"SELECT COUNT_BIG(*) FROM {QuoteIdentifier(foreignKey.FKTableName)} childRows " &
                $"LEFT JOIN {QuoteIdentifier(foreignKey.PKTableName)} parentRows " &
                $"ON parentRows.{QuoteIdentifier(foreignKey.PKColumnName)} = childRows.{QuoteIdentifier(foreignKey.FKColumnName)} " &
                $"WHERE childRows.{QuoteIdentifier(foreignKey.FKColumnName)} IS NOT NULL " &
                $"AND parentRows.{QuoteIdentifier(foreignKey.PKColumnName)} IS NULL"

            ' COUNT_BIG returns bigint, so counts above Integer.MaxValue still fit the Long
            ' result.
            Return Convert.ToInt64(command.ExecuteScalar(), CultureInfo.InvariantCulture)
        End Using
    End Function

    Private Function CreateForeignKeyViolationDiagnostic(ByVal foreignKey As ForeignKey) As ForeignKeyViolationDiagnostic
        If foreignKey Is Nothing Then
            Throw New ArgumentNullException(NameOf(foreignKey))
        End If

        ' Runs two queries, the count and the samples. The samples are read even when the count is
        ' zero and then come back empty.
        Return New ForeignKeyViolationDiagnostic(foreignKey, CountForeignKeyViolations(foreignKey), ReadForeignKeyViolationSampleValues(foreignKey, ForeignKeyViolationSampleLimit))
    End Function

    Private Sub ThrowIfForeignKeyRevalidationWouldFail(ByVal foreignKey As ForeignKey, ByVal revalidateConstraints As Boolean, ByVal log As SimpleLoggerBase)
        ' Without revalidation no query runs here, and the key is re-enabled WITH NOCHECK.
        If Not revalidateConstraints Then Return

        Dim violation = CreateForeignKeyViolationDiagnostic(foreignKey)

        ' Any orphan row fails before the ALTER statement runs, after the message has been logged
        ' as an error.
        If violation.ViolationCount <> 0 Then
            Dim message = CreateForeignKeyViolationMessage(violation)
            log?.[Error](message)

            Throw New InvalidOperationException(message)
        End If
    End Sub

    Private Shared Sub LogForeignKeyRevalidated(ByVal foreignKey As ForeignKey, ByVal revalidateConstraints As Boolean, ByVal log As SimpleLoggerBase)
        If Not revalidateConstraints Then Return

        log?.Info(CreateForeignKeyStateMessage(GlobalStrings.MsgImportIntegrityForeignKeyRevalidated, foreignKey))
    End Sub

    Private Shared Function CreateForeignKeyStateMessage(ByVal prefix As String, ByVal foreignKey As ForeignKey) As String
        ' Prefix P with key FK_X from Orders to Customers gives "P: FK_X (Orders -> Customers).".
        Return $"{prefix}: {foreignKey.Name} ({foreignKey.FKTableName} -> {foreignKey.PKTableName})."
    End Function

    Private Shared Function CreateForeignKeyViolationMessage(ByVal violation As ForeignKeyViolationDiagnostic) As String
        If violation Is Nothing Then
            Throw New ArgumentNullException(NameOf(violation))
        End If

        ' Format arguments are, in order: key name, child table, child column, parent table,
        ' parent column, count and sample text.
        Return String.Format(
            GlobalStrings.MsgExportIntegrityForeignKeyViolation,
            violation.ForeignKey.Name,
            violation.ForeignKey.FKTableName,
            violation.ForeignKey.FKColumnName,
            violation.ForeignKey.PKTableName,
            violation.ForeignKey.PKColumnName,
            violation.ViolationCount,
            violation.FormatSampleValues())
    End Function

    Private Function ReadForeignKeyViolationSampleValues(ByVal foreignKey As ForeignKey, ByVal maxCount As Integer) As IReadOnlyList(Of Object)
        If foreignKey Is Nothing Then
            Throw New ArgumentNullException(NameOf(foreignKey))
        End If

        ' A non-positive limit returns an empty list without running a query.
        If maxCount <= 0 Then Return Array.Empty(Of Object)()

        Dim values As New List(Of Object)()

        Using command = CreateCommand(600)
            command.CommandType = CommandType.Text
            ' Same anti-join as CountForeignKeyViolations, limited to maxCount distinct orphan
            ' values in sorted order. maxCount is an Integer, so it is inserted as digits.
            command.CommandText =
                $"SELECT DISTINCT TOP ({maxCount}) childRows.{QuoteIdentifier(foreignKey.FKColumnName)} " &
                $"FROM {QuoteIdentifier(foreignKey.FKTableName)} childRows " &
                $"LEFT JOIN {QuoteIdentifier(foreignKey.PKTableName)} parentRows " &
                $"ON parentRows.{QuoteIdentifier(foreignKey.PKColumnName)} = childRows.{QuoteIdentifier(foreignKey.FKColumnName)} " &
                $"WHERE childRows.{QuoteIdentifier(foreignKey.FKColumnName)} IS NOT NULL " &
                $"AND parentRows.{QuoteIdentifier(foreignKey.PKColumnName)} IS NULL " &
                $"ORDER BY childRows.{QuoteIdentifier(foreignKey.FKColumnName)}"

            Using reader = command.ExecuteReader()
                While reader.Read()
                    ' Raw values are kept rather than text, so FormatDiagnosticValue can show
                    ' binary keys as Base64 and NULL as "<NULL>".
                    values.Add(reader.GetValue(0))
                End While
            End Using
        End Using

        Return values
    End Function

    ''' <summary>
    ''' Checks that every non-null foreign key value from imported child rows still has at
    ''' least one matching primary key row in the target database before the target child data
    ''' is cleaned up and imported.
    ''' </summary>
    ''' <param name="foreignKey">Foreign key meta data.</param>
    ''' <param name="values">Non-null foreign key values used in imported child rows.</param>
    Friend Sub ValidateForeignKeyParentValues(ByVal foreignKey As ForeignKey, ByVal values As IEnumerable(Of Object))
        If foreignKey Is Nothing Then
            Throw New ArgumentNullException(NameOf(foreignKey))
        End If

        If values Is Nothing Then
            Throw New ArgumentNullException(NameOf(values))
        End If

        ' On other providers the method returns without checking any value.
        If Me.DBAppType <> DBAppType.MSSql Then Return

        ' Non-null values are deduplicated by their invariant text, ignoring case, and the first
        ' original value of each group is kept. For example, 5, "5" and 5 leave one value, 5.
        Dim missingParentValues =
            values.Where(Function(value) value IsNot Nothing AndAlso Not Convert.IsDBNull(value)).
            GroupBy(Function(value) Convert.ToString(value, CultureInfo.InvariantCulture), StringComparer.CurrentCultureIgnoreCase).
            Select(Function(group) group.First()).
            ToList()

        ' With no non-null values there is nothing to check and no command is created.
        If missingParentValues.Count = 0 Then Return

        Using command = CreateCommand(90)
            command.CommandType = CommandType.Text
            ' The statement raises an error through THROW when no parent row matches.
            ' ExecuteNonQuery then throws for the first value without a parent, and any values
            ' after it are not checked.
            command.CommandText = CreateMissingParentValueCheckQuery(foreignKey)

            Dim valueParameter = command.CreateParameter()
            valueParameter.ParameterName = "@value"
            ' One parameter object is reused, and each value costs one round trip.
            command.Parameters.Add(valueParameter)

            For Each missingParentValue In missingParentValues
                valueParameter.Value = missingParentValue
                command.ExecuteNonQuery()
            Next
        End Using
    End Sub

    Private Function CreateMissingParentValueCheckQuery(ByVal foreignKey As ForeignKey) As String
        If foreignKey Is Nothing Then
            Throw New ArgumentNullException(NameOf(foreignKey))
        End If

        ' The message is built on the client and embedded as a literal, because THROW takes a
        ' literal or a variable. That is why it goes through EscapeSqlMessage.
        Dim message = String.Format(GlobalStrings.ErrMissingForeignKeyParentRow, foreignKey.Name, foreignKey.FKTableName)

        ' Builds an IF NOT EXISTS check followed by THROW with error number 51000, which is within
        ' the range of 50000 and above that THROW requires for user errors.
        Return String.Join(vbCrLf,
                           $"IF NOT EXISTS (SELECT 1 FROM {QuoteIdentifier(foreignKey.PKTableName)} WHERE {QuoteIdentifier(foreignKey.PKColumnName)} = @value)",
                           $"THROW 51000, N'{EscapeSqlMessage(message)}', 1;")
    End Function

    Private Shared Function QuoteIdentifier(ByVal identifier As String) As String
        If String.IsNullOrWhiteSpace(identifier) Then
            Throw New ArgumentNullException(NameOf(identifier))
        End If

        ' Bracket quoting with doubled closing brackets, so "a]b" becomes "[a]]b]". Blank names
        ' throw before any SQL is built.
        Return $"[{identifier.Replace("]", "]]")}]"
    End Function

    Private Shared Function EscapeSqlMessage(ByVal value As String) As String
        ' Doubles single quotes for an N'...' literal, so "it's" becomes "it''s". Nothing becomes
        ' an empty string.
        Return If(value Is Nothing, String.Empty, value.Replace("'", "''"))
    End Function

    ''' <summary>
    ''' As an iterator, the null check runs only when enumeration starts, not when the method is
    ''' called. For example, 5 values with size 2 yield [v0, v1], [v2, v3] and [v4].
    ''' </summary>
    Private Shared Iterator Function SplitValues(ByVal values As IReadOnlyList(Of String), ByVal batchSize As Integer) As IEnumerable(Of IReadOnlyList(Of String))
        If values Is Nothing Then
            Throw New ArgumentNullException(NameOf(values))
        End If

        If batchSize <= 0 Then
            ' A non-positive size falls back to one value per batch, so the Step below is never
            ' zero.
            batchSize = 1
        End If

        For offset As Integer = 0 To values.Count - 1 Step batchSize
            Yield values.Skip(offset).Take(batchSize).ToList()
        Next
    End Function

    Public Sub Dispose() Implements IDisposable.Dispose
        ' DatabaseInfo is disposed before the connection it was given. Both calls tolerate a
        ' member that is Nothing.
        Me.DatabaseInfo?.Dispose()
        Me.connectionToDispose?.Dispose()
    End Sub

    ''' <summary>
    ''' The connection from the request, disposed in Dispose together with DatabaseInfo.
    ''' </summary>
    Private ReadOnly connectionToDispose As IDbConnection
    ''' <summary>
    ''' Names of keys this context disabled, compared ignoring case. It is Nothing until
    ''' DisableForeignKeys or EnableForeignKeys creates it, and EnableForeignKeysIfStillDisabled
    ''' does nothing while it is Nothing.
    ''' </summary>
    Private foreignKeysDisabledByImport As HashSet(Of String)

End Class
