' Turns the running ReportServer manager's provider and connection string into a database
' connection request for export and import. A provider value of 0 or a blank connection string is
' rejected before any connection object is built. Any exception from building the connection, or a
' null result, is reported as an InvalidOperationException with a fixed message.
Imports System.Data.Common
Imports Ixtelix.Data.Core
Imports Ixtelix.DBExpImp.Api
Imports Ixtelix.ReportServer.Api

Public NotInheritable Class ConnectionRequestFactory

    ''' <summary>
    ''' Erstellt die DB-Verbindung fuer Export/Import aus der laufenden ReportServer-Datenbankverbindung.
    ''' </summary>
    Public Function CreateFromManager(reportServerManager As ReportServerManager) As DbConnectionRequest
        If reportServerManager Is Nothing Then
            Throw New ArgumentNullException(NameOf(reportServerManager))
        End If

        Dim provider As ProviderName = reportServerManager.ProviderName
        ' Zero is treated as the unset provider value.
        If provider = 0 Then
            Throw New InvalidOperationException("Für den ReportServer-Export/-Import fehlt der Datenbankprovider.")
        End If

        If String.IsNullOrWhiteSpace(reportServerManager.ConnectionString) Then
            Throw New InvalidOperationException("Für den ReportServer-Export/-Import fehlt die Datenbankverbindung.")
        End If

        Dim connection As DbConnection
        Try
            connection = provider.CreateDbConnection(reportServerManager.ConnectionString)
        Catch
            Throw New InvalidOperationException("Die ReportServer-Datenbankverbindung konnte nicht erstellt werden.")
        End Try

        If connection Is Nothing Then
            Throw New InvalidOperationException("Die ReportServer-Datenbankverbindung konnte nicht erstellt werden.")
        End If

        ' The database type is always MSSqlServer, whatever provider was read from the manager.
        Return New DbConnectionRequest(connection, DataBaseType.MSSqlServer, provider)
    End Function

End Class
