Imports Api.Balance
Imports Gallanix.Dal
Imports Ixtelix.Data.Core
Imports Xunit

Public Class ApiBalanceTests

    ''' <summary>
    ''' The data set is one shared instance for the whole run, so the constructor switches its
    ''' connection only while it still points somewhere other than the test database.
    ''' </summary>
    Private ReadOnly DS As GallanixDataSet = GallanixDataSet.GetInstance

    Public Sub New()
        ' xUnit builds a new instance for each test, so this runs before every test here.
        ' Assertions such as Single() and the averages count every weighing in the table, so they
        ' need it to hold only the rows the test itself adds.
        TestDb.CreateTables("tblWasteData", "tblWasteType")
        ' SetConnection is reached through a manager built only for this call, and the assertion
        ' stops the test when the connection cannot be set.
        If DS.ConnectionString <> TestDb.ConnStr Then Assert.True(New BalanceManager(Nothing).SetConnection(ProviderName.Odbc, TestDb.ConnStr, Nothing))
        DS.DbdfFilePath = TestDb.SchemaFilePath
    End Sub

    ''' <summary>
    ''' Splits the full object number by position: "G1200345" gives waste type "G", area "12" and
    ''' object number "00345", so the number needs at least three characters or Substring throws.
    ''' The time is the day plus 10 hours, avr marks a regular weighing, and the weighing is saved
    ''' at once.
    ''' </summary>
    Private Shared Function NewWeighing(mgr As BalanceManager, objectNbrFull As String, day As Date, netWeight As Single, Optional avr As Boolean = True) As WasteData
        Dim wd As WasteData = mgr.WasteDatas.AddNew()
        wd.WasteTypeKey = objectNbrFull.Substring(0, 1)
        wd.AreaCode = objectNbrFull.Substring(1, 2)
        wd.ObjectNbr = objectNbrFull.Substring(3)
        wd.ObjectNbrFull = objectNbrFull
        wd.Date = day
        wd.Time = day.AddHours(10)
        wd.NetWheightRnd = netWeight
        wd.AVRStatus = avr
        Assert.True(wd.Save(False))
        Return wd
    End Function

    <Fact>
    Public Sub SoftDelete_MovesTheWeighingToTheDeletedList()
        Dim mgr As New BalanceManager(Nothing)
        Dim wd = NewWeighing(mgr, "G1200345", #5/6/2024#, 120)
        Assert.Empty(mgr.WasteDatasDeleted)

        ' As the delete window does it: flag, stamp, remark, save.
        wd.ChangeNotice = "Fehlwägung"
        wd.DelDate = Date.Now
        wd.Deleted = True
        Assert.True(wd.Save(False))

        ' A second manager reads from the database, so the check sees what the save stored and not
        ' the first manager's objects.
        Dim deleted = New BalanceManager(Nothing).WasteDatasDeleted.Single()
        Assert.Equal(wd.Key, deleted.Key)
        Assert.Equal("Fehlwägung", deleted.ChangeNotice)
        ' Only the time of day comes back: the 10:00 set by NewWeighing sits on the base date
        ' 1899-12-30, not on 6 May.
        Assert.Equal(New Date(1899, 12, 30, 10, 0, 0), deleted.Time)
    End Sub

    <Fact>
    Public Sub BulkDelete_RemovesOnlyTheWasteTypeAreaAndDaysChosen()
        Dim mgr As New BalanceManager(Nothing)
        NewWeighing(mgr, "G1200345", #5/6/2024#, 120)
        NewWeighing(mgr, "G1200346", #5/7/2024#, 130)
        ' These two differ from the filter only in area (13) and in day (8 May), so they must
        ' survive the delete.
        Dim otherArea = NewWeighing(mgr, "G1300345", #5/6/2024#, 140)
        Dim otherDay = NewWeighing(mgr, "G1200345", #5/8/2024#, 150)

        ' The bulk delete window's filter, with the dates in a form MariaDB reads.
        Dim wasteLst = New WasteDatas(mgr, True)
        ' The upper bound is exclusive, so 6 and 7 May match and 8 May does not; with type G and
        ' area 12 that leaves the two weighings added first.
        wasteLst.Select("([WasteTypeKey] = 'G') AND ([AreaCode] = '12') AND ([Date] >= '2024-05-06T00:00:00') AND ([Date] < '2024-05-08T00:00:00')", "[Date] DESC, [Time] DESC")
        Assert.Equal(2, wasteLst.Count)
        Assert.True(wasteLst.DeleteAll())

        ' Both sides are sorted by key because the order of the remaining rows is not part of the
        ' check.
        Dim left = New BalanceManager(Nothing).WasteDatas.Select(Function(wd) wd.Key).OrderBy(Function(k) k).ToList()
        Assert.Equal({otherArea.Key, otherDay.Key}.OrderBy(Function(k) k).ToList(), left)
    End Sub

    <Fact>
    Public Sub AverageWeight_CountsOnlyRegularWeighingsNotDeleted()
        Dim mgr As New BalanceManager(Nothing)
        NewWeighing(mgr, "G1200345", #5/6/2024#, 100)
        NewWeighing(mgr, "G1200345", #5/7/2024#, 200)
        NewWeighing(mgr, "G1200345", #5/8/2024#, 999, avr:=False)
        Dim deleted = NewWeighing(mgr, "G1200345", #5/9/2024#, 999)
        deleted.Deleted = True
        Assert.True(deleted.Save(False))
        NewWeighing(mgr, "P1200777", #5/6/2024#, 40)

        ' Object 00345 has 100, 200, a 999 that is not regular and a 999 that is deleted. Only the
        ' first two count, so the average is (100 + 200) / 2 = 150. An unknown object gives 0 and
        ' does not fail.
        Assert.Equal(150.0F, mgr.GetAverageWeightByObjectNbr("00345"))
        Assert.Equal(0.0F, mgr.GetAverageWeightByObjectNbr("99999"))
        Assert.Equal(40.0F, mgr.GetAverageWeightByWasteType("P"))
        ' Area 12 takes in both waste types: (100 + 200 + 40) / 3 ≈ 113.333. Both sides are
        ' rounded to three places so Single rounding cannot fail the check.
        Assert.Equal(Math.Round((100 + 200 + 40) / 3.0F, 3), Math.Round(mgr.GetAverageWeightByArea("12"), 3))
    End Sub

    <Fact>
    Public Sub GetWasteDatas_HoldsWholeDaysFromTo()
        Dim mgr As New BalanceManager(Nothing)
        NewWeighing(mgr, "G1200345", #5/5/2024#, 1)
        Dim first = NewWeighing(mgr, "G1200345", #5/6/2024#, 2)
        Dim last = NewWeighing(mgr, "G1200345", #5/7/2024#, 3)
        NewWeighing(mgr, "G1200345", #5/8/2024#, 4)

        ' The end of 7 May 06:00 still takes in that day's weighing at 10:00, so the range covers
        ' whole days. 5 and 8 May are left out, and the keys come back in date order.
        Dim keys = mgr.GetWasteDatas(#5/6/2024#, #5/7/2024 6:00:00 AM#).Select(Function(wd) wd.Key).ToList()
        Assert.Equal({first.Key, last.Key}, keys)
    End Sub

End Class
