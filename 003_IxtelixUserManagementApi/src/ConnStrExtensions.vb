Imports Ixtelix.Data
Imports Ixtelix.Data.Core
Imports Microsoft.Win32

''' <summary>
''' Class with extension methods for connection strings
''' </summary>
Public Module ConnStrExtensions

    ''' <summary>
    ''' All values live under HKEY_CURRENT_USER, so each Windows user keeps separate connection
    ''' and provider settings.
    ''' </summary>
    Public Const constAppRegKeyPath As String = "Software\IXTELIX\UserManagement"
    Private Const constProviderValueName As String = "Provider"
    Private Const constConnStrValueName As String = "ConnectionString"

    Private Const constRepSrvProviderValueName As String = "RepSrvProvider"
    Private Const constRepSrvConnStrValueName As String = "RepSrvConnectionString"

    ''' <summary>
    ''' Returns the connection string from the windows registry
    ''' </summary>
    Public Function GetConnStrFromRegistry() As String

        ' A missing key and a missing value both yield an empty string. When the key is absent
        ' it is created, so later reads and writes find it.
        Using key As RegistryKey = Registry.CurrentUser.OpenSubKey(constAppRegKeyPath)
            Dim result As String = ""
            If key IsNot Nothing Then
                result = key.GetValue(constConnStrValueName, "")
            Else
                Registry.CurrentUser.CreateSubKey(constAppRegKeyPath)
            End If
            Return result
        End Using

    End Function

    ''' <summary>
    ''' Stores the connection string in the windows registry
    ''' </summary>
    ''' <param name="connStr"></param>
    Public Sub SetConnStrToRegistry(connStr As String)

        ' CreateSubKey also opens an existing key. A null, empty or whitespace-only string
        ' removes the stored value instead of writing it.
        Using key = Registry.CurrentUser.CreateSubKey(constAppRegKeyPath, RegistryKeyPermissionCheck.Default)
            If key IsNot Nothing Then
                If String.IsNullOrWhiteSpace(connStr) Then
                    key.DeleteValue(constConnStrValueName, False)
                Else
                    key.SetValue(constConnStrValueName, connStr)
                End If
            End If
        End Using

    End Sub

    ''' <summary>
    ''' Returns the selected provider from the windows registry
    ''' </summary>
    Public Function GetProviderFromRegistry() As ProviderName

        ' With no Provider value the text "Sql" is parsed, so Sql is the default.
        ' Parsing ignores case. Text that names no ProviderName member yields the enum's zero
        ' value. A missing key also yields the zero value.
        Using key As RegistryKey = Registry.CurrentUser.OpenSubKey(constAppRegKeyPath)
            Dim result As ProviderName = Nothing
            If key IsNot Nothing Then
                Return If([Enum].TryParse(Of ProviderName)(key.GetValue(constProviderValueName, ProviderName.Sql.ToString), True, result), result, Nothing)
            Else
                Registry.CurrentUser.CreateSubKey(constAppRegKeyPath)
            End If
            Return result
        End Using

    End Function

    ''' <summary>
    ''' Stores the selected provider in the windows registry
    ''' </summary>
    ''' <param name="provider"></param>
    Public Sub SetProviderToRegistry(provider As ProviderName)

        ' Passing the zero value removes the entry, so the next read returns SqlClient again.
        ' Any other member is stored by its name.
        Using key = Registry.CurrentUser.CreateSubKey(constAppRegKeyPath, RegistryKeyPermissionCheck.Default)
            If key IsNot Nothing Then
                If provider = Nothing Then
                    key.DeleteValue(constProviderValueName, False)
                Else
                    key.SetValue(constProviderValueName, provider.ToString)
                End If
            End If
        End Using

    End Sub

    ''' <summary>
    ''' Returns the connection string from the windows registry
    ''' </summary>
    Public Function GetRepSrvConnStrFromRegistry() As String

        ' Same rules as GetConnStrFromRegistry, applied to the RepSrvConnectionString value.
        Using key As RegistryKey = Registry.CurrentUser.OpenSubKey(constAppRegKeyPath)
            Dim result As String = ""
            If key IsNot Nothing Then
                result = key.GetValue(constRepSrvConnStrValueName, "")
            Else
                Registry.CurrentUser.CreateSubKey(constAppRegKeyPath)
            End If
            Return result
        End Using

    End Function

    ''' <summary>
    ''' Stores the connection string in the windows registry
    ''' </summary>
    ''' <param name="connStr"></param>
    Public Sub SetRepSrvConnStrToRegistry(connStr As String)

        ' A null, empty or whitespace-only string removes RepSrvConnectionString instead of
        ' writing it.
        Using key = Registry.CurrentUser.CreateSubKey(constAppRegKeyPath, RegistryKeyPermissionCheck.Default)
            If key IsNot Nothing Then
                If String.IsNullOrWhiteSpace(connStr) Then
                    key.DeleteValue(constRepSrvConnStrValueName, False)
                Else
                    key.SetValue(constRepSrvConnStrValueName, connStr)
                End If
            End If
        End Using

    End Sub

    ''' <summary>
    ''' Returns the selected provider from the windows registry
    ''' </summary>
    Public Function GetRepSrvProviderFromRegistry() As ProviderName

        ' Same defaults as GetProviderFromRegistry, read from RepSrvProvider: Sql when
        ' the value is absent, the zero value when the key is absent or the text does not
        ' parse.
        Using key As RegistryKey = Registry.CurrentUser.OpenSubKey(constAppRegKeyPath)
            Dim result As ProviderName = Nothing
            If key IsNot Nothing Then
                Return If([Enum].TryParse(Of ProviderName)(key.GetValue(constRepSrvProviderValueName, ProviderName.Sql.ToString), True, result), result, Nothing)
            Else
                Registry.CurrentUser.CreateSubKey(constAppRegKeyPath)
            End If
            Return result
        End Using

    End Function

    ''' <summary>
    ''' Stores the selected provider in the windows registry
    ''' </summary>
    ''' <param name="provider"></param>
    Public Sub SetRepSrvProviderToRegistry(provider As ProviderName)

        ' The zero value removes RepSrvProvider, so the next read falls back to SqlClient.
        Using key = Registry.CurrentUser.CreateSubKey(constAppRegKeyPath, RegistryKeyPermissionCheck.Default)
            If key IsNot Nothing Then
                If provider = Nothing Then
                    key.DeleteValue(constRepSrvProviderValueName, False)
                Else
                    key.SetValue(constRepSrvProviderValueName, provider.ToString)
                End If
            End If
        End Using

    End Sub

End Module
