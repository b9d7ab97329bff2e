' Holds the single data set instance that every table class in this assembly binds to. It supplies
' the SqlStrings and TableSchemas resources, keeps the audit user name, and prepares loaded rows.
' Each load, store and command call is routed to the Sql, Odbc or OleDb adapter matching the
' runtime type of the connection object it receives. Any other connection type throws
' InvalidOperationException. SQL statement arguments are forwarded to the base after an empty
' argument list is prepended. The one exception is primary-key WHERE clauses, which pass straight
' through.
Imports System.ComponentModel
Imports System.Data.Common
Imports System.Runtime.CompilerServices
Imports System.Resources
Imports Ixtelix.Data
Imports Ixtelix.DataAdapter

<DisplayName("UserMngmtDataSet")>
<Description("Lädt die Daten aus der Danbank und ermöglicht den Zugriff auf die Entitätsklassen.")>
Public Class UserMngmtDataSet
    Inherits BaseDataSet


    ''' <summary>
    ''' Created by the first GetInstance call and kept for the life of the process.
    ''' </summary>
    Private Shared _instance As UserMngmtDataSet
    ''' <summary>
    ''' Lock object shared by all threads that call GetInstance.
    ''' </summary>
    Private Shared _lock As New Object
    ''' <summary>
    ''' Created on first use by RMSqlStrings.
    ''' </summary>
    Private _resMngrSql As ResourceManager
    ''' <summary>
    ''' Created on first use by RMTableSchemas.
    ''' </summary>
    Private _resMngrTbl As ResourceManager
    ''' <summary>
    ''' Starts as the Windows user name of the running process when the instance is created.
    ''' </summary>
    Private _currentUser As String = System.Environment.UserName

    ''' <summary>
    ''' Private, so GetInstance is the only way to obtain an instance.
    ''' </summary>
    Private Sub New()
    End Sub

    ''' <summary>
    ''' Returns an instance of UserMngmtDataSet
    ''' </summary>
    Public Shared ReadOnly Property GetInstance As UserMngmtDataSet
        Get
            ' The lock makes concurrent first calls create one instance only. The field is set
            ' once inside the lock, so the read after it returns that instance.
            SyncLock _lock
                If _instance Is Nothing Then _instance = New UserMngmtDataSet
            End SyncLock
            Return _instance
        End Get
    End Property

    Protected Overrides ReadOnly Property RMSqlStrings As ResourceManager
        Get
            ' The base name is this class's namespace plus ".SqlStrings", in this assembly. It is
            ' built once and then reused.
            If _resMngrSql Is Nothing Then _resMngrSql = New ResourceManager(GetType(UserMngmtDataSet).Namespace & ".SqlStrings", GetType(UserMngmtDataSet).Assembly)
            Return _resMngrSql
        End Get
    End Property

    Protected Overrides ReadOnly Property RMTableSchemas As ResourceManager
        Get
            ' Built the same way as SchemaMngr's resource manager, from this class's namespace
            ' plus ".TableSchemas", but as a separate instance.
            If _resMngrTbl Is Nothing Then _resMngrTbl = New ResourceManager(GetType(UserMngmtDataSet).Namespace & ".TableSchemas", GetType(UserMngmtDataSet).Assembly)
            Return _resMngrTbl
        End Get
    End Property

    ''' <summary>
    ''' Stellt den aktuellen Benutzer für das Auditing bereits (Insert/Update/Delete)
    ''' </summary>
    Public Property CurrentUser As String
        Get
            Return _currentUser
        End Get
        Set(value As String)
            ' Change events fire only when the value really differs. OnPropertyChanging runs
            ' before the assignment and OnPropertyChanged after it.
            If Not Equals(_currentUser, value) Then
                Me.OnPropertyChanging()
                _currentUser = value
                Me.OnPropertyChanged()
            End If
        End Set
    End Property

    ''' <summary>
    ''' Ruft die Bearbeitung am Row-Objekt auf, damit alle Spalten einen Wert bekommen
    ''' </summary>
    ''' <param name="table">Table schema</param>
    ''' <param name="dataRows">Data rows</param>
    Protected Overrides Sub PrepareRowItems(table As DataTable, dataRows() As DataRow)
        ' A null table, null rows or an empty row array skip the edit pass. The base preparation
        ' runs in every case.
        If table IsNot Nothing AndAlso dataRows IsNot Nothing AndAlso dataRows.Length > 0 Then
            For ix = 0 To dataRows.Length - 1
                ' Each row gets a BeginEdit and EndEdit pair in index order before the base method
                ' sees it.
                dataRows(ix).BeginEdit()
                dataRows(ix).EndEdit()
            Next
        End If
        MyBase.PrepareRowItems(table, dataRows)
    End Sub


    Protected Overrides Function GetSqlStatment(tableName As String, type As SqlStringTypes, args As Object()) As String

        ' Primary-key WHERE statements receive the caller's arguments unchanged, including
        ' Nothing.
        If type = SqlStringTypes.PkWhere Then
            Return MyBase.GetSqlStatment(tableName, type, args)
        Else
            ' Empty, so prepending it leaves the arguments as they are. Example: args {5, "x"}
            ' reach the base as {5, "x"}.
            Dim addArgs As Object() = {}

            If args IsNot Nothing Then
                ' Concat and ToArray produce a new array, so the base never receives the caller's
                ' array object.
                Return MyBase.GetSqlStatment(tableName, type, addArgs.Concat(args).ToArray)
            Else
                ' Nothing becomes an empty array, so the base gets an empty array rather than
                ' Nothing.
                Return MyBase.GetSqlStatment(tableName, type, addArgs)
            End If

        End If

    End Function


    Protected Overrides Function GetSqlStatment(tableName As String, customSuffix As String, args() As Object) As String

        ' Same empty prefix as above; there is no primary-key exception for custom suffixes.
        Dim addArgs As Object() = {}

        If args IsNot Nothing Then
            Return MyBase.GetSqlStatment(tableName, customSuffix, addArgs.Concat(args).ToArray)
        Else
            ' Nothing becomes an empty array here too.
            Return MyBase.GetSqlStatment(tableName, customSuffix, addArgs)
        End If


    End Function


    ''' <summary>
    ''' Loads a Datatable with the datas from the database
    ''' </summary>
    ''' <param name="dt">Datatable to get datas</param>
    ''' <param name="sql">SQL string to execude</param>
    ''' <param name="conn">Connection</param>
    ''' <param name="tx">Transaction</param>
    ''' <param name="missingSchemaAction">Behaviour if schema information is missing.</param>
    ''' <param name="acceptChanges">Set true to accept all changes</param>
    Protected Overrides Function LoadFromTable(dt As DataTable,
                                                sql As String,
                                                conn As Object,
                                                tx As Object,
                                                missingSchemaAction As MissingSchemaAction,
                                                acceptChanges As Boolean) As DataTable

        ' Matching is by exact runtime type, so a class derived from one of the three connection
        ' types falls to Case Else. A Nothing connection fails at conn.GetType with a
        ' NullReferenceException.
        Select Case conn.GetType
            Case GetType(SqlClient.SqlConnection)
                ' The transaction is cast to the matching transaction type. A Nothing transaction
                ' stays Nothing.
                Return DataAdapter.SqlAdapter.LoadFromTable(dt,
                            sql,
                            DirectCast(conn, SqlClient.SqlConnection),
                            DirectCast(tx, SqlClient.SqlTransaction),
                            missingSchemaAction,
                            acceptChanges)
            ' Odbc connections use the Odbc adapter, with CType casts for connection and
            ' transaction.
            Case GetType(Odbc.OdbcConnection)
                Return DataAdapter.OdbcAdapter.LoadFromTable(dt,
                            sql,
                            CType(conn, Odbc.OdbcConnection),
                            CType(tx, Odbc.OdbcTransaction),
                            missingSchemaAction,
                            acceptChanges)
            ' OleDb connections use the OleDb adapter.
            Case GetType(OleDb.OleDbConnection)
                Return DataAdapter.OleDbAdapter.LoadFromTable(dt,
                            sql,
                            CType(conn, OleDb.OleDbConnection),
                            CType(tx, OleDb.OleDbTransaction),
                            missingSchemaAction,
                            acceptChanges)
            Case Else
                ' Any other connection type is rejected.
                Throw New InvalidOperationException("Unbekannter Connection Typ")
        End Select

    End Function


    ''' <summary>
    ''' Loads a Dataset/Datatables with the datas from the database
    ''' </summary>
    ''' <param name="ds">Dataset to get datas</param>
    ''' <param name="tableName">The mapping name for the table </param>
    ''' <param name="sql">SQL string to execude</param>
    ''' <param name="conn">Connection</param>
    ''' <param name="tx">Transaction</param>
    ''' <param name="missingSchemaAction">Behaviour if schema information is missing.</param>
    ''' <param name="acceptChanges">Set true to accept all changes</param>
    Protected Overrides Function LoadFromTable(ds As DataSet,
                                                tableName As String,
                                                sql As String,
                                                conn As Object,
                                                tx As Object,
                                                missingSchemaAction As MissingSchemaAction,
                                                acceptChanges As Boolean) As DataSet
        ' Same dispatch as the DataTable overload; tableName is forwarded as the mapping name
        ' together with the data set.
        Select Case conn.GetType
            Case GetType(SqlClient.SqlConnection)
                ' The adapter's return value is passed back unchanged.
                Return DataAdapter.SqlAdapter.LoadFromTable(ds,
                            tableName,
                            sql,
                            DirectCast(conn, SqlClient.SqlConnection),
                            DirectCast(tx, SqlClient.SqlTransaction),
                            missingSchemaAction,
                            acceptChanges)
            Case GetType(Odbc.OdbcConnection)
                Return DataAdapter.OdbcAdapter.LoadFromTable(ds,
                            tableName,
                            sql,
                            CType(conn, Odbc.OdbcConnection),
                            CType(tx, Odbc.OdbcTransaction),
                            missingSchemaAction,
                            acceptChanges)
            Case GetType(OleDb.OleDbConnection)
                Return DataAdapter.OleDbAdapter.LoadFromTable(ds,
                            tableName,
                            sql,
                            CType(conn, OleDb.OleDbConnection),
                            CType(tx, OleDb.OleDbTransaction),
                            missingSchemaAction,
                            acceptChanges)
            Case Else
                ' Any other connection type is rejected here as well.
                Throw New InvalidOperationException("Unbekannter Connection Typ")
        End Select

    End Function


    ''' <summary>
    ''' Inserts and Updates the Datatable
    ''' </summary>
    ''' <param name="dataTable">Datatable to update</param>
    ''' <param name="sql">SQL Statements</param>
    ''' <param name="conn">Connection</param>
    ''' <param name="tx">Transaction</param>
    ''' <param name="conflictOption">conflict behaviour</param>
    ''' <param name="sourceIdx">KeyCount index for raising the SourceIndex (Only decimal Keys)</param>
    Protected Overrides Function StoreTable(dataTable As DataTable,
                                                sql As String,
                                                conflictOption As ConflictOption,
                                                conn As Object,
                                                tx As Object,
                                                sourceIdx As Integer) As Boolean
        ' Dispatches the save of a table to the adapter for the connection's exact type. The
        ' conflict option and source index are forwarded unchanged, and the adapter's Boolean
        ' result is returned.
        Select Case conn.GetType
            Case GetType(SqlClient.SqlConnection)
                Return DataAdapter.SqlAdapter.StoreTable(dataTable,
                                                            sql,
                                                            conflictOption,
                                                            DirectCast(conn, SqlClient.SqlConnection),
                                                            DirectCast(tx, SqlClient.SqlTransaction),
                                                            sourceIdx)
            Case GetType(Odbc.OdbcConnection)
                Return DataAdapter.OdbcAdapter.StoreTable(dataTable,
                                                            sql,
                                                            conflictOption,
                                                            CType(conn, Odbc.OdbcConnection),
                                                            CType(tx, Odbc.OdbcTransaction),
                                                            sourceIdx)
            Case GetType(OleDb.OleDbConnection)
                Return DataAdapter.OleDbAdapter.StoreTable(dataTable,
                                                            sql,
                                                            conflictOption,
                                                            CType(conn, OleDb.OleDbConnection),
                                                            CType(tx, OleDb.OleDbTransaction),
                                                            sourceIdx)
            Case Else
                ' Any other connection type throws instead of returning False.
                Throw New InvalidOperationException("Unbekannter Connection Typ")
        End Select

    End Function


    ''' <summary>
    ''' Executes the statements
    ''' </summary>
    ''' <param name="sqlStr">SQL statements</param>
    ''' <param name="conn">Connection</param>
    ''' <param name="tx">Transaction</param>
    ''' <param name="commandTimeout">Timeout delay in secounds.</param>
    Protected Overrides Function ExecuteNonQuery(sqlStr As String,
                                                    conn As Object,
                                                    tx As Object,
                                                    commandTimeout As Integer) As Integer

        ' Picks the adapter by exact connection type. Its integer result and the command timeout
        ' pass through unchanged.
        Select Case conn.GetType
            Case GetType(SqlClient.SqlConnection)
                Return DataAdapter.SqlAdapter.ExecuteNonQuery(sqlStr,
                                                                DirectCast(conn, SqlClient.SqlConnection),
                                                                DirectCast(tx, SqlClient.SqlTransaction),
                                                                commandTimeout)
            Case GetType(Odbc.OdbcConnection)
                Return DataAdapter.OdbcAdapter.ExecuteNonQuery(sqlStr,
                                                                CType(conn, Odbc.OdbcConnection),
                                                                CType(tx, Odbc.OdbcTransaction),
                                                                commandTimeout)
            Case GetType(OleDb.OleDbConnection)
                Return DataAdapter.OleDbAdapter.ExecuteNonQuery(sqlStr,
                                                                CType(conn, OleDb.OleDbConnection),
                                                                CType(tx, OleDb.OleDbTransaction),
                                                                commandTimeout)
            Case Else
                ' Any other connection type is rejected.
                Throw New InvalidOperationException("Unbekannter Connection Typ")
        End Select

    End Function


    ''' <summary>
    ''' Executes the statements
    ''' </summary>
    ''' <param name="sqlStr">SQL statements</param>
    ''' <param name="conn">Connection</param>
    ''' <param name="tx">Transaction</param>
    ''' <param name="commandTimeout">Timeout delay in secounds.</param>
    Protected Overrides Function ExecuteScalar(sqlStr As String,
                                                    conn As Object,
                                                    tx As Object,
                                                    commandTimeout As Integer) As Object

        ' Same dispatch as ExecuteNonQuery; the adapter's single result object is returned as is.
        Select Case conn.GetType
            Case GetType(SqlClient.SqlConnection)
                Return DataAdapter.SqlAdapter.ExecuteScalar(sqlStr,
                                                                DirectCast(conn, SqlClient.SqlConnection),
                                                                DirectCast(tx, SqlClient.SqlTransaction),
                                                                commandTimeout)
            Case GetType(Odbc.OdbcConnection)
                Return DataAdapter.OdbcAdapter.ExecuteScalar(sqlStr,
                                                                CType(conn, Odbc.OdbcConnection),
                                                                CType(tx, Odbc.OdbcTransaction),
                                                                commandTimeout)
            Case GetType(OleDb.OleDbConnection)
                Return DataAdapter.OleDbAdapter.ExecuteScalar(sqlStr,
                                                                CType(conn, OleDb.OleDbConnection),
                                                                CType(tx, OleDb.OleDbTransaction),
                                                                commandTimeout)
            Case Else
                ' Any other connection type is rejected.
                Throw New InvalidOperationException("Unbekannter Connection Typ")
        End Select

    End Function

End Class
