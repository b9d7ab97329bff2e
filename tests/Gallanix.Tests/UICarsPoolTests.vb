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
        ' The report server reads its variables from its database; here the one for the driver.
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
