Imports System.Data.Common
Imports System.IO
Imports System.Text.RegularExpressions
Imports Ixtelix.Data.Core
Imports Ixtelix.Data.Info

''' <summary>
''' Führt ein SQL-Skript aus: die Anweisungsblöcke zwischen den GO-Zeilen, der Reihe nach in einer
''' Transaktion auf der Verbindung der Datenbank-Info.
''' </summary>
Public Class ExecuteSqlScript
    Implements IDisposable

    Private ReadOnly _dbInfo As DBInfoBase

    Public Sub New(dbInfo As DBInfoBase, scriptFilePath As String)
        If dbInfo Is Nothing Then Throw New ArgumentNullException(NameOf(dbInfo))
        _dbInfo = dbInfo
        Me.ScriptFilePath = scriptFilePath
    End Sub

    Public Property ScriptFilePath As String

    ''' <summary>
    ''' Zeitlimit je Anweisungsblock in Sekunden.
    ''' </summary>
    Public Property CommandTimeout As Integer = 600

    ''' <summary>
    ''' Die Zeilen, die der letzte Lauf geändert hat (Summe aller Blöcke).
    ''' </summary>
    Public ReadOnly Property TotalRecordsAffected As Integer

    Public ReadOnly Property ErrText As String

    Public ReadOnly Property ExecException As Exception

    ''' <summary>
    ''' Die Blöcke des Skripts: der Text zwischen den Zeilen, die nur GO enthalten.
    ''' </summary>
    Public Shared Function SplitBatches(script As String) As List(Of String)
        Return Regex.Split(script, "^\s*GO\s*$", RegexOptions.IgnoreCase Or RegexOptions.Multiline).Where(Function(itm) Not String.IsNullOrWhiteSpace(itm)).ToList()
    End Function

    ''' <summary>
    ''' Führt das Skript aus. Bei einem Fehler wird alles zurückgenommen und False geliefert (Grund in
    ''' ErrText und ExecException); mit rollback wird auch ein fehlerfreier Lauf zurückgenommen (Test).
    ''' </summary>
    Public Function Run(rollback As Boolean) As Boolean
        _TotalRecordsAffected = 0
        _ErrText = Nothing
        _ExecException = Nothing
        Dim batch As String = Nothing
        Try
            Dim batches As List(Of String) = SplitBatches(File.ReadAllText(ScriptFilePath))
            _dbInfo.BeginTransaction()
            Try
                Using cmd As DbCommand = _dbInfo.CreateDbCommand(CommandTimeout)
                    cmd.CommandType = CommandType.Text
                    For Each batch In batches
                        cmd.CommandText = batch
                        Dim count As Integer = cmd.ExecuteNonQuery()
                        If count > 0 Then _TotalRecordsAffected += count
                    Next
                End Using
            Catch
                _dbInfo.RollbackTransaction()
                Throw
            End Try
            If rollback Then _dbInfo.RollbackTransaction() Else _dbInfo.CommitTransaction()
            Return True
        Catch ex As Exception
            _ExecException = ex
            _ErrText = ex.Message & If(batch Is Nothing, "", Environment.NewLine & batch)
            Return False
        End Try
    End Function

    Public Sub Dispose() Implements IDisposable.Dispose
        _dbInfo.CloseConnection()
    End Sub

End Class

''' <summary>
''' Was die Prüfung einer Relation auf verwaiste Daten braucht: den offenen Befehl, den Provider
''' und wohin die betroffenen Zeilen gesichert werden.
''' </summary>
Public Class RelationDataCheckArgs

    Public Sub New(command As DbCommand, providerName As ProviderName, backupDir As String, fileNumber As Integer)
        Me.Command = command
        Me.ProviderName = providerName
        Me.BackupDir = backupDir
        Me.FileNumber = fileNumber
    End Sub

    Public ReadOnly Property Command As DbCommand
    Public ReadOnly Property ProviderName As ProviderName
    Public ReadOnly Property BackupDir As String
    Public ReadOnly Property FileNumber As Integer

End Class
