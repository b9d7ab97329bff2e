Option Explicit On
Option Strict On
Option Infer Off

Imports System.Data.Common
Imports System.Data.OleDb
Imports System.Data.Odbc
Imports System.Data.SqlClient

Imports System.IO
Imports System.Configuration
Imports System.Reflection
Imports System.Runtime.CompilerServices
Imports System.Runtime.InteropServices

#Region "DbProviderExtensions.vb"
''' <summary>
''' Zu verwendende Provider.
''' </summary>
Public Enum ProviderName

    ''' <summary>
    ''' Kein Provider ausgewählt.
    ''' </summary>
    None = 0

    ''' <summary>
    ''' Provider: SQL
    ''' </summary>
    Sql = 1

    ''' <summary>
    ''' Provider: ODBC
    ''' </summary>
    Odbc = 2

    ''' <summary>
    ''' Provider: OLEDB
    ''' </summary>
    OleDb = 3

End Enum
''' <summary>
''' Für eine Liste von verschiedenen Provider, die für die Datenbearbeitung nötig sind.
''' </summary>
Public Module DbProviderExtensions


    ''' <summary>
    ''' Gibt einen Provider entsprechend in Form einer Text zurück.
    ''' </summary>
    ''' <param name="provider">Provider der als Text zurück gegeben werden soll.</param>
    ''' <returns>Gibt einen Provider entsprechend in Form einer Text zurück.</returns>
    Private Function GetProviderName(ByVal provider As ProviderName) As String
        ' These are the invariant names used with DbProviderFactories. "" marks None or an unknown
        ' value, and the Create functions treat "" as no provider and return Nothing.
        Select Case provider
            Case ProviderName.Sql
                Return "System.Data.SqlClient"
            Case ProviderName.Odbc
                Return "System.Data.Odbc"
            Case ProviderName.OleDb
                Return "System.Data.OleDb"
            Case Else
                Return ""
        End Select
    End Function

    ''' <summary>
    ''' Gibt einen DbProviderFactory entsprechend des angegebenen Provider zurück.
    ''' </summary>
    ''' <param name="provider">Provider der verwendet werden soll.</param>
    ''' <returns>Gibt einen DbProviderFactory entsprechend des angegebenen Provider zurück.</returns>
    Private Function GetFactorySafe(ByVal provider As ProviderName) As DbProviderFactory
        Dim invariantName As String = GetProviderName(provider)

        ' GetFactory only finds providers registered in machine or application configuration. When
        ' that lookup throws, the built-in singleton factories are used instead.
        Try
            Return DbProviderFactories.GetFactory(invariantName)
        Catch
            If provider = ProviderName.Odbc Then Return OdbcFactory.Instance
            If provider = ProviderName.Sql Then Return SqlClientFactory.Instance
            If provider = ProviderName.OleDb Then Return OleDbFactory.Instance
            ' Reached only for None or an unknown value, whose empty invariant name has no
            ' fallback. The original exception is rethrown.
            Throw
        End Try

    End Function

    ''' <summary>
    ''' Testet eine Connection zur Datenbank, mit Hilfe der von den Parametern gebotenen Informationen.
    ''' </summary>
    ''' <param name="provider">Der Provider, aus dem das connstringbuilder kommt.</param>
    ''' <param name="connectionString">Eine Zeichenfolge, die verwendet wird, um eine Verbindung zum Server herzustellen.</param>
    ''' <param name="connException">Eine Exception, welche die Fehlerursache bei der Verbindungsherstellung zurückgibt.</param>
    ''' <returns>Gibt True zurück, wenn die Connection überprüft wurde und offen ist, andernfalls False.</returns>
    Public Function TestConnection(ByVal provider As ProviderName, ByVal connectionString As String, ByRef connException As Exception) As Boolean
        ' On every False return connException holds the cause. It is set to Nothing only after a
        ' successful Open.
        Dim result As Boolean = False

        If provider = ProviderName.None Then
            connException = New ArgumentException("Es wurde kein Provider angegeben.", "provider")
            Return result
        End If

        If String.IsNullOrWhiteSpace(connectionString) Then
            connException = New ArgumentNullException("connectionString")
            Return result
        End If

        Try
            ' The checks above rule out a Nothing result here. Creation errors arrive as
            ' InvalidOperationException in the outer Catch.
            Using conn As DbConnection = CreateDbConnection(provider, connectionString)
                Try
                    conn.Open()
                    result = True
                    connException = Nothing
                Catch ex As Exception
                    result = False
                    connException = ex
                Finally
                    ' Close runs only when Open succeeded; End Using disposes the connection
                    ' either way.
                    If conn.State = ConnectionState.Open Then
                        conn.Close()
                    End If
                End Try
            End Using
        Catch ex As Exception
            result = False
            connException = ex
        End Try

        Return result
    End Function

#Region "Create..."

    ''' <summary>
    ''' Erstellt ein neue DbConnection entsprechend des angegebenen Provider. Diese wird nicht geöffnet.
    ''' </summary>
    ''' <param name="provider">Provider, über welches die Verbindung vorgenommen werden soll.</param>
    ''' <param name="connectionString">Eine Zeichenfolge, die verwendet wird, um eine Verbindung zum Server herzustellen.</param>
    ''' <returns>Gibt ein DbConnection-Objekt in Bezug auf das Provider und ConnectionString zurück.</returns>
    <Extension()>
    Public Function CreateDbConnection(ByVal provider As ProviderName, ByVal connectionString As String) As DbConnection

        ' Returns Nothing rather than throwing for None or a blank connection string, so callers
        ' must check the result.
        If String.IsNullOrWhiteSpace(GetProviderName(provider)) Then Return Nothing
        If String.IsNullOrWhiteSpace(connectionString) Then Return Nothing

        Dim retConn As DbConnection = Nothing

        Try
            retConn = GetFactorySafe(provider).CreateConnection
            ' A connection string the provider rejects makes this setter throw. The error is
            ' wrapped below, with the provider in the message.
            retConn.ConnectionString = connectionString
        Catch ex As Exception
            If retConn IsNot Nothing Then
                retConn = Nothing
            End If
            Throw New InvalidOperationException(String.Format("CreateDbConnection - Fehler beim erstellen der Connection. ({0})", GetProviderName(provider)) & vbNewLine & ex.Message, ex)
        End Try

        Return retConn

    End Function

    ''' <summary>
    ''' Erstellt einen neuen connectionString für das ausgewählte Provider.
    ''' </summary>
    ''' <param name="provider">Provider, für welche der ConnectionString gebaut werden soll.</param>
    ''' <returns>Gibt ein DbConnectionStringBuilder-Objekt zurück.</returns>
    ''' <remarks>Info unter: <see href="http://msdn.microsoft.com/de-de/library/ms254947%28v=vs.110%29.aspx">MSDN</see></remarks>
    Public Function CreateDbConnectionStringBuilder(ByVal provider As ProviderName) As DbConnectionStringBuilder
        ' Nothing for None; DbConnectionStringHelper depends on this for its empty-builder case.
        If String.IsNullOrWhiteSpace(GetProviderName(provider)) Then Return Nothing

        Dim retBuilder As DbConnectionStringBuilder = Nothing

        Try
            retBuilder = GetFactorySafe(provider).CreateConnectionStringBuilder
        Catch ex As Exception
            If retBuilder IsNot Nothing Then
                retBuilder = Nothing
            End If
            Throw New InvalidOperationException("CreateDbConnectionStringBuilder - Fehler beim erstellen des DbConnectionStringBuilders.", ex)
        End Try

        Return retBuilder
    End Function

    ''' <summary>
    ''' Erstellt ein neuen DbCommand in Bezug auf das angegebene DB-Provider.
    ''' </summary>
    ''' <param name="provider">Provider, für welche ein DbCommand erstellt werden soll.</param>
    ''' <returns>Gibt ein DbCommand in Bezug auf das Provider zurück. Oder wirft ein Fehler, wenn etwas schief gegangen sein sollte.</returns>
    Public Function CreateDbCommand(ByVal provider As ProviderName) As DbCommand

        If String.IsNullOrWhiteSpace(GetProviderName(provider)) Then Return Nothing

        Dim retCmd As DbCommand = Nothing

        Try
            retCmd = GetFactorySafe(provider).CreateCommand

        Catch ex As Exception
            If retCmd IsNot Nothing Then
                retCmd = Nothing
            End If
            Throw New InvalidOperationException("CreateDbCommand - Fehler beim erstellen des DbCommands.", ex)
        End Try

        Return retCmd

    End Function

    ''' <summary>
    ''' Erstellt ein neuen DbCommand in Bezug auf das angegebene DB-Provider und der Übergegebenen Connection.
    ''' </summary>
    ''' <param name="provider">Provider, für welche ein DbCommand erstellt werden soll.</param>
    ''' <param name="connection">Die DbConnection, für die das Command gebaut werden soll.</param>
    ''' <returns>Gibt ein DbCommand in Bezug auf das Provider zurück. Oder wirft ein Fehler, wenn etwas schief gegangen sein sollte.</returns>
    <Extension()>
    Public Function CreateDbCommand(ByVal provider As ProviderName, connection As DbConnection) As DbCommand

        If String.IsNullOrWhiteSpace(GetProviderName(provider)) Then Return Nothing
        If connection Is Nothing Then Return Nothing

        Dim retCmd As DbCommand = Nothing

        Try
            retCmd = GetFactorySafe(provider).CreateCommand
            ' The command is bound only to the connection. Transaction, text and timeout are left
            ' to the caller.
            retCmd.Connection = connection
        Catch ex As Exception
            If retCmd IsNot Nothing Then
                retCmd = Nothing
            End If
            Throw New InvalidOperationException("CreateDbCommand - Fehler beim erstellen des DbCommands.", ex)
        End Try

        Return retCmd

    End Function

    ''' <summary>
    ''' Erstellt ein neuen DbCommand in Bezug auf das angegebene DB-Provider, der Übergegebenen Connection und der Timeout-Wert.
    ''' </summary>
    ''' <param name="provider">Provider, für welche ein DbCommand erstellt werden soll.</param>
    ''' <param name="connection">Die DbConnection, für die das Command gebaut werden soll.</param>
    ''' <param name="cmdTimeout">Die Wartezeit (in Sekunden), bevor der Versuch, der die Ausführung des Befehls beendet und ein Fehler generiert wird. Der Standardwert ist 30 Sekunden.</param>
    ''' <returns>Gibt ein DbCommand in Bezug auf das Provider zurück. Oder wirft ein Fehler, wenn etwas schief gegangen sein sollte.</returns>
    <Extension()>
    Public Function CreateDbCommand(ByVal provider As ProviderName, connection As DbConnection, cmdTimeout As Integer) As DbCommand
        If String.IsNullOrWhiteSpace(GetProviderName(provider)) Then Return Nothing
        If connection Is Nothing Then Return Nothing

        ' Zero is accepted and in ADO.NET means no time limit. The Nothing checks above run first,
        ' so a negative timeout with provider None or no connection returns Nothing instead of
        ' throwing.
        If cmdTimeout < 0 Then Throw New ArgumentException("Timeout darf nicht kleiner als 0 sein.")

        Dim cmd As DbCommand = CreateDbCommand(provider, connection)
        cmd.CommandTimeout = cmdTimeout
        Return cmd
    End Function

    ''' <summary>
    ''' Erstellt ein neuen DbDataAdapter in Bezug auf das angegebene DB-Provider.
    ''' </summary>
    ''' <param name="provider">Provider, für welches ein DbDataAdapter erstellt werden soll.</param>
    ''' <returns>Gibt ein DbDataAdapter in Bezug auf das Provider zurück. Oder wirft ein Fehler, wenn etwas schief gegangen sein sollte.</returns>
    <Extension()>
    Public Function CreateDbDataAdapter(ByVal provider As ProviderName) As DbDataAdapter
        If String.IsNullOrWhiteSpace(GetProviderName(provider)) Then Return Nothing

        Dim retAdap As DbDataAdapter = Nothing

        Try
            retAdap = GetFactorySafe(provider).CreateDataAdapter
        Catch ex As Exception
            If retAdap IsNot Nothing Then
                retAdap = Nothing
            End If
            Throw New InvalidOperationException("CreateDbDataAdapter - Fehler beim erstellen des DbDataAdapters.", ex)
        End Try

        Return retAdap
    End Function

    ''' <summary>
    ''' Erstellt ein neue DbCommandBuilder in Bezug auf das angegebene DB-Provider.
    ''' </summary>
    ''' <param name="provider">Provider, für welches ein DbCommandBuilder erstellt werden soll.</param>
    ''' <param name="adap">The DbDataAdapter.</param>
    ''' <returns>Gibt ein neuen DbCommandBuilder zurück. Oder wirft ein Fehler, wenn etwas schief gegangen sein sollte.</returns>
    Public Function CreateDbCommandBuilder(ByVal provider As ProviderName, ByVal adap As DbDataAdapter) As DbCommandBuilder
        If String.IsNullOrWhiteSpace(GetProviderName(provider)) Then Return Nothing

        Dim retCmdBuilder As DbCommandBuilder = Nothing

        Try
            retCmdBuilder = GetFactorySafe(provider).CreateCommandBuilder
            ' adap is assigned as given, Nothing included.
            retCmdBuilder.DataAdapter = adap
        Catch ex As Exception
            If retCmdBuilder IsNot Nothing Then
                retCmdBuilder = Nothing
            End If
            Throw New InvalidOperationException("CreateDbCommandBuilder - Fehler beim erstellen des DbCommandBuilders.", ex)
        End Try

        Return retCmdBuilder
    End Function

    ''' <summary>
    ''' Erstellt ein neuen DbParameter in Bezug auf das angegebene DB-Provider.
    ''' </summary>
    ''' <param name="provider">Provider, für welches ein DbParameter erstellt werden soll.</param>
    ''' <returns>Gibt ein neues DbParameter in Bezug auf das Provider zurück. Oder wirft ein Fehler, wenn etwas schief gegangen sein sollte.</returns>
    <Extension()>
    Public Function CreateDbParameter(ByVal provider As ProviderName) As DbParameter
        If String.IsNullOrWhiteSpace(GetProviderName(provider)) Then Return Nothing

        Dim retParam As DbParameter = Nothing

        Try
            retParam = GetFactorySafe(provider).CreateParameter
        Catch ex As Exception
            If retParam IsNot Nothing Then
                retParam = Nothing
            End If
            Throw New InvalidOperationException("CreateDbParameter - Fehler beim erstellen des DbParameters.", ex)
        End Try

        Return retParam
    End Function
#End Region

#Region "Execute..."

    ''' <summary>
    ''' Führt die übergebene SQL-Anweisung für die übergebene Connection aus. Bei CommandType.StoredProcedure muss
    ''' der Name der gespeicherten Prozedur als CommandText übergeben werden.
    ''' </summary>
    ''' <param name="provider">Provider, für welches das Command ausgeführt werden soll.</param>
    ''' <param name="sqlStr">SQL-Statement oder Name der gespeicherten Prozedur.</param>
    ''' <param name="conn">Connection, in welche das Kommando ausgeführt werden soll.</param>
    ''' <param name="tx">The DbTransaction.</param>
    ''' <param name="commandTimeout">Timeout für das Kommando.</param>
    ''' <param name="parameters">Eine IEnumerable von SQL-Parametern oder Nothin.</param>
    ''' <returns>Anzahl von veränderten Zeilen</returns>
    <MethodImpl(MethodImplOptions.Synchronized)>
    Public Function ExecuteNonQuery(provider As ProviderName, sqlStr As String, conn As DbConnection, tx As DbTransaction, Optional commandTimeout As Integer = 30, Optional parameters As IEnumerable(Of DbParameter) = Nothing) As Integer
        ' Synchronized on a module function locks on the module type. ExecuteNonQuery,
        ' ExecuteScalar and ExecuteReader therefore run one at a time across all threads and all
        ' connections.
        If sqlStr Is Nothing OrElse String.IsNullOrWhiteSpace(sqlStr) Then Throw New ArgumentException("Es wurde keinen SQL-Statemant angegeben!", NameOf(sqlStr))
        If conn Is Nothing Then Throw New ArgumentNullException(NameOf(conn))

        ' The state on entry decides ownership. A connection closed on entry is opened here and
        ' closed again in Finally; one the caller opened stays open.
        Dim state As ConnectionState = conn.State
        If Not state.HasFlag(ConnectionState.Open) Then
            conn.Open()
        End If

        ' BeginTransaction needs an open connection, so this must follow the Open above. A
        ' caller's tx is never committed or rolled back here; only the local transaction is.
        Dim localTransaction As DbTransaction = tx

        Try
            If localTransaction Is Nothing Then
                localTransaction = conn.BeginTransaction()
            End If
            ' CreateCommand requires a transaction, so the local transaction is what lets callers
            ' pass tx as Nothing.
            Dim retInt As Integer = CreateCommand(provider, sqlStr, conn, localTransaction, commandTimeout, parameters).ExecuteNonQuery()
            If tx Is Nothing Then
                localTransaction.Commit()
            End If
            Return retInt
        Catch ex As Exception
            If tx Is Nothing AndAlso localTransaction IsNot Nothing Then
                localTransaction.Rollback()
            End If
            Throw
        Finally
            If Not state.HasFlag(ConnectionState.Open) Then
                conn.Close()
            End If
        End Try
    End Function

    ''' <summary>
    ''' Führt eine Abfrage aus und gibt das erste Feld der ersten Zeile zurück.
    ''' </summary>
    ''' <param name="provider">Provider, für welches der Command ausgeführt werden soll.</param>
    ''' <param name="sqlStr">SQL-Statement oder Name der gespeicherten Prozedur.</param>
    ''' <param name="conn">Connection, in welche das Kommando ausgeführt werden soll.</param>
    ''' <param name="tx">The DbTransaction.</param>
    ''' <param name="commandTimeout">Timeout für das Kommando.</param>
    ''' <param name="parameters">Eine IEnumerable von SQL-Parametern oder Nothin.</param>
    ''' <returns>Objekt der ersten Zeile</returns>
    <MethodImpl(MethodImplOptions.Synchronized)>
    <Extension()>
    Public Function ExecuteScalar(provider As ProviderName, sqlStr As String, conn As DbConnection, tx As DbTransaction, Optional commandTimeout As Integer = 30, Optional parameters As IEnumerable(Of DbParameter) = Nothing) As Object
        If sqlStr Is Nothing OrElse String.IsNullOrWhiteSpace(sqlStr) Then Throw New ArgumentException("Es wurde keinen SQL-Statemant angegeben!", NameOf(sqlStr))
        If conn Is Nothing Then Throw New ArgumentNullException(NameOf(conn))

        ' Connection and transaction ownership follow the same rules as ExecuteNonQuery.
        Dim state As ConnectionState = conn.State
        If Not state.HasFlag(ConnectionState.Open) Then
            conn.Open()
        End If

        Dim localTransaction As DbTransaction = tx

        Try
            If localTransaction Is Nothing Then
                localTransaction = conn.BeginTransaction()
            End If
            Dim retObj As Object = CreateCommand(provider, sqlStr, conn, localTransaction, commandTimeout, parameters).ExecuteScalar()
            If tx Is Nothing Then
                localTransaction.Commit()
            End If
            Return retObj
        Catch ex As Exception
            If tx Is Nothing AndAlso localTransaction IsNot Nothing Then
                localTransaction.Rollback()
            End If
            Throw
        Finally
            If Not state.HasFlag(ConnectionState.Open) Then
                conn.Close()
            End If
        End Try
    End Function

    ''' <summary>
    ''' Führt die übergebene SQL-Anweisung für die übergebene Connection aus und übergibt eine DataReader.
    ''' </summary>
    ''' <param name="provider">Provider, für welches der Command ausgeführt werden soll.</param>
    ''' <param name="sqlStr">SQL-Statement oder Name der gespeicherten Prozedur.</param>
    ''' <param name="conn">Connection, in welche das Kommando ausgeführt werden soll.</param>
    ''' <param name="tx">The DbTransaction.</param>
    ''' <param name="commandTimeout">Timeout für das Kommando.</param>
    ''' <param name="parameters">Eine IEnumerable von SQL-Parametern oder Nothin.</param>
    ''' <returns>Der DbDataReader</returns>
    <MethodImpl(MethodImplOptions.Synchronized)>
    Public Function ExecuteReader(provider As ProviderName, sqlStr As String, conn As DbConnection, tx As DbTransaction, Optional commandTimeout As Integer = 30, Optional parameters As IEnumerable(Of DbParameter) = Nothing) As DbDataReader
        If sqlStr Is Nothing OrElse String.IsNullOrWhiteSpace(sqlStr) Then Throw New ArgumentException("Es wurde keinen SQL-Statemant angegeben!", NameOf(sqlStr))
        If conn Is Nothing Then Throw New ArgumentNullException(NameOf(conn))

        ' The connection is left open on return so the reader can be read. A connection the caller
        ' opened stays the caller's to close; one opened here is closed with the reader. The lock
        ' is released once the reader is returned, not when reading ends.
        Dim state As ConnectionState = conn.State
        If Not state.HasFlag(ConnectionState.Open) Then
            conn.Open()
        End If

        Try
            ' No local transaction is created here. tx is passed on as given, and CreateCommand
            ' throws ArgumentNullException when it is Nothing.
            Dim behavior As CommandBehavior = If(state.HasFlag(ConnectionState.Open), CommandBehavior.Default, CommandBehavior.CloseConnection)
            Return CreateCommand(provider, sqlStr, conn, tx, commandTimeout, parameters).ExecuteReader(behavior)
        Catch ex As Exception
            If Not state.HasFlag(ConnectionState.Open) Then
                conn.Close()
            End If
            Throw
        End Try
    End Function

    ''' <summary>
    ''' Erstellen von DbCommand als lokaler Befehl innerhalb der Klasse
    ''' </summary>
    ''' <param name="provider">Provider, für welches der Command erstellt werden soll.</param>
    ''' <param name="sqlStr">SQLStatement string</param>
    ''' <param name="conn">DbConnection</param>
    ''' <param name="transaction">DbTransaction</param>
    ''' <param name="commandTimeout">Der Timeout</param>
    ''' <param name="parameters">Eine IEnumerable von SQL-Parametern oder Nothin.</param>
    ''' <returns>Command</returns>
    Private Function CreateCommand(provider As ProviderName, sqlStr As String, conn As DbConnection, transaction As DbTransaction, Optional commandTimeout As Integer = 30, Optional parameters As IEnumerable(Of DbParameter) = Nothing) As DbCommand
        If sqlStr Is Nothing OrElse String.IsNullOrWhiteSpace(sqlStr) Then Throw New ArgumentException("Es wurde keinen SQL-Statemant angegeben!", NameOf(sqlStr))
        If conn Is Nothing Then Throw New ArgumentNullException(NameOf(conn))
        ' Every command built here carries a transaction. With SqlClient, a command on a
        ' connection with a pending local transaction must be given that transaction.
        If transaction Is Nothing Then Throw New ArgumentNullException(NameOf(transaction))

        Dim cmd As DbCommand = CreateDbCommand(provider, conn)
        cmd.Transaction = transaction
        cmd.CommandText = sqlStr

        If parameters IsNot Nothing Then
            ' Parameters are added in enumeration order, which matters for the positional ?
            ' markers of ODBC and OLE DB. SqlClient rejects a parameter already held by another
            ' command's collection, so parameter objects cannot be reused across calls unchanged.
            For Each p As DbParameter In parameters
                cmd.Parameters.Add(p)
            Next
        End If

        ' The default of 30 seconds matches the public Execute functions. The value is not
        ' range-checked here.
        cmd.CommandTimeout = commandTimeout

        Return cmd
    End Function
#End Region

#Region "GetSql..."

    ''' <summary>
    ''' Ermittelt einen Wert des DbDataReader als Datentyp Integer. DBNull wird in 0 (null) umgewandelt.
    ''' </summary>
    ''' <param name="reader">The DataReader</param>
    ''' <param name="ordinal">Spaltenindex des zu holenden Wertes.</param>
    ''' <returns>Der Wert der aktuellen Zeile</returns>
    <Extension()>
    Public Function GetSqlInt32(reader As DbDataReader, ordinal As Integer) As Integer
        If reader Is Nothing Then Throw New ArgumentNullException(NameOf(reader))

        Try
            ' DBNull and a real 0 both return 0.
            If reader.IsDBNull(ordinal) Then
                Return 0
            Else
                ' CInt converts other numeric types and numeric text. A Decimal 2.5 becomes 2
                ' (banker's rounding), and values outside the Int32 range raise OverflowException,
                ' reported as InvalidOperationException.
                Return CInt(reader.GetValue(ordinal))
            End If
        Catch ex As Exception
            ' This also covers an ordinal out of range.
            Throw New InvalidOperationException($"GetSqlInt32 - Error: {ex.Message}", ex)
        End Try
    End Function

    ''' <summary>
    ''' Ermittelt einen Wert des DbDataReader als Datentyp String.
    ''' </summary>
    ''' <param name="reader">The DataReader</param>
    ''' <param name="ordinal">Spaltenindex des zu holenden Wertes.</param>
    ''' <returns>Der Wert der aktuellen Zeile</returns>
    <Extension()>
    Public Function GetSqlString(reader As DbDataReader, ordinal As Integer) As String
        If reader Is Nothing Then Throw New ArgumentNullException(NameOf(reader))

        Try
            If reader.IsDBNull(ordinal) Then
                ' DBNull and an empty string both return "".
                Return ""
            Else
                ' GetString does not convert, so a column that is not a string fails and is
                ' reported as InvalidOperationException.
                Return reader.GetString(ordinal)
            End If
        Catch ex As Exception
            Throw New InvalidOperationException($"GetSqlString - Error: {ex.Message}", ex)
        End Try
    End Function

    ''' <summary>
    ''' Erstellt ein Bericht (Dump) der Konfiguration des Client-App und die Verfügbarkeit der DbFactorys
    ''' </summary>
    ''' <returns>Bericht als Zeichenfolge</returns>
    Public Function DumpConfigAndFactories() As String
        Dim sb As New System.Text.StringBuilder()

        sb.AppendLine("CLR: " & System.Runtime.InteropServices.RuntimeEnvironment.GetSystemVersion)
        sb.AppendLine(".NET: " & System.Runtime.InteropServices.RuntimeInformation.FrameworkDescription)

        Dim cfg As String = System.AppDomain.CurrentDomain.SetupInformation.ConfigurationFile
        sb.AppendLine("Config-Datei: " & cfg & " (exists: " & CStr(System.IO.File.Exists(cfg)) & ")")

        ' A <null> value while the file exists means the key is absent from the configuration the
        ' process loaded.
        Dim probe As String = System.Configuration.ConfigurationManager.AppSettings("ConfigProbe")
        sb.AppendLine("AppSettings('ConfigProbe') = " & If(probe Is Nothing, "<null>", probe))

        sb.AppendLine("DbProviderFactories:")
        Try
            Dim dt As System.Data.DataTable = System.Data.Common.DbProviderFactories.GetFactoryClasses()
            For Each r As System.Data.DataRow In dt.Rows
                Dim inv As String = CStr(r("InvariantName"))
                ' Only invariant names containing Odbc or SqlClient are listed, with a
                ' case-sensitive match. OLE DB is not reported.
                If inv.Contains("Odbc") OrElse inv.Contains("SqlClient") Then
                    sb.AppendLine($"  {inv} -> {r("AssemblyQualifiedName")}")
                End If
            Next
        Catch ex As Exception
            sb.AppendLine("  (GetFactoryClasses fehlgeschlagen) " & ex.Message)
        End Try

        ' ODBC and OLE DB drivers must match the process bitness. This line helps explain a driver
        ' that is installed but not found.
        sb.AppendLine("Prozess-Bitness: " & If(System.Environment.Is64BitProcess, "x64", "x86"))

        Return sb.ToString()
    End Function

    ''' <summary>
    ''' Diagnose eines bestimmten ADO.NET-Providers. Versucht zuerst die DbProviderFactory abzurufen und optional 
    ''' eine Verbindung herzustellen und zu öffnen, um mögliche Probleme zu identifizieren.
    ''' </summary>
    ''' <param name="provider">Der zu prüfende Datenbank-Provider</param>
    ''' <param name="connectionString">[optional] Connectionstring für einen tatsächlichen Verbindungstest</param>
    ''' <returns>Ein Bericht als Zeichenfolge, der den Status der Diagnose enthält</returns>
    Public Function ProbeProvider(ByVal provider As ProviderName, Optional ByVal connectionString As String = Nothing) As String
        Dim sb As New System.Text.StringBuilder()
        Dim providerInvariantName As String = GetProviderName(provider)

        sb.AppendLine("Provider: " & providerInvariantName)

        Try
            ' Calls GetFactory directly, without the fallback GetFactorySafe uses. A missing
            ' registration is reported here even though the Create functions would still work.
            Dim f As DbProviderFactory = System.Data.Common.DbProviderFactories.GetFactory(providerInvariantName)
            sb.AppendLine("Factory: OK (" & f.GetType().FullName & ")")
        Catch ex As Exception
            sb.AppendLine("Factory: FEHLT - " & ex.Message)
            If provider = ProviderName.Odbc Then
                ' Reading the singleton is enough to show that the ODBC factory can be loaded.
                Try
                    ' Fallback zum Testen der Instanziierung
                    Dim odbcInstance As OdbcFactory = System.Data.Odbc.OdbcFactory.Instance
                    sb.AppendLine("Fallback OdbcFactory.Instance: verfügbar")
                Catch
                    sb.AppendLine("Fallback OdbcFactory.Instance: nicht verfügbar")
                End Try
            End If
            ' Returns before any connection test, even when the ODBC fallback is available.
            Return sb.ToString()
        End Try

        ' Without a connection string only the factory is checked.
        If Not String.IsNullOrWhiteSpace(connectionString) Then
            Try
                ' Creation and Open failures are both written to the report instead of thrown.
                ' Creation errors arrive wrapped in InvalidOperationException.
                Using conn As DbConnection = DbProviderExtensions.CreateDbConnection(provider, connectionString)
                    conn.Open()
                    sb.AppendLine("Open(): OK")
                End Using
            Catch ex As Exception
                sb.AppendLine("Open(): FEHLER - " & ex.Message)
            End Try
        End If

        Return sb.ToString()
    End Function


#End Region
End Module
#End Region
