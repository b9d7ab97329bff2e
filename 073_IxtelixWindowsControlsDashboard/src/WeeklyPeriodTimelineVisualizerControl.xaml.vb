' A WPF user control lays out scheduled events on rows of timelines under header columns and
' exposes its configuration and selection as dependency properties. Each property with a change
' callback goes through a static handler that drops equal old and new values. It then calls a
' protected instance method that raises a matching bubbling routed event, so hosts can react by
' binding or by handling events. Mouse and drag handlers read the sender's DataContext and write
' SelectedEvent, SelectedTime and SelectedGroup, which bind two-way by default. Setting
' WeekStartsAt also recomputes the read-only WeekEndsAt, which raises its own change event first.
Imports System.ComponentModel
Imports System.Windows
Imports System.Windows.Controls
Imports System.Windows.Input
Imports System.Windows.Media
Imports Ixtelix.Core
Imports Ixtelix.Windows.Tools
''' <summary>
''' InitializeComponent in the constructor loads the markup half of this class. The private handlers
''' further down have the signatures of WPF mouse and drag handlers, and nothing in this class
''' attaches them itself.
''' </summary>
Class WeeklyPeriodTimelineVisualizerControl
    ''' <summary>
    ''' Created once when the type initializes and shared by every instance. It must stay declared
    ''' above FontInfoProperty: Visual Basic runs shared field initializers in declaration order,
    ''' and FontInfoProperty's metadata reads this field through DefaultFontInfo, so moving it below
    ''' would register Nothing as the default.
    ''' </summary>
    Private Shared _DefaultFontInfo As New FontInfo(New FontFamily("Segoe UI"), 10)

    ''' <summary>
    ''' Gets the default font info.
    ''' </summary>
    ''' <value>The default font info.</value>
    Public Shared ReadOnly Property DefaultFontInfo As FontInfo
        Get
            ' This is the same instance registered as FontInfo's default value, so every control
            ' that never sets FontInfo shares it.
            Return _DefaultFontInfo
        End Get
    End Property

    ''' <summary>
    ''' Binds two-way by default, as do SelectedTime and SelectedGroup and no other property here,
    ''' so a binding written without a Mode pushes the item chosen by a click back to its source.
    ''' The default is Nothing.
    ''' </summary>
    Public Shared ReadOnly SelectedEventProperty As _
        DependencyProperty = DependencyProperty.Register("SelectedEvent",
                                                         GetType(ISchedulableEvent),
                                                         GetType(WeeklyPeriodTimelineVisualizerControl),
                                                         New FrameworkPropertyMetadata(Nothing,
                                                                                       FrameworkPropertyMetadataOptions.BindsTwoWayByDefault,
                                                                                       AddressOf OnSelectedEventChanged))

    ''' <summary>
    ''' The default is DateTime.MinValue, so a bound consumer sees MinValue until a cell click,
    ''' right-button press or drag over a cell writes a Header's HeaderTime here.
    ''' </summary>
    Public Shared ReadOnly SelectedTimeProperty As _
        DependencyProperty = DependencyProperty.Register("SelectedTime",
                                                         GetType(DateTime),
                                                         GetType(WeeklyPeriodTimelineVisualizerControl),
                                                         New FrameworkPropertyMetadata(DateTime.MinValue,
                                                                              FrameworkPropertyMetadataOptions.BindsTwoWayByDefault,
                                                                              AddressOf OnSelectedTimeChanged))


    ''' <summary>
    ''' Written by the same cell gestures as SelectedTime and always after it; the value is the
    ''' Group of the Timeline that is the DataContext of the cell's ItemsControl container.
    ''' </summary>
    Public Shared ReadOnly SelectedGroupProperty As _
        DependencyProperty = DependencyProperty.Register("SelectedGroup",
                                                         GetType(ISchedulableGroup),
                                                         GetType(WeeklyPeriodTimelineVisualizerControl),
                                                         New FrameworkPropertyMetadata(Nothing,
                                                                               FrameworkPropertyMetadataOptions.BindsTwoWayByDefault,
                                                                               AddressOf OnSelectedGroupChanged))


    ''' <summary>
    ''' Only a new reference goes down the change path. Adding or removing items inside the same
    ''' collection raises nothing, because WPF calls the callback only when the property value
    ''' itself changes, and the static handler also compares old and new values with Object.Equals.
    ''' </summary>
    Public Shared ReadOnly HeadersSourceProperty As _
         DependencyProperty = DependencyProperty.Register("HeadersSource",
                                                          GetType(IEnumerable),
                                                          GetType(WeeklyPeriodTimelineVisualizerControl),
                                                          New FrameworkPropertyMetadata(Nothing,
                                                                                        FrameworkPropertyMetadataOptions.None,
                                                                                        AddressOf OnHeadersSourceChanged))

    ''' <summary>
    ''' Follows the same rule as HeadersSource: replacing the collection object raises
    ''' TimelinesSourceChanged, and editing its contents does not.
    ''' </summary>
    Public Shared ReadOnly TimelinesSourceProperty As _
        DependencyProperty = DependencyProperty.Register("TimelinesSource",
                                                         GetType(IEnumerable),
                                                         GetType(WeeklyPeriodTimelineVisualizerControl),
                                                         New FrameworkPropertyMetadata(Nothing,
                                                                                       FrameworkPropertyMetadataOptions.None,
                                                                                       AddressOf OnTimelinesSourceChanged))


    ''' <summary>
    ''' DateTime.Today is read once, when the type's shared fields initialize, not when each control
    ''' is created, so the default stays at the date of that first use for the rest of the process.
    ''' </summary>
    Public Shared ReadOnly StartTimeVisualizedProperty As _
        DependencyProperty = DependencyProperty.Register("StartTimeVisualized",
                                                         GetType(DateTime),
                                                         GetType(WeeklyPeriodTimelineVisualizerControl),
                                                         New FrameworkPropertyMetadata(DateTime.Today,
                                                                              FrameworkPropertyMetadataOptions.None,
                                                                              AddressOf OnStartTimeVisualizedChanged))

    ''' <summary>
    ''' Has the same default as StartTimeVisualized, so both start out equal; nothing in this class
    ''' orders the two values.
    ''' </summary>
    Public Shared ReadOnly EndTimeVisualizedProperty As _
        DependencyProperty = DependencyProperty.Register("EndTimeVisualized",
                                                         GetType(DateTime),
                                                         GetType(WeeklyPeriodTimelineVisualizerControl),
                                                         New FrameworkPropertyMetadata(DateTime.Today,
                                                                              FrameworkPropertyMetadataOptions.None,
                                                                              AddressOf OnEndTimeVisualizedChanged))

    ''' <summary>
    ''' The default is a single SolidColorBrush created at type initialization and shared by every
    ''' instance that keeps it. Changing Color on the brush already assigned raises no
    ''' CurrentDayColumnColorChanged, because the static handler skips calls whose old and new
    ''' values are the same object.
    ''' </summary>
    Public Shared ReadOnly CurrentDayColumnColorProperty As _
       DependencyProperty = DependencyProperty.Register("CurrentDayColumnColor",
                                                        GetType(SolidColorBrush),
                                                        GetType(WeeklyPeriodTimelineVisualizerControl),
                                                        New FrameworkPropertyMetadata(New SolidColorBrush(Colors.Transparent),
                                                                              FrameworkPropertyMetadataOptions.None,
                                                                              AddressOf OnCurrentDayColumnColorChanged))

    ''' <summary>
    ''' Has the same default and change rule as CurrentDayColumnColor, though this default gets its
    ''' own brush instance.
    ''' </summary>
    Public Shared ReadOnly WeekendDayColumnColorProperty As _
       DependencyProperty = DependencyProperty.Register("WeekendDayColumnColor",
                                                        GetType(SolidColorBrush),
                                                        GetType(WeeklyPeriodTimelineVisualizerControl),
                                                        New FrameworkPropertyMetadata(New SolidColorBrush(Colors.Transparent),
                                                                              FrameworkPropertyMetadataOptions.None,
                                                                              AddressOf OnWeekendDayColumnColorChanged))


    ''' <summary>
    ''' The default is 50.0. No validation callback is registered, so this class accepts zero,
    ''' negative or any other Double and only stores and announces it.
    ''' </summary>
    Public Shared ReadOnly MinRowHeightProperty As _
        DependencyProperty = DependencyProperty.Register("MinRowHeight",
                                                         GetType(Double),
                                                         GetType(WeeklyPeriodTimelineVisualizerControl),
                                                         New FrameworkPropertyMetadata(50.0,
                                                                                FrameworkPropertyMetadataOptions.None,
                                                                                AddressOf OnMinRowHeightChanged))

    ''' <summary>
    ''' The default is 115.0. Like MinRowHeight it has no validation, so any Double is accepted and
    ''' passed on through ColumnWidthChanged.
    ''' </summary>
    Public Shared ReadOnly ColumnWidthProperty As _
        DependencyProperty = DependencyProperty.Register("ColumnWidth",
                                                         GetType(Double),
                                                         GetType(WeeklyPeriodTimelineVisualizerControl),
                                                         New FrameworkPropertyMetadata(115.0,
                                                                                FrameworkPropertyMetadataOptions.None,
                                                                                AddressOf OnColumnWidthChanged))

    ''' <summary>
    ''' Boxed Booleans compare by value in the static handler, so assigning False while the value is
    ''' already False raises nothing.
    ''' </summary>
    Public Shared ReadOnly ShowOnlyWorkingDaysProperty As _
       DependencyProperty = DependencyProperty.Register("ShowOnlyWorkingDays",
                                                        GetType(Boolean),
                                                        GetType(WeeklyPeriodTimelineVisualizerControl),
                                                        New FrameworkPropertyMetadata(False,
                                                                              FrameworkPropertyMetadataOptions.None,
                                                                              AddressOf OnShowOnlyWorkingDaysChanged))

    ''' <summary>
    ''' The menu is only stored and announced; this class never opens or attaches it. The cell
    ''' right-button handler updates the selection during the preview phase, before the button is
    ''' released.
    ''' </summary>
    Public Shared ReadOnly CellContextMenuProperty As _
    DependencyProperty = DependencyProperty.Register("CellContextMenu",
                                                     GetType(ContextMenu),
                                                     GetType(WeeklyPeriodTimelineVisualizerControl),
                                                     New FrameworkPropertyMetadata(Nothing,
                                                                           FrameworkPropertyMetadataOptions.None,
                                                                           AddressOf OnCellContextMenuChanged))

    ''' <summary>
    ''' Day of week that is shown as first column
    ''' </summary>
    Public Shared ReadOnly WeekStartsAtProperty As _
      DependencyProperty = DependencyProperty.Register("WeekStartsAt",
                                                         GetType(DayOfWeek),
                                                         GetType(WeeklyPeriodTimelineVisualizerControl),
                                                         New FrameworkPropertyMetadata(DayOfWeek.Monday,
                                                                                FrameworkPropertyMetadataOptions.None,
                                                                                AddressOf OnWeekStartsAtChanged))

    ''' <summary>
    ''' Day of week that is shown as last column
    ''' </summary>
    Private Shared ReadOnly WeekEndsAtPropertyKey As DependencyPropertyKey = DependencyProperty.RegisterReadOnly("WeekEndsAt", GetType(DayOfWeek), GetType(WeeklyPeriodTimelineVisualizerControl), New FrameworkPropertyMetadata(DayOfWeek.Sunday, AddressOf OnWeekEndsAtChanged))

    ''' <summary>
    ''' This is the public face of the read-only property: callers can read and bind WeekEndsAt
    ''' through it, but only code holding the private WeekEndsAtPropertyKey can set it, and
    ''' OnWeekStartsAtChanged is the one place that does. Its registered default, Sunday, is the day
    ''' before the default WeekStartsAt of Monday, so the pair agree before any callback has run.
    ''' </summary>
    Public Shared ReadOnly WeekEndsAtProperty As DependencyProperty = WeekEndsAtPropertyKey.DependencyProperty

    ''' <summary>
    ''' The timeline marker time units
    ''' </summary>
    Public Shared ReadOnly TimeUnitProperty As DependencyProperty =
        DependencyProperty.Register("TimeUnit",
                                    GetType(TimeSpan),
                                    GetType(WeeklyPeriodTimelineVisualizerControl),
                                    New FrameworkPropertyMetadata(New TimeSpan(1, 0, 0, 0),
                                                                  FrameworkPropertyMetadataOptions.None,
                                                                  AddressOf OnTimeUnitChanged))

    ''' <summary>
    ''' The default is the shared DefaultFontInfo object. Assigning another FontInfo raises
    ''' FontInfoChanged unless Object.Equals finds the two equal, which depends on how FontInfo
    ''' defines equality.
    ''' </summary>
    Public Shared ReadOnly FontInfoProperty As _
       DependencyProperty = DependencyProperty.Register("FontInfo",
                                                        GetType(FontInfo),
                                                        GetType(WeeklyPeriodTimelineVisualizerControl),
                                                        New FrameworkPropertyMetadata(DefaultFontInfo,
                                                                             FrameworkPropertyMetadataOptions.None,
                                                                             AddressOf OnFontInfoChanged))

    ''' <summary>
    ''' This is the only property here registered without a change callback, so setting it raises no
    ''' routed event and consumers must read or bind to it directly.
    ''' </summary>
    Public Shared ReadOnly EventItemControlStyleProperty As _
    DependencyProperty = DependencyProperty.Register("EventItemControlStyle",
                                                    GetType(Style),
                                                    GetType(WeeklyPeriodTimelineVisualizerControl),
                                                    New FrameworkPropertyMetadata(Nothing,
                                                                            FrameworkPropertyMetadataOptions.None))

    ''' <summary>
    ''' No property values are adjusted after the markup loads, so WeekEndsAt keeps its registered
    ''' Sunday until WeekStartsAt is changed.
    ''' </summary>
    Public Sub New()
        InitializeComponent()
    End Sub

    ''' <summary>
    ''' The CLR wrappers below only call GetValue and SetValue. Bindings, styles and XAML attributes
    ''' go straight to the dependency property, so logic added inside a setter would be skipped on
    ''' those paths.
    ''' </summary>
    Public Property SelectedEvent As ISchedulableEvent
        Get
            Return CType(GetValue(SelectedEventProperty), ISchedulableEvent)
        End Get
        Set(value As ISchedulableEvent)
            ' This is the setter the mouse handlers use. The change callback runs from SetValue,
            ' so SelectedEventChanged is raised whether the value arrives here, through a binding
            ' or from a style.
            SetValue(SelectedEventProperty, value)
        End Set
    End Property

    Public Property SelectedTime As DateTime
        Get
            ' CDate unboxes the stored DateTime; because the property type is a value type with a
            ' MinValue default, the stored value is never Nothing.
            Return CDate(GetValue(SelectedTimeProperty))
        End Get
        Set(value As DateTime)
            SetValue(SelectedTimeProperty, value)
        End Set
    End Property

    Public Property SelectedGroup As ISchedulableGroup
        Get
            Return CType(GetValue(SelectedGroupProperty), ISchedulableGroup)
        End Get
        Set(value As ISchedulableGroup)
            SetValue(SelectedGroupProperty, value)
        End Set
    End Property

    Public Property HeadersSource As IEnumerable
        Get
            Return CType(GetValue(HeadersSourceProperty), IEnumerable)
        End Get
        Set(value As IEnumerable)
            SetValue(HeadersSourceProperty, value)
        End Set
    End Property

    Public Property TimelinesSource As IEnumerable
        Get
            Return CType(GetValue(TimelinesSourceProperty), IEnumerable)
        End Get
        Set(value As IEnumerable)
            SetValue(TimelinesSourceProperty, value)
        End Set
    End Property

    Public Property StartTimeVisualized As DateTime
        Get
            Return CDate(GetValue(StartTimeVisualizedProperty))
        End Get
        Set(value As DateTime)
            SetValue(StartTimeVisualizedProperty, value)
        End Set
    End Property

    Public Property EndTimeVisualized As DateTime
        Get
            Return CDate(GetValue(EndTimeVisualizedProperty))
        End Get
        Set(value As DateTime)
            SetValue(EndTimeVisualizedProperty, value)
        End Set
    End Property

    Public Property CurrentDayColumnColor As SolidColorBrush
        Get
            ' Returns Nothing if a caller has set Nothing; the Transparent default applies only
            ' while no local or inherited value is in effect.
            Return CType(GetValue(CurrentDayColumnColorProperty), SolidColorBrush)
        End Get
        Set(value As SolidColorBrush)
            SetValue(CurrentDayColumnColorProperty, value)
        End Set
    End Property

    Public Property WeekendDayColumnColor As SolidColorBrush
        Get
            Return CType(GetValue(WeekendDayColumnColorProperty), SolidColorBrush)
        End Get
        Set(value As SolidColorBrush)
            SetValue(WeekendDayColumnColorProperty, value)
        End Set
    End Property

    Public Property MinRowHeight As Double
        Get
            Return CDbl(GetValue(MinRowHeightProperty))
        End Get
        Set(value As Double)
            SetValue(MinRowHeightProperty, value)
        End Set
    End Property

    Public Property ColumnWidth As Double
        Get
            Return CDbl(GetValue(ColumnWidthProperty))
        End Get
        Set(value As Double)
            SetValue(ColumnWidthProperty, value)
        End Set
    End Property

    Public Property ShowOnlyWorkingDays As Boolean
        Get
            Return CBool(GetValue(ShowOnlyWorkingDaysProperty))
        End Get
        Set(value As Boolean)
            SetValue(ShowOnlyWorkingDaysProperty, value)
        End Set
    End Property

    Public Property CellContextMenu As ContextMenu
        Get
            Return CType(GetValue(CellContextMenuProperty), ContextMenu)
        End Get
        Set(value As ContextMenu)
            SetValue(CellContextMenuProperty, value)
        End Set
    End Property

    Public Property WeekStartsAt As DayOfWeek
        Get
            ' WPF checks stored values against the registered type, so the boxed value is always a
            ' DayOfWeek when it is converted back here.
            Return CType(GetValue(WeekStartsAtProperty), DayOfWeek)
        End Get
        Set(value As DayOfWeek)
            SetValue(WeekStartsAtProperty, value)
        End Set
    End Property

    ''' <summary>
    ''' There is no setter because the value follows WeekStartsAt. Calling SetValue on
    ''' WeekEndsAtProperty from outside fails, since the property is registered read-only.
    ''' </summary>
    Public ReadOnly Property WeekEndsAt As DayOfWeek
        Get
            Return CType(GetValue(WeekEndsAtProperty), DayOfWeek)
        End Get
    End Property

    Public Property TimeUnit As TimeSpan
        Get
            Return CType(GetValue(TimeUnitProperty), TimeSpan)
        End Get
        Set(value As TimeSpan)
            SetValue(TimeUnitProperty, value)
        End Set
    End Property

    Public Property FontInfo As FontInfo
        Get
            Return CType(GetValue(FontInfoProperty), FontInfo)
        End Get
        Set(value As FontInfo)
            SetValue(FontInfoProperty, value)
        End Set
    End Property

    Public Property EventItemControlStyle As Style
        Get
            Return CType(GetValue(EventItemControlStyleProperty), Style)
        End Get
        Set(value As Style)
            SetValue(EventItemControlStyleProperty, value)
        End Set
    End Property


    ''' <summary>
    ''' Every static callback below has this shape. WPF passes the changed object as source, and the
    ''' cast holds for this class and types derived from it, because each property is registered
    ''' with this class as owner. Object.Equals returns True for two Nothing values and compares
    ''' boxed DateTime, Double, Boolean and TimeSpan values by value, so equal old and new values
    ''' stop here.
    ''' </summary>
    Private Shared Sub OnFontInfoChanged(ByVal source As System.Windows.DependencyObject, ByVal e As System.Windows.DependencyPropertyChangedEventArgs)

        If Not Object.Equals(e.OldValue, e.NewValue) Then
            CType(source, WeeklyPeriodTimelineVisualizerControl).OnFontInfoChanged()
        End If
    End Sub


    Private Shared Sub OnShowOnlyWorkingDaysChanged(ByVal source As System.Windows.DependencyObject, ByVal e As System.Windows.DependencyPropertyChangedEventArgs)

        If Not Object.Equals(e.OldValue, e.NewValue) Then
            CType(source, WeeklyPeriodTimelineVisualizerControl).OnShowOnlyWorkingDaysChanged()
        End If
    End Sub

    ''' <summary>
    ''' The comparison uses the selected object's own Equals, so if an ISchedulableEvent
    ''' implementation overrides it, selecting a different but equal object raises no
    ''' SelectedEventChanged.
    ''' </summary>
    Private Shared Sub OnSelectedEventChanged(ByVal source As System.Windows.DependencyObject, ByVal e As System.Windows.DependencyPropertyChangedEventArgs)

        If Not Object.Equals(e.OldValue, e.NewValue) Then
            CType(source, WeeklyPeriodTimelineVisualizerControl).OnSelectedEventChanged()
        End If
    End Sub


    ''' <summary>
    ''' TimeSpan compares by ticks, so assigning the same length built another way, such as New
    ''' TimeSpan(0, 24, 0, 0) after the one-day default, raises nothing.
    ''' </summary>
    Private Shared Sub OnTimeUnitChanged(ByVal source As System.Windows.DependencyObject, ByVal e As System.Windows.DependencyPropertyChangedEventArgs)

        If Not Object.Equals(e.OldValue, e.NewValue) Then
            CType(source, WeeklyPeriodTimelineVisualizerControl).OnTimeUnitChanged()
        End If
    End Sub


    ''' <summary>
    ''' DateTime equality compares ticks and ignores Kind, so the same clock time with a different
    ''' Kind raises no SelectedTimeChanged.
    ''' </summary>
    Private Shared Sub OnSelectedTimeChanged(ByVal source As System.Windows.DependencyObject, ByVal e As System.Windows.DependencyPropertyChangedEventArgs)

        If Not Object.Equals(e.OldValue, e.NewValue) Then
            CType(source, WeeklyPeriodTimelineVisualizerControl).OnSelectedTimeChanged()
        End If
    End Sub

    ''' <summary>
    ''' If a Timeline's Group returns the same object each time, moving between cells of one row
    ''' changes only the time, and this callback stops at the equality check.
    ''' </summary>
    Private Shared Sub OnSelectedGroupChanged(ByVal source As System.Windows.DependencyObject, ByVal e As System.Windows.DependencyPropertyChangedEventArgs)

        If Not Object.Equals(e.OldValue, e.NewValue) Then
            CType(source, WeeklyPeriodTimelineVisualizerControl).OnSelectedGroupChanged()
        End If
    End Sub

    Private Shared Sub OnHeadersSourceChanged(ByVal source As System.Windows.DependencyObject, ByVal e As System.Windows.DependencyPropertyChangedEventArgs)

        If Not Object.Equals(e.OldValue, e.NewValue) Then
            CType(source, WeeklyPeriodTimelineVisualizerControl).OnHeadersSourceChanged()
        End If
    End Sub


    Private Shared Sub OnTimelinesSourceChanged(ByVal source As System.Windows.DependencyObject, ByVal e As System.Windows.DependencyPropertyChangedEventArgs)

        If Not Object.Equals(e.OldValue, e.NewValue) Then
            CType(source, WeeklyPeriodTimelineVisualizerControl).OnTimelinesSourceChanged()
        End If
    End Sub


    ''' <summary>
    ''' StartTimeVisualized and EndTimeVisualized are announced separately, so assigning both raises
    ''' two events, in the order the assignments are made, with no combined notification.
    ''' </summary>
    Private Shared Sub OnStartTimeVisualizedChanged(ByVal source As System.Windows.DependencyObject, ByVal e As System.Windows.DependencyPropertyChangedEventArgs)

        If Not Object.Equals(e.OldValue, e.NewValue) Then
            CType(source, WeeklyPeriodTimelineVisualizerControl).OnStartTimeVisualizedChanged()
        End If
    End Sub

    Private Shared Sub OnEndTimeVisualizedChanged(ByVal source As System.Windows.DependencyObject, ByVal e As System.Windows.DependencyPropertyChangedEventArgs)

        If Not Object.Equals(e.OldValue, e.NewValue) Then
            CType(source, WeeklyPeriodTimelineVisualizerControl).OnEndTimeVisualizedChanged()
        End If
    End Sub

    ''' <summary>
    ''' Swapping one ContextMenu for another raises CellContextMenuChanged, and so does assigning
    ''' Nothing after a menu, since Object.Equals of an object and Nothing is False.
    ''' </summary>
    Private Shared Sub OnCellContextMenuChanged(ByVal source As System.Windows.DependencyObject, ByVal e As System.Windows.DependencyPropertyChangedEventArgs)

        If Not Object.Equals(e.OldValue, e.NewValue) Then
            CType(source, WeeklyPeriodTimelineVisualizerControl).OnCellContextMenuChanged()
        End If
    End Sub


    Private Shared Sub OnCurrentDayColumnColorChanged(ByVal source As System.Windows.DependencyObject, ByVal e As System.Windows.DependencyPropertyChangedEventArgs)

        If Not Object.Equals(e.OldValue, e.NewValue) Then
            CType(source, WeeklyPeriodTimelineVisualizerControl).OnCurrentDayColumnColorChanged()
        End If
    End Sub

    Private Shared Sub OnWeekendDayColumnColorChanged(ByVal source As System.Windows.DependencyObject, ByVal e As System.Windows.DependencyPropertyChangedEventArgs)

        If Not Object.Equals(e.OldValue, e.NewValue) Then
            CType(source, WeeklyPeriodTimelineVisualizerControl).OnWeekendDayColumnColorChanged()
        End If
    End Sub

    ''' <summary>
    ''' Boxed Doubles compare by value, so setting ColumnWidth to 115.0 while it still holds the
    ''' default raises nothing.
    ''' </summary>
    Private Shared Sub OnColumnWidthChanged(ByVal source As System.Windows.DependencyObject, ByVal e As System.Windows.DependencyPropertyChangedEventArgs)

        If Not Object.Equals(e.OldValue, e.NewValue) Then
            CType(source, WeeklyPeriodTimelineVisualizerControl).OnColumnWidthChanged()
        End If
    End Sub


    Private Shared Sub OnMinRowHeightChanged(ByVal source As System.Windows.DependencyObject, ByVal e As System.Windows.DependencyPropertyChangedEventArgs)

        If Not Object.Equals(e.OldValue, e.NewValue) Then
            CType(source, WeeklyPeriodTimelineVisualizerControl).OnMinRowHeightChanged()
        End If
    End Sub

    Private Shared Sub OnWeekStartsAtChanged(ByVal source As System.Windows.DependencyObject, ByVal e As System.Windows.DependencyPropertyChangedEventArgs)

        If Not Object.Equals(e.OldValue, e.NewValue) Then
            CType(source, WeeklyPeriodTimelineVisualizerControl).OnWeekStartsAtChanged()
        End If
    End Sub

    ''' <summary>
    ''' This runs when OnWeekStartsAtChanged stores a new WeekEndsAt through the property key, which
    ''' happens inside that method before it raises its own event.
    ''' </summary>
    Private Shared Sub OnWeekEndsAtChanged(ByVal source As System.Windows.DependencyObject, ByVal e As System.Windows.DependencyPropertyChangedEventArgs)

        If Not Object.Equals(e.OldValue, e.NewValue) Then
            CType(source, WeeklyPeriodTimelineVisualizerControl).OnWeekEndsAtChanged()
        End If
    End Sub

    ''' <summary>
    ''' Declared as MouseEventHandler although the handler below receives MouseButtonEventArgs. That
    ''' works because MouseButtonEventArgs derives from MouseEventArgs. Subscribers get the original
    ''' args object, with this control rather than the clicked item as sender.
    ''' </summary>
    Public Event EventMouseDoubleClick As MouseEventHandler

    Private Sub EventItemControl_MouseDoubleClick(sender As Object, e As MouseButtonEventArgs)
        ' The raise is wrapped in a lambda and handed to
        ' WpfRaiseEventHelper.SafeRaiseEventOnDispatcher, so that helper decides when and on which
        ' thread subscribers run. SelectedEvent is not touched here.
        WpfRaiseEventHelper.SafeRaiseEventOnDispatcher(Sub() RaiseEvent EventMouseDoubleClick(Me, e))
    End Sub

    Private Sub EventItemControl_MouseLeftButtonUp(sender As Object, e As MouseButtonEventArgs)
        If e.ChangedButton = MouseButton.Left Then
            ' Event items are recognised by their DataContext, not their control type. Any
            ' FrameworkElement whose DataContext is an ISchedulableEvent selects that event, and
            ' anything else leaves SelectedEvent as it was instead of clearing it.
            Dim eventItemControl = TryCast(sender, FrameworkElement)
            If eventItemControl IsNot Nothing Then
                Dim eventKeyedWithIntervalAsChild = TryCast(eventItemControl.DataContext, ISchedulableEvent)
                If eventKeyedWithIntervalAsChild IsNot Nothing Then
                    ' Assigning the already selected event again raises nothing, because the
                    ' static callback's equality check suppresses a second SelectedEventChanged.
                    SelectedEvent = eventKeyedWithIntervalAsChild
                End If
            End If
        End If
    End Sub

    ''' <summary>
    ''' This runs in the tunnelling preview phase, so the item under the pointer is selected before
    ''' the right button is released and before any context menu reacts. Unlike the left-button
    ''' handler, it has no ChangedButton check, because the event is already specific to the right
    ''' button.
    ''' </summary>
    Private Sub EventItemControl_PreviewMouseRightButtonDown(sender As Object, e As MouseButtonEventArgs)
        Dim eventItemControl = TryCast(sender, FrameworkElement)
        If eventItemControl IsNot Nothing Then
            Dim eventKeyedWithIntervalAsChild = TryCast(eventItemControl.DataContext, ISchedulableEvent)
            If eventKeyedWithIntervalAsChild IsNot Nothing Then
                SelectedEvent = eventKeyedWithIntervalAsChild
            End If
        End If
    End Sub


    ''' <summary>
    ''' A cell resolves to a time and group pair from two DataContexts. The cell's own must be a
    ''' Header, which gives HeaderTime, and the ItemsControl that UIHelper.FindVisualParent returns
    ''' must hold a Timeline, which gives Group. If any link is missing, neither selection changes,
    ''' so the pair is never half updated by this method.
    ''' </summary>
    Private Sub Cell_MouseLeftButtonUp(sender As Object, e As MouseEventArgs)
        Dim cell = TryCast(sender, FrameworkElement)
        If cell IsNot Nothing Then
            Dim container = UIHelper.FindVisualParent(Of ItemsControl)(cell)
            If container IsNot Nothing Then
                ' FindVisualParent is called only once; if the ItemsControl it returns does not
                ' carry a Timeline, no further ancestor is tried and the method returns.
                Dim timeline = TryCast(container.DataContext, Timeline)
                If timeline IsNot Nothing Then
                    Dim header = TryCast(cell.DataContext, Header)
                    If header IsNot Nothing Then
                        ' Time is written before group, so SelectedTimeChanged is raised, and its
                        ' two-way binding updated, while SelectedGroup still holds the previous
                        ' group. For example, clicking header time T2 in row B after T1 in row A
                        ' yields T2 with A first, then T2 with B, and a handler reading both on
                        ' SelectedTimeChanged sees the mixed pair.
                        SelectedTime = header.HeaderTime
                        SelectedGroup = timeline.Group
                    End If
                End If
            End If
        End If
    End Sub
    ''' <summary>
    ''' Uses the same lookup and write order as Cell_MouseLeftButtonUp but is driven by drag events.
    ''' The drag data in e is never read, so the selection follows whichever cell raises the event.
    ''' Repeated calls over one cell raise nothing new, because equal values stop at the static
    ''' callbacks.
    ''' </summary>
    Private Sub UpdateOnDrag(sender As Object, e As DragEventArgs)
        Dim cell = TryCast(sender, FrameworkElement)
        If cell IsNot Nothing Then
            Dim container = UIHelper.FindVisualParent(Of ItemsControl)(cell)
            If container IsNot Nothing Then
                Dim timeline = TryCast(container.DataContext, Timeline)
                If timeline IsNot Nothing Then
                    Dim header = TryCast(cell.DataContext, Header)
                    If header IsNot Nothing Then
                        SelectedTime = header.HeaderTime
                        SelectedGroup = timeline.Group
                    End If
                End If
            End If
        End If

    End Sub

    ''' <summary>
    ''' Selects by DataContext exactly like the event-item button handlers, but with no button check
    ''' and without reading e, so whatever mouse event it is attached to changes SelectedEvent as
    ''' soon as it fires.
    ''' </summary>
    Private Sub UpdateSelectedEventOnEnter(sender As Object, e As MouseEventArgs)


        Dim eventItemControl = TryCast(sender, FrameworkElement)
        If eventItemControl IsNot Nothing Then
            Dim eventKeyedWithIntervalAsChild = TryCast(eventItemControl.DataContext, ISchedulableEvent)
            If eventKeyedWithIntervalAsChild IsNot Nothing Then
                SelectedEvent = eventKeyedWithIntervalAsChild
            End If
        End If

    End Sub

    ''' <summary>
    ''' Mirrors Cell_MouseLeftButtonUp for the right button's preview phase, so the cell's time and
    ''' group are already selected when the button is released. The three cell handlers repeat this
    ''' lookup line for line, so a change to how cells resolve must be made in all three.
    ''' </summary>
    Private Sub Cell_PreviewMouseRightButtonDown(sender As Object, e As MouseButtonEventArgs)
        Dim cell = TryCast(sender, FrameworkElement)
        If cell IsNot Nothing Then
            Dim container = UIHelper.FindVisualParent(Of ItemsControl)(cell)
            If container IsNot Nothing Then
                Dim timeline = TryCast(container.DataContext, Timeline)
                If timeline IsNot Nothing Then
                    Dim header = TryCast(cell.DataContext, Header)
                    If header IsNot Nothing Then
                        SelectedTime = header.HeaderTime
                        SelectedGroup = timeline.Group
                    End If
                End If
            End If
        End If


    End Sub
#Region "FontInfoChanged"
    ''' <summary>
    ''' Called when FontInfo has changed. 
    ''' </summary>
    Protected Sub OnFontInfoChanged()
        ' Each OnXxxChanged method follows this pattern: it creates fresh args naming the routed
        ' event, and RaiseEvent makes this control the source and bubbles the event up through its
        ' ancestors. The args carry no old or new value, so handlers read the current property
        ' from the control.
        Dim e As RoutedEventArgs = New RoutedEventArgs(WeeklyPeriodTimelineVisualizerControl.FontInfoChangedEvent)
        [RaiseEvent](e)
    End Sub

    ''' <summary>
    ''' Occurs when FontInfo has changed.
    ''' </summary>
    Public Custom Event FontInfoChanged As RoutedEventHandler
        AddHandler(ByVal value As RoutedEventHandler)
            ' Adding a handler through this custom event registers it on this element for the
            ' routed event, so Visual Basic AddHandler, Handles clauses and XAML attribute syntax
            ' all reach the same handler store.
            [AddHandler](WeeklyPeriodTimelineVisualizerControl.FontInfoChangedEvent, value)
        End AddHandler
        RemoveHandler(ByVal value As RoutedEventHandler)
            [RemoveHandler](WeeklyPeriodTimelineVisualizerControl.FontInfoChangedEvent, value)
        End RemoveHandler
        RaiseEvent(ByVal sender As System.Object, ByVal e As System.Windows.RoutedEventArgs)
            ' The sender parameter is ignored; the args' RoutedEvent decides which event is
            ' raised, and this control becomes its source.
            [RaiseEvent](e)
        End RaiseEvent
    End Event

    ''' <summary>
    ''' The routed event that signals that FontInfo has changed
    ''' </summary>
    Public Shared ReadOnly FontInfoChangedEvent As RoutedEvent =
        EventManager.RegisterRoutedEvent("FontInfoChanged", RoutingStrategy.Bubble, GetType(RoutedEventHandler), GetType(WeeklyPeriodTimelineVisualizerControl))
#End Region


#Region "ShowOnlyWorkingDaysChanged"
    ''' <summary>
    ''' Called when ShowOnlyWorkingDays has changed. 
    ''' </summary>
    Protected Sub OnShowOnlyWorkingDaysChanged()
        ' By the time this is raised the stored value has already changed, so handlers that read
        ' ShowOnlyWorkingDays see the new value.
        Dim e As RoutedEventArgs = New RoutedEventArgs(WeeklyPeriodTimelineVisualizerControl.ShowOnlyWorkingDaysChangedEvent)
        [RaiseEvent](e)
    End Sub

    ''' <summary>
    ''' Occurs when ShowOnlyWorkingDays has changed.
    ''' </summary>
    Public Custom Event ShowOnlyWorkingDaysChanged As RoutedEventHandler
        AddHandler(ByVal value As RoutedEventHandler)
            [AddHandler](WeeklyPeriodTimelineVisualizerControl.ShowOnlyWorkingDaysChangedEvent, value)
        End AddHandler
        RemoveHandler(ByVal value As RoutedEventHandler)
            [RemoveHandler](WeeklyPeriodTimelineVisualizerControl.ShowOnlyWorkingDaysChangedEvent, value)
        End RemoveHandler
        RaiseEvent(ByVal sender As System.Object, ByVal e As System.Windows.RoutedEventArgs)
            [RaiseEvent](e)
        End RaiseEvent
    End Event

    ''' <summary>
    ''' The routed event that signals that ShowOnlyWorkingDays has changed
    ''' </summary>
    Public Shared ReadOnly ShowOnlyWorkingDaysChangedEvent As RoutedEvent =
        EventManager.RegisterRoutedEvent("ShowOnlyWorkingDaysChanged", RoutingStrategy.Bubble, GetType(RoutedEventHandler), GetType(WeeklyPeriodTimelineVisualizerControl))
#End Region


#Region "SelectedEventChanged"
    ''' <summary>
    ''' Called when SelectedEvent has changed. 
    ''' </summary>
    Protected Sub OnSelectedEventChanged()
        ' Left-button release, right-button preview and the enter handler all reach this through
        ' SelectedEvent, so handlers cannot tell from these args which gesture made the selection.
        Dim e As RoutedEventArgs = New RoutedEventArgs(WeeklyPeriodTimelineVisualizerControl.SelectedEventChangedEvent)
        [RaiseEvent](e)
    End Sub

    ''' <summary>
    ''' Occurs when SelectedEvent has changed.
    ''' </summary>
    Public Custom Event SelectedEventChanged As RoutedEventHandler
        AddHandler(ByVal value As RoutedEventHandler)
            [AddHandler](WeeklyPeriodTimelineVisualizerControl.SelectedEventChangedEvent, value)
        End AddHandler
        RemoveHandler(ByVal value As RoutedEventHandler)
            [RemoveHandler](WeeklyPeriodTimelineVisualizerControl.SelectedEventChangedEvent, value)
        End RemoveHandler
        RaiseEvent(ByVal sender As System.Object, ByVal e As System.Windows.RoutedEventArgs)
            [RaiseEvent](e)
        End RaiseEvent
    End Event

    ''' <summary>
    ''' The routed event that signals that SelectedEvent has changed
    ''' </summary>
    Public Shared ReadOnly SelectedEventChangedEvent As RoutedEvent =
        EventManager.RegisterRoutedEvent("SelectedEventChanged", RoutingStrategy.Bubble, GetType(RoutedEventHandler), GetType(WeeklyPeriodTimelineVisualizerControl))
#End Region


#Region "TimeUnitChanged"
    ''' <summary>
    ''' Called when TimeUnit has changed. 
    ''' </summary>
    Protected Sub OnTimeUnitChanged()
        ' Registered with the bubble strategy, so handlers on any ancestor element see
        ' TimeUnitChanged unless a handler closer to the control marks it handled.
        Dim e As RoutedEventArgs = New RoutedEventArgs(WeeklyPeriodTimelineVisualizerControl.TimeUnitChangedEvent)
        [RaiseEvent](e)
    End Sub

    ''' <summary>
    ''' Occurs when TimeUnit has changed.
    ''' </summary>
    Public Custom Event TimeUnitChanged As RoutedEventHandler
        AddHandler(ByVal value As RoutedEventHandler)
            [AddHandler](WeeklyPeriodTimelineVisualizerControl.TimeUnitChangedEvent, value)
        End AddHandler
        RemoveHandler(ByVal value As RoutedEventHandler)
            [RemoveHandler](WeeklyPeriodTimelineVisualizerControl.TimeUnitChangedEvent, value)
        End RemoveHandler
        RaiseEvent(ByVal sender As System.Object, ByVal e As System.Windows.RoutedEventArgs)
            [RaiseEvent](e)
        End RaiseEvent
    End Event

    ''' <summary>
    ''' The routed event that signals that TimeUnit has changed
    ''' </summary>
    Public Shared ReadOnly TimeUnitChangedEvent As RoutedEvent =
        EventManager.RegisterRoutedEvent("TimeUnitChanged", RoutingStrategy.Bubble, GetType(RoutedEventHandler), GetType(WeeklyPeriodTimelineVisualizerControl))
#End Region


#Region "SelectedTimeChanged"
    ''' <summary>
    ''' Called when SelectedTime has changed. 
    ''' </summary>
    Protected Sub OnSelectedTimeChanged()
        ' When a cell gesture changes both time and group, this runs first, while SelectedGroup
        ' still holds the previous group.
        Dim e As RoutedEventArgs = New RoutedEventArgs(WeeklyPeriodTimelineVisualizerControl.SelectedTimeChangedEvent)
        [RaiseEvent](e)
    End Sub

    ''' <summary>
    ''' Occurs when SelectedTime has changed.
    ''' </summary>
    Public Custom Event SelectedTimeChanged As RoutedEventHandler
        AddHandler(ByVal value As RoutedEventHandler)
            [AddHandler](WeeklyPeriodTimelineVisualizerControl.SelectedTimeChangedEvent, value)
        End AddHandler
        RemoveHandler(ByVal value As RoutedEventHandler)
            [RemoveHandler](WeeklyPeriodTimelineVisualizerControl.SelectedTimeChangedEvent, value)
        End RemoveHandler
        RaiseEvent(ByVal sender As System.Object, ByVal e As System.Windows.RoutedEventArgs)
            [RaiseEvent](e)
        End RaiseEvent
    End Event

    ''' <summary>
    ''' The routed event that signals that SelectedTime has changed
    ''' </summary>
    Public Shared ReadOnly SelectedTimeChangedEvent As RoutedEvent =
        EventManager.RegisterRoutedEvent("SelectedTimeChanged", RoutingStrategy.Bubble, GetType(RoutedEventHandler), GetType(WeeklyPeriodTimelineVisualizerControl))
#End Region


#Region "SelectedGroupChanged"
    ''' <summary>
    ''' Called when SelectedGroup has changed. 
    ''' </summary>
    Protected Sub OnSelectedGroupChanged()
        ' After a cell gesture this runs second, so SelectedTime already holds the cell's
        ' HeaderTime when it is raised.
        Dim e As RoutedEventArgs = New RoutedEventArgs(WeeklyPeriodTimelineVisualizerControl.SelectedGroupChangedEvent)
        [RaiseEvent](e)
    End Sub

    ''' <summary>
    ''' Occurs when SelectedGroup has changed.
    ''' </summary>
    Public Custom Event SelectedGroupChanged As RoutedEventHandler
        AddHandler(ByVal value As RoutedEventHandler)
            [AddHandler](WeeklyPeriodTimelineVisualizerControl.SelectedGroupChangedEvent, value)
        End AddHandler
        RemoveHandler(ByVal value As RoutedEventHandler)
            [RemoveHandler](WeeklyPeriodTimelineVisualizerControl.SelectedGroupChangedEvent, value)
        End RemoveHandler
        RaiseEvent(ByVal sender As System.Object, ByVal e As System.Windows.RoutedEventArgs)
            [RaiseEvent](e)
        End RaiseEvent
    End Event

    ''' <summary>
    ''' The routed event that signals that SelectedGroup has changed
    ''' </summary>
    Public Shared ReadOnly SelectedGroupChangedEvent As RoutedEvent =
        EventManager.RegisterRoutedEvent("SelectedGroupChanged", RoutingStrategy.Bubble, GetType(RoutedEventHandler), GetType(WeeklyPeriodTimelineVisualizerControl))
#End Region

#Region "HeadersSourceChanged"
    ''' <summary>
    ''' Called when HeadersSource has changed. 
    ''' </summary>
    Protected Sub OnHeadersSourceChanged()
        ' Nothing is read from HeadersSource here; the method only announces that the reference
        ' changed.
        Dim e As RoutedEventArgs = New RoutedEventArgs(WeeklyPeriodTimelineVisualizerControl.HeadersSourceChangedEvent)
        [RaiseEvent](e)
    End Sub

    ''' <summary>
    ''' Occurs when HeadersSource has changed.
    ''' </summary>
    Public Custom Event HeadersSourceChanged As RoutedEventHandler
        AddHandler(ByVal value As RoutedEventHandler)
            [AddHandler](WeeklyPeriodTimelineVisualizerControl.HeadersSourceChangedEvent, value)
        End AddHandler
        RemoveHandler(ByVal value As RoutedEventHandler)
            [RemoveHandler](WeeklyPeriodTimelineVisualizerControl.HeadersSourceChangedEvent, value)
        End RemoveHandler
        RaiseEvent(ByVal sender As System.Object, ByVal e As System.Windows.RoutedEventArgs)
            [RaiseEvent](e)
        End RaiseEvent
    End Event

    ''' <summary>
    ''' The routed event that signals that HeadersSource has changed
    ''' </summary>
    Public Shared ReadOnly HeadersSourceChangedEvent As RoutedEvent =
        EventManager.RegisterRoutedEvent("HeadersSourceChanged", RoutingStrategy.Bubble, GetType(RoutedEventHandler), GetType(WeeklyPeriodTimelineVisualizerControl))
#End Region


#Region "TimelinesSourceChanged"
    ''' <summary>
    ''' Called when TimelinesSource has changed. 
    ''' </summary>
    Protected Sub OnTimelinesSourceChanged()
        ' Like OnHeadersSourceChanged, this only announces a new TimelinesSource reference and
        ' enumerates nothing.
        Dim e As RoutedEventArgs = New RoutedEventArgs(WeeklyPeriodTimelineVisualizerControl.TimelinesSourceChangedEvent)
        [RaiseEvent](e)
    End Sub

    ''' <summary>
    ''' Occurs when TimelinesSource has changed.
    ''' </summary>
    Public Custom Event TimelinesSourceChanged As RoutedEventHandler
        AddHandler(ByVal value As RoutedEventHandler)
            [AddHandler](WeeklyPeriodTimelineVisualizerControl.TimelinesSourceChangedEvent, value)
        End AddHandler
        RemoveHandler(ByVal value As RoutedEventHandler)
            [RemoveHandler](WeeklyPeriodTimelineVisualizerControl.TimelinesSourceChangedEvent, value)
        End RemoveHandler
        RaiseEvent(ByVal sender As System.Object, ByVal e As System.Windows.RoutedEventArgs)
            [RaiseEvent](e)
        End RaiseEvent
    End Event

    ''' <summary>
    ''' The routed event that signals that TimelinesSource has changed
    ''' </summary>
    Public Shared ReadOnly TimelinesSourceChangedEvent As RoutedEvent =
        EventManager.RegisterRoutedEvent("TimelinesSourceChanged", RoutingStrategy.Bubble, GetType(RoutedEventHandler), GetType(WeeklyPeriodTimelineVisualizerControl))
#End Region


#Region "StartTimeVisualizedChanged"
    ''' <summary>
    ''' Called when StartTimeVisualized has changed. 
    ''' </summary>
    Protected Sub OnStartTimeVisualizedChanged()
        Dim e As RoutedEventArgs = New RoutedEventArgs(WeeklyPeriodTimelineVisualizerControl.StartTimeVisualizedChangedEvent)
        [RaiseEvent](e)
    End Sub

    ''' <summary>
    ''' Occurs when StartTimeVisualized has changed.
    ''' </summary>
    Public Custom Event StartTimeVisualizedChanged As RoutedEventHandler
        AddHandler(ByVal value As RoutedEventHandler)
            [AddHandler](WeeklyPeriodTimelineVisualizerControl.StartTimeVisualizedChangedEvent, value)
        End AddHandler
        RemoveHandler(ByVal value As RoutedEventHandler)
            [RemoveHandler](WeeklyPeriodTimelineVisualizerControl.StartTimeVisualizedChangedEvent, value)
        End RemoveHandler
        RaiseEvent(ByVal sender As System.Object, ByVal e As System.Windows.RoutedEventArgs)
            [RaiseEvent](e)
        End RaiseEvent
    End Event

    ''' <summary>
    ''' The routed event that signals that StartTimeVisualized has changed
    ''' </summary>
    Public Shared ReadOnly StartTimeVisualizedChangedEvent As RoutedEvent =
        EventManager.RegisterRoutedEvent("StartTimeVisualizedChanged", RoutingStrategy.Bubble, GetType(RoutedEventHandler), GetType(WeeklyPeriodTimelineVisualizerControl))
#End Region


#Region "WeekStartsAtChanged"
    ''' <summary>
    ''' Called when WeekStartsAt has changed. 
    ''' </summary>
    Protected Sub OnWeekStartsAtChanged()

        ' Sunday is DayOfWeek value 0, so the general formula below would give -1, which is not a
        ' DayOfWeek member; Sunday is therefore mapped straight to Saturday (6).
        If WeekStartsAt = DayOfWeek.Sunday Then
            SetValue(WeekEndsAtPropertyKey, DayOfWeek.Saturday)
        Else

            ' For any other start day the last day is the one before it, since start + 6 - 7
            ' equals start - 1. For example, Monday (1) gives 0, Sunday; Wednesday (3) gives 2,
            ' Tuesday; Saturday (6) gives 5, Friday.
            Dim lastDayOfWeek As Integer = CInt(WeekStartsAt) + 6 - 7
            ' Storing through the private key runs OnWeekEndsAtChanged, so WeekEndsAtChanged is
            ' raised here, before WeekStartsAtChanged below. Handlers of either event therefore
            ' see both properties already updated.
            SetValue(WeekEndsAtPropertyKey, CType(lastDayOfWeek, DayOfWeek))

        End If


        ' Raised last, once WeekEndsAt agrees with the new start day.
        Dim e As RoutedEventArgs = New RoutedEventArgs(WeeklyPeriodTimelineVisualizerControl.WeekStartsAtChangedEvent)
        [RaiseEvent](e)
    End Sub

    ''' <summary>
    ''' Occurs when WeekStartsAt has changed.
    ''' </summary>
    Public Custom Event WeekStartsAtChanged As RoutedEventHandler
        AddHandler(ByVal value As RoutedEventHandler)
            [AddHandler](WeeklyPeriodTimelineVisualizerControl.WeekStartsAtChangedEvent, value)
        End AddHandler
        RemoveHandler(ByVal value As RoutedEventHandler)
            [RemoveHandler](WeeklyPeriodTimelineVisualizerControl.WeekStartsAtChangedEvent, value)
        End RemoveHandler
        RaiseEvent(ByVal sender As System.Object, ByVal e As System.Windows.RoutedEventArgs)
            [RaiseEvent](e)
        End RaiseEvent
    End Event

    ''' <summary>
    ''' The routed event that signals that WeekStartsAt has changed
    ''' </summary>
    Public Shared ReadOnly WeekStartsAtChangedEvent As RoutedEvent =
        EventManager.RegisterRoutedEvent("WeekStartsAtChanged", RoutingStrategy.Bubble, GetType(RoutedEventHandler), GetType(WeeklyPeriodTimelineVisualizerControl))
#End Region


#Region "WeekEndsAtChanged"
    ''' <summary>
    ''' Called when WeekEndsAt has changed. 
    ''' </summary>
    Protected Sub OnWeekEndsAtChanged()
        ' This is reached only through the key set in OnWeekStartsAtChanged, the one place in this
        ' class that writes WeekEndsAt.
        Dim e As RoutedEventArgs = New RoutedEventArgs(WeeklyPeriodTimelineVisualizerControl.WeekEndsAtChangedEvent)
        [RaiseEvent](e)
    End Sub

    ''' <summary>
    ''' Occurs when WeekEndsAt has changed.
    ''' </summary>
    Public Custom Event WeekEndsAtChanged As RoutedEventHandler
        AddHandler(ByVal value As RoutedEventHandler)
            [AddHandler](WeeklyPeriodTimelineVisualizerControl.WeekEndsAtChangedEvent, value)
        End AddHandler
        RemoveHandler(ByVal value As RoutedEventHandler)
            [RemoveHandler](WeeklyPeriodTimelineVisualizerControl.WeekEndsAtChangedEvent, value)
        End RemoveHandler
        RaiseEvent(ByVal sender As System.Object, ByVal e As System.Windows.RoutedEventArgs)
            [RaiseEvent](e)
        End RaiseEvent
    End Event

    ''' <summary>
    ''' The routed event that signals that WeekEndsAt has changed
    ''' </summary>
    Public Shared ReadOnly WeekEndsAtChangedEvent As RoutedEvent =
        EventManager.RegisterRoutedEvent("WeekEndsAtChanged", RoutingStrategy.Bubble, GetType(RoutedEventHandler), GetType(WeeklyPeriodTimelineVisualizerControl))
#End Region


#Region "EndTimeVisualizedChanged"
    ''' <summary>
    ''' Called when EndTimeVisualized has changed. 
    ''' </summary>
    Protected Sub OnEndTimeVisualizedChanged()
        Dim e As RoutedEventArgs = New RoutedEventArgs(WeeklyPeriodTimelineVisualizerControl.EndTimeVisualizedChangedEvent)
        [RaiseEvent](e)
    End Sub

    ''' <summary>
    ''' Occurs when EndTimeVisualized has changed.
    ''' </summary>
    Public Custom Event EndTimeVisualizedChanged As RoutedEventHandler
        AddHandler(ByVal value As RoutedEventHandler)
            [AddHandler](WeeklyPeriodTimelineVisualizerControl.EndTimeVisualizedChangedEvent, value)
        End AddHandler
        RemoveHandler(ByVal value As RoutedEventHandler)
            [RemoveHandler](WeeklyPeriodTimelineVisualizerControl.EndTimeVisualizedChangedEvent, value)
        End RemoveHandler
        RaiseEvent(ByVal sender As System.Object, ByVal e As System.Windows.RoutedEventArgs)
            [RaiseEvent](e)
        End RaiseEvent
    End Event

    ''' <summary>
    ''' The routed event that signals that EndTimeVisualized has changed
    ''' </summary>
    Public Shared ReadOnly EndTimeVisualizedChangedEvent As RoutedEvent =
        EventManager.RegisterRoutedEvent("EndTimeVisualizedChanged", RoutingStrategy.Bubble, GetType(RoutedEventHandler), GetType(WeeklyPeriodTimelineVisualizerControl))
#End Region


#Region "CurrentDayColumnColorChanged"
    ''' <summary>
    ''' Called when CurrentDayColumnColor has changed. 
    ''' </summary>
    Protected Sub OnCurrentDayColumnColorChanged()
        ' The args do not carry the brush, so handlers read CurrentDayColumnColor from the
        ' control, which already holds the new brush or Nothing.
        Dim e As RoutedEventArgs = New RoutedEventArgs(WeeklyPeriodTimelineVisualizerControl.CurrentDayColumnColorChangedEvent)
        [RaiseEvent](e)
    End Sub

    ''' <summary>
    ''' Occurs when CurrentDayColumnColor has changed.
    ''' </summary>
    Public Custom Event CurrentDayColumnColorChanged As RoutedEventHandler
        AddHandler(ByVal value As RoutedEventHandler)
            [AddHandler](WeeklyPeriodTimelineVisualizerControl.CurrentDayColumnColorChangedEvent, value)
        End AddHandler
        RemoveHandler(ByVal value As RoutedEventHandler)
            [RemoveHandler](WeeklyPeriodTimelineVisualizerControl.CurrentDayColumnColorChangedEvent, value)
        End RemoveHandler
        RaiseEvent(ByVal sender As System.Object, ByVal e As System.Windows.RoutedEventArgs)
            [RaiseEvent](e)
        End RaiseEvent
    End Event

    ''' <summary>
    ''' The routed event that signals that CurrentDayColumnColor has changed
    ''' </summary>
    Public Shared ReadOnly CurrentDayColumnColorChangedEvent As RoutedEvent =
        EventManager.RegisterRoutedEvent("CurrentDayColumnColorChanged", RoutingStrategy.Bubble, GetType(RoutedEventHandler), GetType(WeeklyPeriodTimelineVisualizerControl))
#End Region


#Region "WeekendDayColumnColorChanged"
    ''' <summary>
    ''' Called when WeekendDayColumnColor has changed. 
    ''' </summary>
    Protected Sub OnWeekendDayColumnColorChanged()
        Dim e As RoutedEventArgs = New RoutedEventArgs(WeeklyPeriodTimelineVisualizerControl.WeekendDayColumnColorChangedEvent)
        [RaiseEvent](e)
    End Sub

    ''' <summary>
    ''' Occurs when WeekendDayColumnColor has changed.
    ''' </summary>
    Public Custom Event WeekendDayColumnColorChanged As RoutedEventHandler
        AddHandler(ByVal value As RoutedEventHandler)
            [AddHandler](WeeklyPeriodTimelineVisualizerControl.WeekendDayColumnColorChangedEvent, value)
        End AddHandler
        RemoveHandler(ByVal value As RoutedEventHandler)
            [RemoveHandler](WeeklyPeriodTimelineVisualizerControl.WeekendDayColumnColorChangedEvent, value)
        End RemoveHandler
        RaiseEvent(ByVal sender As System.Object, ByVal e As System.Windows.RoutedEventArgs)
            [RaiseEvent](e)
        End RaiseEvent
    End Event

    ''' <summary>
    ''' The routed event that signals that WeekendDayColumnColor has changed
    ''' </summary>
    Public Shared ReadOnly WeekendDayColumnColorChangedEvent As RoutedEvent =
        EventManager.RegisterRoutedEvent("WeekendDayColumnColorChanged", RoutingStrategy.Bubble, GetType(RoutedEventHandler), GetType(WeeklyPeriodTimelineVisualizerControl))
#End Region


#Region "ColumnWidthChanged"
    ''' <summary>
    ''' Called when ColumnWidth has changed. 
    ''' </summary>
    Protected Sub OnColumnWidthChanged()
        ' Handlers read the new width from ColumnWidth; this class applies no width to any element
        ' itself.
        Dim e As RoutedEventArgs = New RoutedEventArgs(WeeklyPeriodTimelineVisualizerControl.ColumnWidthChangedEvent)
        [RaiseEvent](e)
    End Sub

    ''' <summary>
    ''' Occurs when ColumnWidth has changed.
    ''' </summary>
    Public Custom Event ColumnWidthChanged As RoutedEventHandler
        AddHandler(ByVal value As RoutedEventHandler)
            [AddHandler](WeeklyPeriodTimelineVisualizerControl.ColumnWidthChangedEvent, value)
        End AddHandler
        RemoveHandler(ByVal value As RoutedEventHandler)
            [RemoveHandler](WeeklyPeriodTimelineVisualizerControl.ColumnWidthChangedEvent, value)
        End RemoveHandler
        RaiseEvent(ByVal sender As System.Object, ByVal e As System.Windows.RoutedEventArgs)
            [RaiseEvent](e)
        End RaiseEvent
    End Event

    ''' <summary>
    ''' The routed event that signals that ColumnWidth has changed
    ''' </summary>
    Public Shared ReadOnly ColumnWidthChangedEvent As RoutedEvent =
        EventManager.RegisterRoutedEvent("ColumnWidthChanged", RoutingStrategy.Bubble, GetType(RoutedEventHandler), GetType(WeeklyPeriodTimelineVisualizerControl))
#End Region


#Region "MinRowHeightChanged"
    ''' <summary>
    ''' Called when MinRowHeight has changed. 
    ''' </summary>
    Protected Sub OnMinRowHeightChanged()
        Dim e As RoutedEventArgs = New RoutedEventArgs(WeeklyPeriodTimelineVisualizerControl.MinRowHeightChangedEvent)
        [RaiseEvent](e)
    End Sub

    ''' <summary>
    ''' Occurs when MinRowHeight has changed.
    ''' </summary>
    Public Custom Event MinRowHeightChanged As RoutedEventHandler
        AddHandler(ByVal value As RoutedEventHandler)
            [AddHandler](WeeklyPeriodTimelineVisualizerControl.MinRowHeightChangedEvent, value)
        End AddHandler
        RemoveHandler(ByVal value As RoutedEventHandler)
            [RemoveHandler](WeeklyPeriodTimelineVisualizerControl.MinRowHeightChangedEvent, value)
        End RemoveHandler
        RaiseEvent(ByVal sender As System.Object, ByVal e As System.Windows.RoutedEventArgs)
            [RaiseEvent](e)
        End RaiseEvent
    End Event

    ''' <summary>
    ''' The routed event that signals that MinRowHeight has changed
    ''' </summary>
    Public Shared ReadOnly MinRowHeightChangedEvent As RoutedEvent =
        EventManager.RegisterRoutedEvent("MinRowHeightChanged", RoutingStrategy.Bubble, GetType(RoutedEventHandler), GetType(WeeklyPeriodTimelineVisualizerControl))
#End Region

#Region "CellContextMenuChanged"
    ''' <summary>
    ''' Called when CellContextMenu has changed. 
    ''' </summary>
    Protected Sub OnCellContextMenuChanged()
        ' Raised when the menu object is swapped. The cell handlers never consult CellContextMenu;
        ' they only update SelectedTime and SelectedGroup.
        Dim e As RoutedEventArgs = New RoutedEventArgs(WeeklyPeriodTimelineVisualizerControl.CellContextMenuChangedEvent)
        [RaiseEvent](e)
    End Sub

    ''' <summary>
    ''' Occurs when CellContextMenu has changed.
    ''' </summary>
    Public Custom Event CellContextMenuChanged As RoutedEventHandler
        AddHandler(ByVal value As RoutedEventHandler)
            [AddHandler](WeeklyPeriodTimelineVisualizerControl.CellContextMenuChangedEvent, value)
        End AddHandler
        RemoveHandler(ByVal value As RoutedEventHandler)
            [RemoveHandler](WeeklyPeriodTimelineVisualizerControl.CellContextMenuChangedEvent, value)
        End RemoveHandler
        RaiseEvent(ByVal sender As System.Object, ByVal e As System.Windows.RoutedEventArgs)
            [RaiseEvent](e)
        End RaiseEvent
    End Event

    ''' <summary>
    ''' The routed event that signals that CellContextMenu has changed
    ''' </summary>
    Public Shared ReadOnly CellContextMenuChangedEvent As RoutedEvent =
        EventManager.RegisterRoutedEvent("CellContextMenuChanged", RoutingStrategy.Bubble, GetType(RoutedEventHandler), GetType(WeeklyPeriodTimelineVisualizerControl))
#End Region

End Class
