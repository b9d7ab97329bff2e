' Writes log entries to one file while masking credentials, SQL statements and data-dump lines.
' BeginRun stamps the current async flow with a run id held in an AsyncLocal, and it truncates the
' file only when no run is already active there. It returns a scope that restores the earlier id.
' Each entry passes through Sanitize before it is appended under a lock that all instances share.
' File errors are kept in LastWriteFailure instead of being thrown.
Imports System.IO
Imports System.Text
Imports System.Text.RegularExpressions
Imports System.Threading
Imports Ixtelix.Core.Logging

''' <summary>Logs standard information. But does not log any sensitive data.</summary>
Friend NotInheritable Class DbExpImpLogger
    Inherits SimpleLoggerBase

    ''' <summary>
    ''' The value flows with the async execution context, so a nested BeginRun in the same flow sees
    ''' the outer id and does not truncate the file again.
    ''' </summary>
    Private Shared ReadOnly currentRunId As New AsyncLocal(Of String)
    Private Shared ReadOnly writeSync As New Object()
    Private Shared ReadOnly connectionStringPattern As New Regex("(?i)\b(connection\s*string|connectionstring)\b\s*[:=]\s*[^;\r\n]+",
                                                                 RegexOptions.Compiled)
    Private Shared ReadOnly connectionTokenPattern As New Regex("(?i)\b(password|pwd|user\s*id|uid)\s*=\s*[^;\r\n]*",
                                                                RegexOptions.Compiled)
    Private Shared ReadOnly sqlLinePattern As New Regex("(?i)\b(select|insert|update|delete|merge|alter|create|drop)\b.+" &
                                                        "\b(from|where|set|values|table|join|constraint)\b",
                                                        RegexOptions.Compiled)
    Private Shared ReadOnly dumpValueLinePattern As New Regex("(^|\s)V\|", RegexOptions.Compiled)
    Private Shared ReadOnly logHeaderPattern As New Regex("^(\s*(?:Message|Exception|Type|Method|File|Linenumber|Inner Exception)\s*:\s*).+$",
                                                          RegexOptions.Compiled)

    Private _LastWriteFailure As Exception

    Friend Sub New()

    End Sub

    ''' <summary>
    ''' Holds the latest exception from writing or resetting the file; a later successful write
    ''' leaves it in place.
    ''' </summary>
    Friend ReadOnly Property LastWriteFailure As Exception
        Get
            Return Me._LastWriteFailure
        End Get
    End Property

    Friend Function BeginRun(ByVal runId As String) As IDisposable
        Dim previousRunId As String = DbExpImpLogger.currentRunId.Value
        If String.IsNullOrWhiteSpace(previousRunId) Then
            Me.ResetLogFile()
        End If

        DbExpImpLogger.currentRunId.Value = runId
        Return New RunScope(previousRunId)
    End Function

    Protected Overrides Sub WriteEntryToLog(ByVal logEntry As LogEntry)
        If logEntry Is Nothing Then
            Throw New ArgumentNullException(NameOf(logEntry))
        End If

        Dim formattedText As String = DbExpImpLogger.Sanitize(logEntry.GetFormattedText(False))

        Try
            SyncLock DbExpImpLogger.writeSync
                ' The file is opened in append mode for each entry and closed right away, so each
                ' line is on disk as soon as this call returns.
                Using writer As New StreamWriter(Me.FullPath, True, Encoding.UTF8)
                    If Not String.IsNullOrEmpty(formattedText) Then
                        writer.WriteLine(formattedText)
                    End If
                End Using
            End SyncLock
        Catch ex As Exception
            Me._LastWriteFailure = ex
        End Try
    End Sub

    Private Sub ResetLogFile()
        Try
            SyncLock DbExpImpLogger.writeSync
                Dim directoryPath As String = IO.Path.GetDirectoryName(Me.FullPath)

                If Not String.IsNullOrWhiteSpace(directoryPath) Then
                    Directory.CreateDirectory(directoryPath)
                End If

                ' FileMode.Create empties an existing file or creates a new one, and
                ' FileShare.Read lets readers open it meanwhile.
                Using fileStream As New FileStream(Me.FullPath, FileMode.Create, FileAccess.Write, FileShare.Read)

                End Using
            End SyncLock
        Catch ex As Exception
            Me._LastWriteFailure = ex
        End Try
    End Sub

    Friend Shared Function Sanitize(ByVal text As String) As String
        If String.IsNullOrEmpty(text) Then
            Return text
        End If

        ' The keyword group is kept and the value up to the next semicolon or line break is
        ' masked; then user and password tokens are masked too. For example,
        ' "ConnectionString=Server=a;Pwd=b" becomes "ConnectionString=***;Pwd=***".
        Dim sanitized As String = DbExpImpLogger.connectionStringPattern.Replace(text, "$1=***")
        sanitized = DbExpImpLogger.connectionTokenPattern.Replace(sanitized, "$1=***")

        ' Line endings are normalised to LF before splitting, and the result is rejoined with CRLF
        ' whatever the input used.
        Dim lines() As String = sanitized.Replace(vbCrLf, vbLf).
                                          Replace(vbCr, vbLf).
                                          Split(New String() {vbLf}, StringSplitOptions.None)

        For i As Integer = 0 To lines.Length - 1
            If DbExpImpLogger.sqlLinePattern.IsMatch(lines(i)) Then
                lines(i) = DbExpImpLogger.SanitizeSqlLine(lines(i))
            End If
            ' This check runs after the SQL step, so a line that matches both is replaced by the
            ' dump notice.
            If DbExpImpLogger.dumpValueLinePattern.IsMatch(lines(i)) Then
                lines(i) = GlobalStrings.LogDumpDataLineRemoved
            End If
        Next

        Return String.Join(vbCrLf, lines)
    End Function

    Private Shared Function SanitizeSqlLine(ByVal line As String) As String
        ' A header line such as "Message: SELECT a FROM t" keeps its "Message: " label and only
        ' the statement is replaced; any other matching line is replaced whole.
        Dim headerMatch As Match = DbExpImpLogger.logHeaderPattern.Match(line)

        If headerMatch.Success Then
            Return headerMatch.Groups(1).Value & GlobalStrings.LogSqlStatementRemoved
        End If

        Return GlobalStrings.LogSqlStatementRemoved
    End Function

    Private NotInheritable Class RunScope
        Implements IDisposable

        Private ReadOnly previousRunId As String
        Private disposedValue As Boolean

        Friend Sub New(ByVal previousRunId As String)
            Me.previousRunId = previousRunId
        End Sub

        Public Sub Dispose() Implements IDisposable.Dispose
            If Not Me.disposedValue Then
                DbExpImpLogger.currentRunId.Value = Me.previousRunId
                Me.disposedValue = True
            End If
        End Sub

    End Class

End Class
