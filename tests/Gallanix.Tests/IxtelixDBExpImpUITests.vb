Imports Xunit

Public Class IxtelixDBExpImpUITests

    ''' <summary>
    ''' The progress and import confirmation windows first load both style assemblies under the
    ''' names and version 9.0.0.0 that the loader asks for.
    ''' </summary>
    <Fact>
    Public Sub DialogStyles_ModernAndClassic_AreLoaded()
        Ixtelix.DBExpImp.UI.SharedStyleAssemblyLoader.EnsureLoaded()

        Dim loaded = AppDomain.CurrentDomain.GetAssemblies().Select(Function(a) a.GetName()).Where(Function(n) n.Version = New Version(9, 0, 0, 0)).Select(Function(n) n.Name)
        Assert.Contains("Ixtelix.Windows.Styles.Modern", loaded)
        Assert.Contains("Ixtelix.Windows.Styles.Classic", loaded)
    End Sub

End Class
