Imports Api.Statistic
Imports Gallanix.Dal
Imports Ixtelix.Data.Core
Imports Xunit

Public Class ApiStatisticTests

    Private Shared tablesCreated As Boolean
    Private ReadOnly DS As GallanixDataSet = GallanixDataSet.GetInstance

    Public Sub New()
        If Not tablesCreated Then
            TestDb.CreateTables("tblRecStatisticDevice", "tblRecyclingStatistic", "tblAddresses", "tblContacts")
            tablesCreated = True
        End If
        ' Only when the shared dataset is not yet on the test database does a throwaway
        ' StatisticManager connect it; every later manager in these tests is created with Nothing
        ' and makes no SetConnection call of its own.
        If DS.ConnectionString <> TestDb.ConnStr Then Assert.True(New StatisticManager(Nothing).SetConnection(ProviderName.Odbc, TestDb.ConnStr, Nothing))
    End Sub

    <Fact>
    Public Sub FindOnCurrentDevice_FindsTheKioskOfThisMachine()
        ' Clears the kiosks left by other tests, so only the two rows created below can match this
        ' machine.
        TestDb.Execute("DELETE FROM [tblRecStatisticDevice]")
        Dim mgr As New StatisticManager(Nothing)
        Dim other As RecStatisticDevice = mgr.RecStatisticDevices.AddNew()
        other.DevName = "Werkhof"
        other.UsedOnDevice = "ANDERER-PC"
        Assert.True(other.Save(False))
        Dim mine As RecStatisticDevice = mgr.RecStatisticDevices.AddNew()
        mine.DevName = "Sammelstelle"
        ' Stored lower-cased, so the lookup has to match the machine name whatever case
        ' Environment.MachineName returns.
        mine.UsedOnDevice = Environment.MachineName.ToLowerInvariant()
        Assert.True(mine.Save(False))

        Assert.Equal(mine.Key, New StatisticManager(Nothing).RecStatisticDevices.FindOnCurrentDevice().Key)
        ' Once the row is moved to another machine name, no kiosk matches and FindOnCurrentDevice
        ' yields Nothing instead of falling back to the other kiosk.
        mine.UsedOnDevice = "ANDERER-PC-2"
        Assert.True(mine.Save(False))
        Assert.Null(New StatisticManager(Nothing).RecStatisticDevices.FindOnCurrentDevice())
    End Sub

    <Fact>
    Public Sub LoadedKiosk_KeepsItsStoredSettings_NotTheDefaultsOfANewOne()
        Dim dev As RecStatisticDevice = New StatisticManager(Nothing).RecStatisticDevices.AddNew()
        ' 9 and False are set so that a read-back showing them cannot come from new-item defaults;
        ' HasChanges staying False shows that loading did not mark the item as edited.
        dev.TimerPopUpEnd = 9
        dev.TwoStepScreen = False
        Assert.True(dev.Save(False))
        Dim read = New StatisticManager(Nothing).RecStatisticDevices.ItemByPk(dev.Key)
        Assert.Equal(9, read.TimerPopUpEnd.Value)
        Assert.False(read.TwoStepScreen)
        Assert.False(read.HasChanges)
    End Sub

    <Fact>
    Public Sub Rating_IsSavedForTheKiosk()
        Dim mgr As New StatisticManager(Nothing)
        Dim dev As RecStatisticDevice = mgr.RecStatisticDevices.AddNew()
        dev.DevName = "Kiosk"
        Assert.True(dev.Save(False))
        ' As the kiosk saves a rating (RecStatisticViewModel.Finished).
        Dim rating As RecyclingStatistic = dev.RecyclingStatistics.AddNew()
        rating.JournalDate = Date.Now
        rating.AdressKey = Guid.NewGuid()
        rating.Smiley = 2
        Assert.True(rating.Save(False))

        ' The kiosk was created in this test, so exactly one rating belongs to it.
        Dim read = New StatisticManager(Nothing).RecStatisticDevices.ItemByPk(dev.Key).RecyclingStatistics.Single()
        ' The rating was added through the kiosk's collection, which links it to the kiosk by
        ' RecStatisticDeviceKey.
        Assert.Equal(dev.Key, read.RecStatisticDeviceKey.Value)
        Assert.Equal(2, read.Smiley)
        Assert.Equal(rating.AdressKey, read.AdressKey)
    End Sub

    <Fact>
    Public Sub DefaultButtons_CarryTheNamesOfTheirAddresses()
        Dim app As New Api.Application()
        Assert.True(app.SetConnection(ProviderName.Odbc, TestDb.ConnStr, Nothing))
        Dim adrs As Api.Address.Addresses = app.AddressManager.Addresses
        Dim shortAdr As Api.Address.Address = adrs.AddNew()
        shortAdr.Name1 = "Gemeinde Au"
        Dim longAdr As Api.Address.Address = adrs.AddNew()
        longAdr.Name1 = "Einwohnergemeinde Oberwil"
        Assert.True(shortAdr.Save(False) AndAlso longAdr.Save(False))

        ' The kiosk is never saved; the button names are derived straight from the address keys.
        Dim dev As RecStatisticDevice = app.StatisticManager.RecStatisticDevices.AddNew()
        dev.DefCustBut1 = shortAdr.Key
        dev.DefCustBut2 = longAdr.Key
        Assert.Equal("Gemeinde Au", dev.DefCustBut1Name)
        ' The 25-character name is cut to its first 15 characters plus "...", while the
        ' 11-character one is kept whole.
        Assert.Equal("Einwohnergemein...", dev.DefCustBut2Name)
        dev.DefCustBut1 = Nothing
        ' Clearing the key gives an empty string, not Nothing.
        Assert.Equal("", dev.DefCustBut1Name)
        dev.DefCustBut11 = shortAdr.Key
        dev.DefCustBut12 = longAdr.Key
        ' Buttons 11 and 12 follow the same naming rule, so it also holds for two-digit button
        ' numbers.
        Assert.Equal({"Gemeinde Au", "Einwohnergemein..."}, {dev.DefCustBut11Name, dev.DefCustBut12Name})
    End Sub

End Class
