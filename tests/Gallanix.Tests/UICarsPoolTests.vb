Imports Api.CarsPool
Imports Ixtelix.Data.Core
Imports UI.CarsPool
Imports Xunit

Public Class UICarsPoolTests

    <Fact>
    Public Sub NewDriver_BecomesCurrent_AndTheReportVariable_CancelDropsIt()
        TestDb.CreateTables("tblDrivers", "tblDriverToDriverquali")
        Dim app As New Api.Application()
        Assert.True(app.SetConnection(ProviderName.Odbc, TestDb.ConnStr, Nothing))
        ' The program's start connects the report server to the same database; its variables
        ' come from there, here the one for the driver.
        RepSrvTestDb.NewManager()
        Assert.True(app.ReportServer.SetConnection(ProviderName.Odbc, TestDb.ConnStr, Nothing))
        app.ReportServer.Variables("@ActDriver") = Nothing
        Dim vm As New DriversViewModel(app)

        Assert.True(vm.CreateNew())
        Dim drv As Driver = vm.CurrentDriver
        Assert.True(drv.IsNew)
        Assert.Same(drv, vm.Current)
        Assert.Equal(drv.Key, app.ReportServer.Variables("@ActDriver"))

        Assert.True(vm.Cancel())
        Assert.DoesNotContain(drv, app.CarsPoolManager.Drivers)
    End Sub

End Class
