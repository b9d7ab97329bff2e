Imports System.Data.Common
Imports Ixtelix.Data.Core

''' <summary>
''' Basis der Datenbank-Informationen (DatabaseInfo, SysDBInfo): Verbindung, Provider, Transaktion
''' und die Angaben zum Datenbanksystem.
''' </summary>
Public MustInherit Class DBInfoBase
    Implements IDisposable

    Private ReadOnly _provider As ProviderName
    Private ReadOnly _connectionString As String
    Private ReadOnly _connection As DbConnection
    Private ReadOnly _forceInit As Boolean
    ''' <summary>
    ''' Nullable so that "not read yet" differs from a stored value. It is filled on the first
    ''' DBAppInfo access and then kept for the life of the object.
    ''' </summary>
    Private _dbAppInfo As DBAppInfo?
    Private _disposed As Boolean

    ''' <summary>
    ''' A connection is created only when the provider is not None and the string is not blank.
    ''' Otherwise _connection stays Nothing, Init is skipped and KeepOpenConnection stays False
    ''' whatever keepOpenConnection says.
    ''' </summary>
    Protected Sub New(provider As ProviderName, connectionString As String, Optional forceInitLists As Boolean = False, Optional keepOpenConnection As Boolean = False)
        _provider = provider
        _connectionString = connectionString
        If provider <> ProviderName.None AndAlso Not String.IsNullOrWhiteSpace(connectionString) Then
            _connection = CreateDbConnection(provider, connectionString)
        End If
        ' Assigned before Init so that an overriding Init in a derived class can already read
        ' ForceInit.
        _forceInit = forceInitLists
        If _connection IsNot Nothing Then Init(keepOpenConnection)
    End Sub

    Protected Sub New(provider As ProviderName, connection As DbConnection, Optional forceInitLists As Boolean = False, Optional keepOpenConnection As Boolean = False)
        _provider = provider
        _connection = connection
        ' Without a connection, ConnectionString stays Nothing. With provider None, Init is not
        ' run even when a connection is given.
        _connectionString = connection?.ConnectionString
        _forceInit = forceInitLists
        If _connection IsNot Nothing AndAlso provider <> ProviderName.None Then Init(keepOpenConnection)
    End Sub

    Public ReadOnly Property Provider As ProviderName
        Get
            Return _provider
        End Get
    End Property

    Public ReadOnly Property ConnectionString As String
        Get
            Return _connectionString
        End Get
    End Property

    Public ReadOnly Property Connection As DbConnection
        Get
            Return _connection
        End Get
    End Property

    ''' <summary>
    ''' Die Transaktion, an die CreateDbCommand die Befehle bindet.
    ''' </summary>
    Public Property Transaction As DbTransaction

    ''' <summary>
    ''' Alle Listen werden bei der Initialisierung geladen statt beim ersten Zugriff.
    ''' </summary>
    Public ReadOnly Property ForceInit As Boolean
        Get
            Return _forceInit
        End Get
    End Property

    Public Property KeepOpenConnection As Boolean

    Public ReadOnly Property DBAppInfo As DBAppInfo
        Get
            ' The lookup runs once. Any exception stores a default DBAppInfo, and that fallback is
            ' cached too, so a failed lookup is not retried.
            If Not _dbAppInfo.HasValue Then
                Try
                    _dbAppInfo = GetDBAppInfo(_connection)
                Catch ex As Exception
                    _dbAppInfo = New DBAppInfo()
                End Try
            End If
            Return _dbAppInfo.Value
        End Get
    End Property

    Public ReadOnly Property DBAppType As DBAppType
        Get
            ' DBAppType, DBAppName and DBAppVersion each go through DBAppInfo and so trigger the
            ' one-time lookup.
            Return DBAppInfo.Type
        End Get
    End Property

    Public ReadOnly Property DBAppName As String
        Get
            Return DBAppInfo.Name
        End Get
    End Property

    Public ReadOnly Property DBAppVersion As String
        Get
            Return DBAppInfo.Version
        End Get
    End Property

    Public ReadOnly Property DBName As String
        Get
            Return _connection?.Database
        End Get
    End Property

    Public ReadOnly Property DBServerName As String
        Get
            Return _connection?.DataSource
        End Get
    End Property

    ''' <summary>
    ''' Die Datenbankdatei einer dateibasierten Datenbank (SQL Anywhere: DatabaseFile bzw. DBF der
    ''' Verbindungszeichenfolge), sonst leer.
    ''' </summary>
    Public ReadOnly Property DBFile As String
        Get
            ' DbConnectionStringBuilder parses the key=value pairs and matches keys without regard
            ' to case. DatabaseFile is tried before DBF, so "DBF=demo.db" gives "demo.db", and
            ' DatabaseFile wins when both are present.
            Dim builder As New DbConnectionStringBuilder()
            builder.ConnectionString = _connectionString
            For Each key As String In {"DatabaseFile", "DBF"}
                Dim value As Object = Nothing
                If builder.TryGetValue(key, value) Then Return CStr(value)
            Next
            Return ""
        End Get
    End Property

    ''' <summary>
    ''' Der Fehlertext der letzten Prüfung mit ConnectionIsValid.
    ''' </summary>
    Public ReadOnly Property ConnErrText As String

    ''' <summary>
    ''' Prüft, ob sich die Verbindung öffnen lässt; der Fehler steht danach in ConnErrText.
    ''' </summary>
    Public ReadOnly Property ConnectionIsValid As Boolean
        Get
            If _connection Is Nothing Then
                _ConnErrText = "Es ist keine Verbindung angegeben."
                Return False
            End If
            ' The state is taken before opening so that the Finally closes only a connection this
            ' check opened. A connection that was already open stays open, and a closed one is
            ' closed again even after a failed Open.
            Dim state As ConnectionState = _connection.State
            Try
                If Not state.HasFlag(ConnectionState.Open) Then _connection.Open()
                _ConnErrText = Nothing
                Return True
            Catch ex As Exception
                _ConnErrText = ex.Message
                Return False
            Finally
                If Not state.HasFlag(ConnectionState.Open) Then _connection.Close()
            End Try
        End Get
    End Property

    ''' <summary>
    ''' Grundinitialisierung; hält die Verbindung offen, wenn keepOpenConnection gesetzt ist.
    ''' </summary>
    Protected Overridable Sub Init(Optional keepOpenConnection As Boolean = False)
        ' Stored even when False, because EndTransaction reads it to decide whether to close the
        ' connection.
        Me.KeepOpenConnection = keepOpenConnection
        If keepOpenConnection Then OpenConnection()
    End Sub

    Public Sub OpenConnection()
        ' Needs a connection: on an instance built without one, _connection.State throws.
        If Not _connection.State.HasFlag(ConnectionState.Open) Then _connection.Open()
    End Sub

    ''' <summary>
    ''' Öffnet die Verbindung; lässt sie sich nicht öffnen, wird der Grund gemeldet.
    ''' </summary>
    Public Sub OpenConnectionWithValidation()
        ' ConnectionIsValid opens and closes a closed connection, so a valid one is opened twice:
        ' once to test it and once to keep it open.
        If Not ConnectionIsValid Then Throw New InvalidOperationException(ConnErrText)
        OpenConnection()
    End Sub

    ''' <summary>
    ''' Schliesst die Verbindung, ausser eine Transaktion läuft noch.
    ''' </summary>
    Public Sub CloseConnection()
        ' While Transaction is set, the connection stays open, so a running transaction keeps its
        ' connection.
        If _connection IsNot Nothing AndAlso Transaction Is Nothing Then _connection.Close()
    End Sub

    Public Function CreateDbCommand(timeout As Integer) As DbCommand
        Dim command As DbCommand = _provider.CreateDbCommand(_connection, timeout)
        ' Every command from this overload is bound to the current Transaction, or to none when it
        ' is Nothing. ADO.NET providers such as SqlClient require commands on a connection with a
        ' pending transaction to carry it.
        command.Transaction = Transaction
        Return command
    End Function

    ''' <summary>
    ''' Der Befehl auf einer anderen Verbindung (die Listen von DatabaseInfo lesen auf einer eigenen).
    ''' </summary>
    Protected Shared Function CreateDbCommand(provider As ProviderName, connection As DbConnection, timeout As Integer) As DbCommand
        ' Shared, with no Transaction bound, so these commands run outside this object's
        ' transaction.
        Return DbProviderExtensions.CreateDbCommand(provider, connection, timeout)
    End Function

    Public Sub BeginTransaction()
        ' Opens first because a transaction can only begin on an open connection.
        OpenConnection()
        Transaction = _connection.BeginTransaction()
    End Sub

    Public Sub CommitTransaction()
        ' With no transaction, Commit and Rollback are skipped, but EndTransaction still runs and
        ' may close the connection.
        Transaction?.Commit()
        EndTransaction()
    End Sub

    Public Sub RollbackTransaction()
        Transaction?.Rollback()
        EndTransaction()
    End Sub

    Private Sub EndTransaction()
        Transaction?.Dispose()
        ' Cleared before CloseConnection, which does nothing while Transaction is set. The
        ' connection is closed unless KeepOpenConnection is True.
        Transaction = Nothing
        If Not KeepOpenConnection Then CloseConnection()
    End Sub

    Protected Overridable Sub Dispose(disposing As Boolean)
        ' _disposed makes repeated calls do nothing. The transaction and connection are disposed
        ' only when disposing is True, which is the case for the public Dispose.
        If Not _disposed Then
            If disposing Then
                Transaction?.Dispose()
                Transaction = Nothing
                _connection?.Dispose()
            End If
            _disposed = True
        End If
    End Sub

    Public Sub Dispose() Implements IDisposable.Dispose
        Dispose(True)
    End Sub

End Class
