' Writes an info log line for a few SQL Server error numbers, naming the database (empty if
' unknown) and the server. It neither rethrows nor logs any other number.
Imports System.Data.SqlClient
Imports Ixtelix.Core.Logging
Imports Ixtelix.Data.Info

Friend NotInheritable Class ImportSqlExceptionHandler

    Private Sub New()
    End Sub

    Friend Shared Sub LogSqlImportException(log As SimpleLoggerBase, databaseInfo As DatabaseInfo, ex As SqlException)

        If ex Is Nothing Then Return
        If log Is Nothing Then log = DbExpImpLogging.Log

        Dim databaseNAme = If(databaseInfo?.DBName, "")

        ' Number -2 gets the timeout message, and the four listed numbers get the database-full
        ' message.
        Select Case ex.Number
            Case -2 'Timeout
                log.Info(String.Format(GlobalStrings.MsgTimeout, databaseNAme, ex.Server))

            Case 1105, 1827, 1101, 9002
                log.Info(String.Format(GlobalStrings.MsgDatabaseFull, databaseNAme, ex.Server))

        End Select

    End Sub

End Class
