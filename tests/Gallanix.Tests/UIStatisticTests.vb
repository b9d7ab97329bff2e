Imports Api.Statistic
Imports Ixtelix.Data.Core
Imports UI.Statistic
Imports Xunit

Public Class UIStatisticTests

    <Fact>
    Public Sub DeviceEditor_StepsTimersWithinTheirBounds_AndSetsTheDeviceForThisPc()
        TestDb.CreateTables("tblRecStatisticDevice", "tblRecyclingStatistic")
        Dim app As New Api.Application()
        Assert.True(app.SetConnection(ProviderName.Odbc, TestDb.ConnStr, Nothing))
        Dim vm As New StatisticViewModel(app)
        Assert.True(vm.CreateNew())
        Dim dev As RecStatisticDevice = vm.RecStatisticDevice
        dev.DevName = "Sammelstelle"

        ' As the +/- buttons of RecStatisticDetailsControl pass the device's timer.
        dev.TimerPopUpEnd = StatisticViewModel.TimerMax - 1
        vm.IncreaseTimer(dev.TimerPopUpEnd)
        vm.IncreaseTimer(dev.TimerPopUpEnd)
        Assert.Equal(StatisticViewModel.TimerMax, dev.TimerPopUpEnd)
        ' From an empty timer, a decrease yields TimerMin and the following increase yields 1.
        dev.SmileyTimer = Nothing
        vm.DecreaseTimer(dev.SmileyTimer)
        Assert.Equal(StatisticViewModel.TimerMin, dev.SmileyTimer)
        vm.IncreaseTimer(dev.SmileyTimer)
        Assert.Equal(1, dev.SmileyTimer)

        ' UseOnThisPc ties the device to this computer. After saving, a fresh manager finds it by
        ' the current device, with its timer value stored.
        vm.UseOnThisPc()
        Assert.True(vm.Save())
        Dim found = New StatisticManager(Nothing).RecStatisticDevices.FindOnCurrentDevice()
        Assert.Equal(dev.Key, found.Key)
        Assert.Equal(StatisticViewModel.TimerMax, found.TimerPopUpEnd)
    End Sub

End Class
