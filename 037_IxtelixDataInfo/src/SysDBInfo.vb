Imports System.Globalization
Imports System.Collections.ObjectModel
Imports System.Data.Common
Imports Ixtelix.Data.Core
Imports Ixtelix.Core

''' <summary>
''' Keeps one row per id in the info table. The same rows hold application versions and file
''' import stamps, so an application id and a file id must not be the same.
''' </summary>
Public NotInheritable Class SysDBInfo
    Inherits DBInfoBase

#Region " Private Parameter "
    ''' <summary>
    ''' Set once from DBAppInfo.Type. It picks both the SQL dialect for creating and finding the
    ''' table and the date literal format in SetData.
    ''' </summary>
    Private ReadOnly isAnywhereDB As Boolean
    ''' <summary>
    ''' Only a positive result is cached. While the table is missing, every ExistsTable call
    ''' queries the database again.
    ''' </summary>
    Private isTableExits As Boolean
#End Region

#Region " Contructors "
    ''' <summary>
    '''     Initialisiert ein neues Objekt.
    ''' </summary>
    ''' <param name="providerName">Der Name des Providers.</param>
    ''' <param name="dbConnection">Datenbankverbindung.</param>
    ''' <remarks>
    ''' </remarks>
    Public Sub New(providerName As ProviderName, dbConnection As System.Data.Common.DbConnection)
        MyBase.New(providerName, dbConnection)
        ' MyBase.New must be the first statement, so these checks run after the base
        ' constructor has already received the arguments.
        If providerName = 0 Then
            Throw New ArgumentException("Es wurde kein Provider angegeben. Gültige Werte sind: sql, odbc oder oledb", NameOf(providerName))
        End If
        If dbConnection Is Nothing Then
            Throw New ArgumentNullException(NameOf(dbConnection))
        End If
        isAnywhereDB = (Me.DBAppInfo.Type = DBAppType.Anywhere)
    End Sub

    ''' <summary>
    '''     Initialisiert ein neues Objekt.
    ''' </summary>
    ''' <param name="providerName">Der Name des Providers.</param>
    ''' <param name="connectionString">Eine gültige Verbindungszeichenfolge zur Datenbank.</param>
    ''' <remarks>
    ''' </remarks>
    Public Sub New(providerName As ProviderName, connectionString As String)
        MyBase.New(providerName, connectionString)
        If providerName = 0 Then
            Throw New ArgumentException("Es wurde kein Provider angegeben. Gültige Werte sind: sql, odbc oder oledb", NameOf(providerName))
        End If
        If String.IsNullOrWhiteSpace(connectionString) Then
            Throw New ArgumentNullException(NameOf(connectionString))
        End If
        isAnywhereDB = (Me.DBAppInfo.Type = DBAppType.Anywhere)
    End Sub

#End Region

#Region " Public Methoden "

    ''' <summary>
    '''     Ermittelt die DB-Version einer Anwendung.
    ''' </summary>
    ''' <param name="appId"></param>
    ''' <returns></returns>
    ''' <remarks>
    ''' </remarks>
    Public Function GetDBVersion(appId As String) As String
        ' An unregistered id or a missing table yields "0" rather than Nothing.
        If String.IsNullOrWhiteSpace(appId) Then
            Throw New ArgumentNullException(NameOf(appId))
        End If
        If Not Exists(appId) Then
            Return "0"
        End If
        ' GetData needs a ByRef date; the date read here is not used.
        Dim date1 As Date
        Return GetData(appId, date1)
    End Function

    ''' <summary>
    '''     Setzt die DB-Version einer Anwendung.
    ''' </summary>
    ''' <param name="appId"></param>
    ''' <param name="value"></param>
    ''' <remarks>
    '''     Wird <paramref name="appId"/> nicht angegeben, wird <see cref="ArgumentNullException"/> ausgelöst. 
    '''     Wird <paramref name="value"/> nicht angegeben, wird <see cref="ArgumentNullException"/> ausgelöst.
    ''' </remarks>
    Public Sub SetDBVersion(appId As String, value As String)
        If String.IsNullOrWhiteSpace(appId) Then
            Throw New ArgumentNullException(NameOf(appId))
        End If
        If String.IsNullOrWhiteSpace(value) Then
            Throw New ArgumentNullException(NameOf(value))
        End If
        SetData(appId, value, Date.Now)
    End Sub

    ''' <summary>
    '''     Gibt an ob die Datei <paramref name="filePath"/> importiert werden muss.
    ''' </summary>
    ''' <param name="fileId"></param>
    ''' <param name="filePath"></param>
    ''' <returns></returns>
    ''' <remarks>
    '''     Wird <paramref name="fileId"/> nicht angegeben, wird <see cref="ArgumentNullException"/> ausgelöst. 
    ''' </remarks>
    Public Function ShouldImportFile(fileId As String, filePath As String) As Boolean
        If String.IsNullOrWhiteSpace(fileId) Then
            Throw New ArgumentNullException(NameOf(fileId))
        End If
        ' An empty path or a missing file never asks for an import, even when nothing is
        ' registered yet.
        If String.IsNullOrWhiteSpace(filePath) Then
            Return False
        End If

        If Not System.IO.File.Exists(filePath) Then
            Return False
        End If

        ' A file id that is not registered yet always counts as new.
        If Not Exists(fileId) Then
            Return True
        End If

        ' GetData overwrites this value with the stored App_Date.
        Dim date1 As Date = Date.MinValue
        GetData(fileId, date1)
        ' SetData stores the date with whole seconds only, so a file written at 10:00:00.500
        ' is stored as 10:00:00. Both sides are compared after TrimMilliseconds so an
        ' unchanged file does not look newer on every run.
        Dim fileDate As Date = System.IO.File.GetLastWriteTime(filePath).TrimMilliseconds()
        Dim regDate As Date = date1.TrimMilliseconds()
        Trace.WriteLine("ShouldImportFile - Filedate: " + fileDate.ToString())
        Trace.WriteLine("ShouldImportFile - regDate: " + regDate.ToString())
        ' Only a strictly later write time triggers an import; an equal time does not.
        If fileDate > regDate Then
            Return True
        Else
            Return False
        End If
    End Function

    ''' <summary>
    '''     Registriert den Import der Datei <paramref name="filePath"/>.
    ''' </summary>
    ''' <param name="fileId"></param>
    ''' <param name="filePath"></param>
    ''' <remarks>
    '''     Wird <paramref name="fileId"/> nicht angegeben, wird <see cref="ArgumentNullException"/> ausgelöst. 
    ''' </remarks>
    Public Sub RegisterFileImport(fileId As String, filePath As String)
        If String.IsNullOrWhiteSpace(fileId) Then
            Throw New ArgumentNullException(NameOf(fileId))
        End If
        ' An empty path or a missing file returns without registering and without an error.
        If String.IsNullOrWhiteSpace(filePath) Then Return
        If Not System.IO.File.Exists(filePath) Then Return
        ' GetLastWriteTime gives local time, and ShouldImportFile compares against the same
        ' local value.
        Dim fileDate As Date = System.IO.File.GetLastWriteTime(filePath)
        ' App_Info holds only the day as an invariant short date (MM/dd/yyyy). App_Date keeps
        ' the full time, and ShouldImportFile compares only App_Date.
        SetData(fileId, fileDate.Date.ToString("d", DateTimeFormatInfo.InvariantInfo), fileDate)
    End Sub

    ''' <summary>
    '''     Gibt an ob eine Anwendung eingetragen ist.
    ''' </summary>
    ''' <param name="appId"></param>
    ''' <remarks>
    '''     Wird <paramref name="appId"/> nicht angegeben, wird <see cref="ArgumentNullException"/> ausgelöst. 
    ''' </remarks>
    Public Function Exists(appId As String) As Boolean
        If String.IsNullOrWhiteSpace(appId) Then
            Throw New ArgumentNullException(NameOf(appId))
        End If

        ' A missing table means not registered. This check does not create the table.
        If Not ExistsTable() Then
            Return False
        End If

        Using command = Provider.CreateDbCommand(Connection, 60)
            ' The state is captured before opening. Finally closes the connection only if it
            ' was closed on entry, so a connection the caller opened stays open.
            Dim state As ConnectionState = Connection.State
            Try
                If Not state.HasFlag(ConnectionState.Open) Then
                    Connection.Open()
                End If

                command.CommandType = CommandType.Text
                ' The id is embedded as a literal, so quotes are doubled by SqlText.
                command.CommandText = String.Format(DBInfoTblSqlStrings.DataExists, SqlText(appId))
                Dim count As Int32 = CType(command.ExecuteScalar(), Int32)
                If count > 0 Then
                    Return True
                End If
                Return False
            Finally
                If Not state.HasFlag(ConnectionState.Open) Then
                    Connection.Close()
                End If
            End Try
        End Using
    End Function

#End Region

#Region " Private Methoden "

    ''' <summary>
    '''     Verdoppelt die Hochkommas eines Textwertes für ein SQL-Literal.
    ''' </summary>
    ''' <param name="value"></param>
    ''' <returns></returns>
    Private Shared Function SqlText(value As String) As String
        ' Nothing passes through unchanged; String.Format then writes it as an empty string.
        If value Is Nothing Then Return value
        Return value.Replace("'", "''")
    End Function

    ''' <summary>
    '''     Liest die Daten einer Anwendung mit der Id <paramref name="appId"/> aus.
    '''     Die Anwendung muss verfügbar sein!
    ''' </summary>
    ''' <param name="appId"></param>
    ''' <param name="dateTime"></param>
    ''' <returns></returns>
    ''' <remarks>
    '''     Wird <paramref name="appId"/> nicht angegeben, wird <see cref="ArgumentNullException"/> ausgelöst. 
    ''' </remarks>
    Private Function GetData(appId As String, ByRef dateTime As Date) As String
        If String.IsNullOrWhiteSpace(appId) Then
            Throw New ArgumentNullException(NameOf(appId))
        End If
        ' Returns before dateTime is touched, so the caller's value stays as it was when the
        ' id is not registered.
        If Not Exists(appId) Then
            ' Die gibt es uns nicht und kann auch nicht ermittelt werden
            Return Nothing
        End If
        Dim localValue As String = Nothing
        ' Reset here so that a row vanishing between Exists and the read leaves MinValue and
        ' Nothing.
        dateTime = Date.MinValue
        Using command = Provider.CreateDbCommand(Connection, 60)
            Dim state As ConnectionState = Connection.State
            Try
                If Not state.HasFlag(ConnectionState.Open) Then
                    Connection.Open()
                End If

                command.CommandType = CommandType.Text
                command.CommandText = String.Format(DBInfoTblSqlStrings.DataRead, SqlText(appId))
                Using reader = command.ExecuteReader()
                    ' Only the first row is read. On SQL Server the unique index on app_id
                    ' allows no more than one.
                    If reader.HasRows AndAlso reader.Read() Then
                        localValue = CType(reader.Item(0), String)
                        Dim localDate As Object = reader.Item(1)
                        dateTime = CType(localDate, Date)
                    End If
                End Using
            Finally
                If Not state.HasFlag(ConnectionState.Open) Then
                    Connection.Close()
                End If
            End Try
        End Using
        Return localValue
    End Function

    ''' <summary>
    '''     Schreibt die Daten einer Anwendung mit der Id <paramref name="appId"/>.
    ''' </summary>
    ''' <param name="appId">Die ID der Anwendung.</param>
    ''' <param name="value">Der Wert der Daten.</param>
    ''' <param name="curDateTime"></param>
    ''' <remarks>
    '''     Wird <paramref name="appId"/> nicht angegeben, wird <see cref="ArgumentNullException"/> ausgelöst. 
    '''     Wird <paramref name="value"/> nicht angegeben, wird <see cref="ArgumentNullException"/> ausgelöst.
    ''' </remarks>
    Private Sub SetData(appId As String, value As String, curDateTime As Date)
        If String.IsNullOrWhiteSpace(appId) Then
            Throw New ArgumentNullException(NameOf(appId))
        End If
        If String.IsNullOrWhiteSpace(value) Then
            Throw New ArgumentNullException(NameOf(value))
        End If

        ' The table must exist before Exists decides between update and insert below.
        CheckTable()

        ' MinValue stands for "now", so a caller cannot store MinValue itself.
        If curDateTime = Date.MinValue Then
            curDateTime = Date.Now
        End If

        Using command = Provider.CreateDbCommand(Connection, 60)
            Dim state As ConnectionState = Connection.State
            Try
                If Not state.HasFlag(ConnectionState.Open) Then
                    Connection.Open()
                End If

                Dim sDate As String
                ' Both formats drop fractions of a second. SQL Server gets the ISO form
                ' yyyy-MM-ddTHH:mm:ss; SQL Anywhere gets yyyy-MM-dd HH:mm:ss.
                If isAnywhereDB Then
                    sDate = curDateTime.ToString("yyyy-MM-dd HH:mm:ss", DateTimeFormatInfo.InvariantInfo)
                Else
                    sDate = curDateTime.ToString("s", DateTimeFormatInfo.InvariantInfo)
                End If

                ' Das Datenfeld udpaten oder neu anlegen.
                If Exists(appId) Then
                    ' Exists runs on the connection already opened here, so its own Finally
                    ' leaves that connection open.
                    command.CommandType = CommandType.Text
                    command.CommandText = String.Format(DBInfoTblSqlStrings.DataUpdate, SqlText(appId), SqlText(value), sDate)
                Else
                    command.CommandType = CommandType.Text
                    command.CommandText = String.Format(DBInfoTblSqlStrings.DataCreate, SqlText(appId), SqlText(value), sDate)
                End If
                command.ExecuteNonQuery()
            Catch ex As Exception
                ' Every failure, including ones from Exists or from file registrations, is
                ' wrapped with the "SetDBVersion" prefix.
                Throw New InvalidOperationException("SetDBVersion - Error: " & ex.Message, ex)
            Finally
                If Not state.HasFlag(ConnectionState.Open) Then
                    Connection.Close()
                End If
            End Try
        End Using
    End Sub

    ''' <summary>
    '''     Testet ob die Tabelle existiert.
    ''' </summary>
    ''' <remarks>
    ''' </remarks>
    Private Function ExistsTable() As Boolean
        ' Once true, the result is not checked again for the lifetime of this instance.
        If isTableExits Then Return isTableExits

        Using command = Provider.CreateDbCommand(Connection, 60)
            Dim state As ConnectionState = Connection.State
            Try
                If Not state.HasFlag(ConnectionState.Open) Then
                    Connection.Open()
                End If

                command.CommandType = CommandType.Text
                If isAnywhereDB Then
                    command.CommandText = DBInfoTblSqlStrings.AnyExistsTable
                Else
                    command.CommandText = DBInfoTblSqlStrings.SqlExistsTable
                End If

                Dim value = command.ExecuteScalar()
                If value Is Nothing OrElse DBNull.Value.Equals(value) Then
                    isTableExits = False
                    Return isTableExits
                End If
                isTableExits = True
                Return isTableExits
            Finally
                If Not state.HasFlag(ConnectionState.Open) Then
                    Connection.Close()
                End If
            End Try
        End Using
    End Function

    ''' <summary>
    '''     Legt die Tabelle an, wenn sie nicht existiert.
    ''' </summary>
    ''' <remarks>
    ''' </remarks>
    Private Sub CheckTable()
        If ExistsTable() Then Return

        Using command = Provider.CreateDbCommand(Connection, 60)
            Dim trans As DbTransaction = Nothing
            Dim state As ConnectionState = Connection.State
            Try
                If Not state.HasFlag(ConnectionState.Open) Then
                    Connection.Open()
                End If

                ' All create statements run in one transaction. On any error it is rolled back
                ' and the exception is rethrown.
                trans = Connection.BeginTransaction()

                Dim list As ReadOnlyCollection(Of String)
                If isAnywhereDB Then
                    ' The split cuts at lines starting with GO (in any case) and at line ends.
                    ' Whitespace-only pieces are skipped in the loop below.
                    list = New ReadOnlyCollection(Of String)(System.Text.RegularExpressions.Regex.Split(DBInfoTblSqlStrings.AnyCreateSysDBInfoTable, "^\s*GO\s*|\r\n$", System.Text.RegularExpressions.RegexOptions.IgnoreCase Or System.Text.RegularExpressions.RegexOptions.Multiline))
                Else
                    list = New ReadOnlyCollection(Of String)(System.Text.RegularExpressions.Regex.Split(DBInfoTblSqlStrings.CreateSysDBInfoTable, "^\s*GO\s*|\r\n$", System.Text.RegularExpressions.RegexOptions.IgnoreCase Or System.Text.RegularExpressions.RegexOptions.Multiline))
                End If

                For Each statement As String In list
                    ' GO filtern
                    If String.IsNullOrWhiteSpace(statement) Then Continue For

                    ' Must be set on every execution while the connection has an open local
                    ' transaction, or ADO.NET providers refuse the command.
                    command.Transaction = trans
                    command.CommandType = CommandType.Text
                    command.CommandText = statement
                    command.ExecuteNonQuery()
                Next
                ' isTableExits is not set here; the next ExistsTable call queries the table
                ' and then caches the result.
                trans.Commit()
            Catch ex As Exception
                If trans IsNot Nothing Then
                    trans.Rollback()
                End If
                Throw
            Finally
                If Not state.HasFlag(ConnectionState.Open) Then
                    Connection.Close()
                End If
            End Try
        End Using
    End Sub

#End Region
End Class
