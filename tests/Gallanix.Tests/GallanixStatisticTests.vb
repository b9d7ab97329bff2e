Imports Gallanix.Statistic
Imports Xunit

Public Class GallanixStatisticTests

    <Fact>
    Public Sub ConnectionFromTheRegistry_TheMainProgramsKeyWins()
        Dim ownKey = "Software\IXTELIX\RecyclingStatistic", mainKey = "Software\IXTELIX\Gallanix"
        Dim mainBefore As Object = Microsoft.Win32.Registry.CurrentUser.CreateSubKey(mainKey).GetValue("ConnectionString")
        Try
            ConnStrExtensions.SetConnStrToRegistry("Server=kiosk")
            Microsoft.Win32.Registry.CurrentUser.CreateSubKey(mainKey).DeleteValue("ConnectionString", False)
            Assert.Equal("Server=kiosk", ConnStrExtensions.GetConnStrFromRegistry())
            Microsoft.Win32.Registry.CurrentUser.CreateSubKey(mainKey).SetValue("ConnectionString", "Server=main")
            Assert.Equal("Server=main", ConnStrExtensions.GetConnStrFromRegistry())
            ConnStrExtensions.SetConnStrToRegistry("Server=main")
            Assert.Equal("Server=main", ConnStrExtensions.GetConnStrFromRegistry())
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
