' Hosts a WPF dashboard control that turns GroupsSource into an ObservableCollection of Timeline
' objects, optionally appends one extra timeline without a group, copies ItemsSource's items into
' that extra timeline, and hands the same collection to two visualizers, of which UseDayTimeUnit
' makes one visible. Most dependency properties send changes through a shared callback that
' ignores equal values, then an instance method that may rebuild state, which finally raises a
' bubbling routed event. GenerateTimelines must run before GroupEvents, since the latter looks up
' the timeline it fills. Selecting an event clears the selected time and group, selecting either
' of those clears the event, and the main scroll viewer drives the header and group list offsets.
Imports System.Collections.ObjectModel
Imports System.Collections.Specialized
Imports System.ComponentModel
Imports System.Linq
Imports System.Windows
Imports System.Windows.Controls
Imports System.Windows.Media
Imports Ixtelix.Windows.Tools

Public Class DashBoardControl

    ''' <summary>
    ''' The single Timeline collection for the control's lifetime. GenerateTimelines clears and
    ''' refills it rather than replacing it, so GroupsItemsControl and both visualizers are given
    ''' this same object each time. Its order is the groups in GroupsSource order, followed by the
    ''' ungrouped timeline when ShowUngroupedEvents is True.
    ''' </summary>
    Private timelines As New ObservableCollection(Of Timeline)
    ''' <summary>
    ''' Per-instance generator, used only by RandomRGBColor to tint the ungrouped timeline each time
    ''' the timelines are rebuilt.
    ''' </summary>
    Private numberGenerator As New Random

    ''' <summary>
    ''' Setup order matters: InitializeComponent creates the named child elements and loads
    ''' Resources, and the next three lines use both. With default values (GroupsSource Nothing,
    ''' ShowUngroupedEvents True, ItemsSource Nothing) the result is a timeline collection holding
    ''' exactly one ungrouped timeline with an empty event list.
    ''' </summary>
    Public Sub New()
        InitializeComponent()
        ' Assigned as a local value, so it outranks any style setter for EventItemControlStyle,
        ' while an explicit assignment or binding made after construction replaces it. A
        ' ResourceDictionary lookup with a missing key returns Nothing rather than throwing, and
        ' CType of Nothing to Style gives Nothing.
        EventItemControlStyle = CType(Resources("DefaultEventItemControlStyle"), Style)
        ' Timelines first, then events: GroupEvents searches the collection that GenerateTimelines
        ' has just built for the timeline without a group.
        GenerateTimelines()
        GroupEvents()
    End Sub
#Region "Static fields"
    ''' <summary>
    ''' Shared default for the FontInfo dependency property, built from the Segoe UI family and the
    ''' value 10. As a metadata default, this one object is the value seen by every instance that
    ''' never sets FontInfo.
    ''' </summary>
    Public Shared ReadOnly Property DefaultFontInfo As FontInfo = New FontInfo(New Media.FontFamily("Segoe UI"),
                                                                               10)
#End Region
#Region "Dependency properties shadowing"
    ''' <summary>
    ''' Registration pattern used by the properties below: name, value type, owner type, and
    ''' metadata holding a default, options and usually a change callback. The registered name
    ''' matches the CLR wrapper name so XAML and bindings resolve it. HourSubdivision defaults to
    ''' None, and its callback only raises HourSubdivisionChanged.
    ''' </summary>
    Public Shared ReadOnly HourSubdivisionProperty As DependencyProperty = DependencyProperty.Register("HourSubdivision",
                                                                                                       GetType(HourSubdivision),
                                                                                                       GetType(DashBoardControl),
                                                                                                       New FrameworkPropertyMetadata(HourSubdivision.None,
                                                                                                                                     FrameworkPropertyMetadataOptions.None,
                                                                                                                                     AddressOf OnHourSubdivisionChanged))
    ''' <summary>
    ''' Defaults to None. A change raises DaySubdivisionChanged and does nothing else here.
    ''' </summary>
    Public Shared ReadOnly DaySubdivisionProperty As DependencyProperty = DependencyProperty.Register("DaySubdivision",
                                                                                                       GetType(DaySubdivision),
                                                                                                       GetType(DashBoardControl),
                                                                                                       New FrameworkPropertyMetadata(DaySubdivision.None,
                                                                                                                                     FrameworkPropertyMetadataOptions.None,
                                                                                                                                     AddressOf OnDaySubdivisionChanged))
    ''' <summary>
    ''' BindsTwoWayByDefault makes a binding on SelectedEvent TwoWay unless another mode is given,
    ''' so the clearing done in OnSelectedEventChanged and its sibling handlers flows back to the
    ''' bound source. The default Nothing means no event is selected.
    ''' </summary>
    Public Shared ReadOnly SelectedEventProperty As DependencyProperty = DependencyProperty.Register("SelectedEvent",
                                                                                                     GetType(ISchedulableEvent),
                                                                                                     GetType(DashBoardControl),
                                                                                                         New FrameworkPropertyMetadata(Nothing,
                                                                                                                                   FrameworkPropertyMetadataOptions.BindsTwoWayByDefault,
                                                                                                                                   AddressOf OnSelectedEventChanged))
    ''' <summary>
    ''' DateTime.MinValue is the "no time selected" marker: OnSelectedTimeChanged clears
    ''' SelectedEvent only for other values, and OnSelectedEventChanged resets the time to this
    ''' value. Like the other selection properties, it binds TwoWay by default.
    ''' </summary>
    Public Shared ReadOnly SelectedTimeProperty As DependencyProperty = DependencyProperty.Register("SelectedTime",
                                                                                                     GetType(DateTime),
                                                                                                     GetType(DashBoardControl),
                                                                                                     New FrameworkPropertyMetadata(DateTime.MinValue,
                                                                                                                                   FrameworkPropertyMetadataOptions.BindsTwoWayByDefault,
                                                                                                                                   AddressOf OnSelectedTimeChanged))
    ''' <summary>
    ''' Nothing means no group is selected; a non-Nothing group clears SelectedEvent but leaves
    ''' SelectedTime as it is. Binds TwoWay by default.
    ''' </summary>
    Public Shared ReadOnly SelectedGroupProperty As DependencyProperty = DependencyProperty.Register("SelectedGroup",
                                                                                                       GetType(ISchedulableGroup),
                                                                                                       GetType(DashBoardControl),
                                                                                                       New FrameworkPropertyMetadata(Nothing,
                                                                                                                                     FrameworkPropertyMetadataOptions.BindsTwoWayByDefault,
                                                                                                                                     AddressOf OnSelectedGroupChanged))
    ''' <summary>
    ''' Source of the group timelines. Each element must implement ISchedulableGroup, because
    ''' GenerateTimelines converts them with Cast, which throws InvalidCastException on the first
    ''' element that does not. When the value implements INotifyCollectionChanged, changes inside it
    ''' are followed as well.
    ''' </summary>
    Public Shared ReadOnly GroupsSourceProperty As DependencyProperty = DependencyProperty.Register("GroupsSource",
                                                                                                     GetType(IEnumerable),
                                                                                                     GetType(DashBoardControl),
                                                                                                     New FrameworkPropertyMetadata(Nothing,
                                                                                                                                   FrameworkPropertyMetadataOptions.None,
                                                                                                                                   AddressOf OnGroupsSourceChanged))
    ''' <summary>
    ''' Date.Today is evaluated once, when the shared fields are initialised, so an instance created
    ''' on a later day in the same process still defaults to the date of that first initialisation.
    ''' Start and end both default to that same date.
    ''' </summary>
    Public Shared ReadOnly StartTimeVisualizedProperty As DependencyProperty = DependencyProperty.Register("StartTimeVisualized",
                                                                                                           GetType(DateTime),
                                                                                                           GetType(DashBoardControl),
                                                                                                           New FrameworkPropertyMetadata(Date.Today,
                                                                                                                                         FrameworkPropertyMetadataOptions.None,
                                                                                                                                         AddressOf OnStartTimeVisualizedChanged))
    ''' <summary>
    ''' Defaults to the same date as StartTimeVisualized. The two bounds are stored independently,
    ''' and a change here only raises EndTimeVisualizedChanged.
    ''' </summary>
    Public Shared ReadOnly EndTimeVisualizedProperty As DependencyProperty = DependencyProperty.Register("EndTimeVisualized",
                                                                                                         GetType(DateTime),
                                                                                                         GetType(DashBoardControl),
                                                                                                         New FrameworkPropertyMetadata(Date.Today,
                                                                                                                                       FrameworkPropertyMetadataOptions.None,
                                                                                                                                       AddressOf OnEndTimeVisualizedChanged))
    ''' <summary>
    ''' Start of the shown part of each day, as a time of day, defaulting to TimeSpan.Zero, which is
    ''' midnight.
    ''' </summary>
    Public Shared ReadOnly DailyStartTimeShownProperty As DependencyProperty = DependencyProperty.Register("DailyStartTimeShown",
                                                                                                           GetType(TimeSpan),
                                                                                                           GetType(DashBoardControl),
                                                                                                           New FrameworkPropertyMetadata(TimeSpan.Zero,
                                                                                                                                         FrameworkPropertyMetadataOptions.None,
                                                                                                                                         AddressOf OnDailyStartTimeShownChanged))
    ''' <summary>
    ''' The default is TimeSpan.Zero plus 23 hours, which is 23:00:00, so the default daily window
    ''' runs from 00:00 to 23:00.
    ''' </summary>
    Public Shared ReadOnly DailyEndTimeShownProperty As DependencyProperty = DependencyProperty.Register("DailyEndTimeShown",
                                                                                                         GetType(TimeSpan),
                                                                                                         GetType(DashBoardControl),
                                                                                                         New FrameworkPropertyMetadata(TimeSpan.Zero.Add(New TimeSpan(23, 0, 0)),
                                                                                                                                       FrameworkPropertyMetadataOptions.None,
                                                                                                                                       AddressOf OnDailyEndTimeShownChanged))
    ''' <summary>
    ''' Events to show. Each element must implement ISchedulableEvent, because GroupEvents casts all
    ''' of them. They are copied only into the ungrouped timeline, and only while
    ''' ShowUngroupedEvents is True.
    ''' </summary>
    Public Shared ReadOnly ItemsSourceProperty As DependencyProperty = DependencyProperty.Register("ItemsSource",
                                                                                                   GetType(IEnumerable),
                                                                                                   GetType(DashBoardControl),
                                                                                                   New FrameworkPropertyMetadata(Nothing,
                                                                                                                                 FrameworkPropertyMetadataOptions.None,
                                                                                                                                 AddressOf OnItemsSourceChanged))
    ''' <summary>
    ''' Default Nothing. The callback only raises CellContextMenuChanged, and nothing in this class
    ''' attaches the menu to cells.
    ''' </summary>
    Public Shared ReadOnly CellContextMenuProperty As DependencyProperty = DependencyProperty.Register("CellContextMenu",
                                                                                                       GetType(ContextMenu),
                                                                                                       GetType(DashBoardControl),
                                                                                                       New FrameworkPropertyMetadata(Nothing,
                                                                                                                                     FrameworkPropertyMetadataOptions.None,
                                                                                                                                     AddressOf OnCellContextMenuChanged))

    ''' <summary>
    ''' Default True. Toggling it rebuilds all timelines, which adds or drops the ungrouped
    ''' timeline, and then refills the events.
    ''' </summary>
    Public Shared ReadOnly ShowUngroupedEventsProperty As DependencyProperty = DependencyProperty.Register("ShowUngroupedEvents",
                                                                                                           GetType(Boolean),
                                                                                                           GetType(DashBoardControl),
                                                                                                           New FrameworkPropertyMetadata(True,
                                                                                                                                         FrameworkPropertyMetadataOptions.None,
                                                                                                                                         AddressOf OnShowUngroupedEventsChanged))
    ''' <summary>
    ''' Default False. A change only raises GroupDaysInWeeksChanged.
    ''' </summary>
    Public Shared ReadOnly GroupDaysInWeeksProperty As DependencyProperty = DependencyProperty.Register("GroupDaysInWeeks",
                                                                                                   GetType(Boolean),
                                                                                                   GetType(DashBoardControl),
                                                                                                   New FrameworkPropertyMetadata(False,
                                                                                                                                 FrameworkPropertyMetadataOptions.None,
                                                                                                                                 AddressOf OnGroupDaysInWeeksChanged))
    ''' <summary>
    ''' Apart from EventItemControlStyle, this is the only property here with no change callback, so
    ''' changing it raises no routed event.
    ''' </summary>
    Public Shared ReadOnly ShowGroupHeadersProperty As DependencyProperty = DependencyProperty.Register("ShowGroupHeaders",
                                                                                                   GetType(Boolean),
                                                                                                   GetType(DashBoardControl),
                                                                                                   New FrameworkPropertyMetadata(True,
                                                                                                                                 FrameworkPropertyMetadataOptions.None))
    ''' <summary>
    ''' Default False. On a change, True makes WeeklyTimelinesVisualizer visible and False makes
    ''' DailyPeriodTimelineVisualizerControl visible. The callback runs only on a change, so the
    ''' default value itself never touches visibility.
    ''' </summary>
    Public Shared ReadOnly UseDayTimeUnitProperty As DependencyProperty = DependencyProperty.Register("UseDayTimeUnit",
                                                                                                           GetType(Boolean),
                                                                                                           GetType(DashBoardControl),
                                                                                                           New FrameworkPropertyMetadata(False,
                                                                                                                                         FrameworkPropertyMetadataOptions.None,
                                                                                                                                         AddressOf OnUseDayTimeUnitChanged))
    ''' <summary>
    ''' Default False. A change only raises ShowOnlyWorkingDaysChanged.
    ''' </summary>
    Public Shared ReadOnly ShowOnlyWorkingDaysProperty As DependencyProperty = DependencyProperty.Register("ShowOnlyWorkingDays",
                                                                                                           GetType(Boolean),
                                                                                                           GetType(DashBoardControl),
                                                                                                           New FrameworkPropertyMetadata(False,
                                                                                                                                         FrameworkPropertyMetadataOptions.None,
                                                                                                                                         AddressOf OnShowOnlyWorkingDaysChanged))

    ''' <summary>
    ''' The literal 115.0 keeps the default a Double. An Integer default would not match the
    ''' registered Double type, and registration would throw.
    ''' </summary>
    Public Shared ReadOnly ColumnWidthProperty As DependencyProperty = DependencyProperty.Register("ColumnWidth",
                                                                                                   GetType(Double),
                                                                                                   GetType(DashBoardControl),
                                                                                                   New FrameworkPropertyMetadata(115.0,
                                                                                                                                 FrameworkPropertyMetadataOptions.None,
                                                                                                                                 AddressOf OnColumnWidthChanged))
    ''' <summary>
    ''' Default 50.0, again a Double literal to match the registered type.
    ''' </summary>
    Public Shared ReadOnly MinRowHeightProperty As DependencyProperty = DependencyProperty.Register("MinRowHeight",
                                                                                                   GetType(Double),
                                                                                                   GetType(DashBoardControl),
                                                                                                   New FrameworkPropertyMetadata(50.0,
                                                                                                                                 FrameworkPropertyMetadataOptions.None,
                                                                                                                                 AddressOf OnMinRowHeightChanged))
    ''' <summary>
    ''' Default Monday. A change only raises WeekStartsAtChanged.
    ''' </summary>
    Public Shared ReadOnly WeekStartsAtProperty As DependencyProperty = DependencyProperty.Register("WeekStartsAt",
                                                                                                   GetType(DayOfWeek),
                                                                                                   GetType(DashBoardControl),
                                                                                                   New FrameworkPropertyMetadata(DayOfWeek.Monday,
                                                                                                                                 FrameworkPropertyMetadataOptions.None,
                                                                                                                                 AddressOf OnWeekStartsAtChanged))
    ''' <summary>
    ''' A transparent brush by default, so the column shows no tint until a brush is supplied. The
    ''' default brush is one object for every control that keeps the default.
    ''' </summary>
    Public Shared ReadOnly CurrentDayColumnColorProperty As DependencyProperty = DependencyProperty.Register("CurrentDayColumnColor",
                                                                                                           GetType(SolidColorBrush),
                                                                                                           GetType(DashBoardControl),
                                                                                                           New FrameworkPropertyMetadata(New SolidColorBrush(Media.Colors.Transparent),
                                                                                                                                         FrameworkPropertyMetadataOptions.None,
                                                                                                                                         AddressOf OnCurrentDayColumnColorChanged))
    ''' <summary>
    ''' Also transparent by default, in the same way as CurrentDayColumnColor.
    ''' </summary>
    Public Shared ReadOnly WeekendDayColumnColorProperty As DependencyProperty = DependencyProperty.Register("WeekendDayColumnColor",
                                                                                                             GetType(SolidColorBrush),
                                                                                                             GetType(DashBoardControl),
                                                                                                             New FrameworkPropertyMetadata(New SolidColorBrush(Media.Colors.Transparent),
                                                                                                                                           FrameworkPropertyMetadataOptions.None,
                                                                                                                                           AddressOf OnWeekendDayColumnColorChanged))
    ''' <summary>
    ''' DefaultFontInfo must already be initialised when this registration runs. Shared fields
    ''' initialise in declaration order, which is why DefaultFontInfo is declared above.
    ''' </summary>
    Public Shared ReadOnly FontInfoProperty As DependencyProperty = DependencyProperty.Register("FontInfo",
                                                                                                GetType(FontInfo),
                                                                                                GetType(DashBoardControl),
                                                                                                New FrameworkPropertyMetadata(DefaultFontInfo,
                                                                                                                              FrameworkPropertyMetadataOptions.None,
                                                                                                                              AddressOf OnFontInfoChanged))

    ''' <summary>
    ''' There is no default value and no callback. The constructor supplies the initial value from
    ''' resources.
    ''' </summary>
    Public Shared ReadOnly EventItemControlStyleProperty As DependencyProperty = DependencyProperty.Register("EventItemControlStyle",
                                                                                                             GetType(Style),
                                                                                                             GetType(DashBoardControl),
                                                                                                             New FrameworkPropertyMetadata(Nothing,
                                                                                                                                           FrameworkPropertyMetadataOptions.None))
#End Region
#Region "Properties shadowing"
    ''' <summary>
    ''' XAML and bindings set dependency properties by calling SetValue directly and skip these CLR
    ''' wrappers, so each wrapper must do nothing beyond GetValue and SetValue. Any reaction to a
    ''' change belongs in the registered callback. GetValue returns Object, which is converted to
    ''' the declared type on return.
    ''' </summary>
    Public Property HourSubdivision() As HourSubdivision
        Get
            Return GetValue(HourSubdivisionProperty)
        End Get
        Set(ByVal value As HourSubdivision)
            SetValue(HourSubdivisionProperty, value)
        End Set
    End Property
    Public Property DaySubdivision() As DaySubdivision
        Get
            Return GetValue(DaySubdivisionProperty)
        End Get
        Set(ByVal value As DaySubdivision)
            SetValue(DaySubdivisionProperty, value)
        End Set
    End Property
    ''' <summary>
    ''' Assigning here goes through SetValue, so OnSelectedEventChanged runs exactly as it would for
    ''' a binding update, including the clearing of the other selections.
    ''' </summary>
    Public Property SelectedEvent() As ISchedulableEvent
        Get
            Return GetValue(SelectedEventProperty)
        End Get
        Set(ByVal value As ISchedulableEvent)
            SetValue(SelectedEventProperty, value)
        End Set
    End Property
    Public Property SelectedTime() As DateTime
        Get
            Return GetValue(SelectedTimeProperty)
        End Get
        Set(ByVal value As DateTime)
            SetValue(SelectedTimeProperty, value)
        End Set
    End Property
    Public Property SelectedGroup() As ISchedulableGroup
        Get
            Return GetValue(SelectedGroupProperty)
        End Get
        Set(ByVal value As ISchedulableGroup)
            SetValue(SelectedGroupProperty, value)
        End Set
    End Property
    Public Property GroupsSource() As System.Collections.IEnumerable
        Get
            Return GetValue(GroupsSourceProperty)
        End Get
        Set(ByVal value As System.Collections.IEnumerable)
            SetValue(GroupsSourceProperty, value)
        End Set
    End Property
    ''' <summary>
    ''' The value is stored as given. It is not rounded to midnight and not compared with
    ''' EndTimeVisualized.
    ''' </summary>
    Public Property StartTimeVisualized() As DateTime
        Get
            Return GetValue(StartTimeVisualizedProperty)
        End Get
        Set(ByVal value As DateTime)
            SetValue(StartTimeVisualizedProperty, value)
        End Set
    End Property
    Public Property EndTimeVisualized() As DateTime
        Get
            Return GetValue(EndTimeVisualizedProperty)
        End Get
        Set(ByVal value As DateTime)
            SetValue(EndTimeVisualizedProperty, value)
        End Set
    End Property
    ''' <summary>
    ''' No validation callback is registered, so any TimeSpan is accepted, including values outside
    ''' a single day.
    ''' </summary>
    Public Property DailyStartTimeShown() As TimeSpan
        Get
            Return GetValue(DailyStartTimeShownProperty)

        End Get
        Set(ByVal value As TimeSpan)
            SetValue(DailyStartTimeShownProperty, value)
        End Set
    End Property
    Public Property DailyEndTimeShown() As TimeSpan
        Get
            Return GetValue(DailyEndTimeShownProperty)

        End Get
        Set(ByVal value As TimeSpan)
            SetValue(DailyEndTimeShownProperty, value)
        End Set
    End Property

    ''' <summary>
    ''' Replacing the collection runs the detach, regroup and attach sequence in
    ''' OnItemsSourceChanged. Changes made inside the same collection reach the control only if it
    ''' implements INotifyCollectionChanged.
    ''' </summary>
    Public Property ItemsSource() As IEnumerable
        Get
            Return GetValue(ItemsSourceProperty)
        End Get
        Set(ByVal value As IEnumerable)
            SetValue(ItemsSourceProperty, value)
        End Set
    End Property
    Public Property CellContextMenu() As ContextMenu
        Get
            Return GetValue(CellContextMenuProperty)
        End Get
        Set(ByVal value As ContextMenu)
            SetValue(CellContextMenuProperty, value)
        End Set
    End Property
    ''' <summary>
    ''' Unlike most flags here, this one rebuilds the timelines whenever it changes.
    ''' </summary>
    Public Property ShowUngroupedEvents() As Boolean
        Get
            Return GetValue(ShowUngroupedEventsProperty)
        End Get
        Set(ByVal value As Boolean)
            SetValue(ShowUngroupedEventsProperty, value)
        End Set
    End Property
    Public Property GroupDaysInWeeks() As Boolean
        Get
            Return GetValue(GroupDaysInWeeksProperty)
        End Get
        Set(ByVal value As Boolean)
            SetValue(GroupDaysInWeeksProperty, value)
        End Set
    End Property
    Public Property ShowGroupHeaders() As Boolean
        Get
            Return GetValue(ShowGroupHeadersProperty)
        End Get
        Set(ByVal value As Boolean)
            SetValue(ShowGroupHeadersProperty, value)
        End Set
    End Property
    ''' <summary>
    ''' Switches which of the two visualizers is visible, through OnUseDayTimeUnitChanged.
    ''' </summary>
    Public Property UseDayTimeUnit() As Boolean
        Get
            Return GetValue(UseDayTimeUnitProperty)
        End Get
        Set(ByVal value As Boolean)
            SetValue(UseDayTimeUnitProperty, value)
        End Set
    End Property
    Public Property ShowOnlyWorkingDays() As Boolean
        Get
            Return GetValue(ShowOnlyWorkingDaysProperty)
        End Get
        Set(ByVal value As Boolean)
            SetValue(ShowOnlyWorkingDaysProperty, value)
        End Set
    End Property

    Public Property ColumnWidth() As Double
        Get
            Return GetValue(ColumnWidthProperty)
        End Get
        Set(ByVal value As Double)
            SetValue(ColumnWidthProperty, value)
        End Set
    End Property
    Public Property MinRowHeight() As Double
        Get
            Return GetValue(MinRowHeightProperty)
        End Get
        Set(ByVal value As Double)
            SetValue(MinRowHeightProperty, value)
        End Set
    End Property
    Public Property WeekStartsAt() As DayOfWeek
        Get
            Return GetValue(WeekStartsAtProperty)
        End Get
        Set(ByVal value As DayOfWeek)
            SetValue(WeekStartsAtProperty, value)
        End Set
    End Property
    Public Property CurrentDayColumnColor() As SolidColorBrush
        Get
            Return GetValue(CurrentDayColumnColorProperty)
        End Get
        Set(ByVal value As SolidColorBrush)
            SetValue(CurrentDayColumnColorProperty, value)
        End Set
    End Property
    Public Property WeekendDayColumnColor() As SolidColorBrush
        Get
            Return GetValue(WeekendDayColumnColorProperty)
        End Get
        Set(ByVal value As SolidColorBrush)
            SetValue(WeekendDayColumnColorProperty, value)
        End Set
    End Property
    Public Property FontInfo() As FontInfo
        Get
            Return GetValue(FontInfoProperty)
        End Get
        Set(ByVal value As FontInfo)
            SetValue(FontInfoProperty, value)
        End Set
    End Property
    Public Property EventItemControlStyle() As Style
        Get
            Return GetValue(EventItemControlStyleProperty)
        End Get
        Set(ByVal value As Style)
            SetValue(EventItemControlStyleProperty, value)
        End Set
    End Property
#End Region
#Region "Event handlers"
    ''' <summary>
    ''' Shared callback pattern repeated below. WPF passes the changed instance as source, so the
    ''' cast works for instances of this control. The equality guard skips notifications whose old
    ''' and new values are equal, and the instance method does the actual work.
    ''' </summary>
    Private Shared Sub OnShowOnlyWorkingDaysChanged(ByVal source As DependencyObject, ByVal e As DependencyPropertyChangedEventArgs)
        If Not Object.Equals(e.OldValue, e.NewValue) Then
            Dim basedObject As DashBoardControl = CType(source, DashBoardControl)
            basedObject.OnShowOnlyWorkingDaysChanged()
        End If
    End Sub
    ''' <summary>
    ''' The args are built with the routed event identifier, which UIElement.RaiseEvent uses to find
    ''' handlers. The custom event ignores the sender argument, and raising sets the event's Source
    ''' to this control.
    ''' </summary>
    Protected Sub OnShowOnlyWorkingDaysChanged()
        Dim e As New RoutedEventArgs(ShowOnlyWorkingDaysChangedEvent)
        RaiseEvent ShowOnlyWorkingDaysChanged(Me, e)
    End Sub
    Private Shared Sub OnGroupDaysInWeeksChanged(ByVal source As DependencyObject, ByVal e As DependencyPropertyChangedEventArgs)
        If Not Object.Equals(e.OldValue, e.NewValue) Then
            Dim basedObject As DashBoardControl = CType(source, DashBoardControl)
            basedObject.OnGroupDaysInWeeksChanged()
        End If
    End Sub
    ''' <summary>
    ''' Only the notification is raised; nothing in this class regroups days by week.
    ''' </summary>
    Protected Sub OnGroupDaysInWeeksChanged()
        Dim e As New RoutedEventArgs(GroupDaysInWeeksChangedEvent)
        RaiseEvent GroupDaysInWeeksChanged(Me, e)
    End Sub
    Private Shared Sub OnHourSubdivisionChanged(ByVal source As DependencyObject, ByVal e As DependencyPropertyChangedEventArgs)
        If Not Object.Equals(e.OldValue, e.NewValue) Then
            Dim basedObject As DashBoardControl = CType(source, DashBoardControl)
            basedObject.OnHourSubdivisionChanged()
        End If
    End Sub
    ''' <summary>
    ''' Only raises the event; no timeline is rebuilt for a new hour subdivision.
    ''' </summary>
    Protected Sub OnHourSubdivisionChanged()
        Dim e As New RoutedEventArgs(HourSubdivisionChangedEvent)
        RaiseEvent HourSubdivisionChanged(Me, e)
    End Sub
    Private Shared Sub OnDaySubdivisionChanged(ByVal source As DependencyObject, ByVal e As DependencyPropertyChangedEventArgs)
        If Not Object.Equals(e.OldValue, e.NewValue) Then
            Dim basedObject As DashBoardControl = CType(source, DashBoardControl)
            basedObject.OnDaySubdivisionChanged()
        End If
    End Sub
    ''' <summary>
    ''' Only raises the event; no timeline is rebuilt for a new day subdivision.
    ''' </summary>
    Protected Sub OnDaySubdivisionChanged()
        Dim e As New RoutedEventArgs(DaySubdivisionChangedEvent)
        RaiseEvent DaySubdivisionChanged(Me, e)
    End Sub
    ''' <summary>
    ''' Raised for double clicks forwarded from either visualizer. The mouse details are not passed
    ''' on, so handlers receive plain RoutedEventArgs and must read state such as SelectedEvent
    ''' themselves.
    ''' </summary>
    Protected Sub OnEventMouseDoubleClick()
        Dim e As New RoutedEventArgs(EventMouseDoubleClickEvent)
        RaiseEvent EventMouseDoubleClick(Me, e)
    End Sub

    ''' <summary>
    ''' Order matters. The handler on the old collection is removed first, so its later changes stop
    ''' regrouping this control. GroupEvents then runs on the new value, and only afterwards is the
    ''' new collection watched. A Nothing or non-notifying old or new value is skipped by the type
    ''' tests.
    ''' </summary>
    Private Shared Sub OnItemsSourceChanged(ByVal source As DependencyObject, ByVal e As DependencyPropertyChangedEventArgs)
        If Not Object.Equals(e.OldValue, e.NewValue) Then
            Dim basedObject As DashBoardControl = CType(source, DashBoardControl)
            basedObject.RemoveItemsSourceCollectionChangedHandler(e.OldValue)
            basedObject.OnItemsSourceChanged()
            basedObject.AddItemsSourceCollectionChangedHandler()
        End If
    End Sub
    ''' <summary>
    ''' Regroups before raising, so handlers of ItemsSourceChanged already see the ungrouped
    ''' timeline refilled. Timelines are not regenerated, so the group timelines and the ungrouped
    ''' timeline's colour stay as they were.
    ''' </summary>
    Protected Sub OnItemsSourceChanged()
        GroupEvents()
        Dim e As New RoutedEventArgs(ItemsSourceChangedEvent)
        RaiseEvent ItemsSourceChanged(Me, e)
    End Sub
    ''' <summary>
    ''' Same detach, rebuild and attach order as for ItemsSource, but here the rebuild regenerates
    ''' all timelines before regrouping.
    ''' </summary>
    Private Shared Sub OnGroupsSourceChanged(ByVal source As DependencyObject, ByVal e As DependencyPropertyChangedEventArgs)
        If Not Object.Equals(e.OldValue, e.NewValue) Then
            Dim basedObject As DashBoardControl = CType(source, DashBoardControl)
            basedObject.RemoveGroupsSourceCollectionChangedHandler(e.OldValue)
            basedObject.OnGroupsSourceChanged()
            basedObject.AddGroupsSourceCollectionChangedHandler()
        End If
    End Sub
    ''' <summary>
    ''' CollectionChangedEventManager holds the subscription weakly, so the source collection does
    ''' not keep this control alive. A collection without INotifyCollectionChanged, such as a plain
    ''' List, is read only when GroupsSource is reassigned or another rebuild runs.
    ''' </summary>
    Private Sub AddGroupsSourceCollectionChangedHandler()
        If TypeOf GroupsSource Is INotifyCollectionChanged Then
            CollectionChangedEventManager.AddHandler(CType(GroupsSource, INotifyCollectionChanged), AddressOf OnGroupsSourceCollectionChanged)
        End If
    End Sub
    ''' <summary>
    ''' Takes the old value from the change args, because GroupsSource already holds the new one at
    ''' this point. RemoveHandler gets the same method as AddHandler did, so the earlier
    ''' subscription is found and removed.
    ''' </summary>
    Private Sub RemoveGroupsSourceCollectionChangedHandler(ByVal oldValue As Object)
        If TypeOf oldValue Is INotifyCollectionChanged Then
            CollectionChangedEventManager.RemoveHandler(CType(oldValue, INotifyCollectionChanged), AddressOf OnGroupsSourceCollectionChanged)
        End If
    End Sub
    ''' <summary>
    ''' A change inside the group collection is handled like a new GroupsSource: timelines are
    ''' rebuilt and events regrouped. GroupsSourceChanged is not raised for it.
    ''' </summary>
    Private Sub OnGroupsSourceCollectionChanged(ByVal sender As Object, ByVal e As NotifyCollectionChangedEventArgs)
        Select Case e.Action
            ' Only Add, Remove, Replace and Reset cause a rebuild. Move leaves the timelines as
            ' they are. A group swapped in place, for example through an ObservableCollection
            ' indexer, causes a rebuild like an Add or Remove.
            Case NotifyCollectionChangedAction.Add, NotifyCollectionChangedAction.Remove, NotifyCollectionChangedAction.Replace, NotifyCollectionChangedAction.Reset

                ' Each regeneration creates a new ungrouped timeline with a new random colour, so
                ' adding a single group also changes the colour of the ungrouped timeline.
                GenerateTimelines()
                GroupEvents()
        End Select

    End Sub

    ''' <summary>
    ''' Mirrors AddGroupsSourceCollectionChangedHandler for the event collection, but item changes
    ''' lead only to GroupEvents.
    ''' </summary>
    Private Sub AddItemsSourceCollectionChangedHandler()
        If TypeOf ItemsSource Is INotifyCollectionChanged Then
            CollectionChangedEventManager.AddHandler(CType(ItemsSource, INotifyCollectionChanged), AddressOf OnItemsSourceCollectionChanged)
        End If
    End Sub
    ''' <summary>
    ''' Called with the previous value before the new collection is attached, so one control is
    ''' never subscribed to both collections.
    ''' </summary>
    Private Sub RemoveItemsSourceCollectionChangedHandler(ByVal oldValue As Object)
        If TypeOf oldValue Is INotifyCollectionChanged Then
            CollectionChangedEventManager.RemoveHandler(CType(oldValue, INotifyCollectionChanged), AddressOf OnItemsSourceCollectionChanged)
        End If
    End Sub
    ''' <summary>
    ''' Unlike the property callback, a change inside the collection regroups without raising
    ''' ItemsSourceChanged.
    ''' </summary>
    Private Sub OnItemsSourceCollectionChanged(ByVal sender As Object, ByVal e As NotifyCollectionChangedEventArgs)
        Select Case e.Action
            ' A change of items leaves the timelines as they are and refills only the ungrouped
            ' timeline's events. Move is ignored. An event replaced in place is regrouped like an
            ' Add or Remove.
            Case NotifyCollectionChangedAction.Add, NotifyCollectionChangedAction.Remove, NotifyCollectionChangedAction.Replace, NotifyCollectionChangedAction.Reset

                GroupEvents()

        End Select
    End Sub
    ''' <summary>
    ''' Timelines before events, then the notification, so handlers see the finished state. Events
    ''' held by the previous ungrouped timeline are dropped with it and copied afresh from
    ''' ItemsSource into the new one.
    ''' </summary>
    Protected Sub OnGroupsSourceChanged()
        GenerateTimelines()
        GroupEvents()
        Dim e As New RoutedEventArgs(GroupsSourceChangedEvent)
        RaiseEvent GroupsSourceChanged(Me, e)
    End Sub

    ''' <summary>
    ''' Same guard-and-forward pattern. A change of menu does nothing here beyond the notification.
    ''' </summary>
    Private Shared Sub OnCellContextMenuChanged(ByVal source As DependencyObject, ByVal e As DependencyPropertyChangedEventArgs)
        If Not Object.Equals(e.OldValue, e.NewValue) Then
            Dim basedObject As DashBoardControl = CType(source, DashBoardControl)
            basedObject.OnCellContextMenuChanged()
        End If
    End Sub
    ''' <summary>
    ''' Raises CellContextMenuChanged; the new menu is not attached to anything in this class.
    ''' </summary>
    Protected Sub OnCellContextMenuChanged()
        Dim e As New RoutedEventArgs(CellContextMenuChangedEvent)
        RaiseEvent CellContextMenuChanged(Me, e)
    End Sub
    Private Shared Sub OnSelectedEventChanged(ByVal source As DependencyObject, ByVal e As DependencyPropertyChangedEventArgs)
        If Not Object.Equals(e.OldValue, e.NewValue) Then
            Dim basedObject As DashBoardControl = CType(source, DashBoardControl)
            basedObject.OnSelectedEventChanged()
        End If
    End Sub
    ''' <summary>
    ''' Only a non-Nothing event clears the others. Worked example: with SelectedGroup = G and
    ''' SelectedTime = T, setting SelectedEvent = E first sets the group to Nothing, which raises
    ''' SelectedGroupChanged without clearing anything more. It then sets the time to MinValue,
    ''' which raises SelectedTimeChanged and leaves E alone, and finally raises
    ''' SelectedEventChanged. Handlers therefore see group, time, then event notifications.
    ''' </summary>
    Protected Sub OnSelectedEventChanged()
        If SelectedEvent IsNot Nothing Then
            SelectedGroup = Nothing
            SelectedTime = DateTime.MinValue
        End If
        Dim e As New RoutedEventArgs(SelectedEventChangedEvent)
        RaiseEvent SelectedEventChanged(Me, e)
    End Sub
    Private Shared Sub OnSelectedTimeChanged(ByVal source As DependencyObject, ByVal e As DependencyPropertyChangedEventArgs)
        If Not Object.Equals(e.OldValue, e.NewValue) Then
            Dim basedObject As DashBoardControl = CType(source, DashBoardControl)
            basedObject.OnSelectedTimeChanged()
        End If
    End Sub
    ''' <summary>
    ''' Only a real time, not MinValue, clears the event, and SelectedGroup is left alone, so a time
    ''' and a group can be selected together. Example: with SelectedEvent = E, setting SelectedTime
    ''' = T sets the event to Nothing, whose handler clears nothing more and raises
    ''' SelectedEventChanged. SelectedTimeChanged follows.
    ''' </summary>
    Protected Sub OnSelectedTimeChanged()
        If SelectedTime <> DateTime.MinValue Then
            SelectedEvent = Nothing
        End If
        Dim e As New RoutedEventArgs(SelectedTimeChangedEvent)
        RaiseEvent SelectedTimeChanged(Me, e)
    End Sub
    Private Shared Sub OnSelectedGroupChanged(ByVal source As DependencyObject, ByVal e As DependencyPropertyChangedEventArgs)
        If Not Object.Equals(e.OldValue, e.NewValue) Then
            Dim basedObject As DashBoardControl = CType(source, DashBoardControl)
            basedObject.OnSelectedGroupChanged()
        End If
    End Sub
    ''' <summary>
    ''' A group clears the event but not the time. Setting the group to Nothing changes nothing
    ''' else. No loop arises, because clearing SelectedEvent re-enters OnSelectedEventChanged with
    ''' Nothing, which skips its clearing block.
    ''' </summary>
    Protected Sub OnSelectedGroupChanged()
        If SelectedGroup IsNot Nothing Then
            SelectedEvent = Nothing
        End If
        Dim e As New RoutedEventArgs(SelectedGroupChangedEvent)
        RaiseEvent SelectedGroupChanged(Me, e)
    End Sub
    Private Shared Sub OnShowUngroupedEventsChanged(ByVal source As DependencyObject, ByVal e As DependencyPropertyChangedEventArgs)
        If Not Object.Equals(e.OldValue, e.NewValue) Then
            Dim basedObject As DashBoardControl = CType(source, DashBoardControl)
            basedObject.OnShowUngroupedEventsChanged()
        End If
    End Sub
    ''' <summary>
    ''' A full rebuild is needed, not only GroupEvents, because this flag decides whether the
    ''' ungrouped timeline exists at all. Turning it off removes that timeline. Turning it on adds a
    ''' new one with a fresh random colour and the current ItemsSource items.
    ''' </summary>
    Protected Sub OnShowUngroupedEventsChanged()
        GenerateTimelines()
        GroupEvents()
        Dim e As New RoutedEventArgs(ShowUngroupedEventsChangedEvent)
        RaiseEvent ShowUngroupedEventsChanged(Me, e)
    End Sub

    Private Shared Sub OnUseDayTimeUnitChanged(ByVal source As DependencyObject, ByVal e As DependencyPropertyChangedEventArgs)
        If Not Object.Equals(e.OldValue, e.NewValue) Then
            Dim basedObject As DashBoardControl = CType(source, DashBoardControl)
            basedObject.OnUseDayTimeUnitChanged()
        End If
    End Sub
    ''' <summary>
    ''' Both visualizers are collapsed first, so exactly one is visible after each change. Both are
    ''' given the same timelines by GroupEvents, so switching needs no regrouping.
    ''' </summary>
    Protected Sub OnUseDayTimeUnitChanged()
        WeeklyTimelinesVisualizer.Visibility = Visibility.Collapsed
        DailyPeriodTimelineVisualizerControl.Visibility = Visibility.Collapsed
        If UseDayTimeUnit Then
            WeeklyTimelinesVisualizer.Visibility = Visibility.Visible
        Else
            DailyPeriodTimelineVisualizerControl.Visibility = Visibility.Visible
        End If
        Dim e As New RoutedEventArgs(UseDayTimeUnitChangedEvent)
        RaiseEvent UseDayTimeUnitChanged(Me, e)
    End Sub
    Private Shared Sub OnColumnWidthChanged(ByVal source As DependencyObject, ByVal e As DependencyPropertyChangedEventArgs)
        If Not Object.Equals(e.OldValue, e.NewValue) Then
            Dim basedObject As DashBoardControl = CType(source, DashBoardControl)
            basedObject.OnColumnWidthChanged()
        End If
    End Sub

    ''' <summary>
    ''' Only raises the event; the code here does not use the new width itself.
    ''' </summary>
    Protected Sub OnColumnWidthChanged()
        Dim e As New RoutedEventArgs(ColumnWidthChangedEvent)
        RaiseEvent ColumnWidthChanged(Me, e)
    End Sub
    Private Shared Sub OnMinRowHeightChanged(ByVal source As DependencyObject, ByVal e As DependencyPropertyChangedEventArgs)
        If Not Object.Equals(e.OldValue, e.NewValue) Then
            Dim basedObject As DashBoardControl = CType(source, DashBoardControl)
            basedObject.OnMinRowHeightChanged()
        End If
    End Sub

    ''' <summary>
    ''' Only raises the event; the code here does not apply the new minimum height.
    ''' </summary>
    Protected Sub OnMinRowHeightChanged()
        Dim e As New RoutedEventArgs(MinRowHeightChangedEvent)
        RaiseEvent MinRowHeightChanged(Me, e)
    End Sub
    Private Shared Sub OnWeekStartsAtChanged(ByVal source As DependencyObject, ByVal e As DependencyPropertyChangedEventArgs)
        If Not Object.Equals(e.OldValue, e.NewValue) Then
            Dim basedObject As DashBoardControl = CType(source, DashBoardControl)
            basedObject.OnWeekStartsAtChanged()
        End If
    End Sub

    ''' <summary>
    ''' Only raises the event. GroupEvents does not depend on the first day of the week, so no
    ''' regrouping is needed.
    ''' </summary>
    Protected Sub OnWeekStartsAtChanged()
        Dim e As New RoutedEventArgs(WeekStartsAtChangedEvent)
        RaiseEvent WeekStartsAtChanged(Me, e)
    End Sub
    Private Shared Sub OnStartTimeVisualizedChanged(ByVal source As DependencyObject, ByVal e As DependencyPropertyChangedEventArgs)
        If Not Object.Equals(e.OldValue, e.NewValue) Then
            Dim basedObject As DashBoardControl = CType(source, DashBoardControl)
            basedObject.OnStartTimeVisualizedChanged()
        End If
    End Sub
    ''' <summary>
    ''' Raising is the only effect; the timelines are not filtered to the new start here.
    ''' </summary>
    Protected Sub OnStartTimeVisualizedChanged()
        Dim e As New RoutedEventArgs(StartTimeVisualizedChangedEvent)
        RaiseEvent StartTimeVisualizedChanged(Me, e)
    End Sub
    Private Shared Sub OnEndTimeVisualizedChanged(ByVal source As DependencyObject, ByVal e As DependencyPropertyChangedEventArgs)
        If Not Object.Equals(e.OldValue, e.NewValue) Then
            Dim basedObject As DashBoardControl = CType(source, DashBoardControl)
            basedObject.OnEndTimeVisualizedChanged()
        End If
    End Sub
    ''' <summary>
    ''' Raising is the only effect; the timelines are not filtered to the new end here.
    ''' </summary>
    Protected Sub OnEndTimeVisualizedChanged()
        Dim e As New RoutedEventArgs(EndTimeVisualizedChangedEvent)
        RaiseEvent EndTimeVisualizedChanged(Me, e)
    End Sub
    Private Shared Sub OnDailyStartTimeShownChanged(ByVal source As DependencyObject, ByVal e As DependencyPropertyChangedEventArgs)
        If Not Object.Equals(e.OldValue, e.NewValue) Then
            Dim basedObject As DashBoardControl = CType(source, DashBoardControl)
            basedObject.OnDailyStartTimeShownChanged()
        End If
    End Sub
    ''' <summary>
    ''' Only raises the event; the shown daily window is not applied to the timelines here.
    ''' </summary>
    Protected Sub OnDailyStartTimeShownChanged()
        Dim e As New RoutedEventArgs(DailyStartTimeShownChangedEvent)
        RaiseEvent DailyStartTimeShownChanged(Me, e)
    End Sub
    Private Shared Sub OnDailyEndTimeShownChanged(ByVal source As DependencyObject, ByVal e As DependencyPropertyChangedEventArgs)
        If Not Object.Equals(e.OldValue, e.NewValue) Then
            Dim basedObject As DashBoardControl = CType(source, DashBoardControl)
            basedObject.OnDailyEndTimeShownChanged()
        End If
    End Sub
    ''' <summary>
    ''' Only raises the event, in the same way as for the daily start.
    ''' </summary>
    Protected Sub OnDailyEndTimeShownChanged()
        Dim e As New RoutedEventArgs(DailyEndTimeShownChangedEvent)
        RaiseEvent DailyEndTimeShownChanged(Me, e)
    End Sub
    Private Shared Sub OnCurrentDayColumnColorChanged(ByVal source As DependencyObject, ByVal e As DependencyPropertyChangedEventArgs)
        If Not Object.Equals(e.OldValue, e.NewValue) Then
            Dim basedObject As DashBoardControl = CType(source, DashBoardControl)
            basedObject.OnCurrentDayColumnColorChanged()
        End If
    End Sub
    ''' <summary>
    ''' Only raises the event; the brush is not applied to any column here.
    ''' </summary>
    Protected Sub OnCurrentDayColumnColorChanged()
        Dim e As New RoutedEventArgs(CurrentDayColumnColorChangedEvent)
        RaiseEvent CurrentDayColumnColorChanged(Me, e)
    End Sub
    Private Shared Sub OnWeekendDayColumnColorChanged(ByVal source As DependencyObject, ByVal e As DependencyPropertyChangedEventArgs)
        If Not Object.Equals(e.OldValue, e.NewValue) Then
            Dim basedObject As DashBoardControl = CType(source, DashBoardControl)
            basedObject.OnWeekendDayColumnColorChanged()
        End If
    End Sub
    ''' <summary>
    ''' Only raises the event, in the same way as for the current-day colour.
    ''' </summary>
    Protected Sub OnWeekendDayColumnColorChanged()
        Dim e As New RoutedEventArgs(WeekendDayColumnColorChangedEvent)
        RaiseEvent WeekendDayColumnColorChanged(Me, e)
    End Sub
    Private Shared Sub OnFontInfoChanged(ByVal source As DependencyObject, ByVal e As DependencyPropertyChangedEventArgs)
        If Not Object.Equals(e.OldValue, e.NewValue) Then
            Dim basedObject As DashBoardControl = CType(source, DashBoardControl)
            basedObject.OnFontInfoChanged()
        End If
    End Sub
    ''' <summary>
    ''' Only raises the event; the new font information is not pushed to child elements here.
    ''' </summary>
    Protected Sub OnFontInfoChanged()
        Dim e As New RoutedEventArgs(FontInfoChangedEvent)
        RaiseEvent FontInfoChanged(Me, e)
    End Sub
#End Region
#Region "Routed events"

    ''' <summary>
    ''' Every routed event here bubbles and uses RoutedEventHandler, so its args carry no old or new
    ''' value, and a handler reads the property's current value from the control. Bubbling lets an
    ''' ancestor element subscribe through UIElement.AddHandler with the event identifier, without
    ''' holding a reference to this control.
    ''' </summary>
    Public Shared ReadOnly ShowOnlyWorkingDaysChangedEvent As RoutedEvent = EventManager.RegisterRoutedEvent("ShowOnlyWorkingDaysChanged",
                                                                                                         RoutingStrategy.Bubble,
                                                                                                         GetType(RoutedEventHandler),
                                                                                                         GetType(DashBoardControl))
    Public Shared ReadOnly GroupDaysInWeeksChangedEvent As RoutedEvent = EventManager.RegisterRoutedEvent("GroupDaysInWeeksChanged",
                                                                                                         RoutingStrategy.Bubble,
                                                                                                         GetType(RoutedEventHandler),
                                                                                                         GetType(DashBoardControl))
    Public Shared ReadOnly HourSubdivisionChangedEvent As RoutedEvent = EventManager.RegisterRoutedEvent("HourSubdivisionChanged",
                                                                                                         RoutingStrategy.Bubble,
                                                                                                         GetType(RoutedEventHandler),
                                                                                                         GetType(DashBoardControl))
    Public Shared ReadOnly DaySubdivisionChangedEvent As RoutedEvent = EventManager.RegisterRoutedEvent("DaySubdivisionChanged",
                                                                                                         RoutingStrategy.Bubble,
                                                                                                         GetType(RoutedEventHandler),
                                                                                                         GetType(DashBoardControl))

    ''' <summary>
    ''' Raised by OnEventMouseDoubleClick for double clicks in either visualizer. Its Source is this
    ''' control, not the item that was clicked.
    ''' </summary>
    Public Shared ReadOnly EventMouseDoubleClickEvent As RoutedEvent = EventManager.RegisterRoutedEvent("EventMouseDoubleClick",
                                                                                                         RoutingStrategy.Bubble,
                                                                                                         GetType(RoutedEventHandler),
                                                                                                         GetType(DashBoardControl))
    ''' <summary>
    ''' Raised after GroupEvents has run for a new ItemsSource, not for changes inside the same
    ''' collection.
    ''' </summary>
    Public Shared ReadOnly ItemsSourceChangedEvent As RoutedEvent = EventManager.RegisterRoutedEvent("ItemsSourceChanged",
                                                                                                     RoutingStrategy.Bubble,
                                                                                                     GetType(RoutedEventHandler),
                                                                                                     GetType(DashBoardControl))
    Public Shared ReadOnly ShowUngroupedEventsChangedEvent As RoutedEvent = EventManager.RegisterRoutedEvent("ShowUngroupedEventsChanged",
                                                                                                             RoutingStrategy.Bubble,
                                                                                                             GetType(RoutedEventHandler),
                                                                                                             GetType(DashBoardControl))
    Public Shared ReadOnly UseDayTimeUnitChangedEvent As RoutedEvent = EventManager.RegisterRoutedEvent("UseDayTimeUnitChanged",
                                                                                                                RoutingStrategy.Bubble,
                                                                                                     GetType(RoutedEventHandler),
                                                                                                     GetType(DashBoardControl))
    Public Shared ReadOnly CellContextMenuChangedEvent As RoutedEvent = EventManager.RegisterRoutedEvent("CellContextMenuChanged",
                                                                                                        RoutingStrategy.Bubble,
                                                                                                        GetType(RoutedEventHandler),
                                                                                                        GetType(DashBoardControl))
    Public Shared ReadOnly StartTimeVisualizedChangedEvent As RoutedEvent = EventManager.RegisterRoutedEvent("StartTimeVisualizedChanged",
                                                                                                      RoutingStrategy.Bubble,
                                                                                                      GetType(RoutedEventHandler),
                                                                                                      GetType(DashBoardControl))
    Public Shared ReadOnly EndTimeVisualizedChangedEvent As RoutedEvent = EventManager.RegisterRoutedEvent("EndTimeVisualizedChanged",
                                                                                                  RoutingStrategy.Bubble,
                                                                                                  GetType(RoutedEventHandler),
                                                                                                  GetType(DashBoardControl))
    Public Shared ReadOnly DailyStartTimeShownChangedEvent As RoutedEvent = EventManager.RegisterRoutedEvent("DailyStartTimeShownChanged",
                                                                                                      RoutingStrategy.Bubble,
                                                                                                      GetType(RoutedEventHandler),
                                                                                                      GetType(DashBoardControl))
    Public Shared ReadOnly DailyEndTimeShownChangedEvent As RoutedEvent = EventManager.RegisterRoutedEvent("DailyEndTimeShownChanged",
                                                                                                RoutingStrategy.Bubble,
                                                                                                GetType(RoutedEventHandler),
                                                                                                GetType(DashBoardControl))
    ''' <summary>
    ''' The three selection events can fire in a burst. Selecting an event raises the group and time
    ''' notifications before its own when those were set.
    ''' </summary>
    Public Shared ReadOnly SelectedEventChangedEvent As RoutedEvent = EventManager.RegisterRoutedEvent("SelectedEventChanged",
                                                                                                RoutingStrategy.Bubble,
                                                                                                GetType(RoutedEventHandler),
                                                                                                GetType(DashBoardControl))
    Public Shared ReadOnly SelectedTimeChangedEvent As RoutedEvent = EventManager.RegisterRoutedEvent("SelectedTimeChanged",
                                                                                                RoutingStrategy.Bubble,
                                                                                                GetType(RoutedEventHandler),
                                                                                                GetType(DashBoardControl))
    Public Shared ReadOnly SelectedGroupChangedEvent As RoutedEvent = EventManager.RegisterRoutedEvent("SelectedGroupChanged",
                                                                                                RoutingStrategy.Bubble,
                                                                                                GetType(RoutedEventHandler),
                                                                                                GetType(DashBoardControl))
    Public Shared ReadOnly ColumnWidthChangedEvent As RoutedEvent = EventManager.RegisterRoutedEvent("ColumnWidthChanged",
                                                                                                          RoutingStrategy.Bubble,
                                                                                                          GetType(RoutedEventHandler),
                                                                                                          GetType(DashBoardControl))
    Public Shared ReadOnly MinRowHeightChangedEvent As RoutedEvent = EventManager.RegisterRoutedEvent("MinRowHeightChanged",
                                                                                                          RoutingStrategy.Bubble,
                                                                                                          GetType(RoutedEventHandler),
                                                                                                          GetType(DashBoardControl))
    Public Shared ReadOnly WeekStartsAtChangedEvent As RoutedEvent = EventManager.RegisterRoutedEvent("WeekStartsAtChanged",
                                                                                                          RoutingStrategy.Bubble,
                                                                                                          GetType(RoutedEventHandler),
                                                                                                          GetType(DashBoardControl))
    Public Shared ReadOnly CurrentDayColumnColorChangedEvent As RoutedEvent = EventManager.RegisterRoutedEvent("CurrentDayColumnColorChanged",
                                                                                                          RoutingStrategy.Bubble,
                                                                                                          GetType(RoutedEventHandler),
                                                                                                          GetType(DashBoardControl))
    Public Shared ReadOnly FontInfoChangedEvent As RoutedEvent = EventManager.RegisterRoutedEvent("FontInfoChanged",
                                                                                                          RoutingStrategy.Bubble,
                                                                                                          GetType(RoutedEventHandler),
                                                                                                          GetType(DashBoardControl))
    Public Shared ReadOnly WeekendDayColumnColorChangedEvent As RoutedEvent = EventManager.RegisterRoutedEvent("WeekendDayColumnColorChanged",
                                                                                                          RoutingStrategy.Bubble,
                                                                                                          GetType(RoutedEventHandler),
                                                                                                          GetType(DashBoardControl))


    ''' <summary>
    ''' Raised only when the GroupsSource property itself is replaced. Items added to or removed
    ''' from the current collection rebuild the timelines without it.
    ''' </summary>
    Public Shared ReadOnly GroupsSourceChangedEvent As RoutedEvent = EventManager.RegisterRoutedEvent("GroupsSourceChanged",
                                                                                                       RoutingStrategy.Bubble,
                                                                                                       GetType(RoutedEventHandler),
                                                                                                       GetType(DashBoardControl))
    ''' <summary>
    ''' Each custom event maps the CLR event onto the routed event system. AddHandler and
    ''' RemoveHandler use UIElement's handler store keyed by the routed event, and RaiseEvent starts
    ''' the bubbling route with e, so Handles clauses, AddHandler statements and ancestor
    ''' subscriptions all see the same notifications.
    ''' </summary>
    Public Custom Event ShowOnlyWorkingDaysChanged As RoutedEventHandler
        AddHandler(ByVal value As RoutedEventHandler)
            MyBase.AddHandler(ShowOnlyWorkingDaysChangedEvent, value)
        End AddHandler
        RemoveHandler(ByVal value As RoutedEventHandler)
            MyBase.RemoveHandler(ShowOnlyWorkingDaysChangedEvent, value)
        End RemoveHandler
        RaiseEvent(ByVal sender As Object, ByVal e As RoutedEventArgs)
            MyBase.RaiseEvent(e)
        End RaiseEvent
    End Event


    Public Custom Event GroupDaysInWeeksChanged As RoutedEventHandler
        AddHandler(ByVal value As RoutedEventHandler)
            MyBase.AddHandler(GroupDaysInWeeksChangedEvent, value)
        End AddHandler
        RemoveHandler(ByVal value As RoutedEventHandler)
            MyBase.RemoveHandler(GroupDaysInWeeksChangedEvent, value)
        End RemoveHandler
        RaiseEvent(ByVal sender As Object, ByVal e As RoutedEventArgs)
            MyBase.RaiseEvent(e)
        End RaiseEvent
    End Event
    Public Custom Event HourSubdivisionChanged As RoutedEventHandler
        AddHandler(ByVal value As RoutedEventHandler)
            MyBase.AddHandler(HourSubdivisionChangedEvent, value)
        End AddHandler
        RemoveHandler(ByVal value As RoutedEventHandler)
            MyBase.RemoveHandler(HourSubdivisionChangedEvent, value)
        End RemoveHandler
        RaiseEvent(ByVal sender As Object, ByVal e As RoutedEventArgs)
            MyBase.RaiseEvent(e)
        End RaiseEvent
    End Event
    Public Custom Event DaySubdivisionChanged As RoutedEventHandler
        AddHandler(ByVal value As RoutedEventHandler)
            MyBase.AddHandler(DaySubdivisionChangedEvent, value)
        End AddHandler
        RemoveHandler(ByVal value As RoutedEventHandler)
            MyBase.RemoveHandler(DaySubdivisionChangedEvent, value)
        End RemoveHandler
        RaiseEvent(ByVal sender As Object, ByVal e As RoutedEventArgs)
            MyBase.RaiseEvent(e)
        End RaiseEvent
    End Event

    ''' <summary>
    ''' Subscribers get only a RoutedEventArgs, with no MouseEventArgs and no clicked item.
    ''' </summary>
    Public Custom Event EventMouseDoubleClick As RoutedEventHandler
        AddHandler(ByVal value As RoutedEventHandler)
            MyBase.AddHandler(EventMouseDoubleClickEvent, value)
        End AddHandler
        RemoveHandler(ByVal value As RoutedEventHandler)
            MyBase.RemoveHandler(EventMouseDoubleClickEvent, value)
        End RemoveHandler
        RaiseEvent(ByVal sender As Object, ByVal e As RoutedEventArgs)
            MyBase.RaiseEvent(e)
        End RaiseEvent
    End Event
    ''' <summary>
    ''' Fired after regrouping, so a handler sees the refilled ungrouped timeline.
    ''' </summary>
    Public Custom Event ItemsSourceChanged As RoutedEventHandler
        AddHandler(ByVal value As RoutedEventHandler)
            MyBase.AddHandler(ItemsSourceChangedEvent, value)
        End AddHandler
        RemoveHandler(ByVal value As RoutedEventHandler)
            MyBase.RemoveHandler(ItemsSourceChangedEvent, value)
        End RemoveHandler
        RaiseEvent(ByVal sender As Object, ByVal e As RoutedEventArgs)
            MyBase.RaiseEvent(e)
        End RaiseEvent
    End Event
    Public Custom Event ShowUngroupedEventsChanged As RoutedEventHandler
        AddHandler(ByVal value As RoutedEventHandler)
            MyBase.AddHandler(ShowUngroupedEventsChangedEvent, value)
        End AddHandler
        RemoveHandler(ByVal value As RoutedEventHandler)
            MyBase.RemoveHandler(ShowUngroupedEventsChangedEvent, value)
        End RemoveHandler
        RaiseEvent(ByVal sender As Object, ByVal e As RoutedEventArgs)
            MyBase.RaiseEvent(e)
        End RaiseEvent
    End Event
    Public Custom Event UseDayTimeUnitChanged As RoutedEventHandler
        AddHandler(ByVal value As RoutedEventHandler)
            MyBase.AddHandler(UseDayTimeUnitChangedEvent, value)
        End AddHandler
        RemoveHandler(ByVal value As RoutedEventHandler)
            MyBase.RemoveHandler(UseDayTimeUnitChangedEvent, value)
        End RemoveHandler
        RaiseEvent(ByVal sender As Object, ByVal e As RoutedEventArgs)
            MyBase.RaiseEvent(e)
        End RaiseEvent
    End Event
    Public Custom Event CellContextMenuChanged As RoutedEventHandler
        AddHandler(ByVal value As RoutedEventHandler)
            MyBase.AddHandler(CellContextMenuChangedEvent, value)
        End AddHandler
        RemoveHandler(ByVal value As RoutedEventHandler)
            MyBase.RemoveHandler(CellContextMenuChangedEvent, value)
        End RemoveHandler
        RaiseEvent(ByVal sender As Object, ByVal e As RoutedEventArgs)
            MyBase.RaiseEvent(e)
        End RaiseEvent
    End Event
    Public Custom Event StartTimeVisualizedChanged As RoutedEventHandler
        AddHandler(ByVal value As RoutedEventHandler)
            MyBase.AddHandler(StartTimeVisualizedChangedEvent, value)
        End AddHandler
        RemoveHandler(ByVal value As RoutedEventHandler)
            MyBase.RemoveHandler(StartTimeVisualizedChangedEvent, value)
        End RemoveHandler
        RaiseEvent(ByVal sender As Object, ByVal e As RoutedEventArgs)
            MyBase.RaiseEvent(e)
        End RaiseEvent
    End Event
    Public Custom Event EndTimeVisualizedChanged As RoutedEventHandler
        AddHandler(ByVal value As RoutedEventHandler)
            MyBase.AddHandler(EndTimeVisualizedChangedEvent, value)
        End AddHandler
        RemoveHandler(ByVal value As RoutedEventHandler)
            MyBase.RemoveHandler(EndTimeVisualizedChangedEvent, value)
        End RemoveHandler
        RaiseEvent(ByVal sender As Object, ByVal e As RoutedEventArgs)
            MyBase.RaiseEvent(e)
        End RaiseEvent
    End Event
    Public Custom Event DailyStartTimeShownChanged As RoutedEventHandler
        AddHandler(ByVal value As RoutedEventHandler)
            MyBase.AddHandler(DailyStartTimeShownChangedEvent, value)
        End AddHandler
        RemoveHandler(ByVal value As RoutedEventHandler)
            MyBase.RemoveHandler(DailyStartTimeShownChangedEvent, value)
        End RemoveHandler
        RaiseEvent(ByVal sender As Object, ByVal e As RoutedEventArgs)
            MyBase.RaiseEvent(e)
        End RaiseEvent
    End Event
    Public Custom Event DailyEndTimeShownChanged As RoutedEventHandler
        AddHandler(ByVal value As RoutedEventHandler)
            MyBase.AddHandler(DailyEndTimeShownChangedEvent, value)
        End AddHandler
        RemoveHandler(ByVal value As RoutedEventHandler)
            MyBase.RemoveHandler(DailyEndTimeShownChangedEvent, value)
        End RemoveHandler
        RaiseEvent(ByVal sender As Object, ByVal e As RoutedEventArgs)
            MyBase.RaiseEvent(e)
        End RaiseEvent
    End Event

    ''' <summary>
    ''' May be raised with SelectedEvent now Nothing, when selecting a time or a group cleared it,
    ''' so handlers should allow for Nothing.
    ''' </summary>
    Public Custom Event SelectedEventChanged As RoutedEventHandler
        AddHandler(ByVal value As RoutedEventHandler)
            MyBase.AddHandler(SelectedEventChangedEvent, value)
        End AddHandler
        RemoveHandler(ByVal value As RoutedEventHandler)
            MyBase.RemoveHandler(SelectedEventChangedEvent, value)
        End RemoveHandler
        RaiseEvent(ByVal sender As Object, ByVal e As RoutedEventArgs)
            MyBase.RaiseEvent(e)
        End RaiseEvent
    End Event
    Public Custom Event SelectedTimeChanged As RoutedEventHandler
        AddHandler(ByVal value As RoutedEventHandler)
            MyBase.AddHandler(SelectedTimeChangedEvent, value)
        End AddHandler
        RemoveHandler(ByVal value As RoutedEventHandler)
            MyBase.RemoveHandler(SelectedTimeChangedEvent, value)
        End RemoveHandler
        RaiseEvent(ByVal sender As Object, ByVal e As RoutedEventArgs)
            MyBase.RaiseEvent(e)
        End RaiseEvent
    End Event
    Public Custom Event SelectedGroupChanged As RoutedEventHandler
        AddHandler(ByVal value As RoutedEventHandler)
            MyBase.AddHandler(SelectedGroupChangedEvent, value)
        End AddHandler
        RemoveHandler(ByVal value As RoutedEventHandler)
            MyBase.RemoveHandler(SelectedGroupChangedEvent, value)
        End RemoveHandler
        RaiseEvent(ByVal sender As Object, ByVal e As RoutedEventArgs)
            MyBase.RaiseEvent(e)
        End RaiseEvent
    End Event
    Public Custom Event ColumnWidthChanged As RoutedEventHandler
        AddHandler(ByVal value As RoutedEventHandler)
            MyBase.AddHandler(ColumnWidthChangedEvent, value)
        End AddHandler
        RemoveHandler(ByVal value As RoutedEventHandler)
            MyBase.RemoveHandler(ColumnWidthChangedEvent, value)
        End RemoveHandler
        RaiseEvent(ByVal sender As Object, ByVal e As RoutedEventArgs)
            MyBase.RaiseEvent(e)
        End RaiseEvent
    End Event
    Public Custom Event MinRowHeightChanged As RoutedEventHandler
        AddHandler(ByVal value As RoutedEventHandler)
            MyBase.AddHandler(MinRowHeightChangedEvent, value)
        End AddHandler
        RemoveHandler(ByVal value As RoutedEventHandler)
            MyBase.RemoveHandler(MinRowHeightChangedEvent, value)
        End RemoveHandler
        RaiseEvent(ByVal sender As Object, ByVal e As RoutedEventArgs)
            MyBase.RaiseEvent(e)
        End RaiseEvent
    End Event
    Public Custom Event WeekStartsAtChanged As RoutedEventHandler
        AddHandler(ByVal value As RoutedEventHandler)
            MyBase.AddHandler(WeekStartsAtChangedEvent, value)
        End AddHandler
        RemoveHandler(ByVal value As RoutedEventHandler)
            MyBase.RemoveHandler(WeekStartsAtChangedEvent, value)
        End RemoveHandler
        RaiseEvent(ByVal sender As Object, ByVal e As RoutedEventArgs)
            MyBase.RaiseEvent(e)
        End RaiseEvent
    End Event
    Public Custom Event CurrentDayColumnColorChanged As RoutedEventHandler
        AddHandler(ByVal value As RoutedEventHandler)
            MyBase.AddHandler(CurrentDayColumnColorChangedEvent, value)
        End AddHandler
        RemoveHandler(ByVal value As RoutedEventHandler)
            MyBase.RemoveHandler(CurrentDayColumnColorChangedEvent, value)
        End RemoveHandler
        RaiseEvent(ByVal sender As Object, ByVal e As RoutedEventArgs)
            MyBase.RaiseEvent(e)
        End RaiseEvent
    End Event
    Public Custom Event FontInfoChanged As RoutedEventHandler
        AddHandler(ByVal value As RoutedEventHandler)
            MyBase.AddHandler(FontInfoChangedEvent, value)
        End AddHandler
        RemoveHandler(ByVal value As RoutedEventHandler)
            MyBase.RemoveHandler(FontInfoChangedEvent, value)
        End RemoveHandler
        RaiseEvent(ByVal sender As Object, ByVal e As RoutedEventArgs)
            MyBase.RaiseEvent(e)
        End RaiseEvent
    End Event
    Public Custom Event WeekendDayColumnColorChanged As RoutedEventHandler
        AddHandler(ByVal value As RoutedEventHandler)
            MyBase.AddHandler(WeekendDayColumnColorChangedEvent, value)
        End AddHandler
        RemoveHandler(ByVal value As RoutedEventHandler)
            MyBase.RemoveHandler(WeekendDayColumnColorChangedEvent, value)
        End RemoveHandler
        RaiseEvent(ByVal sender As Object, ByVal e As RoutedEventArgs)
            MyBase.RaiseEvent(e)
        End RaiseEvent
    End Event

    ''' <summary>
    ''' Handlers run after GenerateTimelines and GroupEvents, so the timeline collection already
    ''' matches the new source.
    ''' </summary>
    Public Custom Event GroupsSourceChanged As RoutedEventHandler
        AddHandler(ByVal value As RoutedEventHandler)
            MyBase.AddHandler(GroupsSourceChangedEvent, value)
        End AddHandler
        RemoveHandler(ByVal value As RoutedEventHandler)
            MyBase.RemoveHandler(GroupsSourceChangedEvent, value)
        End RemoveHandler
        RaiseEvent(ByVal sender As Object, ByVal e As RoutedEventArgs)
            MyBase.RaiseEvent(e)
        End RaiseEvent
    End Event

#End Region

#Region "Helper functions"
    ''' <summary>
    ''' Rebuilds the timelines from scratch: one per group in GroupsSource order, then the ungrouped
    ''' one. Example: groups A and B with ShowUngroupedEvents True give [Timeline(A), Timeline(B),
    ''' ungrouped]. With the flag False the result is [Timeline(A), Timeline(B)], and with
    ''' GroupsSource Nothing and the flag False it is an empty collection.
    ''' </summary>
    Private Sub GenerateTimelines()
        ' Detaching first means GroupsItemsControl does not track the Clear and each Add below one
        ' by one. Reattaching at the end shows the finished list at once.
        GroupsItemsControl.ItemsSource = Nothing
        timelines.Clear()
        If GroupsSource IsNot Nothing Then
            ' ToList takes a snapshot of the source before the loop. Cast throws on the first
            ' element that is not an ISchedulableGroup, which leaves timelines partly filled and
            ' GroupsItemsControl detached.
            For Each g As ISchedulableGroup In GroupsSource.Cast(Of ISchedulableGroup).ToList
                timelines.Add(New Timeline(g))
            Next
        End If
        ' The ungrouped timeline is built from a brush rather than from a group, and each rebuild
        ' gives it a new random opaque colour.
        If ShowUngroupedEvents Then timelines.Add(New Timeline(New Media.SolidColorBrush(RandomRGBColor)))
        GroupsItemsControl.ItemsSource = timelines
    End Sub
    ''' <summary>
    ''' Fills only the timeline without a group, copying all items of ItemsSource; the group
    ''' timelines are not touched. Example: ItemsSource with three events and ShowUngroupedEvents
    ''' True leaves the ungrouped timeline holding those three events in source order. An empty
    ''' ItemsSource or a False flag leaves it empty.
    ''' </summary>
    Private Sub GroupEvents()
        ' Both visualizers are detached before the events change and are given the same collection
        ' again afterwards, so each receives the refilled timelines as a new assignment.
        DailyPeriodTimelineVisualizerControl.TimelinesSource = Nothing
        WeeklyTimelinesVisualizer.TimelinesSource = Nothing

        ' Takes the first timeline whose Group is Nothing. When there is none, as with
        ' ShowUngroupedEvents False, events are copied nowhere.
        Dim tlUngrouped As Timeline = timelines.Where(Function(t) t.Group Is Nothing).FirstOrDefault
        If tlUngrouped IsNot Nothing Then
            ' Events is treated as a mutable Collection(Of ISchedulableEvent) so that it can be
            ' emptied and refilled in place.
            Dim collEvents As Collection(Of ISchedulableEvent) = TryCast(tlUngrouped.Events, Collection(Of ISchedulableEvent))
            ' The timeline is cleared before the Nothing check, so setting ItemsSource to Nothing
            ' empties it.
            collEvents.Clear()
            If ItemsSource IsNot Nothing Then
                Dim eventslst As List(Of ISchedulableEvent) = ItemsSource.Cast(Of ISchedulableEvent).ToList
                ' Count is an Integer used as a Boolean: 0 is False and any other count is True,
                ' so an empty list adds nothing. AndAlso skips the flag check when the list is
                ' empty.
                If eventslst.Count AndAlso ShowUngroupedEvents Then
                    For Each se As ISchedulableEvent In eventslst
                        collEvents.Add(se)
                    Next
                End If
            End If
        End If
        DailyPeriodTimelineVisualizerControl.TimelinesSource = Me.timelines
        WeeklyTimelinesVisualizer.TimelinesSource = Me.timelines
    End Sub
    ''' <summary>
    ''' Alpha is fixed at 255, so the colour is opaque. The upper bound of Next is exclusive, so
    ''' each channel lies in 0 to 254. For example, draws of 12, 200 and 254 give an opaque colour
    ''' with red 12, green 200 and blue 254.
    ''' </summary>
    Private Function RandomRGBColor() As Media.Color
        Return Media.Color.FromArgb(255, numberGenerator.Next(0, 255), numberGenerator.Next(0, 255), numberGenerator.Next(0, 255))
    End Function
#End Region
#Region "Events propagation"

    ''' <summary>
    ''' Both visualizers forward into the same method, so the routed event does not tell handlers
    ''' which view was double-clicked.
    ''' </summary>
    Private Sub DailyPeriodTimelineVisualizerControl_EventMouseDoubleClick(sender As Object, e As Input.MouseEventArgs) Handles DailyPeriodTimelineVisualizerControl.EventMouseDoubleClick
        OnEventMouseDoubleClick()
    End Sub

    Private Sub WeeklyTimelinesVisualizer_EventMouseDoubleClick(sender As Object, e As Input.MouseEventArgs) Handles WeeklyTimelinesVisualizer.EventMouseDoubleClick
        OnEventMouseDoubleClick()
    End Sub

#End Region

    ''' <summary>
    ''' The timeline area is the scroll master: its horizontal offset drives the header, and its
    ''' vertical offset drives the group list. Example: scrolling the timelines to (240, 90) moves
    ''' the header to horizontal 240 and the group list to vertical 90. Scrolling the header or the
    ''' group list by itself does not move the timelines through this handler.
    ''' </summary>
    Private Sub timelinesScrollViewer_ScrollChanged(sender As Object, e As ScrollChangedEventArgs) Handles timelinesScrollViewer.ScrollChanged
        headerScrollViewer.ScrollToHorizontalOffset(timelinesScrollViewer.HorizontalOffset)
        groupsScrollViewer.ScrollToVerticalOffset(timelinesScrollViewer.VerticalOffset)
    End Sub
End Class
