Imports System.IO
Imports System.Reflection
Imports Api.Licensing
Imports Xunit

Public Class ApiLicensingTests

    ''' <summary>
    ''' A LicensingManager whose program folder (where LicActive.txt and GALLANIX.lic are looked
    ''' for) is a new temporary folder instead of the test runner's.
    ''' </summary>
    Private Shared Function ManagerInFolder(ByRef folder As String) As LicensingManager
        folder = Path.Combine(Path.GetTempPath(), "lic" & Guid.NewGuid().ToString("N"))
        Directory.CreateDirectory(folder)
        Dim mgr As New LicensingManager(Nothing)
        GetType(LicensingManager).GetField("exePath", BindingFlags.Instance Or BindingFlags.NonPublic).SetValue(mgr, folder)
        Return mgr
    End Function

    <Fact>
    Public Sub CheckLicense_WhenActive_RefusesAMissingOrInvalidLicenceFile()
        Dim folder As String = Nothing
        Dim mgr = ManagerInFolder(folder)
        Assert.True(mgr.CheckLicense())

        File.WriteAllText(Path.Combine(folder, "LicActive.txt"), "")
        Assert.False(mgr.CheckLicense())

        File.WriteAllText(Path.Combine(folder, "GALLANIX.lic"), "3000;Gallanix;alle Module")
        Assert.False(mgr.CheckLicense())
        Assert.Null(mgr.LicReaderManager.License)
        Assert.Empty(mgr.LicReaderManager.ValidModules)
    End Sub

End Class
