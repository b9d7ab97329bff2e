Imports System.Data.Odbc
Imports System.IO
Imports System.Text
Imports Ixtelix.Entity.DBShema
Imports Xunit

' The database tests share one database; they run one after the other.
<Assembly: CollectionBehavior(DisableTestParallelization:=True)>

''' <summary>
''' Test helper: the test database (GALLANIX_TEST_CONNSTR, MariaDB through ODBC) and its tables,
''' created from the program's schema file GallanixDBShema.dbdf with the column types mapped to
''' MariaDB's (no foreign keys, so a test can fill a table on its own).
''' </summary>
Public Module TestDb

    Private _schema As DBVersion

    Public ReadOnly Property ConnStr As String
        Get
            Dim value As String = Environment.GetEnvironmentVariable("GALLANIX_TEST_CONNSTR")
            Assert.False(String.IsNullOrWhiteSpace(value), "GALLANIX_TEST_CONNSTR is not set")
            Return value
        End Get
    End Property

    Public Function Open() As OdbcConnection
        Dim conn As New OdbcConnection(ConnStr)
        conn.Open()
        Return conn
    End Function

    ''' <summary>
    ''' The schema file as it ships in 050_GallanixDal/src/DBDef, found upwards of the test folder.
    ''' </summary>
    Public ReadOnly Property SchemaFilePath As String
        Get
            Dim dir As String = AppDomain.CurrentDomain.BaseDirectory
            Do While dir IsNot Nothing
                Dim file As String = Path.Combine(dir, "050_GallanixDal", "src", "DBDef", "GallanixDBShema.dbdf")
                If IO.File.Exists(file) Then Return file
                dir = Path.GetDirectoryName(dir.TrimEnd(Path.DirectorySeparatorChar))
            Loop
            Throw New FileNotFoundException("GallanixDBShema.dbdf not found")
        End Get
    End Property

    ''' <summary>
    ''' All tables of the schema (the view of its last version).
    ''' </summary>
    Public ReadOnly Property Schema As DBVersion
        Get
            If _schema Is Nothing Then _schema = New DBDefinitionFile(SchemaFilePath).LastVersionWithAllTables
            Return _schema
        End Get
    End Property

    Public Sub Execute(sql As String)
        Using conn = Open(), cmd As New OdbcCommand(sql, conn)
            cmd.ExecuteNonQuery()
        End Using
    End Sub

    ''' <summary>
    ''' Drops and creates the named tables (all tables of the schema when none is named).
    ''' </summary>
    Public Sub CreateTables(ParamArray tableNames() As String)
        Dim tables As IEnumerable(Of Table) = Schema.ActiveTables
        If tableNames IsNot Nothing AndAlso tableNames.Length > 0 Then
            tables = tableNames.Select(Function(name) Schema.Tables.Find(name)).ToList()
            If tables.Contains(Nothing) Then Throw New ArgumentException("Not in the schema: " & String.Join(", ", tableNames))
        End If
        ' Wide tables (e.g. tblDocHdr) pass InnoDB's row size check only without strict mode.
        Using conn = Open(), cmd As New OdbcCommand("SET SESSION innodb_strict_mode = OFF", conn)
            cmd.ExecuteNonQuery()
            For Each tbl As Table In tables
                cmd.CommandText = "DROP TABLE IF EXISTS [" & tbl.Name & "]"
                cmd.ExecuteNonQuery()
                cmd.CommandText = CreateTableSql(tbl)
                cmd.ExecuteNonQuery()
            Next
        End Using
    End Sub

    Public Function CreateTableSql(tbl As Table) As String
        Dim sb As New StringBuilder("CREATE TABLE [" & tbl.Name & "] (")
        For Each col As Column In tbl.ActiveColumns
            sb.Append("[" & col.Name & "] " & MariaDbType(col) & If(col.AllowNull, " NULL", " NOT NULL"))
            Dim dv As String = col.GetDefaultValueWhenRequired()
            If Not String.IsNullOrEmpty(dv) Then sb.Append(" DEFAULT " & If(dv.ToLowerInvariant() = "getdate()", "CURRENT_TIMESTAMP", dv))
            sb.Append(", ")
        Next
        sb.Append("PRIMARY KEY (" & String.Join(", ", tbl.PkColumns.Select(Function(c) "[" & c.Name & "]")) & ")")
        Dim ukCols = tbl.ActiveColumns.Where(Function(c) c.IsUniqueKey).Select(Function(c) "[" & c.Name & "]").ToList()
        If ukCols.Count > 0 Then sb.Append(", UNIQUE (" & String.Join(", ", ukCols) & ")")
        Return sb.Append(")").ToString()
    End Function

    Private Function MariaDbType(col As Column) As String
        Select Case col.DataType
            Case DataType.Bit : Return "BIT"
            Case DataType.Tinyint : Return "TINYINT UNSIGNED"
            Case DataType.Smallint : Return "SMALLINT"
            Case DataType.Int : Return "INT"
            Case DataType.Bigint : Return "BIGINT"
            Case DataType.Decimal : Return "DECIMAL(" & col.Size & "," & col.Scale & ")"
            Case DataType.Float : Return "DOUBLE"
            Case DataType.Datetime : Return "DATETIME(3)"
            ' Guids travel as text with this driver (a Guid parameter arrives empty).
            Case DataType.Uniqueidentifier : Return "CHAR(36)"
            Case DataType.VarBinary, DataType.Timestamp : Return "LONGBLOB"
            Case Else : Return If(col.Size > 0, "NVARCHAR(" & col.Size & ")", "LONGTEXT")
        End Select
    End Function

End Module
