Imports System.ComponentModel
Imports Api.Disposition
Imports Gallanix.Dal
Imports Ixtelix.Data.Core
Imports Ixtelix.Windows.Controls.Dashboard
Imports Xunit

Public Class ApiDispositionTests

    Private Shared tablesCreated As Boolean

    Public Sub New()
        If Not tablesCreated Then
            ' This is shared, so the tables are created once for this class.
            TestDb.CreateTables("tblDispoDoc", "tblDispoShort", "tblTodos", "tblDispoOrderTypes", "tblDispoOrderTypesDef",
                                "tblDispoGroups", "tblDispoGroupsDef", "tblDashboardParams")
            tablesCreated = True
        End If
        Dim ds = GallanixDataSet.GetInstance
        If ds.ConnectionString <> TestDb.ConnStr Then Assert.True(New DispositionManager(Nothing).SetConnection(ProviderName.Odbc, TestDb.ConnStr, Nothing))
        ' The data set is shared across test classes, so the company number is set back to 0
        ' before every test.
        ds.CompanyNr = 0
    End Sub

    ''' <summary>
    ''' Saved items read back as the dashboard reads a group's items (DispositionDashboardViewModel:
    ''' order type for short dispositions, vehicle for orders), with their start and end.
    ''' </summary>
    <Fact>
    Public Sub ShortDispoAndOrder_AreFoundForTheirGroupWithTheirTimes()
        Dim dm As New DispositionManager(Nothing)
        ' The short disposition and the order both use this order type; the order also gets a
        ' fresh vehicle key so that the filter below finds only it.
        Dim orderType As DispoOrderType = dm.DispoOrderTypes.AddNew()
        orderType.OrderTypeDesc = "Mulde stellen"
        Assert.True(orderType.Save(False))
        Dim start As New Date(2026, 3, 5, 8, 0, 0)
        Dim shortDispo As DispoShort = dm.DispoShorts.AddNew()
        shortDispo.DispoOrderTypeKey = orderType.Key
        shortDispo.PlaceName1 = "Muster AG"
        shortDispo.FromDate = start
        shortDispo.ToDate = start.AddHours(2)
        Assert.True(shortDispo.Save(False))
        Dim vehicleKey As Guid = Guid.NewGuid()
        Dim order As DispoDoc = dm.DispoDocs.AddNew()
        order.VehiclesKey = vehicleKey
        order.DispoOrderTypeKey = orderType.Key
        order.FromDate = start.AddDays(1)
        order.ToDate = start.AddDays(1).AddHours(3)
        Assert.True(order.Save(False))

        Dim fresh As New DispositionManager(Nothing)
        Dim shorts As New DispoShorts(fresh, True, Nothing)
        ' The filter uses the order type key, and the sort uses the stored place date and start
        ' time columns.
        shorts.Select($"[DispoOrderTypeKey] = '{orderType.Key}'", "[Placedate], [PlaceTimeFrom]")
        ' Read through ISchedulableEvent, the start and end come back as set, and DisplayText is
        ' the place name.
        Dim readShort As ISchedulableEvent = Assert.Single(shorts)
        Assert.Equal(start, readShort.FromDate)
        Assert.Equal(start.AddHours(2), readShort.ToDate)
        Assert.Equal("Muster AG", readShort.DisplayText)
        Dim docs As New DispoDocs(fresh, True, Nothing)
        ' The fresh vehicle key picks out only this order, sorted by its stored date and start
        ' time columns.
        docs.Select($"[VehiclesKey] = '{vehicleKey}'", "[WhichDateFrom], [WhichTimeFrom]")
        Dim readOrder As ISchedulableEvent = Assert.Single(docs)
        Assert.Equal(start.AddDays(1), readOrder.FromDate)
        Assert.Equal(start.AddDays(1).AddHours(3), readOrder.ToDate)
    End Sub

    ''' <summary>
    ''' Moving the start moves the end by as much (time and whole days); an end before the start
    ''' is refused on the end's column.
    ''' </summary>
    <Fact>
    Public Sub SchedulerItems_MovingTheStartKeepsTheLength_EndBeforeStartIsRefused()
        Dim dm As New DispositionManager(Nothing)
        Dim shortDispo As DispoShort = dm.DispoShorts.AddNew()
        shortDispo.FromDate = New Date(2026, 3, 3, 8, 0, 0)
        shortDispo.ToDate = New Date(2026, 3, 5, 10, 0, 0)
        shortDispo.FromDate = New Date(2026, 3, 10, 9, 0, 0)
        ' The short disposition lasts 2 days 2 hours (3 Mar 08:00 to 5 Mar 10:00), so moving the
        ' start to 10 Mar 09:00 puts the end at 12 Mar 11:00.
        Assert.Equal(New Date(2026, 3, 12, 11, 0, 0), shortDispo.ToDate)
        shortDispo.ToDate = New Date(2026, 3, 10, 8, 30, 0)
        Assert.False(shortDispo.Save(False))
        ' The end falls on the same day but earlier (08:30 before 09:00), and the error is on the
        ' end time column.
        Assert.Equal(DispositionStrings.MsgPlaceTimeToMustBeGreaterOrEqualPlaceTimeFrom, CType(shortDispo, IDataErrorInfo)("PlaceTimeTo"))

        Dim order As DispoDoc = dm.DispoDocs.AddNew()
        order.FromDate = New Date(2026, 3, 3, 8, 0, 0)
        order.ToDate = New Date(2026, 3, 3, 9, 30, 0)
        order.FromDate = New Date(2026, 3, 4, 13, 0, 0)
        ' The order lasts 1 h 30, so moving the start to 4 Mar 13:00 puts the end at 14:30.
        Assert.Equal(New Date(2026, 3, 4, 14, 30, 0), order.ToDate)
        order.ToDate = New Date(2026, 3, 2, 14, 30, 0)
        Assert.False(order.Save(False))
        ' Here the end's day is earlier than the start's, and the error is on the end date column.
        Assert.Equal(DispositionStrings.MsgDateToMustBeGreaterOrEqualDateFrom, CType(order, IDataErrorInfo)("WhichDateTo"))
    End Sub

    ''' <summary>
    ''' An entry without an end time (00:00) ends one hour after its start once the start moves.
    ''' </summary>
    <Fact>
    Public Sub SchedulerItems_MovingTheStartOfAnEntryWithoutEnd_EndsOneHourLater()
        Dim dm As New DispositionManager(Nothing)
        Dim order As DispoDoc = dm.DispoDocs.AddNew()
        order.WhichTimeFrom = New Date(2026, 3, 3, 8, 0, 0)
        order.WhichTimeTo = Nothing
        order.WhichTimeFrom = New Date(2026, 3, 3, 9, 0, 0)
        ' With no end set, moving the start from 08:00 to 09:00 sets the end to 10:00, one hour
        ' after the new start.
        Assert.Equal(New Date?(New Date(2026, 3, 3, 10, 0, 0)), order.WhichTimeTo)

        Dim shortDispo As DispoShort = dm.DispoShorts.AddNew()
        shortDispo.PlaceTimeFrom = New Date(2026, 3, 3, 8, 0, 0)
        shortDispo.PlaceTimeTo = Nothing
        shortDispo.PlaceTimeFrom = New Date(2026, 3, 3, 9, 0, 0)
        ' The short disposition's start and end times follow the same rule: 09:00 gives 10:00.
        Assert.Equal(New Date?(New Date(2026, 3, 3, 10, 0, 0)), shortDispo.PlaceTimeTo)

        Dim todo As Todo = dm.Todos.AddNew()
        todo.ValidFromTime = New Date(2026, 3, 3, 8, 0, 0)
        todo.ValidToTime = Nothing
        todo.ValidFromTime = New Date(2026, 3, 3, 9, 0, 0)
        ' A to-do's valid-from and valid-to times follow the same rule as well.
        Assert.Equal(New Date?(New Date(2026, 3, 3, 10, 0, 0)), todo.ValidToTime)
    End Sub

    ''' <summary>
    ''' A to-do without text is refused; saved with its text and times, it reads back with them,
    ''' not with the values its constructor sets (Todo.New: empty text, today).
    ''' </summary>
    <Fact>
    Public Sub Todo_IsSavedWithItsTextAndTimes_NoTextIsRefused()
        Dim dm As New DispositionManager(Nothing)
        Dim todo As Todo = dm.Todos.AddNew()
        todo.FromDate = New Date(2026, 4, 1, 14, 0, 0)
        todo.ToDate = New Date(2026, 4, 1, 15, 0, 0)
        todo.UsedForDispo = True
        Assert.False(todo.Save(False))
        Assert.NotNull(CType(todo, IDataErrorInfo)("TodoText"))
        todo.TodoText = "Kunde anrufen"
        Assert.True(todo.Save(False))

        ' FindItem in a new manager reads the stored to-do, and its DisplayText is the to-do text.
        Dim read As ISchedulableEvent = New DispositionManager(Nothing).Todos.FindItem("Key", todo.Key)
        Assert.Equal("Kunde anrufen", read.DisplayText)
        Assert.Equal(New Date(2026, 4, 1, 14, 0, 0), read.FromDate)
        Assert.Equal(New Date(2026, 4, 1, 15, 0, 0), read.ToDate)
    End Sub

    ''' <summary>
    ''' A group gets its colour definition on first use (stored with it); the colour and the
    ''' dashboard settings read back in a new manager. A reversed daily range is refused.
    ''' </summary>
    <Fact>
    Public Sub GroupColourAndDashboardSettings_AreSavedAndReadBack()
        Dim dm As New DispositionManager(Nothing)
        Dim group As DispoGroup = dm.DispoGroups.AddNew()
        group.Groupname = "Fahrzeuge"
        group.InternalGroupCode = DispoGroupType.Vehicles
        Assert.True(group.Save(False))
        ' UserDispoGroupDef is no longer new right after its first access, so it has been stored
        ' by then; the colour string is saved on it as given.
        Dim def As DispoGroupsDef = group.UserDispoGroupDef
        Assert.False(def.IsNew)
        def.GroupColor = "-16776961"
        Assert.True(def.Save(False))
        Dim param As DashboardParam = dm.DashboardParams.AddNew()
        param.RefreshRate = 30
        param.WeekStartsAt = 1
        param.DailySplittingRange = 4
        param.DayColor = "-256"
        param.InitialDailyRangeFrom = New Date(2026, 1, 1, 7, 0, 0)
        param.FinalDailyRangeTo = New Date(2026, 1, 1, 18, 0, 0)
        Assert.True(param.Save(False))

        Dim fresh As New DispositionManager(Nothing)
        Dim readGroup As DispoGroup = fresh.DispoGroups.FindItem("Key", group.Key)
        Assert.Equal("-16776961", readGroup.UserDispoGroupDef.GroupColor)
        ' The group has exactly one definition after reading back, so asking for it again did not
        ' add another.
        Assert.Single(readGroup.DispoGroupsDefs)
        Dim readParam As DashboardParam = fresh.DashboardParams.FindItem("Key", param.Key)
        Assert.Equal(30, readParam.RefreshRate)
        Assert.Equal(4, readParam.DailySplittingRange)
        Assert.Equal("-256", readParam.DayColor)
        ' Only the time of day of the range end is checked.
        Assert.Equal(New TimeSpan(18, 0, 0), readParam.FinalDailyRangeTo.TimeOfDay)
        readParam.FinalDailyRangeTo = New Date(2026, 1, 1, 6, 0, 0)
        ' An end of 06:00 lies before the start of 07:00, so the save is refused.
        Assert.False(readParam.Save(False))
    End Sub

End Class
