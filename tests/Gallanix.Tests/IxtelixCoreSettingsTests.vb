Imports System.IO
Imports Ixtelix.Core.Settings
Imports Xunit

Public Class IxtelixCoreSettingsTests

    Public Class TestSettings
        Public Property Zoom As Double = 1
    End Class

    <Fact>
    Public Sub SettingsManager_SavesAndReloads()
        Dim dir As String = Path.Combine(Path.GetTempPath(), "gx_set_" & Guid.NewGuid().ToString("N"))
        ' Both managers use the same file name and folder, so the second reads what the first
        ' saved.
        Dim first As New SettingsManager(Of TestSettings)("Test.settings.json", dir)
        first.Current.Zoom = 1.5
        ' Save writes Current to the file; without it the second manager would see the default 1.
        first.Save()

        Dim second As New SettingsManager(Of TestSettings)("Test.settings.json", dir)
        Assert.Equal(1.5, second.Current.Zoom)

        ' A damaged file gives the defaults instead of an error.
        File.WriteAllText(second.SettingsFilePath, "{ kaputt")
        ' 1.0 is the initial value of Zoom, so nothing of the damaged file was applied.
        Assert.Equal(1.0, New SettingsManager(Of TestSettings)("Test.settings.json", dir).Current.Zoom)
        Directory.Delete(dir, True)
    End Sub

End Class
