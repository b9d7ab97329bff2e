' Singleton data set that adds company and year context to BaseDataSet. It finds SQL and schema
' text in this assembly's resources and puts the current CompanyNr and FinYearNr in front of the
' arguments used to build SQL statements. It stamps those numbers, the user and timestamps onto
' rows given to PrepareRowItems. Loads, stores and commands go to SqlAdapter, OdbcAdapter or
' OleDbAdapter according to the connection's exact runtime type. CompanyNr, FinYearNr and
' CurrentUser are shared state read by these paths, so set them before statements are built or
' rows are prepared.
Imports System.ComponentModel
Imports System.Data
Imports Ixtelix.Data
Imports Ixtelix.DataAdapter

<DisplayName("GallanixDataSet")>
<Description("Lädt die Daten aus der Danbank und ermöglicht den Zugriff auf die Entitätsklassen.")>
Public NotInheritable Class GallanixDataSet
    Inherits BaseDataSet

    Private Shared _instance As GallanixDataSet
    ''' <summary>
    ''' Each resource manager is created on first use by RMSqlStrings or RMTableSchemas, then reused
    ''' for the life of the instance.
    ''' </summary>
    Private _resMngrSql As Resources.ResourceManager
    Private _resMngrTbl As Resources.ResourceManager
    ''' <summary>
    ''' Set to the process's operating system account name when the singleton is built;
    ''' PrepareRowItems writes it into UserEdited columns.
    ''' </summary>
    Private _currentUser As String = Environment.UserName
    ''' <summary>
    ''' CompanyNr and FinYearNr both stay 0 until set, and 0 is then what gets prefixed and stamped.
    ''' </summary>
    Private _companyNr As Integer
    Private _finYearNr As Integer
    Private Shared _lock As New Object

    ''' <summary>
    ''' Privater Konstruktor
    ''' </summary>
    Private Sub New()
    End Sub

    Public Shared ReadOnly Property GetInstance As GallanixDataSet
        Get
            ' The check and the creation both run under the shared lock, so threads racing on the
            ' first call still get a single instance.
            SyncLock _lock
                If _instance Is Nothing Then _instance = New GallanixDataSet()
            End SyncLock
            Return _instance
        End Get
    End Property

    Protected Overrides ReadOnly Property RMSqlStrings As Resources.ResourceManager
        Get
            If _resMngrSql Is Nothing Then
                ' The manifest name must be this class's namespace plus .SqlStrings, taken from
                ' this class's assembly, or the lookups find nothing.
                _resMngrSql = New Resources.ResourceManager(GetType(GallanixDataSet).Namespace & ".SqlStrings", GetType(GallanixDataSet).Assembly)
            End If
            Return _resMngrSql
        End Get
    End Property

    Protected Overrides ReadOnly Property RMTableSchemas As Resources.ResourceManager
        Get
            If _resMngrTbl Is Nothing Then
                _resMngrTbl = New Resources.ResourceManager(GetType(GallanixDataSet).Namespace & ".TableSchemas", GetType(GallanixDataSet).Assembly)
            End If
            Return _resMngrTbl
        End Get
    End Property

    Public Property CurrentUser As String
        Get
            Return _currentUser
        End Get
        Set(ByVal value As String)
            ' Shared Object.Equals accepts Nothing on either side and compares strings by value,
            ' so events fire only on a real change, including a change to or from Nothing.
            If Not Equals(_currentUser, value) Then
                OnPropertyChanging(NameOf(CurrentUser))
                _currentUser = value
                OnPropertyChanged(NameOf(CurrentUser))
            End If
        End Set
    End Property

    Public Property CompanyNr As Integer
        Get
            Return _companyNr
        End Get
        Set(ByVal value As Integer)
            ' The early return skips both notifications when the same value is assigned.
            If value = _companyNr Then Return
            OnPropertyChanging(NameOf(CompanyNr))
            _companyNr = value
            OnPropertyChanged(NameOf(CompanyNr))
        End Set
    End Property

    Public Property FinYearNr As Integer
        Get
            Return _finYearNr
        End Get
        Set(ByVal value As Integer)
            ' Unlike CompanyNr, a new FinYearNr only raises the notifications and does not lead to
            ' DestroyDS.
            If value = _finYearNr Then Return
            OnPropertyChanging(NameOf(FinYearNr))
            _finYearNr = value
            OnPropertyChanged(NameOf(FinYearNr))
        End Set
    End Property

    ''' <summary>
    ''' The base call runs even when the table is Nothing or the array is Nothing or empty; in those
    ''' cases no stamping happens first.
    ''' </summary>
    Protected Overrides Sub PrepareRowItems(table As DataTable, dataRows() As DataRow)
        If table IsNot Nothing AndAlso dataRows IsNot Nothing AndAlso dataRows.Length > 0 Then
            For i = 0 To dataRows.Length - 1
                ' BeginEdit and EndEdit wrap all column writes, so each row takes them as one edit
                ' rather than one per column.
                dataRows(i).BeginEdit()

                ' A Unique column is skipped because writing the same number into several rows
                ' would violate its constraint; columns flagged IgnoreAutoFill are skipped too.
                If table.Columns("CompanyNr") IsNot Nothing AndAlso
                    Not table.Columns("CompanyNr").Unique AndAlso
                    Not table.Columns("CompanyNr").IgnoreAutoFill Then
                    dataRows(i)("CompanyNr") = CompanyNr
                End If

                If table.Columns("FinYearNr") IsNot Nothing AndAlso
                    Not table.Columns("FinYearNr").Unique AndAlso
                    Not table.Columns("FinYearNr").IgnoreAutoFill Then
                    dataRows(i)("FinYearNr") = FinYearNr
                End If

                ' UserEdited, DateEdited and CreationDate are written whenever the column exists,
                ' with no Unique or IgnoreAutoFill check.
                If table.Columns("UserEdited") IsNot Nothing Then
                    dataRows(i)("UserEdited") = CurrentUser
                End If

                If table.Columns("DateEdited") IsNot Nothing Then
                    ' Date.Now is read separately for DateEdited and CreationDate, so the two
                    ' values can differ slightly.
                    dataRows(i)("DateEdited") = Date.Now
                End If

                If table.Columns("CreationDate") IsNot Nothing Then
                    dataRows(i)("CreationDate") = Date.Now
                End If

                dataRows(i).EndEdit()
            Next
        End If
        MyBase.PrepareRowItems(table, dataRows)
    End Sub

    Protected Overrides Function GetSqlStatment(tableName As String, type As SqlStringTypes, args() As Object) As String
        ' SelectAll passes args through unchanged; every other type gets the prefix. With
        ' CompanyNr 5, FinYearNr 3 and args {"X", 7}, the base receives {5, 3, "X", 7}, so the
        ' caller's values move from index 0 to index 2.
        If type <> SqlStringTypes.SelectAll Then
            Dim fill = New Object() {CompanyNr, FinYearNr}
            If args IsNot Nothing Then
                Dim data As Object() = fill.Concat(args).ToArray()
                Return MyBase.GetSqlStatment(tableName, type, data)
            Else
                ' When args is Nothing, the base still receives the two-element prefix rather than
                ' Nothing.
                Return MyBase.GetSqlStatment(tableName, type, fill)
            End If
        End If
        Return MyBase.GetSqlStatment(tableName, type, args)
    End Function

    ''' <summary>
    ''' Custom-suffix statements always get the CompanyNr and FinYearNr prefix; this overload has no
    ''' SelectAll exemption.
    ''' </summary>
    Protected Overrides Function GetSqlStatment(tableName As String, customSuffix As String, args() As Object) As String
        Dim fill = New Object() {CompanyNr, FinYearNr}
        If args IsNot Nothing Then
            Dim data As Object() = fill.Concat(args).ToArray()
            Return MyBase.GetSqlStatment(tableName, customSuffix, data)
        Else
            Return MyBase.GetSqlStatment(tableName, customSuffix, fill)
        End If
    End Function

    ''' <summary>
    ''' The type test is an exact match, so a subclass of one of the three connection types reaches
    ''' the exception. conn must not be Nothing because conn.GetType() runs first, while a Nothing
    ''' tx casts to Nothing.
    ''' </summary>
    Protected Overrides Function LoadFromTable(ByVal dt As DataTable, ByVal sql As String, ByVal conn As Object, ByVal tx As Object,
                                               ByVal missingSchemaAction As MissingSchemaAction, ByVal acceptChanges As Boolean) As DataTable
        If GetType(SqlClient.SqlConnection) Is conn.GetType() Then
            Return SqlAdapter.LoadFromTable(dt, sql, CType(conn, SqlClient.SqlConnection), CType(tx, SqlClient.SqlTransaction), missingSchemaAction, acceptChanges)
        ElseIf GetType(Odbc.OdbcConnection) Is conn.GetType() Then
            Return OdbcAdapter.LoadFromTable(dt, sql, CType(conn, Odbc.OdbcConnection), CType(tx, Odbc.OdbcTransaction), missingSchemaAction, acceptChanges)
        ElseIf GetType(OleDb.OleDbConnection) Is conn.GetType() Then
            Return OleDbAdapter.LoadFromTable(dt, sql, CType(conn, OleDb.OleDbConnection), CType(tx, OleDb.OleDbTransaction), missingSchemaAction, acceptChanges)
        Else
            Throw New InvalidOperationException("Unbekannter Connection Typ")
        End If
    End Function

    Protected Overrides Function LoadFromTable(ByVal ds As DataSet, tableName As String, ByVal sql As String, ByVal conn As Object, ByVal tx As Object,
                                               ByVal missingSchemaAction As MissingSchemaAction, ByVal acceptChanges As Boolean) As DataSet
        If GetType(SqlClient.SqlConnection) Is conn.GetType() Then
            Return SqlAdapter.LoadFromTable(ds, tableName, sql, CType(conn, SqlClient.SqlConnection), CType(tx, SqlClient.SqlTransaction), missingSchemaAction, acceptChanges)
        ElseIf GetType(Odbc.OdbcConnection) Is conn.GetType() Then
            Return OdbcAdapter.LoadFromTable(ds, tableName, sql, CType(conn, Odbc.OdbcConnection), CType(tx, Odbc.OdbcTransaction), missingSchemaAction, acceptChanges)
        ElseIf GetType(OleDb.OleDbConnection) Is conn.GetType() Then
            Return OleDbAdapter.LoadFromTable(ds, tableName, sql, CType(conn, OleDb.OleDbConnection), CType(tx, OleDb.OleDbTransaction), missingSchemaAction, acceptChanges)
        Else
            Throw New InvalidOperationException("Unbekannter Connection Typ")
        End If
    End Function

    ''' <summary>
    ''' Same dispatch, passing conflictOption and sourceIdx through unchanged and returning the
    ''' adapter's result.
    ''' </summary>
    Protected Overrides Function StoreTable(ByVal dataTable As DataTable, ByVal sql As String, ByVal conflictOption As ConflictOption,
                                            ByVal conn As Object, ByVal tx As Object, ByVal sourceIdx As Integer) As Boolean
        If GetType(SqlClient.SqlConnection) Is conn.GetType() Then
            Return SqlAdapter.StoreTable(dataTable, sql, conflictOption, CType(conn, SqlClient.SqlConnection), CType(tx, SqlClient.SqlTransaction), sourceIdx)
        ElseIf GetType(Odbc.OdbcConnection) Is conn.GetType() Then
            Return OdbcAdapter.StoreTable(dataTable, sql, conflictOption, CType(conn, Odbc.OdbcConnection), CType(tx, Odbc.OdbcTransaction), sourceIdx)
        ElseIf GetType(OleDb.OleDbConnection) Is conn.GetType() Then
            Return OleDbAdapter.StoreTable(dataTable, sql, conflictOption, CType(conn, OleDb.OleDbConnection), CType(tx, OleDb.OleDbTransaction), sourceIdx)
        Else
            Throw New InvalidOperationException("Unbekannter Connection Typ")
        End If
    End Function

    ''' <summary>
    ''' Same dispatch; each adapter receives Nothing as its final argument.
    ''' </summary>
    Protected Overrides Function ExecuteNonQuery(ByVal sqlStr As String, ByVal conn As Object, ByVal tx As Object, ByVal commandTimeout As Integer) As Integer
        If GetType(SqlClient.SqlConnection) Is conn.GetType() Then
            Return SqlAdapter.ExecuteNonQuery(sqlStr, CType(conn, SqlClient.SqlConnection), CType(tx, SqlClient.SqlTransaction), commandTimeout, Nothing)
        ElseIf GetType(Odbc.OdbcConnection) Is conn.GetType() Then
            Return OdbcAdapter.ExecuteNonQuery(sqlStr, CType(conn, Odbc.OdbcConnection), CType(tx, Odbc.OdbcTransaction), commandTimeout, Nothing)
        ElseIf GetType(OleDb.OleDbConnection) Is conn.GetType() Then
            Return OleDbAdapter.ExecuteNonQuery(sqlStr, CType(conn, OleDb.OleDbConnection), CType(tx, OleDb.OleDbTransaction), commandTimeout, Nothing)
        Else
            Throw New InvalidOperationException("Unbekannter Connection Typ")
        End If
    End Function

    Protected Overrides Function ExecuteScalar(ByVal sqlStr As String, ByVal conn As Object, ByVal tx As Object, ByVal commandTimeout As Integer) As Object
        If GetType(SqlClient.SqlConnection) Is conn.GetType() Then
            Return SqlAdapter.ExecuteScalar(sqlStr, CType(conn, SqlClient.SqlConnection), CType(tx, SqlClient.SqlTransaction), commandTimeout, Nothing)
        ElseIf GetType(Odbc.OdbcConnection) Is conn.GetType() Then
            Return OdbcAdapter.ExecuteScalar(sqlStr, CType(conn, Odbc.OdbcConnection), CType(tx, Odbc.OdbcTransaction), commandTimeout, Nothing)
        ElseIf GetType(OleDb.OleDbConnection) Is conn.GetType() Then
            Return OleDbAdapter.ExecuteScalar(sqlStr, CType(conn, OleDb.OleDbConnection), CType(tx, OleDb.OleDbTransaction), commandTimeout, Nothing)
        Else
            Throw New InvalidOperationException("Unbekannter Connection Typ")
        End If
    End Function

    Public ReadOnly Property DBSchemaVersion() As Integer
        Get
            ' Returns 0 when DbdfVersion is Nothing, so callers always get a number.
            Return If(DbdfVersion Is Nothing, 0, DbdfVersion.Number)
        End Get
    End Property

    ''' <summary>
    ''' Ermöglicht zusätzliche Scalar SQL-Befehle auszuführen.
    ''' </summary>
    Public Overloads Function ExecuteScalar(ByVal sqlStr As String) As Object
        ' Runs on the base's current Connection and Transaction with a fixed commandTimeout of 30.
        Return ExecuteScalar(sqlStr, Connection, Transaction, 30)
    End Function

    Public Function GetSqlStr(ByVal tableName As String, ByVal customSuffix As String, ParamArray args() As Object) As String
        ' Because args is a ParamArray, a call with no extra values passes an empty array rather
        ' than Nothing. The Concat path then yields just the two-element prefix.
        Return GetSqlStatment(tableName, customSuffix, args)
    End Function

    Public Sub ResetDS()
        ' Public entry point to the protected DestroyDS.
        DestroyDS()
    End Sub

    Protected Overrides Sub OnPropertyChanged(propertyName As String)
        ' The base notification runs first. Only a CompanyNr change then calls DestroyDS;
        ' FinYearNr and CurrentUser changes only notify.
        MyBase.OnPropertyChanged(propertyName)
        If propertyName = NameOf(CompanyNr) Then
            DestroyDS()
        End If
    End Sub

End Class
