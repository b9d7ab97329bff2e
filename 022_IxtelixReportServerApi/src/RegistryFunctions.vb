Imports Microsoft.Win32

''' <summary>
''' The report path and the style template of the report server, kept per user in the registry
''' (HKEY_CURRENT_USER\Software\Ixtelix\ReportServer).
''' </summary>
Friend Module RegistryFunctions

    Private Const KeyPath As String = "Software\Ixtelix\ReportServer"

    Friend Function GetReportPathFromRegistry() As String
        Using key = Registry.CurrentUser.OpenSubKey(KeyPath)
            ' Returns Nothing when the key does not exist or the value is not a string.
            Return If(key Is Nothing, Nothing, TryCast(key.GetValue("ReportPath"), String))
        End Using
    End Function

    Friend Sub SetReportPathToRegistry(value As String)
        Using key = Registry.CurrentUser.CreateSubKey(KeyPath)
            ' CreateSubKey opens the key, or creates it if missing. A Nothing path is stored as an
            ' empty string.
            key.SetValue("ReportPath", If(value, ""))
        End Using
    End Sub

    Friend Function GetTemplateNrFromRegistry() As Integer
        Using key = Registry.CurrentUser.OpenSubKey(KeyPath)
            ' Returns 0 when the key or the value is missing. CInt converts a stored string, and a
            ' non-numeric one throws.
            Return If(key Is Nothing, 0, CInt(key.GetValue("TemplateNr", 0)))
        End Using
    End Function

    Friend Sub SetTemplateNrToRegistry(value As Integer)
        Using key = Registry.CurrentUser.CreateSubKey(KeyPath)
            ' An Integer value is written as a registry DWORD.
            key.SetValue("TemplateNr", value)
        End Using
    End Sub

End Module
