' Backs a disposition dashboard: it holds the visible date range, time period, grid layout and
' selection, and builds the list of dispo docs, short dispos and to-do notes that the view shows.
' Every setter reports through one OnPropertyChanged, which also does the side work: saving layout
' to My.Settings, switching to a custom period when the range is edited directly, and rebuilding
' subcategories and events when the group or subcategory changes. Navigation code sets
' _timePeriodChanging around its range edits so those edits don't count as custom. The first
' DashboardParam supplies week start, subdivisions and refresh rate, and a thread-pool timer asks
' the UI dispatcher to re-raise the event list.
Imports System.ComponentModel
Imports Api
Imports Api.CarsPool
Imports Api.Disposition
Imports Ixtelix.Data
Imports Ixtelix.Data.Windows.Tools
Imports Ixtelix.UserManagement.Api
Imports Ixtelix.Windows.Controls.Dashboard
Imports Ixtelix.Core
Imports System.Windows.Input
Imports Ixtelix.Windows.Tools
Imports UI.Common
Imports Ixtelix.Windows.Controls
Imports System.Threading
Imports System.Windows
Imports System.Windows.Data

Public Class DispositionDashboardViewModel
    Implements INotifyPropertyChanged
    ''' <summary>
    ''' Set once by the constructor and never replaced, so every later read of DispositionManager
    ''' goes through this same application object.
    ''' </summary>
    Private _app As Api.Application
    Public ReadOnly Property App As Api.Application
        Get
            Return _app
        End Get
    End Property
    Public ReadOnly Property DispositionManager As DispositionManager
        Get
            ' Read through _app on each access rather than cached, so this returns whatever
            ' manager the application holds at that moment.
            Return _app.DispositionManager
        End Get
    End Property
    Private Const DEFAULT_TODOS_FILTER As String = "[UsedForDispo] = 1"
    ''' <summary>
    ''' The order of steps matters: saved layout and group come first, then dashboard settings, then
    ''' the date range, which depends on the period and week start, then the per-period grid
    ''' settings, then SelectedTime, which depends on UseDayTimeUnit, and the timer starts last.
    ''' </summary>
    Public Sub New(ByVal app As Api.Application)
        If app Is Nothing Then Throw New ArgumentNullException(NameOf(app))
        _app = app
        ' Going through the property, not the field, makes OnPropertyChanged write the same value
        ' back to My.Settings and save it, which is harmless but means settings are saved during
        ' construction.
        ShowRestrictedRangeInDay = My.Settings.LastShowRestrictedRangeInDay
        ' A stored width or height of 0 or less counts as never saved, so the field defaults of
        ' 180 and 50 stay in place.
        If My.Settings.LastColumnWidth > 0 Then
            ColumnWidth = My.Settings.LastColumnWidth
        End If
        If My.Settings.LastMinRowHeight > 0 Then
            MinRowHeight = My.Settings.LastMinRowHeight
        End If
        ' Assigned to the field so that no notification fires. A Custom period is never written to
        ' the setting, so a restored value comes from the Day, Week or Month branches, and 0 keeps
        ' the Month default.
        If My.Settings.LastCurrentTimePeriod <> 0 Then
            _currentTimePeriod = CType(My.Settings.LastCurrentTimePeriod, TimePeriod)
        End If
        ' If the saved key matches no group, the loop ends with SelectedDispoGroup still Nothing.
        ' It falls back to the first group only when no key was saved at all.
        If My.Settings.LastSelectedDispoGroupKey <> Guid.Empty Then
            For Each dg As DispoGroup In DispositionManager.DispoGroups
                If dg.Key = My.Settings.LastSelectedDispoGroupKey Then
                    ' Going through the setter saves the key again and clears the cached
                    ' subcategories, so they are rebuilt for this group on the next read.
                    SelectedDispoGroup = dg
                    Exit For
                End If
            Next
        Else
            SelectedDispoGroup = DispositionManager.DispoGroups.FirstOrDefault()
        End If
        ' Reading UserDashboardSettings may create and save a first DashboardParam when none
        ' exists. It returns Nothing only when there is no DispositionManager.
        If UserDashboardSettings IsNot Nothing Then
            ' These go to the fields directly. The WeekStartsAt setter would trigger
            ' ShowTimePeriod(Week) through OnPropertyChanged before the range has been set.
            _WeekStartsAt = CType(UserDashboardSettings.WeekStartsAt, DayOfWeek)
            _HourSubdivision = CType(UserDashboardSettings.DailySplittingRange, HourSubdivision)
            ' This is the only place the refresh interval is set. It must come before
            ' StartTimerToUpdateDashBoard, which does nothing while the value is 0.
            IntervalInSeconds = UserDashboardSettings.RefreshRate
        End If
        ' Only Day, Week and Month set a range here. Any other period keeps the field defaults,
        ' which span the current month.
        Select Case CurrentTimePeriod
            Case TimePeriod.Day
                _startDateVisualized = Date.Today
                _endDateVisualized = Date.Today
            Case TimePeriod.Week
                _startDateVisualized = Date.Today.GetWeekBeginDate(WeekStartsAt)
                _endDateVisualized = Date.Today.GetWeekEndDate(WeekStartsAt)
            Case TimePeriod.Month
                _startDateVisualized = Date.Today.GetMonthBeginDate
                _endDateVisualized = Date.Today.GetMonthEndDate
        End Select
        ' This applies the grid settings for the restored period (time unit, subdivision, week
        ' grouping, minimum column width) before SelectedTime is derived from UseDayTimeUnit.
        ManageDashboardSettings(CurrentTimePeriod)
        ' In the hourly view with a restricted day range, the selection starts at the configured
        ' first hour. For example, InitialDailyRangeFrom at 07:00 on a range starting the 3rd
        ' gives the 3rd at 07:00. Otherwise the selection is midnight of the first visible day.
        If UseDayTimeUnit = False AndAlso ShowRestrictedRangeInDay Then
            Dim timeOfDay = UserDashboardSettings.InitialDailyRangeFrom.TimeOfDay
            SelectedTime = StartDateVisualized.Date.Add(timeOfDay)
        Else
            SelectedTime = StartDateVisualized.Date
        End If
        StartTimerToUpdateDashBoard()
    End Sub

#Region "Properties"

    Private _selectedSchedulableEvent As ISchedulableEvent
    ''' <summary>
    ''' Holds the last list built by GetSchedulableEvents. The getter overwrites it on every read,
    ''' so it is never served as a cache.
    ''' </summary>
    Private _SchedulableEvents As List(Of ISchedulableEvent)
    ''' <summary>
    ''' Loaded lazily by UserDashboardSettings, which also subscribes to its changes once.
    ''' </summary>
    Private _UserDashboardSettings As DashboardParam

    Private _selectedTime As DateTime
    ''' <summary>
    ''' These initial values span the current month and match the Month default of
    ''' _currentTimePeriod. The constructor replaces them for the restored period.
    ''' </summary>
    Private _startDateVisualized As DateTime = Date.Today.GetMonthBeginDate
    Private _endDateVisualized As DateTime = Date.Today.GetMonthEndDate

    Private _useDayTimeUnit As Boolean = True
    Private _ShowRestrictedRangeInDay As Boolean = True
    Private _groupDaysInWeeks As Boolean = True
    Private _columnWidth As Double = 180.0
    Private _minRowHeight As Double = 50.0
    Private _currentTimePeriod As TimePeriod = TimePeriod.Month

    Private _HourSubdivision As HourSubdivision = HourSubdivision.Quarter
    Private _DaySubdivision As DaySubdivision = DaySubdivision.HalfDay

    Private _WeekStartsAt As DayOfWeek = DayOfWeek.Monday
    Private _SelectedDispoGroup As DispoGroup
    Private _SelectedDispoGroupSubcategory As DispoGroupSubcategory
    ''' <summary>
    ''' True while a navigation method sets StartDateVisualized and EndDateVisualized itself.
    ''' OnPropertyChanged then leaves those changes alone instead of switching the period to Custom.
    ''' </summary>
    Private _timePeriodChanging As Boolean
    Private _DispoGroupsViewSource As CollectionViewSource
    Private _DispoOrderTypesViewSource As CollectionViewSource
    ''' <summary>
    ''' Lowered to 90 for the month view and set back to 180 for day and week. OnPropertyChanged
    ''' raises ColumnWidth to this value when ColumnWidth falls below it.
    ''' </summary>
    Private _MinimumColumnWidth As Double = 180.0

    ''' <summary>
    ''' Each read runs a fresh query. Raising a change for this property is therefore enough to make
    ''' bound views reload the events.
    ''' </summary>
    Public ReadOnly Property SchedulableEvents As List(Of ISchedulableEvent)
        Get
            _SchedulableEvents = GetSchedulableEvents()
            Return _SchedulableEvents
        End Get
    End Property
    Public Property SelectedDispoGroup As DispoGroup
        Get
            Return _SelectedDispoGroup
        End Get
        Set(value As DispoGroup)
            If Not Equals(value, _SelectedDispoGroup) Then
                _SelectedDispoGroup = value
                OnPropertyChanged(NameOf(SelectedDispoGroup))
            End If
        End Set
    End Property
    Public Property SelectedDispoGroupSubcategory As DispoGroupSubcategory
        Get
            Return _SelectedDispoGroupSubcategory
        End Get
        Set(value As DispoGroupSubcategory)
            If Not Equals(value, _SelectedDispoGroupSubcategory) Then
                _SelectedDispoGroupSubcategory = value
                OnPropertyChanged(NameOf(SelectedDispoGroupSubcategory))
            End If
        End Set
    End Property
    Private _DispoGroupSubcategories As List(Of DispoGroupSubcategory)
    ''' <summary>
    ''' Built lazily. OnPropertyChanged clears the cache when SelectedDispoGroup changes, so the
    ''' next read builds the list for the new group. Building it also resets the selected
    ''' subcategory.
    ''' </summary>
    Public ReadOnly Property DispoGroupSubcategories As List(Of DispoGroupSubcategory)
        Get
            If _DispoGroupSubcategories Is Nothing Then
                _DispoGroupSubcategories = GenerateDispoGroupSubcategories()
            End If
            Return _DispoGroupSubcategories
        End Get
    End Property
    Public Property SelectedSchedulableEvent As ISchedulableEvent
        Get
            Return _selectedSchedulableEvent
        End Get
        Set(value As ISchedulableEvent)
            If Not Equals(value, _selectedSchedulableEvent) Then
                _selectedSchedulableEvent = value
                OnPropertyChanged(NameOf(SelectedSchedulableEvent))
            End If
        End Set
    End Property
    ''' <summary>
    ''' This and the next two properties are typed views of the same selection. Each is Nothing
    ''' unless the selected event is of that type, and OnPropertyChanged raises all three whenever
    ''' SelectedSchedulableEvent changes.
    ''' </summary>
    Public ReadOnly Property SelectedShortDispo As DispoShort
        Get
            Return TryCast(SelectedSchedulableEvent, DispoShort)
        End Get
    End Property
    Public ReadOnly Property SelectedTodoNote As Todo
        Get
            Return TryCast(SelectedSchedulableEvent, Todo)
        End Get
    End Property
    Public ReadOnly Property SelectedDispoDoc As DispoDoc
        Get
            Return TryCast(SelectedSchedulableEvent, DispoDoc)
        End Get
    End Property
    Public Property SelectedTime As DateTime
        Get
            Return _selectedTime
        End Get
        Set(value As DateTime)
            If Not Equals(value, _selectedTime) Then
                _selectedTime = value
                OnPropertyChanged(NameOf(SelectedTime))
            End If
        End Set
    End Property
    Public Property StartDateVisualized As DateTime
        Get
            Return _startDateVisualized
        End Get
        Set(value As DateTime)
            If Not Equals(value, _startDateVisualized) Then
                _startDateVisualized = value
                OnPropertyChanged(NameOf(StartDateVisualized))
            End If
        End Set
    End Property
    Public Property EndDateVisualized As DateTime
        Get
            Return _endDateVisualized
        End Get
        Set(value As DateTime)
            If Not Equals(value, _endDateVisualized) Then
                _endDateVisualized = value
                OnPropertyChanged(NameOf(EndDateVisualized))
            End If
        End Set
    End Property
    ''' <summary>
    ''' Presets the date and time fields of a newly created record from the current selection. Each
    ''' create command passes just one of the three optional records, and the method returns without
    ''' change when none is given or when no time has been selected.
    ''' </summary>
    Private Sub SetDefaultRangeTimes(Optional newDispoDoc As DispoDoc = Nothing, Optional newTodoNote As Todo = Nothing, Optional newDispoShort As DispoShort = Nothing)
        Dim newFromTime As DateTime
        If newDispoDoc Is Nothing AndAlso newTodoNote Is Nothing AndAlso newDispoShort Is Nothing Then Exit Sub
        If SelectedTime = Date.MinValue Then Exit Sub
        Dim newDate As DateTime = SelectedTime.Date
        ' The day view uses the clicked time as is. Week and month views select whole days, so the
        ' start is taken from the current time when today is selected, and otherwise from the
        ' configured first hour of the day.
        Select Case CurrentTimePeriod
            Case TimePeriod.Day
                newFromTime = SelectedTime
            Case TimePeriod.Week, TimePeriod.Month
                If SelectedTime.Date = Date.Today Then
                    ' For example, with today selected at 00:00 and the clock at 14:37, the hour
                    ' 14 is at least 0, so the start becomes 14:40. Near midnight the rounding can
                    ' move to the next day, which is why newDate is taken from the rounded value.
                    If Date.Now.Hour >= SelectedTime.Hour Then
                        newFromTime = RoundToNearestTime(Date.Now)
                        newDate = newFromTime.Date
                        Exit Select
                    End If
                End If
                ' The whole InitialDailyRangeFrom value is used, date part included. For the doc
                ' and to-do records the day itself comes from newDate, set separately. If the
                ' selection's hour is later than the configured first hour, the selection is kept.
                If (Me.UserDashboardSettings IsNot Nothing AndAlso (UserDashboardSettings.InitialDailyRangeFrom.Hour >= SelectedTime.Hour)) Then
                    newFromTime = UserDashboardSettings.InitialDailyRangeFrom
                Else
                    newFromTime = SelectedTime
                End If
            Case Else
                newFromTime = SelectedTime
        End Select
        Dim newToTime As DateTime
        ' A start in the 23rd hour ends at 23:59 on the same date instead of one hour later, so
        ' the end never crosses midnight. For example, 23:20 gives 23:59, while 14:40 gives 15:40.
        If newFromTime.TimeOfDay.Hours = 23 Then
            newToTime = newFromTime.Date.Add(New TimeSpan(23, 59, 0))
        Else
            newToTime = newFromTime.AddHours(1)
        End If
        ' Date fields take the selected day, or the next day when now rounds past midnight, and
        ' time fields take the computed start and end.
        If newDispoDoc IsNot Nothing Then
            newDispoDoc.WhichDateFrom = newDate
            newDispoDoc.WhichDateTo = newDate
            newDispoDoc.WhichTimeFrom = newFromTime
            newDispoDoc.WhichTimeTo = newToTime
        End If
        If newTodoNote IsNot Nothing Then
            newTodoNote.ValidFrom = newDate
            newTodoNote.ValidTo = newDate
            newTodoNote.ValidFromTime = newFromTime
            newTodoNote.ValidToTime = newToTime
        End If
        If newDispoShort IsNot Nothing Then
            ' Short dispos take their place and pickup dates from the selection's time of day on
            ' newDate, not from the rounded start. Only the time-from and time-to fields use the
            ' computed range.
            newDispoShort.PlaceDate = newDate.Add(SelectedTime.TimeOfDay)
            newDispoShort.PickupDate = newDate.Add(SelectedTime.TimeOfDay)
            newDispoShort.PlaceTimeFrom = newFromTime
            newDispoShort.PlaceTimeTo = newToTime
        End If
    End Sub

    ''' <summary>
    ''' Rounds to the nearest ten minutes, with a remainder of 5 rounding up, and drops seconds.
    ''' Traces: 14:37 gives 14:40, 14:15 gives 14:20, 14:14 gives 14:10, 14:03 gives 14:00. At 14:55
    ''' the result is 60, which becomes 15:00 on the next hour. At 23:55 it becomes 00:00 on the
    ''' next day.
    ''' </summary>
    Private Function RoundToNearestTime(dt As Date) As DateTime
        Dim minutes = dt.Minute
        If minutes < 5 Then minutes = 0

        ' Integer division does the rounding. With 37 minutes, 37 Mod 10 is 7, which is not below
        ' 5, so the result is (3 + 1) * 10 = 40.
        Dim roundedValue As Integer = If(minutes Mod 10 < 5, (minutes \ 10) * 10, ((minutes \ 10) + 1) * 10)
        ' A minute value of 60 would make the DateTime constructor throw, so the hour is carried
        ' instead. AddHours also rolls the date, month or year over.
        If roundedValue = 60 Then
            dt = dt.AddHours(1)
            roundedValue = 0
        End If

        Return New DateTime(dt.Year, dt.Month, dt.Day, dt.Hour, roundedValue, 0)
    End Function

    ''' <summary>
    ''' False means the grid is laid out in hours (the day view). True means whole days (week and
    ''' month views). ManageDashboardSettings sets it for each period.
    ''' </summary>
    Public Property UseDayTimeUnit As Boolean
        Get
            Return _useDayTimeUnit
        End Get
        Set(value As Boolean)
            If Not Equals(value, _useDayTimeUnit) Then
                _useDayTimeUnit = value
                OnPropertyChanged(NameOf(UseDayTimeUnit))
            End If
        End Set
    End Property
    Public Property ShowRestrictedRangeInDay As Boolean
        Get
            Return _ShowRestrictedRangeInDay
        End Get
        Set(value As Boolean)
            If Not Equals(value, _ShowRestrictedRangeInDay) Then
                _ShowRestrictedRangeInDay = value
                OnPropertyChanged(NameOf(ShowRestrictedRangeInDay))
            End If
        End Set
    End Property

    Public Property GroupDaysInWeeks As Boolean
        Get
            Return _groupDaysInWeeks
        End Get
        Set(value As Boolean)
            If Not Equals(_groupDaysInWeeks, value) Then
                _groupDaysInWeeks = value
                OnPropertyChanged(NameOf(GroupDaysInWeeks))
            End If
        End Set
    End Property
    Public Property HourSubdivision As HourSubdivision
        Get
            Return _HourSubdivision
        End Get
        Set(value As HourSubdivision)
            If Not Equals(value, _HourSubdivision) Then
                _HourSubdivision = value
                OnPropertyChanged(NameOf(HourSubdivision))
            End If
        End Set
    End Property
    Public Property WeekStartsAt As DayOfWeek
        Get
            Return _WeekStartsAt
        End Get
        Set(value As DayOfWeek)
            If Not Equals(value, _WeekStartsAt) Then
                _WeekStartsAt = value
                OnPropertyChanged(NameOf(WeekStartsAt))
            End If
        End Set
    End Property
    Public Property DaySubdivision As DaySubdivision
        Get
            Return _DaySubdivision
        End Get
        Set(value As DaySubdivision)
            If Not Equals(value, _DaySubdivision) Then
                _DaySubdivision = value
                OnPropertyChanged(NameOf(DaySubdivision))
            End If
        End Set
    End Property
    Public ReadOnly Property CurrentTimePeriod As TimePeriod
        Get
            Return _currentTimePeriod
        End Get
    End Property
    Public Property ColumnWidth As Double
        Get
            Return _columnWidth
        End Get
        Set(value As Double)
            If Not Equals(value, _columnWidth) Then
                _columnWidth = value
                OnPropertyChanged(NameOf(ColumnWidth))
            End If
        End Set
    End Property
    Public Property MinimumColumnWidth As Double
        Get
            Return _MinimumColumnWidth
        End Get
        Set(value As Double)
            If Not Equals(value, _MinimumColumnWidth) Then
                _MinimumColumnWidth = value
                OnPropertyChanged(NameOf(MinimumColumnWidth))
            End If
        End Set
    End Property
    Public Property MinRowHeight As Double
        Get
            Return _minRowHeight
        End Get
        Set(value As Double)
            If Not Equals(value, _minRowHeight) Then
                _minRowHeight = value
                OnPropertyChanged(NameOf(MinRowHeight))
            End If
        End Set
    End Property
    ''' <summary>
    ''' Created once and sorted by InternalGroupCode. Without a DispositionManager the getter
    ''' returns Nothing and caches nothing, so a later read tries again.
    ''' </summary>
    Public ReadOnly Property DispoGroupsViewSource As CollectionViewSource
        Get
            If _DispoGroupsViewSource Is Nothing Then
                If DispositionManager Is Nothing Then Return Nothing
                _DispoGroupsViewSource = New CollectionViewSource
                _DispoGroupsViewSource.Source = DispositionManager.DispoGroups
                _DispoGroupsViewSource.SortDescriptions.Add(New System.ComponentModel.SortDescription("InternalGroupCode", System.ComponentModel.ListSortDirection.Ascending))
            End If
            Return _DispoGroupsViewSource
        End Get
    End Property
    Public ReadOnly Property DispoOrderTypesViewSource As CollectionViewSource
        Get
            If _DispoOrderTypesViewSource Is Nothing Then
                If DispositionManager Is Nothing Then Return Nothing
                _DispoOrderTypesViewSource = New CollectionViewSource
                _DispoOrderTypesViewSource.Source = DispositionManager.DispoOrderTypes
                _DispoOrderTypesViewSource.SortDescriptions.Add(New System.ComponentModel.SortDescription("OrderTypeCode", System.ComponentModel.ListSortDirection.Ascending))
            End If
            Return _DispoOrderTypesViewSource
        End Get
    End Property

    ''' <summary>
    ''' Uses the first DashboardParam of the manager. If there is none, it adds one, moves its
    ''' FinalDailyRangeTo to 23:00 of that value's date, and saves it.
    ''' </summary>
    Public ReadOnly Property UserDashboardSettings As DashboardParam
        Get
            If DispositionManager Is Nothing Then Return Nothing
            If _UserDashboardSettings Is Nothing Then
                _UserDashboardSettings = DispositionManager.DashboardParams.FirstOrDefault
                If _UserDashboardSettings Is Nothing Then
                    _UserDashboardSettings = DispositionManager.DashboardParams.AddNew
                    _UserDashboardSettings.FinalDailyRangeTo = _UserDashboardSettings.FinalDailyRangeTo.Date.AddHours(23)
                    _UserDashboardSettings.Save(False)
                End If
                ' Registered only when the settings object is first loaded, through the weak-event
                ' manager. The empty property name subscribes to changes of every property.
                PropertyChangedEventManager.AddHandler(_UserDashboardSettings, AddressOf _UserDashboardSettings_PropertyChanged, String.Empty)
            End If
            Return _UserDashboardSettings
        End Get
    End Property


#End Region ' Properties

    ''' <summary>
    ''' With no subcategory, or the "Alle" entry of type None, the list holds every dispo doc and
    ''' short dispo plus the to-do notes marked UsedForDispo. A specific subcategory limits it to
    ''' matching dispo docs, plus matching short dispos for order types, and includes no to-do
    ''' notes.
    ''' </summary>
    Private Function GetSchedulableEvents() As List(Of ISchedulableEvent)
        Dim lstEvents As New List(Of ISchedulableEvent)()

        ' If no specific category selected, show all events
        If SelectedDispoGroupSubcategory Is Nothing OrElse SelectedDispoGroupSubcategory.DispoGroupType = DispoGroupType.None Then
            lstEvents.AddRange(DispositionManager.DispoDocs)
            lstEvents.AddRange(DispositionManager.DispoShorts)
            lstEvents.AddRange(DispositionManager.Todos.Where(Function(note) note.UsedForDispo))

        Else
            Dim strFilter As String
            Select Case SelectedDispoGroupSubcategory.DispoGroupType
                Case DispoGroupType.VehicleGroups
                    ' Each branch loads a fresh collection, filtered and sorted in the query,
                    ' instead of filtering the manager's cached list.
                    Dim docs = New DispoDocs(DispositionManager, True, Nothing)

                    strFilter = $"[VehiclesKey] = '{SelectedDispoGroupSubcategory.Key}'"
                    ' A subcategory with an empty key also matches records whose key column is
                    ' NULL, so records not assigned to any vehicle, driver or order type show up
                    ' under that entry.
                    If SelectedDispoGroupSubcategory.Key = Guid.Empty Then
                        strFilter = strFilter & " OR [VehiclesKey] IS NULL"
                    End If

                    docs.Select(strFilter, "[WhichDateFrom], [WhichTimeFrom]")

                    lstEvents.AddRange(docs)

                Case DispoGroupType.DriverGroups
                    Dim docs = New DispoDocs(DispositionManager, True, Nothing)
                    strFilter = $"[DriversKey] = '{SelectedDispoGroupSubcategory.Key}'"
                    If SelectedDispoGroupSubcategory.Key = Guid.Empty Then
                        strFilter = strFilter & " OR [DriversKey] IS NULL"
                    End If
                    docs.Select(strFilter, "[WhichDateFrom], [WhichTimeFrom]")
                    lstEvents.AddRange(docs)
                Case DispoGroupType.DispoOrderTypes

                    Dim docs = New DispoDocs(DispositionManager, True, Nothing)
                    strFilter = $"[DispoOrderTypeKey] = '{SelectedDispoGroupSubcategory.Key}'"
                    If SelectedDispoGroupSubcategory.Key = Guid.Empty Then
                        strFilter = strFilter & " OR [DispoOrderTypeKey] IS NULL"
                    End If
                    docs.Select(strFilter, "[WhichDateFrom], [WhichTimeFrom]")
                    lstEvents.AddRange(docs)

                    Dim shortDispos = New DispoShorts(DispositionManager, True, Nothing)
                    strFilter = $"[DispoOrderTypeKey] = '{SelectedDispoGroupSubcategory.Key}'"
                    If SelectedDispoGroupSubcategory.Key = Guid.Empty Then
                        strFilter = strFilter & " OR [DispoOrderTypeKey] IS NULL"
                    End If
                    shortDispos.Select(strFilter, "[Placedate], [PlaceTimeFrom]")
                    lstEvents.AddRange(shortDispos)

            End Select
        End If

        ' The final sort by FromDate mixes the three record types into one timeline. OrderBy is
        ' stable, so records with equal dates keep their query order, and any other type sorts
        ' last under Date.MaxValue.
        Return lstEvents.OrderBy(Function(itm As ISchedulableEvent)
                                     If TypeOf itm Is DispoShort Then
                                         Return CType(itm, DispoShort).FromDate
                                     ElseIf TypeOf itm Is DispoDoc Then
                                         Return CType(itm, DispoDoc).FromDate
                                     ElseIf TypeOf itm Is Todo Then
                                         Return CType(itm, Todo).FromDate
                                     End If
                                     Return Date.MaxValue
                                 End Function).ToList()
    End Function

    ''' <summary>
    ''' Returns Nothing when no group is selected. Otherwise the list starts with the "Alle" entry
    ''' of type None, then a "Nicht zugeordnet" entry typed so that GetSchedulableEvents filters on
    ''' the matching key column, then one entry per active vehicle, active driver or order type.
    ''' </summary>
    Private Function GenerateDispoGroupSubcategories() As List(Of DispoGroupSubcategory)
        If SelectedDispoGroup Is Nothing Then
            Return Nothing
        Else
            Dim lst = New List(Of DispoGroupSubcategory)
            lst.Add(New DispoGroupSubcategory(DispoGroupType.None, "Alle"))
            ' The group's InternalGroupCode is compared with DispoGroupType values. A code
            ' matching none of the three cases leaves only the "Alle" entry.
            Select Case SelectedDispoGroup.InternalGroupCode
                Case DispoGroupType.Vehicles
                    Dim strFilter = "[Activ] = 1"
                    lst.Add(New DispoGroupSubcategory(DispoGroupType.VehicleGroups, "Nicht zugeordnet"))
                    Dim vehs = New Vehicles(App.CarsPoolManager, True, Nothing)
                    vehs.Select(strFilter, "[Carname]")
                    For Each veh In vehs
                        lst.Add(New DispoGroupSubcategory(veh))
                    Next

                Case DispoGroupType.Drivers
                    Dim strFilter = "[Activ] = 1"
                    lst.Add(New DispoGroupSubcategory(DispoGroupType.DriverGroups, "Nicht zugeordnet"))
                    Dim driverList = New Drivers(App.CarsPoolManager, True, Nothing)
                    driverList.Select(strFilter)
                    For Each drv In driverList
                        lst.Add(New DispoGroupSubcategory(drv))
                    Next

                Case DispoGroupType.DispoOrderTypes

                    lst.Add(New DispoGroupSubcategory(DispoGroupType.DispoOrderTypes, "Nicht zugeordnet"))
                    For Each ordertype In DispositionManager.DispoOrderTypes
                        lst.Add(New DispoGroupSubcategory(ordertype))
                    Next
            End Select
            ' Selecting the first entry ("Alle") raises SelectedDispoGroupSubcategory, and
            ' OnPropertyChanged then makes the event list reload. Each time the group changes, the
            ' filter therefore resets to all events.
            SelectedDispoGroupSubcategory = lst.FirstOrDefault
            Return lst
        End If
    End Function
    ''' <summary>
    ''' Each typed selection that is not Nothing opens its own editor window. An empty selection
    ''' opens nothing.
    ''' </summary>
    Friend Sub OnEventDoubleClick()
        If SelectedShortDispo IsNot Nothing Then
            OpenShortDispoWindow()
        End If
        If SelectedTodoNote IsNot Nothing Then
            OpenTodoNoteWindow()
        End If
        If SelectedDispoDoc IsNot Nothing Then
            OpenDispoDocWindow()
        End If
    End Sub

    Friend _timer As System.Threading.Timer
    Friend IntervalInSeconds As Integer = 0

    Public Sub StartTimerToUpdateDashBoard()
        Try
            If IntervalInSeconds = 0 Then Exit Sub
            ' A due time of 0 makes the first callback run at once on a thread-pool thread. After
            ' that it repeats every IntervalInSeconds seconds.
            _timer = New System.Threading.Timer(AddressOf TimerCallback, Nothing, 0, IntervalInSeconds * 1000)

        Catch ex As Exception
            Throw New InvalidOperationException("Error - StartTimerToUpdateDashBoard", ex)
        End Try
    End Sub

    Private Sub TimerCallback(ByVal state As Object)
        Try
            ' The callback runs off the UI thread, so the refresh is passed to the WPF dispatcher.
            ' Invoke blocks the pool thread until the UI has handled it. Any failure, including
            ' the case where no Application is running, is only traced.
            System.Windows.Application.Current.Dispatcher.Invoke(
                Sub() RefreshDashboard())

        Catch ex As Exception
            Trace.WriteLine(ex.Message)
        End Try
    End Sub

    Public Sub StopTimer()
        If _timer IsNot Nothing Then
            ' Change(-1, -1) stops further callbacks before the timer is disposed. Clearing the
            ' field makes a second call do nothing.
            _timer.Change(-1, -1)
            _timer.Dispose()
            _timer = Nothing
        End If
    End Sub

#Region " 1.Command ShowToday"

    Private _lastStartDateLoaded, _lastEndDateLoaded As Date
    ' Für Datenbindung - Modell muss public sein
    Private _ShowTodayCommand As ICommand

    Public ReadOnly Property ShowTodayCommand As ICommand
        Get
            If _ShowTodayCommand Is Nothing Then
                ' The command is created on first read and reused after that. Its can-execute is
                ' always true.
                _ShowTodayCommand = New UMRelayCommand(Me.GetType().Name, Sub() ShowToday(), Function() True, NameOf(ShowTodayCommand))
            End If
            Return _ShowTodayCommand
        End Get
    End Property
    ''' <summary>
    ''' Moves the visible range to the period that contains today. The flag is raised so that the
    ''' two date setters don't send the dashboard into Custom mode.
    ''' </summary>
    Private Sub ShowToday()
        'Zeitperiodentitel muss natürlich auch ändern  
        _timePeriodChanging = True
        Select Case CurrentTimePeriod
            Case TimePeriod.Day
                StartDateVisualized = Date.Today
                EndDateVisualized = Date.Today
            Case TimePeriod.Week
                StartDateVisualized = Date.Today.GetWeekBeginDate(WeekStartsAt)
                EndDateVisualized = Date.Today.GetWeekEndDate(WeekStartsAt)
            Case TimePeriod.Month
                StartDateVisualized = Date.Today.GetMonthBeginDate
                EndDateVisualized = Date.Today.GetMonthEndDate
            ' A custom range keeps its length and starts today. For example, the 10th to the 14th
            ' is a span of 4 days, so the range becomes today to today plus 4.
            Case TimePeriod.Custom
                Dim interval = EndDateVisualized.Date - StartDateVisualized.Date
                StartDateVisualized = Date.Today
                EndDateVisualized = Date.Today.Add(interval)
        End Select
        ' The selection is reset the same way as in the constructor: the configured first hour in
        ' a restricted hourly view, otherwise midnight of the first visible day.
        If UseDayTimeUnit = False AndAlso ShowRestrictedRangeInDay Then
            Dim timeOfDay = UserDashboardSettings.InitialDailyRangeFrom.TimeOfDay
            SelectedTime = StartDateVisualized.Date.Add(timeOfDay)
        Else
            SelectedTime = StartDateVisualized.Date
        End If
        _timePeriodChanging = False
    End Sub
#End Region

#Region "2.Command RefreshDashboard"
    Private _RefreshDashboardCommand As ICommand

    <DisplayName("Refresh DashBoard")>
    Public ReadOnly Property RefreshDashboardCommand As ICommand
        Get
            If _RefreshDashboardCommand Is Nothing Then
                _RefreshDashboardCommand = New UMRelayCommand(Me.GetType().Name, Sub() RefreshDashboard(), Function() True, NameOf(RefreshDashboardCommand))
            End If
            Return _RefreshDashboardCommand
        End Get
    End Property
    ''' <summary>
    ''' Only the notification is needed. The SchedulableEvents getter runs the query again when the
    ''' view reads it. Both the refresh command and the timer use this method.
    ''' </summary>
    Private Sub RefreshDashboard()
        _SchedulableEvents = Nothing
        OnPropertyChanged(NameOf(SchedulableEvents))
    End Sub


#End Region

#Region "3.Command ShowPreviousPeriod"
    Private _ShowPreviousPeriodCommand As ICommand

    <DisplayName("Pfeil Zurück")>
    Public ReadOnly Property ShowPreviousPeriodCommand As ICommand
        Get
            If _ShowPreviousPeriodCommand Is Nothing Then
                _ShowPreviousPeriodCommand = New UMRelayCommand(Me.GetType().Name, Sub() ShowPreviousPeriod(), Function() True, NameOf(ShowPreviousPeriodCommand))
            End If
            Return _ShowPreviousPeriodCommand
        End Get
    End Property
    ''' <summary>
    ''' Steps the range back by one period. In Week and Month mode the date helpers compute the
    ''' previous boundaries from the current start and end separately.
    ''' </summary>
    Private Sub ShowPreviousPeriod()
        _timePeriodChanging = True
        Select Case CurrentTimePeriod
            Case TimePeriod.Day
                StartDateVisualized = StartDateVisualized.AddDays(-1)
                EndDateVisualized = EndDateVisualized.AddDays(-1)
            Case TimePeriod.Week
                StartDateVisualized = StartDateVisualized.GetLastWeekBeginDate(WeekStartsAt)
                EndDateVisualized = EndDateVisualized.GetLastWeekEndDate(WeekStartsAt)
            Case TimePeriod.Month
                StartDateVisualized = StartDateVisualized.GetLastMonthBeginDate
                EndDateVisualized = EndDateVisualized.GetLastMonthEndDate
            Case TimePeriod.Custom
                ' The range is inclusive, so a custom range from the 10th to the 14th counts 5
                ' days and moves back to the 5th through the 9th, ending right before the old
                ' start.
                Dim days = CInt((EndDateVisualized.Date - StartDateVisualized.Date).Days) + 1
                StartDateVisualized = StartDateVisualized.AddDays(CInt(-days))
                EndDateVisualized = EndDateVisualized.AddDays(CInt(-days))
        End Select
        If UseDayTimeUnit = False AndAlso ShowRestrictedRangeInDay Then
            Dim timeOfDay = UserDashboardSettings.InitialDailyRangeFrom.TimeOfDay
            SelectedTime = StartDateVisualized.Date.Add(timeOfDay)
        Else
            SelectedTime = StartDateVisualized.Date
        End If
        _timePeriodChanging = False
    End Sub
#End Region

#Region "4.Command ShowNextPeriod"
    Private _ShowNextPeriodCommand As ICommand

    <DisplayName("Pfeil Nächster")>
    Public ReadOnly Property ShowNextPeriodCommand As ICommand
        Get
            If _ShowNextPeriodCommand Is Nothing Then
                _ShowNextPeriodCommand = New UMRelayCommand(Me.GetType().Name, Sub() ShowNextPeriod(), Function() True, NameOf(ShowNextPeriodCommand))
            End If
            Return _ShowNextPeriodCommand
        End Get
    End Property
    ''' <summary>
    ''' This is the mirror of ShowPreviousPeriod. The end is moved before the start here, and no
    ''' check runs between the two steps because _timePeriodChanging holds back the reaction to
    ''' either change.
    ''' </summary>
    Private Sub ShowNextPeriod()
        _timePeriodChanging = True
        Select Case CurrentTimePeriod
            Case TimePeriod.Day
                EndDateVisualized = EndDateVisualized.AddDays(1)
                StartDateVisualized = StartDateVisualized.AddDays(1)
            Case TimePeriod.Week
                EndDateVisualized = EndDateVisualized.GetNextWeekEndDate(WeekStartsAt)
                StartDateVisualized = StartDateVisualized.GetNextWeekBeginDate(WeekStartsAt)
            Case TimePeriod.Month
                EndDateVisualized = EndDateVisualized.GetNextMonthEndDate
                StartDateVisualized = StartDateVisualized.GetNextMonthBeginDate
            Case TimePeriod.Custom
                Dim days = CInt((EndDateVisualized.Date - StartDateVisualized.Date).Days) + 1
                StartDateVisualized = StartDateVisualized.AddDays(days)
                EndDateVisualized = EndDateVisualized.AddDays(days)
        End Select
        If UseDayTimeUnit = False AndAlso ShowRestrictedRangeInDay Then
            Dim timeOfDay = UserDashboardSettings.InitialDailyRangeFrom.TimeOfDay
            SelectedTime = StartDateVisualized.Date.Add(timeOfDay)
        Else
            SelectedTime = StartDateVisualized.Date
        End If
        _timePeriodChanging = False
    End Sub
#End Region

#Region "5.Command OpenMap"
    Private _OpenMap As ICommand

    Public ReadOnly Property OpenMapCommand As ICommand
        Get
            If _OpenMap Is Nothing Then
                ' Enabled only when the selected record is a dispo doc whose delivery place key is
                ' not empty.
                _OpenMap = New UMRelayCommand(Me.GetType().Name, Sub() OpenMap(), Function() If(SelectedDispoDoc Is Nothing OrElse SelectedDispoDoc.DeliverAdrPlaceKey = Guid.Empty, False, True), NameOf(OpenMapCommand))
            End If
            Return _OpenMap
        End Get
    End Property
    Private Sub OpenMap()
        UIServices.SetBusyState()
        If Me Is Nothing Then Exit Sub ' Guard Clause
        DispoDocMapHelper.OpenMap(App, SelectedDispoDoc)
    End Sub
#End Region

#Region "6.Command Closing Window"
    Private _CloseWindowCommand As ICommand
    Public ReadOnly Property CloseWindowCommand As ICommand
        Get
            If _CloseWindowCommand Is Nothing Then
                ' The view passes its window as the command parameter. The command is disabled
                ' when no parameter is given, and CloseWindow ignores a parameter that is not a
                ' Window.
                _CloseWindowCommand = New UMRelayCommand(Of Object)(Me.GetType().Name, Sub(win) CloseWindow(TryCast(win, System.Windows.Window)), Function(win) If(win Is Nothing, False, True), NameOf(CloseWindowCommand))
            End If
            Return _CloseWindowCommand
        End Get
    End Property
    Private Sub CloseWindow(win As System.Windows.Window)
        If win Is Nothing Then Exit Sub
        win.Close()
    End Sub
#End Region

#Region "6.Command ShowDay" ' ----------- Optional Buttons included in the toolbar that change the time unit in the visualization.

    Private _ShowDayCommand As ICommand

    Public ReadOnly Property ShowDayCommand As ICommand
        Get
            If _ShowDayCommand Is Nothing Then
                ' This and the week and month commands are disabled while their own period is
                ' shown. All three go through ShowTimePeriod.
                _ShowDayCommand = New UMRelayCommand(Me.GetType().Name, Sub() ShowTimePeriod(TimePeriod.Day), Function() If(CurrentTimePeriod = TimePeriod.Day, False, True), NameOf(ShowDayCommand))
            End If
            Return _ShowDayCommand
        End Get
    End Property

#End Region

#Region "7.Command ShowWeek"
    Private _ShowWeekCommand As ICommand

    Public ReadOnly Property ShowWeekCommand As ICommand
        Get
            If _ShowWeekCommand Is Nothing Then
                _ShowWeekCommand = New UMRelayCommand(Me.GetType().Name, Sub() ShowTimePeriod(TimePeriod.Week), Function() If(CurrentTimePeriod = TimePeriod.Week, False, True), NameOf(ShowWeekCommand))
            End If
            Return _ShowWeekCommand
        End Get
    End Property

#End Region

#Region "8.Command ShowMonth"
    Private _ShowMonthCommand As ICommand

    Public ReadOnly Property ShowMonthCommand As ICommand
        Get
            If _ShowMonthCommand Is Nothing Then
                _ShowMonthCommand = New UMRelayCommand(Me.GetType().Name, Sub() ShowTimePeriod(TimePeriod.Month), Function() If(CurrentTimePeriod = TimePeriod.Month, False, True), NameOf(ShowMonthCommand))
            End If
            Return _ShowMonthCommand
        End Get
    End Property

#End Region

    ''' <summary>
    ''' Switches the period and picks which date to center on. The default is the first visible day.
    ''' It is replaced by the selected time if that time lies in the visible range, and then by the
    ''' selected event's start if that event overlaps the range, so the event wins when both apply.
    ''' </summary>
    Private Sub ShowTimePeriod(periodType As TimePeriod)
        _timePeriodChanging = True
        Dim startDate = StartDateVisualized
        If SelectedTime <> Date.MinValue Then
            Dim rangeStart = StartDateVisualized.Date
            Dim rangeEnd = EndDateVisualized.Date
            ' The visible range ends with an exclusive bound. In a restricted hourly view it is
            ' the last day at FinalDailyRangeTo plus one hour. For example, 07:00 to 18:00 over
            ' the 3rd to the 9th spans the 3rd at 07:00 to the 9th at 19:00. Otherwise it is
            ' midnight after the last day.
            If UseDayTimeUnit = False AndAlso ShowRestrictedRangeInDay Then
                Dim fromTime = UserDashboardSettings.InitialDailyRangeFrom.TimeOfDay
                Dim toTime = UserDashboardSettings.FinalDailyRangeTo.TimeOfDay
                rangeStart = rangeStart.Add(fromTime)
                rangeEnd = rangeEnd.Add(toTime).AddHours(1)
            Else
                rangeEnd = rangeEnd.AddDays(1)
            End If
            If SelectedTime >= rangeStart AndAlso rangeEnd > SelectedTime Then
                startDate = SelectedTime
            End If
        End If
        If SelectedSchedulableEvent IsNot Nothing Then
            Dim eventRangeStart = StartDateVisualized.Date
            Dim eventRangeEnd = EndDateVisualized.Date
            If UseDayTimeUnit = False AndAlso ShowRestrictedRangeInDay Then
                Dim fromTime = UserDashboardSettings.InitialDailyRangeFrom.TimeOfDay
                Dim toTime = UserDashboardSettings.FinalDailyRangeTo.TimeOfDay
                eventRangeStart = eventRangeStart.Add(fromTime)
                eventRangeEnd = eventRangeEnd.Add(toTime).AddHours(1)
            Else
                eventRangeEnd = eventRangeEnd.AddDays(1)
            End If
            ' This is an overlap test, not a containment test. An event that started before the
            ' visible range but ends inside it still counts, and the new range is then centered on
            ' its start date.
            If SelectedSchedulableEvent.ToDate > eventRangeStart AndAlso eventRangeEnd > SelectedSchedulableEvent.FromDate Then
                startDate = SelectedSchedulableEvent.FromDate
            End If
        End If
        Select Case periodType
            Case TimePeriod.Day
                ' The day view takes startDate as is, including its time of day. The week and
                ' month helpers work from it to find their boundaries.
                StartDateVisualized = startDate
                EndDateVisualized = startDate
            Case TimePeriod.Week
                StartDateVisualized = startDate.GetWeekBeginDate(WeekStartsAt)
                EndDateVisualized = startDate.GetWeekEndDate(WeekStartsAt)
            Case TimePeriod.Month
                StartDateVisualized = startDate.GetMonthBeginDate
                EndDateVisualized = startDate.GetMonthEndDate
        End Select
        ' A Custom period has no case in either Select, so the range and grid settings stay as
        ' they were, and only the period value changes. OnPropertyChanged relies on this when the
        ' user edits the range directly.
        ManageDashboardSettings(periodType)
        ' The field is set only after the grid settings, and its change is then raised by hand,
        ' because CurrentTimePeriod has no setter. Raising it persists the period unless it is
        ' Custom.
        _currentTimePeriod = periodType
        OnPropertyChanged(NameOf(CurrentTimePeriod))
        _timePeriodChanging = False
    End Sub

    ''' <summary>
    ''' Week and month views show whole days and take their subdivision from the dashboard settings.
    ''' Only the month view groups days into weeks and allows narrower columns of 90. The day view
    ''' switches to hours and leaves the subdivision and grouping as they were.
    ''' </summary>
    Private Sub ManageDashboardSettings(periodType As TimePeriod)
        Select Case periodType
            Case TimePeriod.Day
                UseDayTimeUnit = False
                MinimumColumnWidth = 180
            Case TimePeriod.Week
                DaySubdivision = CType(UserDashboardSettings.WeeklySplittingRange, DaySubdivision)
                UseDayTimeUnit = True
                GroupDaysInWeeks = False
                MinimumColumnWidth = 180
            Case TimePeriod.Month
                DaySubdivision = CType(UserDashboardSettings.MonthlySplittingRange, DaySubdivision)
                UseDayTimeUnit = True
                GroupDaysInWeeks = True
                MinimumColumnWidth = 90
        End Select
    End Sub
#Region "9.Command CreateNewShortDispo"
    Private _CreateNewShortDispoCommand As ICommand

    Public ReadOnly Property CreateNewShortDispoCommand As ICommand
        Get
            If _CreateNewShortDispoCommand Is Nothing Then
                _CreateNewShortDispoCommand = New UMRelayCommand(Me.GetType().Name, Sub() CreateNewShortDispo(), Function() True, NameOf(CreateNewShortDispoCommand))
            End If
            Return _CreateNewShortDispoCommand
        End Get
    End Property

    Private Sub CreateNewShortDispo()
        ' The new record is added to the manager's collection before the editor opens. Its times
        ' are preset from the current selection.
        Dim newShortDispo = DispositionManager.DispoShorts.AddNew
        SetDefaultRangeTimes(newDispoShort:=newShortDispo)
        ' we add a new record
        WindowsManager.OpenWindow(Of ShortDispoCreationWindow)(New ShortDispoCreationViewModel(App) With {.CurrentShortDisposition = newShortDispo, .DispoDashboardViewModel = Me}, False, "", Nothing, Nothing)
        OnPropertyChanged(NameOf(SchedulableEvents))
    End Sub
#End Region

#Region "10.Command OpenShortDispoWindow"
    Private _OpenShortDispoWindowCommand As ICommand

    Public ReadOnly Property OpenShortDispoWindowCommand As ICommand
        Get
            If _OpenShortDispoWindowCommand Is Nothing Then
                _OpenShortDispoWindowCommand = New UMRelayCommand(Me.GetType().Name, Sub() OpenShortDispoWindow(), Function() True, NameOf(OpenShortDispoWindowCommand))
            End If
            Return _OpenShortDispoWindowCommand
        End Get
    End Property

    Private Sub OpenShortDispoWindow()
        WindowsManager.OpenWindow(Of ShortDispoCreationWindow)(New ShortDispoCreationViewModel(App) With {.CurrentShortDisposition = Me.SelectedShortDispo, .DispoDashboardViewModel = Me}, False, "", Nothing, Nothing)
    End Sub
#End Region

#Region "11.Command DeleteShortDispo"
    Private _DeleteShortDispoCommand As ICommand

    Public ReadOnly Property DeleteShortDispoCommand As ICommand
        Get
            If _DeleteShortDispoCommand Is Nothing Then
                _DeleteShortDispoCommand = New UMRelayCommand(Me.GetType().Name, Sub() DeleteShortDispo(), Function() If(SelectedShortDispo Is Nothing, False, True), NameOf(DeleteShortDispoCommand))
            End If
            Return _DeleteShortDispoCommand
        End Get
    End Property

    Private Sub DeleteShortDispo()
        If SelectedShortDispo Is Nothing Then Exit Sub
        If DataUIHelper.DeleteWithMsg(SelectedShortDispo, DispositionStrings.TitleDeleteShortDisposition) Then
            OnPropertyChanged(NameOf(SchedulableEvents))
        End If
    End Sub
#End Region

#Region "12.Command CreateNewTodoNote"
    Private _CreateNewTodoNoteCommand As ICommand

    Public ReadOnly Property CreateNewTodoNoteCommand As ICommand
        Get
            If _CreateNewTodoNoteCommand Is Nothing Then
                _CreateNewTodoNoteCommand = New UMRelayCommand(Me.GetType().Name, Sub() CreateNewTodoNote(), Function() True, NameOf(CreateNewTodoNoteCommand))
            End If
            Return _CreateNewTodoNoteCommand
        End Get
    End Property

    Private Sub CreateNewTodoNote()
        ' UsedForDispo must be set here, or the new note would fail the filter in
        ' GetSchedulableEvents and not appear on the dashboard.
        Dim newTodoNote = DispositionManager.Todos.AddNew
        newTodoNote.UsedForDispo = True
        SetDefaultRangeTimes(newTodoNote:=newTodoNote)
        Dim defaultTodoType As Api.Disposition.TodoType = DispositionManager.TodoTypes.FirstOrDefault(Function(TodoTyp) TodoTyp.IsDefault = True)
        ' A priority qualifies if it is the default and applies to notes or to both. A NoteOrCrm
        ' of Nothing is read as the enum's default value. If no type or priority qualifies, the
        ' note keeps its own values.
        Dim defaultNotePrio As Api.CrmDms.NotePrio = App.CrmDmsManager.NotePrios.FirstOrDefault(Function(NotePrio) NotePrio.IsDefault AndAlso (NotePrio.NoteOrCrm.GetValueOrDefault = Api.CrmDms.PriorityType.Note OrElse NotePrio.NoteOrCrm.GetValueOrDefault = Api.CrmDms.PriorityType.Both))
        If defaultTodoType IsNot Nothing Then newTodoNote.TodoTypeKey = defaultTodoType.Key
        If defaultNotePrio IsNot Nothing Then newTodoNote.NotePrioKey = defaultNotePrio.Key

        WindowsManager.OpenWindow(Of TodoCreationWindow)(New TodoCreationViewModel(App, True) With {.CurrentTodoNote = newTodoNote, .DispoDashboardViewModel = Me}, False, "", Nothing, Nothing)
        OnPropertyChanged(NameOf(SchedulableEvents))
    End Sub
#End Region

#Region "13.Command OpenTodoNoteWindow"
    Private _OpenTodoNoteWindowCommand As ICommand

    Public ReadOnly Property OpenTodoNoteWindowCommand As ICommand
        Get
            If _OpenTodoNoteWindowCommand Is Nothing Then
                _OpenTodoNoteWindowCommand = New UMRelayCommand(Me.GetType().Name, Sub() OpenTodoNoteWindow(), Function() True, NameOf(OpenTodoNoteWindowCommand))
            End If
            Return _OpenTodoNoteWindowCommand
        End Get
    End Property

    Private Sub OpenTodoNoteWindow()
        ' With no to-do note selected, the editor opens without a CurrentTodoNote.
        If SelectedTodoNote Is Nothing Then
            WindowsManager.OpenWindow(Of TodoCreationWindow)(New TodoCreationViewModel(App, True) With {.DispoDashboardViewModel = Me}, False, "", Nothing, Nothing)
            Exit Sub
        End If
        WindowsManager.OpenWindow(Of TodoCreationWindow)(New TodoCreationViewModel(App, True) With {.CurrentTodoNote = SelectedTodoNote, .DispoDashboardViewModel = Me}, False, "", Nothing, Nothing)
    End Sub
#End Region

#Region "14.Command DeleteTodoNote"
    Private _DeleteTodoNoteCommand As ICommand

    Public ReadOnly Property DeleteTodoNoteCommand As ICommand
        Get
            If _DeleteTodoNoteCommand Is Nothing Then
                _DeleteTodoNoteCommand = New UMRelayCommand(Me.GetType().Name, Sub() DeleteTodoNote(), Function() If(SelectedTodoNote Is Nothing, False, True), NameOf(DeleteTodoNoteCommand))
            End If
            Return _DeleteTodoNoteCommand
        End Get
    End Property

    ''' <summary>
    ''' The list reloads only if DeleteWithMsg reports that the record was deleted, so a cancelled
    ''' confirmation leaves the view untouched.
    ''' </summary>
    Private Sub DeleteTodoNote()
        If SelectedTodoNote Is Nothing Then Exit Sub
        If DataUIHelper.DeleteWithMsg(SelectedTodoNote, "Delete Todo Note") Then
            OnPropertyChanged(NameOf(SchedulableEvents))
        End If
    End Sub
#End Region


#Region "15.Command CreateNewDispoDoc"
    Private _CreateNewDispoDocCommand As ICommand

    Public ReadOnly Property CreateNewDispoDocCommand As ICommand
        Get
            If _CreateNewDispoDocCommand Is Nothing Then
                _CreateNewDispoDocCommand = New UMRelayCommand(Me.GetType().Name, Sub() CreateNewDispoDoc(), Function() True, NameOf(CreateNewDispoDocCommand))
            End If
            Return _CreateNewDispoDocCommand
        End Get
    End Property

    Private Sub CreateNewDispoDoc()
        Dim newDispoDoc = DispositionManager.DispoDocs.AddNew
        SetDefaultRangeTimes(newDispoDoc:=newDispoDoc)
        ' Dispo docs open through the application's window service by name, while short dispos and
        ' to-do notes use WindowsManager with a typed window.
        App.WinService.OpenWindow("DispoDocWindow", New DispoDocViewModel(App) With {.CurrentDispoDoc = newDispoDoc, .DispoDashboardViewModel = Me}, 0)
        OnPropertyChanged(NameOf(SchedulableEvents))
    End Sub
#End Region

#Region "16.Command OpenDispoDocWindow"
    Private _OpenDispoDocWindowCommand As ICommand

    Public ReadOnly Property OpenDispoDocWindowCommand As ICommand
        Get
            If _OpenDispoDocWindowCommand Is Nothing Then
                _OpenDispoDocWindowCommand = New UMRelayCommand(Me.GetType().Name, Sub() OpenDispoDocWindow(), Function() True, NameOf(OpenDispoDocWindowCommand))
            End If
            Return _OpenDispoDocWindowCommand
        End Get
    End Property

    Private Sub OpenDispoDocWindow()
        App.WinService.OpenWindow("DispoDocWindow", New DispoDocViewModel(App) With {.CurrentDispoDoc = Me.SelectedDispoDoc, .DispoDashboardViewModel = Me}, 0)
    End Sub
#End Region

#Region "17.Command DeleteDispoDoc"
    Private _DeleteDispoDocCommand As ICommand

    Public ReadOnly Property DeleteDispoDocCommand As ICommand
        Get
            If _DeleteDispoDocCommand Is Nothing Then
                _DeleteDispoDocCommand = New UMRelayCommand(Me.GetType().Name, Sub() DeleteDispoDoc(), Function() If(SelectedDispoDoc Is Nothing, False, True), NameOf(DeleteDispoDocCommand))
            End If
            Return _DeleteDispoDocCommand
        End Get
    End Property

    Private Sub DeleteDispoDoc()
        If SelectedDispoDoc Is Nothing Then Exit Sub
        If DataUIHelper.DeleteWithMsg(SelectedDispoDoc, "Delete Dispo Doc") Then
            OnPropertyChanged(NameOf(SchedulableEvents))
        End If
    End Sub
#End Region


    ''' <summary>
    ''' Forwards changes in the dashboard settings to the grid properties. Weekly and monthly
    ''' subdivisions are applied only while their period is shown, and ManageDashboardSettings reads
    ''' them again when the period switches. A new week start redraws the week view through
    ''' OnPropertyChanged.
    ''' </summary>
    Private Sub _UserDashboardSettings_PropertyChanged(sender As Object, e As ComponentModel.PropertyChangedEventArgs)
        Select Case e.PropertyName
            Case NameOf(UserDashboardSettings.WeekStartsAt)
                WeekStartsAt = CType(UserDashboardSettings.WeekStartsAt, DayOfWeek)
            Case NameOf(UserDashboardSettings.DailySplittingRange)
                HourSubdivision = CType(UserDashboardSettings.DailySplittingRange, HourSubdivision)
            Case NameOf(UserDashboardSettings.WeeklySplittingRange)
                If Not CurrentTimePeriod = TimePeriod.Week Then Exit Sub
                DaySubdivision = CType(UserDashboardSettings.WeeklySplittingRange, DaySubdivision)
            Case NameOf(UserDashboardSettings.MonthlySplittingRange)
                If Not CurrentTimePeriod = TimePeriod.Month Then Exit Sub
                DaySubdivision = CType(UserDashboardSettings.MonthlySplittingRange, DaySubdivision)
        End Select
    End Sub


#Region "Disposables"
    Public Event PropertyChanged As PropertyChangedEventHandler Implements INotifyPropertyChanged.PropertyChanged

    ''' <summary>
    ''' Every notification passes through here. Side effects run before the event is raised, so
    ''' listeners see the state after they are done. Several cases raise further notifications
    ''' recursively.
    ''' </summary>
    Protected Friend Overridable Sub OnPropertyChanged(ByVal propertyName As String)
        Select Case propertyName
            Case NameOf(StartDateVisualized), NameOf(EndDateVisualized)
                ' The user has changed a date directly, outside navigation, so the dashboard
                ' switches to Custom. ShowTimePeriod(Custom) leaves the dates alone and only
                ' updates the period.
                If _timePeriodChanging Then Exit Select
                ShowTimePeriod(TimePeriod.Custom)
            Case NameOf(CurrentTimePeriod)
                ' Custom is never saved, so a restart falls back to the last fixed period saved.
                If CurrentTimePeriod = TimePeriod.Custom Then Exit Select
                My.Settings.LastCurrentTimePeriod = CInt(CurrentTimePeriod)
                My.Settings.Save()
            Case NameOf(WeekStartsAt)
                If Not CurrentTimePeriod = TimePeriod.Week Then Exit Select
                ShowTimePeriod(TimePeriod.Week)
            Case NameOf(SelectedSchedulableEvent)
                Me.OnPropertyChanged(NameOf(SelectedShortDispo))
                Me.OnPropertyChanged(NameOf(SelectedTodoNote))
                Me.OnPropertyChanged(NameOf(SelectedDispoDoc))
            Case NameOf(ColumnWidth)
                My.Settings.LastColumnWidth = ColumnWidth
                My.Settings.Save()
            Case NameOf(MinRowHeight)
                My.Settings.LastMinRowHeight = MinRowHeight
                My.Settings.Save()
            Case NameOf(ShowRestrictedRangeInDay)
                My.Settings.LastShowRestrictedRangeInDay = ShowRestrictedRangeInDay
                My.Settings.Save()
            Case NameOf(SelectedDispoGroup)
                If SelectedDispoGroup IsNot Nothing Then
                    My.Settings.LastSelectedDispoGroupKey = SelectedDispoGroup.Key
                    My.Settings.Save()

                Else
                    My.Settings.LastSelectedDispoGroupKey = Guid.Empty
                    My.Settings.Save()

                End If
                ' Clearing the cache and raising DispoGroupSubcategories makes the view rebuild
                ' the list. That rebuild selects "Alle" and, in turn, reloads the events.
                _DispoGroupSubcategories = Nothing
                OnPropertyChanged(NameOf(DispoGroupSubcategories))
            Case NameOf(SelectedDispoGroupSubcategory)
                _SchedulableEvents = Nothing
                OnPropertyChanged(NameOf(SchedulableEvents))
            Case NameOf(MinimumColumnWidth)
                ' This runs when the month view lowers the minimum to 90, or when day and week
                ' raise it to 180. Only a width below the minimum is changed, and the new width is
                ' saved through the ColumnWidth case.
                If ColumnWidth < MinimumColumnWidth Then ColumnWidth = MinimumColumnWidth

        End Select
        RaiseEvent PropertyChanged(Me, New PropertyChangedEventArgs(propertyName))
    End Sub
#End Region

End Class
