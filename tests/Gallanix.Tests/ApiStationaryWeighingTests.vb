Imports Api.StationaryWeighing
Imports Ixtelix.Data.Core
Imports Xunit

Public Class ApiStationaryWeighingTests

    ''' <summary>
    ''' Shared so the two tables are created once for all tests, as xUnit makes a new instance per
    ''' test; rows saved by earlier tests stay in them.
    ''' </summary>
    Private Shared tablesCreated As Boolean
    Private ReadOnly App As New Api.Application()

    Public Sub New()
        If Not tablesCreated Then
            TestDb.CreateTables("tblWeighingDevice", "tblWeighingData")
            tablesCreated = True
        End If
        Assert.True(App.SetConnection(ProviderName.Odbc, TestDb.ConnStr, Nothing))
    End Sub

    Private Function NewScale() As WeighingDevice
        Dim scale As WeighingDevice = App.StationaryWeighingManager.WeighingDevices.AddNew()
        scale.DeviceName = "Brückenwaage"
        ' The Error text is passed as the assertion message, so a failed save shows its reason.
        Assert.True(scale.Save(False), scale.Error)
        Return scale
    End Function

    <Fact>
    Public Sub ClosingAWeighing_MovesItFromTheOpenToTheFinishedOnes()
        Dim mgr = App.StationaryWeighingManager
        ' Created through the scale's own collection, the weighing carries that scale's key, which
        ' the last assertion compares with the finished record.
        Dim wd As WeighingData = NewScale().WeighingDatas.AddNew()
        wd.GrossWeight1 = 15600
        Assert.True(wd.Save(False), wd.Error)
        Assert.Contains(mgr.OpenWeighingDatas, Function(w) w.Key = wd.Key)
        Assert.DoesNotContain(mgr.FinishedWeighingDatas, Function(w) w.Key = wd.Key)

        ' As the floor scale closes the second weighing.
        wd.Closed = True
        Assert.True(wd.Save(False), wd.Error)
        Assert.DoesNotContain(mgr.OpenWeighingDatas, Function(w) w.Key = wd.Key)
        Assert.Equal(wd.WeighingDevice.Key, mgr.FinishedWeighingDatas.Single(Function(w) w.Key = wd.Key).WeighingDeviceKey)
    End Sub

    ''' <summary>
    ''' The floor scale keeps its scale's DeviceID in the registry and finds the scale by it at
    ''' start (CashDeviceHelper.InitWeighingDevice).
    ''' </summary>
    <Fact>
    Public Sub Find_WithTheStoredDeviceID_FindsThatScale()
        Dim scale = NewScale()
        scale.DeviceID = "W-08"
        Assert.True(scale.Save(False), scale.Error)

        ' A separate Application does the lookup, so the scale has to be found by the DeviceID
        ' that was saved, not in the instance that saved it.
        Assert.Equal(scale.Key, New Api.Application().StationaryWeighingManager.WeighingDevices.Find("W-08").Key)
    End Sub

    <Fact>
    Public Sub GetNextWeightID_TakesTheFirstFreeNumber()
        Dim scale = NewScale()
        ' IDs 1, 2 and 4 leave a gap, so the expected 3 is the lowest free number rather than the
        ' highest plus one, which would be 5.
        For Each id In {"1", "2", "4"}
            Dim wd As WeighingData = App.StationaryWeighingManager.WeighingDatas.AddNew()
            wd.WeighingDeviceKey = scale.Key
            wd.WeightID1 = id
            Assert.True(wd.Save(False), wd.Error)
        Next
        Assert.Equal(3, App.StationaryWeighingManager.WeighingDatas.AddNew().GetNextWeightID())
    End Sub

End Class
