Imports System.Windows
Imports System.Windows.Media

' The properties that DashBoardControl.xaml binds on its two visualizers and that their own files
' do not declare.
Partial Class DailyPeriodTimelineVisualizerControl
    ''' <summary>
    ''' The default is written as 115.0 so the boxed value is a Double. A registered default must
    ''' match the property type, and an Integer 115 would make Register throw.
    ''' </summary>
    Public Shared ReadOnly DaysColumnWidthProperty As DependencyProperty = DependencyProperty.Register("DaysColumnWidth", GetType(Double), GetType(DailyPeriodTimelineVisualizerControl), New FrameworkPropertyMetadata(115.0))
    ''' <summary>
    ''' Bindings and XAML read and write through GetValue and SetValue directly, so logic added to
    ''' these CLR accessors would be bypassed.
    ''' </summary>
    Public Property DaysColumnWidth As Double
        Get
            Return CType(GetValue(DaysColumnWidthProperty), Double)
        End Get
        Set(value As Double)
            SetValue(DaysColumnWidthProperty, value)
        End Set
    End Property
    ''' <summary>
    ''' The default None equals 1, one cell an hour. Quarter equals 4, so a 24-hour day is split
    ''' into 96 cells.
    ''' </summary>
    Public Shared ReadOnly HourSubdivisionProperty As DependencyProperty = DependencyProperty.Register("HourSubdivision", GetType(HourSubdivision), GetType(DailyPeriodTimelineVisualizerControl), New FrameworkPropertyMetadata(HourSubdivision.None))
    Public Property HourSubdivision As HourSubdivision
        Get
            Return CType(GetValue(HourSubdivisionProperty), HourSubdivision)
        End Get
        Set(value As HourSubdivision)
            SetValue(HourSubdivisionProperty, value)
        End Set
    End Property
    ''' <summary>
    ''' A transparent brush by default, so current-day and weekend columns get no visible highlight
    ''' until a brush is set. The default brush is one instance created at registration and shared
    ''' by every control that leaves the property unset.
    ''' </summary>
    Public Shared ReadOnly CurrentDayColumnColorProperty As DependencyProperty = DependencyProperty.Register("CurrentDayColumnColor", GetType(SolidColorBrush), GetType(DailyPeriodTimelineVisualizerControl), New FrameworkPropertyMetadata(New SolidColorBrush(Colors.Transparent)))
    Public Property CurrentDayColumnColor As SolidColorBrush
        Get
            Return CType(GetValue(CurrentDayColumnColorProperty), SolidColorBrush)
        End Get
        Set(value As SolidColorBrush)
            SetValue(CurrentDayColumnColorProperty, value)
        End Set
    End Property
    Public Shared ReadOnly WeekendDayColumnColorProperty As DependencyProperty = DependencyProperty.Register("WeekendDayColumnColor", GetType(SolidColorBrush), GetType(DailyPeriodTimelineVisualizerControl), New FrameworkPropertyMetadata(New SolidColorBrush(Colors.Transparent)))
    Public Property WeekendDayColumnColor As SolidColorBrush
        Get
            Return CType(GetValue(WeekendDayColumnColorProperty), SolidColorBrush)
        End Get
        Set(value As SolidColorBrush)
            SetValue(WeekendDayColumnColorProperty, value)
        End Set
    End Property
    ''' <summary>
    ''' The property is typed as non-generic IEnumerable with a Nothing default, so any collection
    ''' is accepted and no item type is checked here.
    ''' </summary>
    Public Shared ReadOnly ItemsSourceProperty As DependencyProperty = DependencyProperty.Register("ItemsSource", GetType(IEnumerable), GetType(DailyPeriodTimelineVisualizerControl), New FrameworkPropertyMetadata(Nothing))
    Public Property ItemsSource As IEnumerable
        Get
            Return CType(GetValue(ItemsSourceProperty), IEnumerable)
        End Get
        Set(value As IEnumerable)
            SetValue(ItemsSourceProperty, value)
        End Set
    End Property
    ''' <summary>
    ''' WeekStartsAt defaults to Monday, which DayOfWeek numbers as 1, with Sunday as 0.
    ''' </summary>
    Public Shared ReadOnly WeekStartsAtProperty As DependencyProperty = DependencyProperty.Register("WeekStartsAt", GetType(DayOfWeek), GetType(DailyPeriodTimelineVisualizerControl), New FrameworkPropertyMetadata(DayOfWeek.Monday))
    Public Property WeekStartsAt As DayOfWeek
        Get
            Return CType(GetValue(WeekStartsAtProperty), DayOfWeek)
        End Get
        Set(value As DayOfWeek)
            SetValue(WeekStartsAtProperty, value)
        End Set
    End Property
End Class

Partial Class WeeklyPeriodTimelineVisualizerControl
    ''' <summary>
    ''' The weekly class registers its own DaysColumnWidth property with the same name. This is
    ''' allowed because the owner type differs; registering one name twice on the same owner would
    ''' throw.
    ''' </summary>
    Public Shared ReadOnly DaysColumnWidthProperty As DependencyProperty = DependencyProperty.Register("DaysColumnWidth", GetType(Double), GetType(WeeklyPeriodTimelineVisualizerControl), New FrameworkPropertyMetadata(115.0))
    Public Property DaysColumnWidth As Double
        Get
            Return CType(GetValue(DaysColumnWidthProperty), Double)
        End Get
        Set(value As Double)
            SetValue(DaysColumnWidthProperty, value)
        End Set
    End Property
    ''' <summary>
    ''' The default None gives one cell a day. With QuarterDay, 4 cells a day, a 7-day week has 28
    ''' cells.
    ''' </summary>
    Public Shared ReadOnly DaySubdivisionProperty As DependencyProperty = DependencyProperty.Register("DaySubdivision", GetType(DaySubdivision), GetType(WeeklyPeriodTimelineVisualizerControl), New FrameworkPropertyMetadata(DaySubdivision.None))
    Public Property DaySubdivision As DaySubdivision
        Get
            Return CType(GetValue(DaySubdivisionProperty), DaySubdivision)
        End Get
        Set(value As DaySubdivision)
            SetValue(DaySubdivisionProperty, value)
        End Set
    End Property
    Public Shared ReadOnly GroupDaysInWeeksProperty As DependencyProperty = DependencyProperty.Register("GroupDaysInWeeks", GetType(Boolean), GetType(WeeklyPeriodTimelineVisualizerControl), New FrameworkPropertyMetadata(False))
    Public Property GroupDaysInWeeks As Boolean
        Get
            Return CType(GetValue(GroupDaysInWeeksProperty), Boolean)
        End Get
        Set(value As Boolean)
            SetValue(GroupDaysInWeeksProperty, value)
        End Set
    End Property
    Public Shared ReadOnly ShowGroupHeadersProperty As DependencyProperty = DependencyProperty.Register("ShowGroupHeaders", GetType(Boolean), GetType(WeeklyPeriodTimelineVisualizerControl), New FrameworkPropertyMetadata(True))
    Public Property ShowGroupHeaders As Boolean
        Get
            Return CType(GetValue(ShowGroupHeadersProperty), Boolean)
        End Get
        Set(value As Boolean)
            SetValue(ShowGroupHeadersProperty, value)
        End Set
    End Property
    ''' <summary>
    ''' Same registration as the daily ItemsSource, but owned by the weekly class, so the two are
    ''' separate properties.
    ''' </summary>
    Public Shared ReadOnly ItemsSourceProperty As DependencyProperty = DependencyProperty.Register("ItemsSource", GetType(IEnumerable), GetType(WeeklyPeriodTimelineVisualizerControl), New FrameworkPropertyMetadata(Nothing))
    Public Property ItemsSource As IEnumerable
        Get
            Return CType(GetValue(ItemsSourceProperty), IEnumerable)
        End Get
        Set(value As IEnumerable)
            SetValue(ItemsSourceProperty, value)
        End Set
    End Property
    ''' <summary>
    ''' By default the shown part of each day runs from TimeSpan.Zero to 23:00, 23 hours. Nothing
    ''' here requires the start to lie before the end.
    ''' </summary>
    Public Shared ReadOnly DailyStartTimeShownProperty As DependencyProperty = DependencyProperty.Register("DailyStartTimeShown", GetType(TimeSpan), GetType(WeeklyPeriodTimelineVisualizerControl), New FrameworkPropertyMetadata(TimeSpan.Zero))
    Public Property DailyStartTimeShown As TimeSpan
        Get
            Return CType(GetValue(DailyStartTimeShownProperty), TimeSpan)
        End Get
        Set(value As TimeSpan)
            SetValue(DailyStartTimeShownProperty, value)
        End Set
    End Property
    ''' <summary>
    ''' New TimeSpan(23, 0, 0) reads as hours, minutes and seconds, so this is 23:00.
    ''' </summary>
    Public Shared ReadOnly DailyEndTimeShownProperty As DependencyProperty = DependencyProperty.Register("DailyEndTimeShown", GetType(TimeSpan), GetType(WeeklyPeriodTimelineVisualizerControl), New FrameworkPropertyMetadata(New TimeSpan(23, 0, 0)))
    Public Property DailyEndTimeShown As TimeSpan
        Get
            Return CType(GetValue(DailyEndTimeShownProperty), TimeSpan)
        End Get
        Set(value As TimeSpan)
            SetValue(DailyEndTimeShownProperty, value)
        End Set
    End Property
End Class
