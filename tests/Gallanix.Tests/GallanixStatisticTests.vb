Imports Gallanix.Statistic
Imports Xunit

Public Class GallanixStatisticTests

    <Fact>
    Public Sub ConnectionFromTheRegistry_TheMainProgramsKeyWins()
        Dim ownKey = "Software\IXTELIX\RecyclingStatistic", mainKey = "Software\IXTELIX\Gallanix"
        ' The main program's current value is saved here and put back in Finally, as the test
        ' overwrites it.
        Dim mainBefore As Object = Microsoft.Win32.Registry.CurrentUser.CreateSubKey(mainKey).GetValue("ConnectionString")
        Try
            ConnStrExtensions.SetConnStrToRegistry("Server=kiosk")
            ' With the main program's value removed, only this program's own key is left, so its
            ' value is read back.
            Microsoft.Win32.Registry.CurrentUser.CreateSubKey(mainKey).DeleteValue("ConnectionString", False)
            Assert.Equal("Server=kiosk", ConnStrExtensions.GetConnStrFromRegistry())
            Gallanix.Dal.ConnStrExtensions.SetProviderToRegistry(Ixtelix.Data.Core.ProviderName.Odbc)
            Gallanix.Dal.ConnStrExtensions.SetConnStrToRegistry("Server=main;Uid=u;Pwd=secret")
            ' Once the main program's key holds a string, it wins over the own key's Server=kiosk.
            Dim mainConnStr As String = ConnStrExtensions.GetConnStrFromRegistry()
            ' Lower-cased before the check, so the password's key name may come back in any
            ' casing.
            Assert.Contains("pwd=secret", mainConnStr.ToLowerInvariant())
            ConnStrExtensions.SetConnStrToRegistry(mainConnStr)
            Assert.Equal(mainConnStr, ConnStrExtensions.GetConnStrFromRegistry())
        Finally
            Microsoft.Win32.Registry.CurrentUser.DeleteSubKeyTree(ownKey, False)
            If mainBefore Is Nothing Then
                Microsoft.Win32.Registry.CurrentUser.CreateSubKey(mainKey).DeleteValue("ConnectionString", False)
            Else
                Microsoft.Win32.Registry.CurrentUser.CreateSubKey(mainKey).SetValue("ConnectionString", mainBefore)
            End If
        End Try
    End Sub

End Class
