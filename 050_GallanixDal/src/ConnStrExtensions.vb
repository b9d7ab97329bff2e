' Keeps the database connection settings in the current user's registry under one key: a provider
' name and a connection string for the main database, and a separate pair for the report server.
' Each provider is read lazily on first access of its property and cached in a module field, and
' its setter updates the cache and the registry together. Connection strings go through
' WithEncryptedPass on write and WithDecryptedPass on read, using the matching provider in effect
' at that call. Readers create the key when it is absent and then return an empty string or the
' zero provider.
Imports System.Data.SqlClient
Imports Ixtelix.Data
Imports Ixtelix.Data.Core
Imports Microsoft.Win32

Public Module ConnStrExtensions

    ''' <summary>
    ''' Shared by both connection pairs; because it lives under HKEY_CURRENT_USER, each Windows user
    ''' keeps separate settings.
    ''' </summary>
    Friend Const constAppRegKeyPath As String = "Software\IXTELIX\Gallanix"

    Private Const constProviderValueName As String = "Provider"
    Private Const constConnStrValueName As String = "ConnectionString"
    Private Const constRepSrvProviderValueName As String = "RepSrvProvider"
    Private Const constRepSrvConnStrValueName As String = "RepSrvConnectionString"

    ''' <summary>
    ''' Nothing on an enum is its zero value, which marks the cache as not loaded, so a stored
    ''' provider whose value is zero is re-read from the registry on every access.
    ''' </summary>
    Private _gallanixProvider As ProviderName = Nothing
    Public ReadOnly Property GallanixProvider() As ProviderName
        Get
            If _gallanixProvider = Nothing Then
                ' SetProviderToRegistry sets this value together with the registry.
                _gallanixProvider = GetProviderFromRegistry()
            End If
            Return _gallanixProvider
        End Get
    End Property

    Public Function GetConnStrFromRegistry() As String
        ' OpenSubKey without a writable flag opens read-only and returns Nothing when the key does
        ' not exist.
        Using regkey As RegistryKey = My.Computer.Registry.CurrentUser.OpenSubKey(constAppRegKeyPath)
            Dim connStr As String = ""
            If regkey IsNot Nothing Then
                ' A missing value yields the empty default rather than Nothing.
                connStr = CType(regkey.GetValue(constConnStrValueName, ""), String)
            Else
                ' Creates the key for later writes; connStr stays empty.
                My.Computer.Registry.CurrentUser.CreateSubKey(constAppRegKeyPath)
            End If
            ' Reading GallanixProvider here may itself trigger the provider's first registry read.
            Return connStr.WithDecryptedPass(GallanixProvider)
        End Using
    End Function

    Public Sub SetConnStrToRegistry(ByVal connStr As String)
        ' CreateSubKey opens an existing key for writing or creates it.
        Using reKey As RegistryKey = My.Computer.Registry.CurrentUser.CreateSubKey(constAppRegKeyPath, RegistryKeyPermissionCheck.Default)
            If reKey IsNot Nothing Then
                ' Blank or Nothing removes the value; passing False makes deleting an absent value
                ' a no-op.
                If String.IsNullOrWhiteSpace(connStr) Then
                    reKey.DeleteValue(constConnStrValueName, False)
                Else
                    reKey.SetValue(constConnStrValueName, connStr.WithEncryptedPass(GallanixProvider))
                End If
            End If
        End Using
    End Sub

    Private Function GetProviderFromRegistry() As ProviderName
        Using regkey As RegistryKey = My.Computer.Registry.CurrentUser.OpenSubKey(constAppRegKeyPath)
            Dim newProvider As ProviderName = Nothing
            If regkey IsNot Nothing Then
                ' A missing Provider value defaults to the text of ProviderName.Sql, and the parse
                ' ignores case, so "sql" is accepted.
                Dim dval As String = CType(regkey.GetValue(constProviderValueName, ProviderName.Sql.ToString), String)
                If System.Enum.TryParse(dval, True, newProvider) Then
                    Return newProvider
                Else
                    ' An unparsable name yields the zero value, which GallanixProvider treats as not
                    ' loaded.
                    Return Nothing
                End If
            Else
                My.Computer.Registry.CurrentUser.CreateSubKey(constAppRegKeyPath)
                ' newProvider is still the zero value here.
                Return newProvider
            End If
        End Using
    End Function

    Public Sub SetProviderToRegistry(ByVal provider As ProviderName)
        ' The cache is set before the write, so the property returns the new value even if the
        ' registry write fails.
        _gallanixProvider = provider
        Using reKey As RegistryKey = My.Computer.Registry.CurrentUser.CreateSubKey(constAppRegKeyPath, RegistryKeyPermissionCheck.Default)
            If reKey IsNot Nothing Then
                ' Passing the zero value deletes the stored name; the next property access then
                ' re-reads and falls back to the Sql default.
                If provider = Nothing Then
                    reKey.DeleteValue(constProviderValueName, False)
                Else
                    reKey.SetValue(constProviderValueName, provider.ToString)
                End If
            End If
        End Using
    End Sub

    Private _reportSrvProvider As ProviderName = Nothing
    Public ReadOnly Property ReportSrvProvider() As ProviderName
        Get
            ' Same caching rule as GallanixProvider, kept separately for the report connection.
            If _reportSrvProvider = Nothing Then
                ' Reads RepSrvProvider, not the main Provider value.
                _reportSrvProvider = GetRepSrvProviderFromRegistry()
            End If
            Return _reportSrvProvider
        End Get
    End Property

    Public Function GetRepSrvConnStrFromRegistry() As String
        Using regkey As RegistryKey = My.Computer.Registry.CurrentUser.OpenSubKey(constAppRegKeyPath)
            Dim connStr As String = ""
            If regkey IsNot Nothing Then
                connStr = CType(regkey.GetValue(constRepSrvConnStrValueName, ""), String)
            Else
                My.Computer.Registry.CurrentUser.CreateSubKey(constAppRegKeyPath)
            End If
            ' Decrypts with the report provider, not GallanixProvider.
            Return connStr.WithDecryptedPass(ReportSrvProvider)
        End Using
    End Function

    Public Sub SetRepSrvConnStrToRegistry(ByVal connStr As String)
        Using reKey As RegistryKey = My.Computer.Registry.CurrentUser.CreateSubKey(constAppRegKeyPath, RegistryKeyPermissionCheck.Default)
            If reKey IsNot Nothing Then
                If String.IsNullOrWhiteSpace(connStr) Then
                    reKey.DeleteValue(constRepSrvConnStrValueName, False)
                Else
                    ' Encrypts with the report provider, so a report string is read back with the
                    ' same provider it was written with only if ReportSrvProvider has not changed
                    ' meanwhile.
                    reKey.SetValue(constRepSrvConnStrValueName, connStr.WithEncryptedPass(ReportSrvProvider))
                End If
            End If
        End Using
    End Sub

    Private Function GetRepSrvProviderFromRegistry() As ProviderName
        Using regkey As RegistryKey = My.Computer.Registry.CurrentUser.OpenSubKey(constAppRegKeyPath)
            Dim newProvider As ProviderName = Nothing
            If regkey IsNot Nothing Then
                ' Like the main provider, a missing report provider defaults to Sql.
                Dim dval As String = CType(regkey.GetValue(constRepSrvProviderValueName, ProviderName.Sql.ToString), String)
                If System.Enum.TryParse(dval, True, newProvider) Then
                    Return newProvider
                Else
                    Return Nothing
                End If
            Else
                My.Computer.Registry.CurrentUser.CreateSubKey(constAppRegKeyPath)
                Return newProvider
            End If
        End Using
    End Function

    Public Sub SetRepSrvProviderToRegistry(ByVal provider As ProviderName)
        ' Updates the cache first, as SetProviderToRegistry does.
        _reportSrvProvider = provider
        Using reKey As RegistryKey = My.Computer.Registry.CurrentUser.CreateSubKey(constAppRegKeyPath, RegistryKeyPermissionCheck.Default)
            If reKey IsNot Nothing Then
                If provider = Nothing Then
                    reKey.DeleteValue(constRepSrvProviderValueName, False)
                Else
                    reKey.SetValue(constRepSrvProviderValueName, provider.ToString)
                End If
            End If
        End Using
    End Sub

End Module
