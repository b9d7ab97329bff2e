Imports System.Data.Common
Imports System.Data.Odbc
Imports System.Data.OleDb
Imports System.Data.SqlClient
Imports Ixtelix.Data.Core

''' <summary>
''' Loading and storing of tables for the three providers. The command builder quotes names with
''' square brackets (Mono's ODBC builder quotes nothing unless told), and the conflict option of
''' the entity decides how updates and deletes find their row (OverwriteChanges: by key only).
''' Every command is disposed when done: an ODBC statement left to the garbage collector is freed
''' on the finalizer thread, which can cut into a statement running on the same connection.
''' </summary>
Friend Module AdapterCore

    ''' <summary>
    ''' Fills dt, or a new table when dt is Nothing, from the adapter's select command and returns
    ''' it; the Using block disposes adapter and command afterwards, so each adapter serves one
    ''' call. Fill opens a closed connection and closes it again, so the connection's state is the
    ''' same afterwards.
    ''' </summary>
    Friend Function LoadFromTable(dt As DataTable, adapter As DbDataAdapter, missingSchemaAction As MissingSchemaAction, acceptChanges As Boolean) As DataTable
        If dt Is Nothing Then dt = New DataTable()
        Using adp As DbDataAdapter = adapter, cmd As DbCommand = adapter.SelectCommand
            ' Decides what happens to result columns that dt lacks: they are added, added with key
            ' information, ignored, or cause an error.
            adapter.MissingSchemaAction = missingSchemaAction
            ' With acceptChanges False the loaded rows stay Added, so passing the table to
            ' StoreTable would insert them again.
            adapter.AcceptChangesDuringFill = acceptChanges
            adapter.Fill(dt)
        End Using
        Return dt
    End Function

    ''' <summary>
    ''' Same as the table overload, but the rows go into the table of ds named tableName, which Fill
    ''' creates when ds has none of that name and missingSchemaAction permits it.
    ''' </summary>
    Friend Function LoadFromTable(ds As DataSet, tableName As String, adapter As DbDataAdapter, missingSchemaAction As MissingSchemaAction, acceptChanges As Boolean) As DataSet
        If ds Is Nothing Then ds = New DataSet()
        Using adp As DbDataAdapter = adapter, cmd As DbCommand = adapter.SelectCommand
            adapter.MissingSchemaAction = missingSchemaAction
            adapter.AcceptChangesDuringFill = acceptChanges
            adapter.Fill(ds, tableName)
        End Using
        Return ds
    End Function

    ''' <summary>
    ''' Writes the inserted, changed and deleted rows of the table. sql selects the table's columns;
    ''' the builder derives the statements from it.
    ''' </summary>
    Friend Function StoreTable(dataTable As DataTable, adapter As DbDataAdapter, builder As DbCommandBuilder, conflictOption As ConflictOption, tx As DbTransaction) As Boolean
        If dataTable Is Nothing Then Throw New ArgumentNullException(NameOf(dataTable))
        ' The state is taken before anything else so the Finally can restore it: a connection the
        ' caller had open stays open, and a closed one is opened here and closed again.
        Dim conn As DbConnection = adapter.SelectCommand.Connection
        Dim wasClosed As Boolean = conn.State <> ConnectionState.Open
        Using adp As DbDataAdapter = adapter, bld As DbCommandBuilder = builder, cmd As DbCommand = adapter.SelectCommand
            ' Bracket quoting is set for every provider, so generated statements contain names
            ' such as [Order], which the data source must accept.
            builder.QuotePrefix = "["
            builder.QuoteSuffix = "]"
            ' Shapes the WHERE clause of the generated UPDATE and DELETE: OverwriteChanges matches
            ' the key only, CompareAllSearchableValues also the original values, and
            ' CompareRowVersion the key and row version.
            builder.ConflictOption = conflictOption
            builder.DataAdapter = adapter
            ' The builder reads the select command's schema when it generates a statement, which
            ' needs an open connection.
            If wasClosed Then conn.Open()
            Try
                ' States are gathered once so a statement is built only for the kinds of change
                ' present; a table holding only added rows gets just an InsertCommand, which the
                ' builder can produce even when sql returns no key column.
                Dim states = dataTable.Rows.Cast(Of DataRow)().Select(Function(r) r.RowState).ToList()
                ' Each generated command joins the caller's transaction; with tx Nothing the
                ' writes run without one.
                If states.Contains(DataRowState.Added) Then adapter.InsertCommand = WithTransaction(builder.GetInsertCommand(), tx)
                If states.Contains(DataRowState.Modified) Then adapter.UpdateCommand = WithTransaction(builder.GetUpdateCommand(), tx)
                If states.Contains(DataRowState.Deleted) Then adapter.DeleteCommand = WithTransaction(builder.GetDeleteCommand(), tx)
                ' Rows are sent one by one; a failing row throws, rows written before it keep
                ' their accepted state, and the Finally still closes a connection opened here.
                adapter.Update(dataTable)
            Finally
                If wasClosed Then conn.Close()
            End Try
        End Using
        ' Only reached when Update did not throw, so a failure shows as an exception, never as
        ' False.
        Return True
    End Function

    Private Function WithTransaction(cmd As DbCommand, tx As DbTransaction) As DbCommand
        cmd.Transaction = tx
        Return cmd
    End Function

    ''' <summary>
    ''' Returns the command with its own type so the provider modules can hand it straight to the
    ''' matching data adapter constructor.
    ''' </summary>
    Friend Function PrepareCommand(Of TCommand As DbCommand)(cmd As TCommand, conn As DbConnection, tx As DbTransaction) As TCommand
        cmd.Connection = conn
        cmd.Transaction = tx
        Return cmd
    End Function

End Module

''' <summary>Adapter for SQL Server (System.Data.SqlClient).</summary>
Public Module SqlAdapter

    ''' <summary>
    ''' sql becomes the select command verbatim; these load overloads take no parameters.
    ''' </summary>
    Public Function LoadFromTable(dt As DataTable, sql As String, conn As SqlConnection, tx As SqlTransaction, missingSchemaAction As MissingSchemaAction, acceptChanges As Boolean) As DataTable
        Return AdapterCore.LoadFromTable(dt, New SqlDataAdapter(PrepareCommand(New SqlCommand(sql), conn, tx)), missingSchemaAction, acceptChanges)
    End Function

    Public Function LoadFromTable(ds As DataSet, tableName As String, sql As String, conn As SqlConnection, tx As SqlTransaction, missingSchemaAction As MissingSchemaAction, acceptChanges As Boolean) As DataSet
        Return AdapterCore.LoadFromTable(ds, tableName, New SqlDataAdapter(PrepareCommand(New SqlCommand(sql), conn, tx)), missingSchemaAction, acceptChanges)
    End Function

    ''' <param name="sourceIdx">Not used by this adapter.</param>
    Public Function StoreTable(dataTable As DataTable, sql As String, conflictOption As ConflictOption, conn As SqlConnection, tx As SqlTransaction, sourceIdx As Integer) As Boolean
        ' The builder derives its statements from sql, so for modified or deleted rows sql must
        ' select from one table and include its key columns.
        Return AdapterCore.StoreTable(dataTable, New SqlDataAdapter(PrepareCommand(New SqlCommand(sql), conn, tx)), New SqlCommandBuilder(), conflictOption, tx)
    End Function

    Public Function ExecuteNonQuery(sqlStr As String, conn As SqlConnection, tx As SqlTransaction, commandTimeout As Integer, Optional parameters As IEnumerable(Of SqlParameter) = Nothing) As Integer
        ' Only tags the call with ProviderName.Sql and forwards it; timeout and parameters pass
        ' through unchanged.
        Return DbProviderExtensions.ExecuteNonQuery(ProviderName.Sql, sqlStr, conn, tx, commandTimeout, parameters)
    End Function

    Public Function ExecuteScalar(sqlStr As String, conn As SqlConnection, tx As SqlTransaction, commandTimeout As Integer, Optional parameters As IEnumerable(Of SqlParameter) = Nothing) As Object
        Return DbProviderExtensions.ExecuteScalar(ProviderName.Sql, sqlStr, conn, tx, commandTimeout, parameters)
    End Function

End Module

''' <summary>Adapter for ODBC data sources (System.Data.Odbc).</summary>
Public Module OdbcAdapter

    Public Function LoadFromTable(dt As DataTable, sql As String, conn As OdbcConnection, tx As OdbcTransaction, missingSchemaAction As MissingSchemaAction, acceptChanges As Boolean) As DataTable
        Return AdapterCore.LoadFromTable(dt, New OdbcDataAdapter(PrepareCommand(New OdbcCommand(sql), conn, tx)), missingSchemaAction, acceptChanges)
    End Function

    Public Function LoadFromTable(ds As DataSet, tableName As String, sql As String, conn As OdbcConnection, tx As OdbcTransaction, missingSchemaAction As MissingSchemaAction, acceptChanges As Boolean) As DataSet
        Return AdapterCore.LoadFromTable(ds, tableName, New OdbcDataAdapter(PrepareCommand(New OdbcCommand(sql), conn, tx)), missingSchemaAction, acceptChanges)
    End Function

    ''' <param name="sourceIdx">Not used by this adapter.</param>
    Public Function StoreTable(dataTable As DataTable, sql As String, conflictOption As ConflictOption, conn As OdbcConnection, tx As OdbcTransaction, sourceIdx As Integer) As Boolean
        ' Same flow as the SQL Server adapter, with an OdbcCommandBuilder generating the
        ' statements.
        Return AdapterCore.StoreTable(dataTable, New OdbcDataAdapter(PrepareCommand(New OdbcCommand(sql), conn, tx)), New OdbcCommandBuilder(), conflictOption, tx)
    End Function

    Public Function ExecuteNonQuery(sqlStr As String, conn As OdbcConnection, tx As OdbcTransaction, commandTimeout As Integer, Optional parameters As IEnumerable(Of OdbcParameter) = Nothing) As Integer
        ' ODBC binds parameters by position to ? markers, so the order of parameters must match
        ' the statement.
        Return DbProviderExtensions.ExecuteNonQuery(ProviderName.Odbc, sqlStr, conn, tx, commandTimeout, parameters)
    End Function

    Public Function ExecuteScalar(sqlStr As String, conn As OdbcConnection, tx As OdbcTransaction, commandTimeout As Integer, Optional parameters As IEnumerable(Of OdbcParameter) = Nothing) As Object
        Return DbProviderExtensions.ExecuteScalar(ProviderName.Odbc, sqlStr, conn, tx, commandTimeout, parameters)
    End Function

End Module

''' <summary>Adapter for OLE DB data sources (System.Data.OleDb).</summary>
Public Module OleDbAdapter

    Public Function LoadFromTable(dt As DataTable, sql As String, conn As OleDbConnection, tx As OleDbTransaction, missingSchemaAction As MissingSchemaAction, acceptChanges As Boolean) As DataTable
        Return AdapterCore.LoadFromTable(dt, New OleDbDataAdapter(PrepareCommand(New OleDbCommand(sql), conn, tx)), missingSchemaAction, acceptChanges)
    End Function

    Public Function LoadFromTable(ds As DataSet, tableName As String, sql As String, conn As OleDbConnection, tx As OleDbTransaction, missingSchemaAction As MissingSchemaAction, acceptChanges As Boolean) As DataSet
        Return AdapterCore.LoadFromTable(ds, tableName, New OleDbDataAdapter(PrepareCommand(New OleDbCommand(sql), conn, tx)), missingSchemaAction, acceptChanges)
    End Function

    ''' <param name="sourceIdx">Not used by this adapter.</param>
    Public Function StoreTable(dataTable As DataTable, sql As String, conflictOption As ConflictOption, conn As OleDbConnection, tx As OleDbTransaction, sourceIdx As Integer) As Boolean
        ' Same flow, with an OleDbCommandBuilder generating the statements.
        Return AdapterCore.StoreTable(dataTable, New OleDbDataAdapter(PrepareCommand(New OleDbCommand(sql), conn, tx)), New OleDbCommandBuilder(), conflictOption, tx)
    End Function

    Public Function ExecuteNonQuery(sqlStr As String, conn As OleDbConnection, tx As OleDbTransaction, commandTimeout As Integer, Optional parameters As IEnumerable(Of OleDbParameter) = Nothing) As Integer
        ' OLE DB, like ODBC, binds parameters by position to ? markers, so their order must follow
        ' the statement.
        Return DbProviderExtensions.ExecuteNonQuery(ProviderName.OleDb, sqlStr, conn, tx, commandTimeout, parameters)
    End Function

    Public Function ExecuteScalar(sqlStr As String, conn As OleDbConnection, tx As OleDbTransaction, commandTimeout As Integer, Optional parameters As IEnumerable(Of OleDbParameter) = Nothing) As Object
        Return DbProviderExtensions.ExecuteScalar(ProviderName.OleDb, sqlStr, conn, tx, commandTimeout, parameters)
    End Function

End Module
