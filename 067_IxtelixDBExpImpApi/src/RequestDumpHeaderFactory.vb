' Builds the DumpHeader written for an export from the request's header fields, plus details read
' from the database connection when one is given. The ExportRequest overload passes the header and
' connection request to a private overload. That overload first copies the plain fields through
' the DumpHeaderRequest overload, then adds the database name, server name and database
' application name and version. Each connection read goes through a helper that returns Nothing
' when there is no connection or when the read throws InvalidOperationException or
' NotSupportedException.
Imports Ixtelix.Data.Info
Imports System.Data.Common

Friend NotInheritable Class RequestDumpHeaderFactory
    Private Sub New()
    End Sub

    Friend Shared Function Create(ByVal request As ExportRequest) As DumpHeader
        If request Is Nothing Then
            Throw New ArgumentNullException(NameOf(request))
        End If

        ' The argument types (DumpHeaderRequest, DbConnectionRequest) select the private
        ' two-argument overload, which adds the connection-derived fields.
        Return Create(request.Header, request.Connection)
    End Function

    Friend Shared Function Create(ByVal request As DumpHeaderRequest) As DumpHeader
        If request Is Nothing Then
            Throw New ArgumentNullException(NameOf(request))
        End If

        ' Copies the request fields only, under differing target names: DatabaseSchemaVersion
        ' becomes DbShemaVersionText, ProductId becomes Flavour and ProductName becomes
        ' FlavourName; the connection-derived fields stay unset here.
        Return New DumpHeader() With
        {
            .OptionCode = request.OptionCode,
            .CompanyNumber = request.CompanyNumber,
            .BusinessYearNumber = request.BusinessYearNumber,
            .CompanyName = request.CompanyName,
            .OptionCodeInfo = request.OptionCodeInfo,
            .DbShemaVersionText = request.DatabaseSchemaVersion,
            .AppVersion = request.ApplicationVersion,
            .Flavour = request.ProductId,
            .FlavourName = request.ProductName,
            .ExportDate = request.ExportDate
        }
    End Function

    ''' <summary>
    ''' A Nothing connection gives Nothing without calling readValue; only the two caught exception
    ''' types become Nothing, any other exception propagates.
    ''' </summary>
    Private Shared Function ReadConnectionValue(ByVal connection As DbConnection, ByVal readValue As Func(Of DbConnection, String)) As String
        If connection Is Nothing Then
            Return Nothing
        End If

        Try
            Return readValue.Invoke(connection)
        Catch ex As InvalidOperationException
            Return Nothing
        Catch ex As NotSupportedException
            Return Nothing
        End Try
    End Function

    Private Shared Function Create(ByVal request As DumpHeaderRequest, ByVal connectionRequest As DbConnectionRequest) As DumpHeader
        Dim dumpHeader As DumpHeader
        Dim databaseConnection As DbConnection
        Dim databaseApplicationInfo As DBAppInfo

        dumpHeader = Create(request)
        ' A Nothing connection request yields a Nothing connection, so both helper reads below
        ' return Nothing.
        databaseConnection = connectionRequest?.Connection
        databaseApplicationInfo = ReadDatabaseApplicationInfo(databaseConnection)

        ' Reads the connection's Database and DataSource properties through the helper, so a
        ' closed or unsupported connection leaves these header fields Nothing instead of throwing.
        dumpHeader.DatabaseName = ReadConnectionValue(databaseConnection, Function(value) value.Database)
        dumpHeader.ServerName = ReadConnectionValue(databaseConnection, Function(value) value.DataSource)
        dumpHeader.DatabaseApplicationName = databaseApplicationInfo.Name
        dumpHeader.DatabaseApplicationVersion = databaseApplicationInfo.Version

        Return dumpHeader
    End Function

    ''' <summary>
    ''' Follows the same pattern as ReadConnectionValue: Nothing for a missing connection, Nothing
    ''' for the two caught exception types, any other exception propagates.
    ''' </summary>
    Private Shared Function ReadDatabaseApplicationInfo(ByVal connection As DbConnection) As DBAppInfo
        If connection Is Nothing Then
            Return Nothing
        End If

        Try
            Return connection.GetDBAppInfo()
        Catch ex As InvalidOperationException
            Return Nothing
        Catch ex As NotSupportedException
            Return Nothing
        End Try
    End Function
End Class
