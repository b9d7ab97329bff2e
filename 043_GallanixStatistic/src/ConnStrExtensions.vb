Imports System.Runtime.CompilerServices
Imports Ixtelix.Windows
Imports Ixtelix.Windows.Controls
Imports Ixtelix.Windows.Tools
Imports Microsoft.Win32
Imports Ixtelix.Data
Imports Ixtelix.Data.Core

Public Module ConnStrExtensions
	
	Friend Const constAppRegKeyPath As String = "Software\IXTELIX\RecyclingStatistic"
	Friend Const constAppRegKeyPathGallanix As String = "Software\IXTELIX\Gallanix"

	Private Const constProviderValueName as String = "Provider"
	Private Const constConnStrValueName as String = "ConnectionString"

    '' registry values -------------------------------------------------------------
    Public Function GetConnStrFromRegistry() As String
        Dim result As String
		Using keyRecStat As RegistryKey = My.Computer.Registry.CurrentUser.OpenSubKey(constAppRegKeyPath)
			Dim keyGallanix As RegistryKey = My.Computer.Registry.CurrentUser.OpenSubKey(constAppRegKeyPathGallanix)
			Dim toReturnKey As String = ""
			Dim toReturnGallanix As String = ""
			' The Gallanix key is only read when this app's key exists.
			If keyRecStat IsNot Nothing Then
				toReturnKey = CStr(keyRecStat.GetValue(constConnStrValueName, ""))
				If keyGallanix IsNot Nothing Then
					' The main program stores the password encrypted; its own reader decrypts it.
					toReturnGallanix = Gallanix.Dal.ConnStrExtensions.GetConnStrFromRegistry()
					' The Gallanix value wins whenever it is set and differs; a missing one keeps
					' this app's value.
					If toReturnGallanix <> "" AndAlso Not String.Equals(toReturnKey, toReturnGallanix) Then
                        toReturnKey = toReturnGallanix
                    End If
				End If
			Else
				' Creates the missing key for later writes, and the result stays empty.
				My.Computer.Registry.CurrentUser.CreateSubKey(constAppRegKeyPath)
			End If
			result = toReturnKey
		End Using
        Return result
	End Function

	Public Sub SetConnStrToRegistry(ByVal connStr As String)
		Using key As RegistryKey = My.Computer.Registry.CurrentUser.CreateSubKey(constAppRegKeyPath, RegistryKeyPermissionCheck.Default)
			If key IsNot Nothing Then
				' Blank input removes the value, and a missing value does not throw.
				If String.IsNullOrWhiteSpace(connStr) Then 
                    key.DeleteValue(constConnStrValueName, False)
                Else
                    key.SetValue(constConnStrValueName, connStr)
                End If
            End If
        End Using
	End Sub
        
    Public Function GetProviderFromRegistry() As ProviderName
		Using key As RegistryKey = My.Computer.Registry.CurrentUser.OpenSubKey(constAppRegKeyPath)
			Dim result As ProviderName = ProviderName.None
			If key IsNot Nothing Then
				' Case is ignored; a missing value reads as Sql, and an unparsable one as
				' None.
				If [Enum].TryParse(Of ProviderName)(CStr(key.GetValue(constProviderValueName, ProviderName.Sql.ToString)), True, result) Then Return result
				Return ProviderName.None
			End If
			' A missing key gives None, not the Sql default.
			My.Computer.Registry.CurrentUser.CreateSubKey(constAppRegKeyPath)
			Return result
		End Using
    End Function
	
    Public Sub SetProviderToRegistry(ByVal provider As ProviderName)
		Using key As RegistryKey = My.Computer.Registry.CurrentUser.CreateSubKey(constAppRegKeyPath, RegistryKeyPermissionCheck.Default)
			If key IsNot Nothing Then
				' After the value is deleted, the next read returns Sql, not None.
				If provider = Core.ProviderName.None Then 
                    key.DeleteValue(constProviderValueName, False)
                Else 
                    key.SetValue(constProviderValueName, provider.ToString)
                End If
            End If
        End Using
    End Sub
End Module
