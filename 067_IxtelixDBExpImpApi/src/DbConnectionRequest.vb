' Bundles the connection, database type and provider for a database request. The full constructor
' rejects a null connection or a None type or provider at once. The parameterless one presets SQL
' Server with the Sql provider but leaves Connection as Nothing, and every property stays settable
' afterwards.
Imports System
Imports System.Data.Common
Imports Ixtelix.Data.Core

Public Class DbConnectionRequest
    Public Sub New()
        DbType = DataBaseType.MSSqlServer
        Provider = ProviderName.Sql
    End Sub

    Public Sub New(ByVal connection As DbConnection, ByVal dbType As DataBaseType, ByVal provider As ProviderName)
        If connection Is Nothing Then Throw New ArgumentNullException("connection")
        If dbType = DataBaseType.None Then Throw New ArgumentException(GlobalStrings.ErrDatabaseTypeMissing, "dbType")
        If provider = ProviderName.None Then Throw New ArgumentException(GlobalStrings.ErrDatabaseProviderMissing, "provider")

        Me.Connection = connection
        Me.DbType = dbType
        Me.Provider = provider
    End Sub

    Public Property Connection As DbConnection

    Public Property DbType As DataBaseType

    Public Property Provider As ProviderName

    ''' <summary>
    ''' Repeats the constructor's checks as InvalidOperationException, because the properties may
    ''' have been changed or left unset after construction.
    ''' </summary>
    Friend Sub Validate()
        If Connection Is Nothing Then Throw New InvalidOperationException(GlobalStrings.ErrDatabaseConnectionMissing)
        If DbType = DataBaseType.None Then Throw New InvalidOperationException(GlobalStrings.ErrDatabaseTypeMissing)
        If Provider = ProviderName.None Then Throw New InvalidOperationException(GlobalStrings.ErrDatabaseProviderMissing)
    End Sub

End Class
