Imports System.ComponentModel
Imports System.Data
Imports System.Data.Odbc
Imports System.Data.OleDb
Imports System.Data.SqlClient
Imports Ixtelix.Data
Imports Ixtelix.Data.Core
Imports Ixtelix.Data.Info
Imports Ixtelix.DataAdapter

Namespace Global.Ixtelix.ReportServer.Dal

    ''' <summary>
    ''' The data set of the report server tables (tblAS*): one shared instance for every
    ''' ReportServerManager, with the connection of the report definitions and the report data
    ''' database (RepData*, which the report combo boxes and views read).
    ''' </summary>
    <DisplayName("ReportServerDataSet")>
    <Description("Lädt die Daten aus der Danbank und ermöglicht den Zugriff auf die Entitätsklassen.")>
    Public NotInheritable Class ReportServerDataSet
        Inherits BaseDataSet

        ''' <summary>
        ''' Created on the first GetInstance call; every ReportServerManager then shares this one
        ''' object with its tables and connection settings.
        ''' </summary>
        Private Shared _instance As ReportServerDataSet
        ''' <summary>
        ''' Guards only the creation of _instance in GetInstance.
        ''' </summary>
        Private Shared ReadOnly _lock As New Object
        ''' <summary>
        ''' Starts as the logon name of the process's user until CurrentUser is set; PrepareRowItems
        ''' writes this value into UserEdited.
        ''' </summary>
        Private _currentUser As String = Environment.UserName
        ''' <summary>
        ''' ProviderName.None means not set, and the getter then falls back to the report
        ''' definitions' provider.
        ''' </summary>
        Private _repDataProviderName As ProviderName
        ''' <summary>
        ''' Nothing, empty or whitespace means not set, and the getter then falls back to
        ''' ConnectionString.
        ''' </summary>
        Private _repDataConnectionString As String
        ''' <summary>
        ''' Built on first read of SysDBInfo and dropped in OnPropertyChanged when the connection
        ''' string changes.
        ''' </summary>
        Private _sysDBInfo As SysDBInfo

        ''' <summary>
        ''' Private, so GetInstance is the only way to get a data set of this type.
        ''' </summary>
        Private Sub New()
        End Sub

        ''' <summary>
        ''' The check and the creation run under the lock, so two threads arriving together still
        ''' end up with one instance; the field is read after the lock is left.
        ''' </summary>
        Public Shared ReadOnly Property GetInstance As ReportServerDataSet
            Get
                SyncLock _lock
                    If _instance Is Nothing Then _instance = New ReportServerDataSet()
                End SyncLock
                Return _instance
            End Get
        End Property

        ''' <summary>
        ''' The tables take their schema from the database and their statements from the entity
        ''' metadata, so there are no SQL or schema resources.
        ''' </summary>
        Protected Overrides ReadOnly Property RMSqlStrings As Resources.ResourceManager
            Get
                ' BaseDataSet gets Nothing instead of a resource manager for SQL strings.
                Return Nothing
            End Get
        End Property

        Protected Overrides ReadOnly Property RMTableSchemas As Resources.ResourceManager
            Get
                ' Nothing as well for the table schemas.
                Return Nothing
            End Get
        End Property

        Public Property CurrentUser As String
            Get
                Return _currentUser
            End Get
            Set(value As String)
                ' The shared Equals compares the strings by value and handles Nothing, so setting
                ' the same name again raises no events; the comparison is case-sensitive, so
                ' "Admin" to "admin" does raise them.
                If Equals(_currentUser, value) Then Return
                ' Changing is raised before the field changes and Changed after it, so handlers
                ' see the old value first and the new one second.
                OnPropertyChanging(NameOf(CurrentUser))
                _currentUser = value
                OnPropertyChanged(NameOf(CurrentUser))
            End Set
        End Property

        Public Property AppId As Integer

        ''' <summary>Keeps ReportPath and the style template out of the registry.</summary>
        Public Property DoNotStoreInRegistry As Boolean

        ''' <summary>Provider of the report data; the report definitions' own provider when none is set.</summary>
        Public Property RepDataProviderName As ProviderName
            Get
                ' Example: with nothing set, _repDataProviderName is ProviderName.None and the
                ' report data uses the same provider as the report definitions.
                Return If(_repDataProviderName = ProviderName.None, ProviderName, _repDataProviderName)
            End Get
            Set(value As ProviderName)
                _repDataProviderName = value
            End Set
        End Property

        ''' <summary>Connection of the report data; the report definitions' own connection when none is set.</summary>
        Public Property RepDataConnectionString As String
            Get
                ' Setting an empty or whitespace string brings the fallback back, so the report
                ' data then reads from the definitions' own database.
                Return If(String.IsNullOrWhiteSpace(_repDataConnectionString), ConnectionString, _repDataConnectionString)
            End Get
            Set(value As String)
                _repDataConnectionString = value
            End Set
        End Property

        ''' <summary>Schema versions and file import stamps (ixtelix_sys_dbinfo) of the connected database.</summary>
        Public ReadOnly Property SysDBInfo As SysDBInfo
            Get
                ' Built from the ProviderName and ConnectionString current at the first read;
                ' later reads return the same object until OnPropertyChanged drops it.
                If _sysDBInfo Is Nothing Then _sysDBInfo = New SysDBInfo(ProviderName, ConnectionString)
                Return _sysDBInfo
            End Get
        End Property

        Protected Overrides Sub OnPropertyChanged(propertyName As String)
            ' The cached SysDBInfo is dropped when a change named ConnectionString comes through,
            ' so the next read builds one for the new connection; other changes keep it.
            If propertyName = NameOf(ConnectionString) Then _sysDBInfo = Nothing
            MyBase.OnPropertyChanged(propertyName)
        End Sub

        ''' <summary>Stamps user and edit time on every row that has these columns.</summary>
        Protected Overrides Sub PrepareRowItems(table As DataTable, dataRows() As DataRow)
            ' Without a table or rows nothing is stamped, but the base is still called below.
            If table IsNot Nothing AndAlso dataRows IsNot Nothing Then
                For Each row In dataRows
                    ' The column check runs for each row; tables without UserEdited or DateEdited
                    ' pass through unchanged. All rows get the same CurrentUser.
                    If table.Columns.Contains("UserEdited") Then row("UserEdited") = CurrentUser
                    ' Date.Now is read per row, so rows of one call can get slightly different
                    ' local times.
                    If table.Columns.Contains("DateEdited") Then row("DateEdited") = Date.Now
                Next
            End If
            ' Runs after the stamping, so the base sees the rows with user and time already set.
            MyBase.PrepareRowItems(table, dataRows)
        End Sub

        ''' <summary>
        ''' Select Case True takes the first Case whose test is True: SqlConnection, then ODBC, then
        ''' OLE DB. The transaction is cast to the matching type, and a Nothing transaction stays
        ''' Nothing.
        ''' </summary>
        Protected Overrides Function LoadFromTable(dt As DataTable, sql As String, conn As Object, tx As Object, missingSchemaAction As MissingSchemaAction, acceptChanges As Boolean) As DataTable
            Select Case True
                Case TypeOf conn Is SqlConnection : Return SqlAdapter.LoadFromTable(dt, sql, CType(conn, SqlConnection), CType(tx, SqlTransaction), missingSchemaAction, acceptChanges)
                Case TypeOf conn Is OdbcConnection : Return OdbcAdapter.LoadFromTable(dt, sql, CType(conn, OdbcConnection), CType(tx, OdbcTransaction), missingSchemaAction, acceptChanges)
                Case TypeOf conn Is OleDbConnection : Return OleDbAdapter.LoadFromTable(dt, sql, CType(conn, OleDbConnection), CType(tx, OleDbTransaction), missingSchemaAction, acceptChanges)
            End Select
            ' Any other connection type ends here, and so does a Nothing connection, because
            ' TypeOf Nothing Is any type is False.
            Throw New InvalidOperationException("Unbekannter Connection Typ")
        End Function

        ''' <summary>
        ''' The same three-way dispatch, loading into the named table of a whole DataSet.
        ''' </summary>
        Protected Overrides Function LoadFromTable(ds As DataSet, tableName As String, sql As String, conn As Object, tx As Object, missingSchemaAction As MissingSchemaAction, acceptChanges As Boolean) As DataSet
            Select Case True
                Case TypeOf conn Is SqlConnection : Return SqlAdapter.LoadFromTable(ds, tableName, sql, CType(conn, SqlConnection), CType(tx, SqlTransaction), missingSchemaAction, acceptChanges)
                Case TypeOf conn Is OdbcConnection : Return OdbcAdapter.LoadFromTable(ds, tableName, sql, CType(conn, OdbcConnection), CType(tx, OdbcTransaction), missingSchemaAction, acceptChanges)
                Case TypeOf conn Is OleDbConnection : Return OleDbAdapter.LoadFromTable(ds, tableName, sql, CType(conn, OleDbConnection), CType(tx, OleDbTransaction), missingSchemaAction, acceptChanges)
            End Select
            Throw New InvalidOperationException("Unbekannter Connection Typ")
        End Function

        ''' <summary>
        ''' The same dispatch for saving; the Boolean result comes straight from the chosen adapter.
        ''' </summary>
        Protected Overrides Function StoreTable(dataTable As DataTable, sql As String, conflictOption As ConflictOption, conn As Object, tx As Object, sourceIdx As Integer) As Boolean
            Select Case True
                Case TypeOf conn Is SqlConnection : Return SqlAdapter.StoreTable(dataTable, sql, conflictOption, CType(conn, SqlConnection), CType(tx, SqlTransaction), sourceIdx)
                Case TypeOf conn Is OdbcConnection : Return OdbcAdapter.StoreTable(dataTable, sql, conflictOption, CType(conn, OdbcConnection), CType(tx, OdbcTransaction), sourceIdx)
                Case TypeOf conn Is OleDbConnection : Return OleDbAdapter.StoreTable(dataTable, sql, conflictOption, CType(conn, OleDbConnection), CType(tx, OleDbTransaction), sourceIdx)
            End Select
            Throw New InvalidOperationException("Unbekannter Connection Typ")
        End Function

        ''' <summary>
        ''' The same dispatch; the returned count comes from the chosen adapter, and commandTimeout
        ''' is passed on unchanged.
        ''' </summary>
        Protected Overrides Function ExecuteNonQuery(sqlStr As String, conn As Object, tx As Object, commandTimeout As Integer) As Integer
            Select Case True
                Case TypeOf conn Is SqlConnection : Return SqlAdapter.ExecuteNonQuery(sqlStr, CType(conn, SqlConnection), CType(tx, SqlTransaction), commandTimeout)
                Case TypeOf conn Is OdbcConnection : Return OdbcAdapter.ExecuteNonQuery(sqlStr, CType(conn, OdbcConnection), CType(tx, OdbcTransaction), commandTimeout)
                Case TypeOf conn Is OleDbConnection : Return OleDbAdapter.ExecuteNonQuery(sqlStr, CType(conn, OleDbConnection), CType(tx, OleDbTransaction), commandTimeout)
            End Select
            Throw New InvalidOperationException("Unbekannter Connection Typ")
        End Function

        ''' <summary>
        ''' The same dispatch for single values; the result is returned as the adapter gives it,
        ''' with no conversion.
        ''' </summary>
        Protected Overrides Function ExecuteScalar(sqlStr As String, conn As Object, tx As Object, commandTimeout As Integer) As Object
            Select Case True
                Case TypeOf conn Is SqlConnection : Return SqlAdapter.ExecuteScalar(sqlStr, CType(conn, SqlConnection), CType(tx, SqlTransaction), commandTimeout)
                Case TypeOf conn Is OdbcConnection : Return OdbcAdapter.ExecuteScalar(sqlStr, CType(conn, OdbcConnection), CType(tx, OdbcTransaction), commandTimeout)
                Case TypeOf conn Is OleDbConnection : Return OleDbAdapter.ExecuteScalar(sqlStr, CType(conn, OleDbConnection), CType(tx, OleDbTransaction), commandTimeout)
            End Select
            Throw New InvalidOperationException("Unbekannter Connection Typ")
        End Function

    End Class

    ''' <summary>
    ''' LogDir is built once from the common application data folder plus Ixtelix, ReportServer and
    ''' Log.
    ''' </summary>
    Friend Module Extensions

        ''' <summary>Folder of the report server's migration logs.</summary>
        Friend ReadOnly LogDir As String = IO.Path.Combine(Environment.GetFolderPath(Environment.SpecialFolder.CommonApplicationData), "Ixtelix", "ReportServer", "Log")

    End Module

End Namespace
