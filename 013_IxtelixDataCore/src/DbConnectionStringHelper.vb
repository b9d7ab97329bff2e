Option Explicit On
Option Strict On
Option Infer Off

Imports System.Data.Common
Imports Ixtelix.Data.Core.DbProviderExtensions

#Region "DbConnectionStringHelper.vb"
''' <summary>
''' Eine Hilfsklasse, die in Bezug auf das angegebene DB-Provider, einen DbConnectionStringBuilder sehr einfach zu benutzen.
''' </summary>
''' <remarks>Info unter: <see href="http://msdn.microsoft.com/de-de/library/ms254947%28v=vs.110%29.aspx">MSDN</see></remarks>
Public Class DbConnectionStringHelper

    ''' <summary>
    ''' Last raw value given to ConnectionString. The setter compares against this, not against the
    ''' builder, so keyword edits made later are not seen here.
    ''' </summary>
    Private _connectionSring As String

    ''' <summary>
    ''' Nothing when the provider is None, because CreateDbConnectionStringBuilder returns Nothing
    ''' for it. GetKeyValue and SetKeyValue then return "" and False.
    ''' </summary>
    Private ReadOnly _connectionStringBuilder As DbConnectionStringBuilder

    Private _Provider As ProviderName

#Region "New..."

    ''' <summary>
    ''' Neuer Instanz, für die verschiedene DbProvider und deren ConnectionString bearbeiten zu können.
    ''' </summary>
    ''' <param name="provider">Provider, für die der ConnectionString bearbeitet werden soll.</param>
    Sub New(ByVal provider As ProviderName)
        _Provider = provider
        _connectionStringBuilder = CreateDbConnectionStringBuilder(provider)
    End Sub

    ''' <summary>
    ''' Neuer Instanz, für die verschiedene DbProvider und deren ConnectionString bearbeiten zu können.
    ''' </summary>
    ''' <param name="provider">Provider, für die der ConnectionString bearbeitet werden soll.</param>
    ''' <param name="connectionString">Der übergebene ConnectionString.</param>
    Public Sub New(ByVal provider As ProviderName, connectionString As String)
        _Provider = provider
        _connectionStringBuilder = CreateDbConnectionStringBuilder(provider)
        ' Goes through the property setter so that blank input becomes Nothing before it reaches
        ' the builder.
        Me.ConnectionString = connectionString
    End Sub

#End Region

    ''' <summary>
    ''' Das für den DbConnectionStringBuilder verwendete Provider.
    ''' </summary>
    Public ReadOnly Property Provider As ProviderName
        Get
            Return _Provider
        End Get
    End Property

#Region "ConnectionString & DSN"

    ''' <summary>
    ''' Ruft den aktuellen ConnectionString ab oder legt ihn fest.
    ''' </summary>
    Public Property ConnectionString As String
        Get
            ' Returns the builder's rendering of its current keywords, including edits made
            ' through the other properties, not the raw string last assigned.
            If _connectionStringBuilder Is Nothing Then Return ""
            Return _connectionStringBuilder.ConnectionString
        End Get
        Set(value As String)
            ' Assigning the same text as last time is skipped. Keyword edits made since then, such
            ' as a new Password, survive a repeated assignment of the original string.
            If Not Object.Equals(_connectionSring, value) Then
                _connectionSring = value
                If _connectionStringBuilder Is Nothing Then Return
                ' Whitespace-only input clears the builder instead of being parsed.
                If String.IsNullOrWhiteSpace(_connectionSring) Then
                    _connectionStringBuilder.ConnectionString = Nothing
                Else
                    _connectionStringBuilder.ConnectionString = _connectionSring
                End If
            End If
        End Set
    End Property

    ''' <summary>
    ''' Name der DSN
    ''' </summary>
    Public Property DSN As String
        Get
            Return GetKeyValue("DSN")
        End Get
        Set(value As String)
            SetKeyValue("DSN", value)
        End Set
    End Property

#End Region

#Region "DbServer & Database"

    ''' <summary>
    ''' Ruft den Namen des DB-Servers oder legt ihn fest.
    ''' </summary>
    Public Property DbServer As String
        Get
            Dim servername As String
            ' Data Source is used only for Sql; every other provider uses Server.
            If Provider = ProviderName.Sql Then
                servername = GetKeyValue("Data Source")
            Else
                servername = GetKeyValue("Server")
            End If
            Return servername
        End Get
        Set(value As String)
            If Provider = ProviderName.Sql Then
                SetKeyValue("Data Source", value)
            Else
                SetKeyValue("Server", value)
            End If
        End Set
    End Property

    ''' <summary>
    ''' Ruft den Namen der Datenbank ab oder legt ihn fest.
    ''' </summary>
    Public Property Database As String
        Get
            Dim dbname As String
            ' Initial Catalog is used only for Sql; every other provider uses Database.
            If Provider = ProviderName.Sql Then
                dbname = GetKeyValue("Initial Catalog")
            Else
                dbname = GetKeyValue("Database")
            End If
            Return dbname
        End Get
        Set(value As String)
            If Provider = ProviderName.Sql Then
                SetKeyValue("Initial Catalog", value)
            Else
                SetKeyValue("Database", value)
            End If
        End Set
    End Property

#End Region

#Region "Credentials"

    ''' <summary>
    ''' Ruft die Einstellung 'Trusted Connection' ab oder legt sie fest.
    ''' </summary>
    Public Property IsTrusted As Boolean
        Get
            Dim trusted As Boolean
            If Provider = ProviderName.Sql Then
                ' The value comes back as the text of the stored object, so a Boolean True yields
                ' "True", and the case-insensitive compare matches it. Any other spelling, such as
                ' "SSPI", reads as False.
                trusted = String.Equals(GetKeyValue("Integrated Security"), "true", StringComparison.InvariantCultureIgnoreCase)
            Else
                ' Only Yes counts, in any case. For example, "true" reads as False for ODBC and
                ' OLE DB.
                trusted = String.Equals(GetKeyValue("Trusted_Connection"), "Yes", StringComparison.InvariantCultureIgnoreCase)
            End If
            Return trusted
        End Get
        Set(value As Boolean)
            If Provider = ProviderName.Sql Then
                ' False removes the keyword instead of writing a false value.
                If value Then SetKeyValue("Integrated Security", "true") Else SetKeyValue("Integrated Security", Nothing)
            Else
                If value Then SetKeyValue("Trusted_Connection", "Yes") Else SetKeyValue("Trusted_Connection", Nothing)
            End If
        End Set
    End Property

    ''' <summary>
    ''' Ermöglicht die Änderung des Benutzernamens und wird als Benutzer-ID oder UID bezeichnet.
    ''' </summary>
    Public Property UserName As String
        Get
            Dim userid As String
            ' The keyword spelling differs per provider: User ID for Sql, UID for OleDb, and Uid
            ' for every other provider.
            If Provider = ProviderName.Sql Then
                userid = GetKeyValue("User ID")
            ElseIf Provider = ProviderName.OleDb Then
                userid = GetKeyValue("UID")
            Else
                userid = GetKeyValue("Uid")
            End If
            Return userid
        End Get
        Set(value As String)
            If Provider = ProviderName.Sql Then
                SetKeyValue("User ID", value)
            ElseIf Provider = ProviderName.OleDb Then
                SetKeyValue("UID", value)
            Else
                SetKeyValue("Uid", value)
            End If
        End Set
    End Property

    ''' <summary>
    ''' Ermöglicht die Änderung des Kennworts und wird als Kennwort oder PWD bezeichnet.
    ''' </summary>
    Public Property Password As String
        Get
            Dim pwd As String
            ' The split matches UserName: Password, PWD, Pwd.
            If Provider = ProviderName.Sql Then
                pwd = GetKeyValue("Password")
            ElseIf Provider = ProviderName.OleDb Then
                pwd = GetKeyValue("PWD")
            Else
                pwd = GetKeyValue("Pwd")
            End If
            Return pwd
        End Get
        Set(value As String)
            If Provider = ProviderName.Sql Then
                SetKeyValue("Password", value)
            ElseIf Provider = ProviderName.OleDb Then
                SetKeyValue("PWD", value)
            Else
                SetKeyValue("Pwd", value)
            End If
        End Set
    End Property

#End Region

    ''' <summary>
    ''' Ruft einen Wert aus einem Schlüsselwert-Paar ab.
    ''' </summary>
    ''' <param name="keyword">Der Schlüssel (keyword) dessen zugehöriger Wert abgerufen werden soll.</param>
    ''' <returns>Der Wert, der dem KeyLit übergeben wurde, oder ein leerer Str., wenn der Angegebene KeyLit nicht existiert.</returns>
    Private Function GetKeyValue(keyword As String) As String
        ' A blank keyword yields Nothing. A missing builder, an empty connection string or an
        ' absent key all yield "".
        If String.IsNullOrWhiteSpace(keyword) Then Return Nothing
        If _connectionStringBuilder Is Nothing Then Return ""
        If String.IsNullOrWhiteSpace(_connectionStringBuilder.ConnectionString) Then Return ""

        Dim value As Object = Nothing
        ' Reading only after ContainsKey avoids the indexer's exception for an unknown keyword.
        If _connectionStringBuilder.ContainsKey(keyword) Then
            value = _connectionStringBuilder(keyword)
        End If

        If value Is Nothing Then
            Return ""
        Else
            Return value.ToString
        End If
    End Function

    ''' <summary>
    ''' Legt den Wert fest, der einem angegebenen Schlüsselwort zugeordnet ist.
    ''' </summary>
    ''' <param name="keyword">Der Schlüssel (keyword) dessen zugehöriger Wert festgelegt werden soll.</param>
    ''' <param name="value">Der Wert der dem übergeben KeyLit festgelegt werden sollen.</param>
    ''' <returns>Gibt 'True' zurück, wenn eine Wert gespeichert wurde, andernfalls 'False'.</returns>
    Private Function SetKeyValue(keyword As String, value As Object) As Boolean
        If String.IsNullOrWhiteSpace(keyword) Then Return False

        If _connectionStringBuilder Is Nothing Then
            Return False
        Else
            ' An existing keyword set to Nothing is removed, and any other value overwrites it. A
            ' keyword not yet present is added as given.
            If _connectionStringBuilder.ContainsKey(keyword) Then
                If value Is Nothing Then
                    _connectionStringBuilder.Remove(keyword)
                Else
                    _connectionStringBuilder(keyword) = value
                End If
            Else
                _connectionStringBuilder.Add(keyword, value)
            End If
        End If

        ' This is True even when nothing was changed. False comes only from a blank keyword or a
        ' missing builder.
        Return True
    End Function

End Class
#End Region
