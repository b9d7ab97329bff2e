Imports System.ComponentModel
Imports System.Linq.Expressions
Imports System.Windows.Threading
Imports System.Windows.Markup
Imports Ixtelix.Core
Imports Ixtelix.Windows.Tools
Imports System.Windows
Imports System.Windows.Controls
Imports System.Windows.Input
Imports System.Windows.Media

Partial Class DailyPeriodTimelineVisualizerControl
    Inherits UserControl

#Region " Static and Shared Members "

    ''' <summary>Represents the default font info inside the component. This is a read-only property.</summary>
    Public Shared ReadOnly Property DefaultFontInfo As New FontInfo(New FontFamily("Segoe UI"), 10)
#End Region

#Region " Private Variables "
#End Region

#Region " Constructor "

    ''' <summary>Creates a new <see cref="DailyPeriodTimelineVisualizerControl"/> control.</summary>
    Public Sub New()
        ' This builds the XAML tree. Its bindings locate this control through RelativeSource
        ' AncestorType, so they resolve only once the generated rows and cells are inside this
        ' control.
        Me.InitializeComponent()
    End Sub

#End Region

#Region " Public Properties "


    ''' <summary>Gets/Sets the SelectedEvent in this control.</summary>
    Public Property SelectedEvent As ISchedulableEvent
        Get
            ' The default is Nothing until an event item is chosen. The property binds two-way by
            ' default, so a bound source receives every change made by clicks or hovers.
            Return DirectCast(GetValue(SelectedEventProperty), ISchedulableEvent)
        End Get
        Set(value As ISchedulableEvent)
            ' Setting a value equal to the current one raises no SelectedEventChanged.
            SetValue(SelectedEventProperty, value)
        End Set
    End Property

    ''' <summary>Gets/Sets the SelectedTime in this control.</summary>
    Public Property SelectedTime As Date
        Get
            ' The default is DateTime.MinValue until a cell is clicked, hovered, dragged over or
            ' right-clicked. Treat MinValue as "no time selected yet".
            Return CDate(GetValue(SelectedTimeProperty))
        End Get
        Set(value As Date)
            ' Setting the same time again raises no SelectedTimeChanged, so repeated hovers over
            ' one cell stay silent.
            SetValue(SelectedTimeProperty, value)
        End Set
    End Property

    ''' <summary>Gets/Sets the SelectedGroup in this control.</summary>
    Public Property SelectedGroup As ISchedulableGroup
        Get
            ' The default is Nothing until a cell is chosen. The value is the Group of the row's
            ' timeline item, and it binds two-way by default.
            Return DirectCast(GetValue(SelectedGroupProperty), ISchedulableGroup)
        End Get
        Set(value As ISchedulableGroup)
            ' Setting the same group again raises no SelectedGroupChanged. Moving across cells in
            ' one row changes only the time.
            SetValue(SelectedGroupProperty, value)
        End Set
    End Property

    ''' <summary>Gets/Sets the Headers used in the control. The standard type is <see cref="ScheduleEventHeader"/>, but inheritance is permitted.</summary>
    Public Property HeadersSource As IEnumerable
        Get
            ' Every row binds to this same collection, so each row has one cell per header and the
            ' columns line up across rows. An empty or Nothing source renders rows with no cells.
            Return DirectCast(GetValue(HeadersSourceProperty), IEnumerable)
        End Get
        Set(value As IEnumerable)
            SetValue(HeadersSourceProperty, value)
        End Set
    End Property

    ''' <summary>Gets/Sets the Timelines used in the control. The standard type is <see cref="ScheduleEventTimeline"/>, but inheritance is permitted.</summary>
    Public Property TimelinesSource As IEnumerable
        Get
            ' Each item becomes one row. The row's template reads this item as the DataContext
            ' that the cell handlers cast to Timeline.
            Return DirectCast(GetValue(TimelinesSourceProperty), IEnumerable)
        End Get
        Set(value As IEnumerable)
            SetValue(TimelinesSourceProperty, value)
        End Set
    End Property

    ''' <summary>Gets/Sets the datetime shown in the control.</summary>
    Public Property StartTimeVisualized As Date
        Get
            ' The default Date.Today is taken once, when the dependency property is registered at
            ' type load. A control created after midnight still defaults to the day the type was
            ' loaded, not the current day.
            Return CDate(GetValue(StartTimeVisualizedProperty))
        End Get
        Set(value As Date)
            SetValue(StartTimeVisualizedProperty, value)
        End Set
    End Property

    ''' <summary>Gets/Sets the datetime shown in the control.</summary>
    Public Property EndTimeVisualized As Date
        Get
            ' This property also defaults to Date.Today captured at registration. With no values
            ' set, start and end are the same instant.
            Return CDate(GetValue(EndTimeVisualizedProperty))
        End Get
        Set(value As Date)
            SetValue(EndTimeVisualizedProperty, value)
        End Set
    End Property


    ''' <summary>Gets/Sets the DailyStartTimeShown in this control.</summary>
    Public Property DailyStartTimeShown As TimeSpan
        Get
            Dim Value As Object = GetValue(DailyStartTimeShownProperty)
            ' The property is registered as TimeSpan with a default, so GetValue normally returns
            ' a boxed TimeSpan. If it returns Nothing, VB converts Nothing to TimeSpan.Zero, which
            ' here means midnight.
            If Value Is Nothing Then Return Nothing
            Return DirectCast(Value, TimeSpan)
        End Get
        Set(value As TimeSpan)
            ' Setting the same TimeSpan raises nothing.
            SetValue(DailyStartTimeShownProperty, value)
        End Set
    End Property

    ''' <summary>Gets/Sets the DailyEndTimeShown in this control.</summary>
    Public Property DailyEndTimeShown As TimeSpan
        Get
            ' The registered default is 23 hours, so by default the day is shown from 00:00 to
            ' 23:00. Nothing converts to TimeSpan.Zero, which would make the end equal to the
            ' default start.
            Dim Value As Object = GetValue(DailyEndTimeShownProperty)
            If Value Is Nothing Then Return Nothing
            Return DirectCast(Value, TimeSpan)
        End Get
        Set(value As TimeSpan)
            SetValue(DailyEndTimeShownProperty, value)
        End Set
    End Property

    ''' <summary>Get/Sets the minimum height of a row in the timeline.</summary>
    Public Property MinRowHeight As Double
        Get
            ' This is bound to each row's MinHeight in the XAML and defaults to 50. A row can grow
            ' taller than this, but never shorter.
            Return CDbl(GetValue(MinRowHeightProperty))
        End Get
        Set(value As Double)
            SetValue(MinRowHeightProperty, value)
        End Set
    End Property

    ''' <summary>Gets/Sets the width of a column in the timeline.</summary>
    Public Property ColumnWidth As Double
        Get
            ' This is bound to each cell Border's Width and defaults to 115. Total row width is
            ' ColumnWidth times the header count, for example 24 headers × 115 = 2760
            ' device-independent pixels, which the ScrollViewer scrolls horizontally.
            Return CDbl(GetValue(ColumnWidthProperty))
        End Get
        Set(value As Double)
            SetValue(ColumnWidthProperty, value)
        End Set
    End Property


    ''' <summary>Gets/Sets the context menu attached to each timeline cell.</summary>
    Public Property CellContextMenu As ContextMenu
        Get
            ' The same ContextMenu instance is bound to every cell. When it opens, selection has
            ' already been updated by Cell_PreviewMouseRightButtonDown, so menu commands should
            ' read SelectedTime and SelectedGroup rather than the menu's placement target.
            Return DirectCast(GetValue(CellContextMenuProperty), ContextMenu)
        End Get
        Set(value As ContextMenu)
            SetValue(CellContextMenuProperty, value)
        End Set
    End Property

    ''' <summary>Gets/Sets the timeunit shown in the control.</summary>
    Public Property TimeUnit As TimeSpan
        Get
            ' The default unit is one hour. Nothing converts to TimeSpan.Zero, which is a
            ' zero-length unit.
            Dim Value As Object = GetValue(TimeUnitProperty)
            If Value Is Nothing Then Return Nothing
            Return DirectCast(Value, TimeSpan)
        End Get
        Set(value As TimeSpan)
            SetValue(TimeUnitProperty, value)
        End Set
    End Property


    ''' <summary>Gets/Sets the font info in this control.</summary>
    Public Property FontInfo As FontInfo
        Get
            ' The default is the shared DefaultFontInfo instance, so every control that never sets
            ' FontInfo refers to the same object.
            Return DirectCast(GetValue(FontInfoProperty), FontInfo)
        End Get
        Set(value As FontInfo)
            SetValue(FontInfoProperty, value)
        End Set
    End Property

    ''' <summary>Gets/Sets the EventItemControlStyle in this control.</summary>
    Public Property EventItemControlStyle As Style
        Get
            ' This property has no changed callback, so changing it raises no routed event.
            Return DirectCast(GetValue(EventItemControlStyleProperty), Style)
        End Get
        Set(value As Style)
            SetValue(EventItemControlStyleProperty, value)
        End Set
    End Property


#End Region

#Region " Public Static Properties "


    ''' <summary>Represents the SelectedEvent property. This is a static readonly field.</summary>
    Public Shared ReadOnly SelectedEventProperty As DependencyProperty =
        DependencyProperty.Register("SelectedEvent", GetType(ISchedulableEvent), GetType(DailyPeriodTimelineVisualizerControl),
                                    New FrameworkPropertyMetadata(Nothing, FrameworkPropertyMetadataOptions.BindsTwoWayByDefault, AddressOf OnSelectedEventChanged))
    ''' <summary>Represents the SelectedTime property. This is a static readonly field.</summary>
    Public Shared ReadOnly SelectedTimeProperty As DependencyProperty =
        DependencyProperty.Register("SelectedTime", GetType(DateTime), GetType(DailyPeriodTimelineVisualizerControl),
                                    New FrameworkPropertyMetadata(DateTime.MinValue, FrameworkPropertyMetadataOptions.BindsTwoWayByDefault, AddressOf OnSelectedTimeChanged))
    ''' <summary>Represents the SelectedGroup property. This is a static readonly field.</summary>
    Public Shared ReadOnly SelectedGroupProperty As DependencyProperty =
        DependencyProperty.Register("SelectedGroup", GetType(ISchedulableGroup), GetType(DailyPeriodTimelineVisualizerControl),
                                    New FrameworkPropertyMetadata(Nothing, FrameworkPropertyMetadataOptions.BindsTwoWayByDefault, AddressOf OnSelectedGroupChanged))
    ''' <summary>Represents the HeadersSource property. This is a static readonly field.</summary>
    Public Shared ReadOnly HeadersSourceProperty As DependencyProperty =
        DependencyProperty.Register("HeadersSource", GetType(IEnumerable), GetType(DailyPeriodTimelineVisualizerControl),
                                    New FrameworkPropertyMetadata(Nothing, FrameworkPropertyMetadataOptions.None, AddressOf OnHeadersSourceChanged))
    ''' <summary>Represents the TimelinesSource property. This is a static readonly field.</summary>
    Public Shared ReadOnly TimelinesSourceProperty As DependencyProperty =
        DependencyProperty.Register("TimelinesSource", GetType(IEnumerable), GetType(DailyPeriodTimelineVisualizerControl),
                                    New FrameworkPropertyMetadata(Nothing, FrameworkPropertyMetadataOptions.None, AddressOf OnTimelinesSourceChanged))
    ''' <summary>Represents the StartTimeVisualized property. This is a static readonly field.</summary>
    Public Shared ReadOnly StartTimeVisualizedProperty As DependencyProperty =
        DependencyProperty.Register("StartTimeVisualized", GetType(DateTime), GetType(DailyPeriodTimelineVisualizerControl),
                                    New FrameworkPropertyMetadata(Date.Today, FrameworkPropertyMetadataOptions.None, AddressOf OnStartTimeVisualizedChanged))
    ''' <summary>Represents the EndTimeVisualized property. This is a static readonly field.</summary>
    Public Shared ReadOnly EndTimeVisualizedProperty As DependencyProperty =
        DependencyProperty.Register("EndTimeVisualized", GetType(DateTime), GetType(DailyPeriodTimelineVisualizerControl),
                                    New FrameworkPropertyMetadata(Date.Today, FrameworkPropertyMetadataOptions.None, AddressOf OnEndTimeVisualizedChanged))

    ''' <summary>Represents the DailyStartTimeShown property. This is a static readonly field.</summary>
    Public Shared ReadOnly DailyStartTimeShownProperty As DependencyProperty =
        DependencyProperty.Register("DailyStartTimeShown", GetType(TimeSpan), GetType(DailyPeriodTimelineVisualizerControl),
                                    New FrameworkPropertyMetadata(TimeSpan.Zero, FrameworkPropertyMetadataOptions.None, AddressOf OnDailyStartTimeShownChanged))
    ''' <summary>Represents the DailyEndTimeShown property. This is a static readonly field.</summary>
    Public Shared ReadOnly DailyEndTimeShownProperty As DependencyProperty =
        DependencyProperty.Register("DailyEndTimeShown", GetType(TimeSpan), GetType(DailyPeriodTimelineVisualizerControl),
                                    New FrameworkPropertyMetadata(TimeSpan.Zero.Add(New TimeSpan(23, 0, 0)), FrameworkPropertyMetadataOptions.None, AddressOf OnDailyEndTimeShownChanged))

    ''' <summary>Represents the MinRowHeight property. This is a static readonly field.</summary>
    Public Shared ReadOnly MinRowHeightProperty As DependencyProperty =
        DependencyProperty.Register("MinRowHeight", GetType(Double), GetType(DailyPeriodTimelineVisualizerControl),
                                    New FrameworkPropertyMetadata(50.0R, FrameworkPropertyMetadataOptions.None, AddressOf OnMinRowHeightChanged))
    ''' <summary>Represents the ColumnWidth property. This is a static readonly field.</summary>
    Public Shared ReadOnly ColumnWidthProperty As DependencyProperty =
        DependencyProperty.Register("ColumnWidth", GetType(Double), GetType(DailyPeriodTimelineVisualizerControl),
                                    New FrameworkPropertyMetadata(115.0R, FrameworkPropertyMetadataOptions.None, AddressOf OnColumnWidthChanged))
    ''' <summary>Represents the CellContextMenu property. This is a static readonly field.</summary>
    Public Shared ReadOnly CellContextMenuProperty As DependencyProperty =
        DependencyProperty.Register("CellContextMenu", GetType(ContextMenu), GetType(DailyPeriodTimelineVisualizerControl),
                                    New FrameworkPropertyMetadata(Nothing, FrameworkPropertyMetadataOptions.None, AddressOf OnCellContextMenuChanged))
    ''' <summary>Represents the TimeUnit property. This is a static readonly field.</summary>
    Public Shared ReadOnly TimeUnitProperty As DependencyProperty =
        DependencyProperty.Register("TimeUnit", GetType(TimeSpan), GetType(DailyPeriodTimelineVisualizerControl),
                                    New FrameworkPropertyMetadata(New TimeSpan(1, 0, 0), FrameworkPropertyMetadataOptions.None, AddressOf OnTimeUnitChanged))

    ''' <summary>Represents the FontInfo property. This is a static readonly field.</summary>
    Public Shared ReadOnly FontInfoProperty As DependencyProperty =
        DependencyProperty.Register("FontInfo", GetType(FontInfo), GetType(DailyPeriodTimelineVisualizerControl),
                                    New FrameworkPropertyMetadata(DefaultFontInfo, FrameworkPropertyMetadataOptions.None, AddressOf OnFontInfoChanged))

    ''' <summary>Represents the EventItemControlStyle property. This is a static readonly field.</summary>
    Public Shared ReadOnly EventItemControlStyleProperty As DependencyProperty =
        DependencyProperty.Register("EventItemControlStyle", GetType(Style), GetType(DailyPeriodTimelineVisualizerControl),
                                    New FrameworkPropertyMetadata(Nothing, FrameworkPropertyMetadataOptions.None))
#End Region

#Region " DependencyProperty Change Handlers "


    ''' <summary>Handles changes of <see cref="SelectedEvent"/> property.</summary>
    Private Shared Sub OnSelectedEventChanged(source As DependencyObject, e As DependencyPropertyChangedEventArgs)
        ' Returning early guarantees SelectedEventChanged is raised only when the old and new
        ' values differ by Equals. An ISchedulableEvent that overrides Equals can therefore swap
        ' to an equal object without notifying listeners.
        If Equals(e.OldValue, e.NewValue) Then Exit Sub ' This situation should never happen.
        ' The callback is registered only on this control's own properties, so the source is
        ' always this control or a subclass and the DirectCast cannot fail.
        With DirectCast(source, DailyPeriodTimelineVisualizerControl)
            .OnSelectedEventChanged()
        End With
    End Sub

    ''' <summary>Handles changes of <see cref="SelectedTime"/> property.</summary>
    Private Shared Sub OnSelectedTimeChanged(source As DependencyObject, e As DependencyPropertyChangedEventArgs)
        If Equals(e.OldValue, e.NewValue) Then Exit Sub ' This situation should never happen.
        With DirectCast(source, DailyPeriodTimelineVisualizerControl)
            .OnSelectedTimeChanged()
        End With
    End Sub

    ''' <summary>Handles changes of <see cref="SelectedGroup"/> property.</summary>
    Private Shared Sub OnSelectedGroupChanged(source As DependencyObject, e As DependencyPropertyChangedEventArgs)
        If Equals(e.OldValue, e.NewValue) Then Exit Sub ' This situation should never happen.
        With DirectCast(source, DailyPeriodTimelineVisualizerControl)
            .OnSelectedGroupChanged()
        End With
    End Sub

    ''' <summary>Handles changes of <see cref="HeadersSource"/> property.</summary>
    Private Shared Sub OnHeadersSourceChanged(source As DependencyObject, e As DependencyPropertyChangedEventArgs)
        If Equals(e.OldValue, e.NewValue) Then Exit Sub ' This situation should never happen.
        With DirectCast(source, DailyPeriodTimelineVisualizerControl)
            .OnHeadersSourceChanged()
        End With
    End Sub

    ''' <summary>Handles changes of <see cref="TimelinesSource"/> property.</summary>
    Private Shared Sub OnTimelinesSourceChanged(source As DependencyObject, e As DependencyPropertyChangedEventArgs)
        If Equals(e.OldValue, e.NewValue) Then Exit Sub ' This situation should never happen.
        With DirectCast(source, DailyPeriodTimelineVisualizerControl)
            .OnTimelinesSourceChanged()
        End With
    End Sub

    ''' <summary>Handles changes of <see cref="StartTimeVisualized"/> property.</summary>
    Private Shared Sub OnStartTimeVisualizedChanged(source As DependencyObject, e As DependencyPropertyChangedEventArgs)
        If Equals(e.OldValue, e.NewValue) Then Exit Sub ' This situation should never happen.
        With DirectCast(source, DailyPeriodTimelineVisualizerControl)
            .OnStartTimeVisualizedChanged()
        End With
    End Sub

    ''' <summary>Handles changes of <see cref="EndTimeVisualized"/> property.</summary>
    Private Shared Sub OnEndTimeVisualizedChanged(source As DependencyObject, e As DependencyPropertyChangedEventArgs)
        If Equals(e.OldValue, e.NewValue) Then Exit Sub ' This situation should never happen.
        With DirectCast(source, DailyPeriodTimelineVisualizerControl)
            .OnEndTimeVisualizedChanged()
        End With
    End Sub

    ''' <summary>Handles changes of <see cref="DailyStartTimeShown"/> property.</summary>
    Private Shared Sub OnDailyStartTimeShownChanged(source As DependencyObject, e As DependencyPropertyChangedEventArgs)
        If Equals(e.OldValue, e.NewValue) Then Exit Sub ' This situation should never happen.
        With DirectCast(source, DailyPeriodTimelineVisualizerControl)
            .OnDailyStartTimeShownChanged()
        End With
    End Sub

    ''' <summary>Handles changes of <see cref="DailyEndTimeShown"/> property.</summary>
    Private Shared Sub OnDailyEndTimeShownChanged(source As DependencyObject, e As DependencyPropertyChangedEventArgs)
        If Equals(e.OldValue, e.NewValue) Then Exit Sub ' This situation should never happen.
        With DirectCast(source, DailyPeriodTimelineVisualizerControl)
            .OnDailyEndTimeShownChanged()
        End With
    End Sub

    ''' <summary>Handles changes of <see cref="FontInfo"/> property.</summary>
    Private Shared Sub OnFontInfoChanged(source As DependencyObject, e As DependencyPropertyChangedEventArgs)
        If Equals(e.OldValue, e.NewValue) Then Exit Sub ' This situation should never happen.
        With DirectCast(source, DailyPeriodTimelineVisualizerControl)
            .OnFontInfoChanged()
        End With
    End Sub

    ''' <summary>Handles changes of <see cref="TimeUnit"/> property.</summary>
    Private Shared Sub OnTimeUnitChanged(source As DependencyObject, e As DependencyPropertyChangedEventArgs)
        If Equals(e.OldValue, e.NewValue) Then Exit Sub ' This situation should never happen.
        With DirectCast(source, DailyPeriodTimelineVisualizerControl)
            .OnTimeUnitChanged()
        End With
    End Sub


    ''' <summary>Handles changes of <see cref="CellContextMenu"/> property.</summary>
    Private Shared Sub OnCellContextMenuChanged(source As DependencyObject, e As DependencyPropertyChangedEventArgs)
        If Equals(e.OldValue, e.NewValue) Then Exit Sub ' This situation should never happen.
        With DirectCast(source, DailyPeriodTimelineVisualizerControl)
            .OnCellContextMenuChanged()
        End With
    End Sub

    ''' <summary>Handles changes of <see cref="ColumnWidth"/> property.</summary>
    Private Shared Sub OnColumnWidthChanged(source As DependencyObject, e As DependencyPropertyChangedEventArgs)
        If Equals(e.OldValue, e.NewValue) Then Exit Sub ' This situation should never happen.
        With DirectCast(source, DailyPeriodTimelineVisualizerControl)
            .OnColumnWidthChanged()
        End With
    End Sub

    ''' <summary>Handles changes of <see cref="MinRowHeight"/> property.</summary>
    Private Shared Sub OnMinRowHeightChanged(source As DependencyObject, e As DependencyPropertyChangedEventArgs)
        If Equals(e.OldValue, e.NewValue) Then Exit Sub ' This situation should never happen.
        With DirectCast(source, DailyPeriodTimelineVisualizerControl)
            .OnMinRowHeightChanged()
        End With
    End Sub


#End Region

#Region " Mouse Events "



    ''' <summary>Represents a double-click event on the control.</summary>
    Public Event EventMouseDoubleClick As MouseEventHandler

    ''' <summary>Raises the EventMouseDoubleClick event.</summary>
    ''' <param name="e">Provides data for the event.</param>
    Private Sub EventItemControl_MouseDoubleClick(sender As Object, e As MouseButtonEventArgs)
        ' The original MouseButtonEventArgs is forwarded unchanged with this control as the
        ' sender, so handlers see the click position and button of the inner element.
        WpfRaiseEventHelper.SafeRaiseEventOnDispatcher(Sub() RaiseEvent EventMouseDoubleClick(Me, e))
    End Sub

#End Region


#Region " Control Logic Events "

    Private Sub EventItemControl_MouseLeftButtonUp(sender As Object, e As MouseButtonEventArgs)
        ' The selection changes only when the released button is the left one. Other buttons are
        ' ignored even if this handler is attached to a general MouseUp.
        If e.ChangedButton = MouseButton.Left Then 'Only when the left button is clicked : 
            Dim Source As FrameworkElement = TryCast(sender, FrameworkElement)
            If Source IsNot Nothing Then
                ' Items whose DataContext is not an ISchedulableEvent leave SelectedEvent
                ' unchanged. Choosing the event that is already selected raises no
                ' SelectedEventChanged, because the value does not differ.
                Dim EventUI As ISchedulableEvent = TryCast(Source.DataContext, ISchedulableEvent)
                If EventUI IsNot Nothing Then Me.SelectedEvent = EventUI
            End If
        End If
    End Sub

    ''' <summary>
    ''' Preview tunnels before any context menu on the event item opens, so SelectedEvent is updated
    ''' first. The mouse event is left unhandled.
    ''' </summary>
    Private Sub EventItemControl_PreviewMouseRightButtonDown(sender As Object, e As MouseButtonEventArgs)
        Dim Source As FrameworkElement = TryCast(sender, FrameworkElement)
        If Source IsNot Nothing Then
            Dim EventUI As ISchedulableEvent = TryCast(Source.DataContext, ISchedulableEvent)
            ' Right-clicking an item that is not an event keeps the previous SelectedEvent.
            If EventUI IsNot Nothing Then Me.SelectedEvent = EventUI
        End If
    End Sub


    ''' <summary>When a cell is clicked the current group and the header time are changed.</summary>
    ''' <param name="sender"></param>
    ''' <param name="e"></param>
    Private Sub Cell_MouseLeftButtonUp(sender As Object, e As MouseEventArgs)
        ' This handler is wired to MouseMove in the XAML, not to a button release, so it runs on
        ' every pointer move over a cell. Hovering alone moves the selected time and group to the
        ' cell under the pointer.
        Dim CellUI As FrameworkElement = TryCast(sender, FrameworkElement)
        If CellUI IsNot Nothing Then
            ' The nearest ItemsControl above a cell Border is the per-row ItemsControl built by
            ' the outer ItemTemplate, so its DataContext is the row's timeline item. If the
            ' template gains another ItemsControl between the row and the cell, this lookup
            ' returns the wrong host.
            Dim TimelineItemsHost As ItemsControl = UIHelper.FindVisualParent(Of ItemsControl)(CellUI)
            If TimelineItemsHost IsNot Nothing Then
                Dim Timeline As Timeline = TryCast(TimelineItemsHost.DataContext, Timeline)
                If Timeline IsNot Nothing Then
                    ' The row's DataContext is one item of TimelinesSource, and the cell's
                    ' DataContext is one item of HeadersSource. If either item is not a Timeline
                    ' or Header, nothing changes and no event is raised.
                    Dim Header As Header = TryCast(CellUI.DataContext, Header)
                    If Header IsNot Nothing Then
                        ' SelectedTime is set before SelectedGroup, so SelectedTimeChanged is
                        ' raised before SelectedGroupChanged. A SelectedGroupChanged listener
                        ' therefore already sees the new time, but a SelectedTimeChanged listener
                        ' still sees the old group.
                        Me.SelectedTime = Header.HeaderTime
                        Me.SelectedGroup = Timeline.Group
                    End If
                End If
            End If
        End If
    End Sub

    ''' <summary>When a cell is dragged the current group and the header time are changed.</summary>
    ''' <param name="sender"></param>
    ''' <param name="e"></param>
    Private Sub UpdateOnDrag(sender As Object, e As DragEventArgs)
        Dim CellUI As FrameworkElement = TryCast(sender, FrameworkElement)
        If CellUI IsNot Nothing Then
            Dim TimelineItemsHost As ItemsControl = UIHelper.FindVisualParent(Of ItemsControl)(CellUI)
            If TimelineItemsHost IsNot Nothing Then
                ' DragOver fires repeatedly while a drag hovers over a cell, because AllowDrop is
                ' True on the Border. The changed events still fire only when the cell under the
                ' drag changes, since setting an equal value raises nothing.
                Dim Timeline As Timeline = TryCast(TimelineItemsHost.DataContext, Timeline)
                If Timeline IsNot Nothing Then
                    Dim Header As Header = TryCast(CellUI.DataContext, Header)
                    If Header IsNot Nothing Then
                        ' The time is set before the group here as well, so notifications arrive
                        ' in the same order as on click.
                        Me.SelectedTime = Header.HeaderTime
                        Me.SelectedGroup = Timeline.Group
                    End If
                End If
            End If
        End If
    End Sub

    ''' <summary>
    ''' This handler is meant for hover: moving over an event item makes it the selected event. It
    ''' never clears the selection when the pointer leaves.
    ''' </summary>
    Private Sub UpdateSelectedEventOnEnter(sender As Object, e As MouseEventArgs)
        Dim Source As FrameworkElement = TryCast(sender, FrameworkElement)
        If Source IsNot Nothing Then
            Dim EventUI As ISchedulableEvent = TryCast(Source.DataContext, ISchedulableEvent)
            ' Items without an ISchedulableEvent DataContext leave SelectedEvent unchanged.
            If EventUI IsNot Nothing Then Me.SelectedEvent = EventUI
        End If
    End Sub

    ''' <summary>
    ''' Preview tunnels down before the cell's ContextMenu opens, so SelectedTime and SelectedGroup
    ''' already point at the right-clicked cell when menu commands run. The event is not marked
    ''' handled, so the menu still opens.
    ''' </summary>
    Private Sub Cell_PreviewMouseRightButtonDown(sender As Object, e As MouseButtonEventArgs)
        Dim CellUI As FrameworkElement = TryCast(sender, FrameworkElement)
        If CellUI IsNot Nothing Then
            Dim TimelineItemsHost As ItemsControl = UIHelper.FindVisualParent(Of ItemsControl)(CellUI)
            If TimelineItemsHost IsNot Nothing Then
                Dim Timeline As Timeline = TryCast(TimelineItemsHost.DataContext, Timeline)
                If Timeline IsNot Nothing Then
                    Dim Header As Header = TryCast(CellUI.DataContext, Header)
                    If Header IsNot Nothing Then
                        ' The time is set before the group here as well, so notifications arrive
                        ' in the same order as on click.
                        Me.SelectedTime = Header.HeaderTime
                        Me.SelectedGroup = Timeline.Group
                    End If
                End If
            End If
        End If
    End Sub

#End Region

#Region " Dependency Property Changed Events "

	''' <summary>Raised when the value of <see cref="SelectedEvent"/> has changed.</summary>
	Protected Sub OnSelectedEventChanged()
		' A new RoutedEventArgs is built on each change. It carries no old or new value, so
		' listeners must read SelectedEvent themselves.
		Dim evArgs As New RoutedEventArgs(SelectedEventChangedEvent)
		' Call RaiseEvent to notify any listening controls that the
		' SelectedEvent property has changed.
		RaiseEvent SelectedEventChanged(Me, evArgs)
	End Sub

	''' <summary>Occurs when the value of the <see cref="SelectedEvent"/> property changes.</summary>
	Public Custom Event SelectedEventChanged As RoutedEventHandler
		AddHandler(value As RoutedEventHandler)
			' Handlers are stored in the routed event store of the element, so they must be
			' removed with RemoveHandler or they stay attached as long as the control lives.
			MyBase.AddHandler(SelectedEventChangedEvent, value)
		End AddHandler
		RemoveHandler(value As RoutedEventHandler)
			MyBase.RemoveHandler(SelectedEventChangedEvent, value)
		End RemoveHandler
		RaiseEvent(sender As Object, e As RoutedEventArgs)
			' The sender argument is ignored. WPF sets the routed event's Source to this control,
			' and the event bubbles, so ancestors can handle it through AddHandler without a
			' direct reference.
			MyBase.RaiseEvent(e)
		End RaiseEvent
	End Event


	''' <summary>Raised when the value of <see cref="SelectedTime"/> has changed.</summary>
	Protected Sub OnSelectedTimeChanged()
		' Listeners must read SelectedTime from the control, because the args carry no values.
		Dim evArgs As New RoutedEventArgs(SelectedTimeChangedEvent)
		' Call RaiseEvent to notify any listening controls that the
		' SelectedTime property has changed.
		RaiseEvent SelectedTimeChanged(Me, evArgs)
	End Sub

	''' <summary>Occurs when the value of the <see cref="SelectedTime"/> property changes.</summary>
	Public Custom Event SelectedTimeChanged As RoutedEventHandler
		AddHandler(value As RoutedEventHandler)
			MyBase.AddHandler(SelectedTimeChangedEvent, value)
		End AddHandler
		RemoveHandler(value As RoutedEventHandler)
			MyBase.RemoveHandler(SelectedTimeChangedEvent, value)
		End RemoveHandler
		RaiseEvent(sender As Object, e As RoutedEventArgs)
			MyBase.RaiseEvent(e)
		End RaiseEvent
	End Event


	''' <summary>Raised when the value of <see cref="SelectedGroup"/> has changed.</summary>
	Protected Sub OnSelectedGroupChanged()
		' Listeners must read SelectedGroup from the control. During a cell click SelectedTime is
		' already updated when this runs.
		Dim evArgs As New RoutedEventArgs(SelectedGroupChangedEvent)
		' Call RaiseEvent to notify any listening controls that the
		' SelectedGroup property has changed.
		RaiseEvent SelectedGroupChanged(Me, evArgs)
	End Sub

	''' <summary>Occurs when the value of the <see cref="SelectedGroup"/> property changes.</summary>
	Public Custom Event SelectedGroupChanged As RoutedEventHandler
		AddHandler(value As RoutedEventHandler)
			MyBase.AddHandler(SelectedGroupChangedEvent, value)
		End AddHandler
		RemoveHandler(value As RoutedEventHandler)
			MyBase.RemoveHandler(SelectedGroupChangedEvent, value)
		End RemoveHandler
		RaiseEvent(sender As Object, e As RoutedEventArgs)
			MyBase.RaiseEvent(e)
		End RaiseEvent
	End Event


	''' <summary>Raised when the value of <see cref="HeadersSource"/> has changed.</summary>
	Protected Sub OnHeadersSourceChanged()
		' This is raised only when the HeadersSource reference itself changes. Adding or removing
		' items in the same collection does not raise it.
		Dim evArgs As New RoutedEventArgs(HeadersSourceChangedEvent)
		' Call RaiseEvent to notify any listening controls that the
		' HeadersSource property has changed.
		RaiseEvent HeadersSourceChanged(Me, evArgs)
	End Sub

	''' <summary>Occurs when the value of the <see cref="HeadersSource"/> property changes.</summary>
	Public Custom Event HeadersSourceChanged As RoutedEventHandler
		AddHandler(value As RoutedEventHandler)
			MyBase.AddHandler(HeadersSourceChangedEvent, value)
		End AddHandler
		RemoveHandler(value As RoutedEventHandler)
			MyBase.RemoveHandler(HeadersSourceChangedEvent, value)
		End RemoveHandler
		RaiseEvent(sender As Object, e As RoutedEventArgs)
			MyBase.RaiseEvent(e)
		End RaiseEvent
	End Event


	''' <summary>Raised when the value of <see cref="TimelinesSource"/> has changed.</summary>
	Protected Sub OnTimelinesSourceChanged()
		' This is raised only when the TimelinesSource reference changes. Changes inside the
		' collection do not raise it.
		Dim evArgs As New RoutedEventArgs(TimelinesSourceChangedEvent)
		' Call RaiseEvent to notify any listening controls that the
		' TimelinesSource property has changed.
		RaiseEvent TimelinesSourceChanged(Me, evArgs)
	End Sub

	''' <summary>Occurs when the value of the <see cref="TimelinesSource"/> property changes.</summary>
	Public Custom Event TimelinesSourceChanged As RoutedEventHandler
		AddHandler(value As RoutedEventHandler)
			MyBase.AddHandler(TimelinesSourceChangedEvent, value)
		End AddHandler
		RemoveHandler(value As RoutedEventHandler)
			MyBase.RemoveHandler(TimelinesSourceChangedEvent, value)
		End RemoveHandler
		RaiseEvent(sender As Object, e As RoutedEventArgs)
			MyBase.RaiseEvent(e)
		End RaiseEvent
	End Event

    ''' <summary>Raised when the value of <see cref="StartTimeVisualized"/> has changed.</summary>
    Protected Sub OnStartTimeVisualizedChanged()
        ' The value is not checked against EndTimeVisualized, so listeners may receive a start
        ' later than the end.
        Dim evArgs As New RoutedEventArgs(StartTimeVisualizedChangedEvent)
        ' Call RaiseEvent to notify any listening controls that the
        ' StartTimeVisualized property has changed.
        RaiseEvent StartTimeVisualizedChanged(Me, evArgs)
    End Sub

    ''' <summary>Occurs when the value of the <see cref="StartTimeVisualized"/> property changes.</summary>
    Public Custom Event StartTimeVisualizedChanged As RoutedEventHandler
        AddHandler(value As RoutedEventHandler)
            MyBase.AddHandler(StartTimeVisualizedChangedEvent, value)
        End AddHandler
        RemoveHandler(value As RoutedEventHandler)
            MyBase.RemoveHandler(StartTimeVisualizedChangedEvent, value)
        End RemoveHandler
        RaiseEvent(sender As Object, e As RoutedEventArgs)
            MyBase.RaiseEvent(e)
        End RaiseEvent
    End Event

    ''' <summary>Raised when the value of <see cref="EndTimeVisualized"/> has changed.</summary>
    Protected Sub OnEndTimeVisualizedChanged()
        ' This only notifies listeners. No validation against StartTimeVisualized is done.
        Dim evArgs As New RoutedEventArgs(EndTimeVisualizedChangedEvent)
        ' Call RaiseEvent to notify any listening controls that the
        ' EndTimeVisualized property has changed.
        RaiseEvent EndTimeVisualizedChanged(Me, evArgs)
    End Sub

    ''' <summary>Occurs when the value of the <see cref="EndTimeVisualized"/> property changes.</summary>
    Public Custom Event EndTimeVisualizedChanged As RoutedEventHandler
        AddHandler(value As RoutedEventHandler)
            MyBase.AddHandler(EndTimeVisualizedChangedEvent, value)
        End AddHandler
        RemoveHandler(value As RoutedEventHandler)
            MyBase.RemoveHandler(EndTimeVisualizedChangedEvent, value)
        End RemoveHandler
        RaiseEvent(sender As Object, e As RoutedEventArgs)
            MyBase.RaiseEvent(e)
        End RaiseEvent
    End Event

    ''' <summary>Raised when the value of <see cref="DailyStartTimeShown"/> has changed.</summary>
    Protected Sub OnDailyStartTimeShownChanged()
        ' There is no check that the daily start stays before DailyEndTimeShown.
        Dim evArgs As New RoutedEventArgs(DailyStartTimeShownChangedEvent)
        ' Call RaiseEvent to notify any listening controls that the
        ' DailyStartTimeShown property has changed.
        RaiseEvent DailyStartTimeShownChanged(Me, evArgs)
    End Sub

    ''' <summary>Occurs when the value of the <see cref="DailyStartTimeShown"/> property changes.</summary>
    Public Custom Event DailyStartTimeShownChanged As RoutedEventHandler
        AddHandler(value As RoutedEventHandler)
            MyBase.AddHandler(DailyStartTimeShownChangedEvent, value)
        End AddHandler
        RemoveHandler(value As RoutedEventHandler)
            MyBase.RemoveHandler(DailyStartTimeShownChangedEvent, value)
        End RemoveHandler
        RaiseEvent(sender As Object, e As RoutedEventArgs)
            MyBase.RaiseEvent(e)
        End RaiseEvent
    End Event

    ''' <summary>Raised when the value of <see cref="DailyEndTimeShown"/> has changed.</summary>
    Protected Sub OnDailyEndTimeShownChanged()
        ' There is no check that the daily end stays after DailyStartTimeShown.
        Dim evArgs As New RoutedEventArgs(DailyEndTimeShownChangedEvent)
        ' Call RaiseEvent to notify any listening controls that the
        ' DailyEndTimeShown property has changed.
        RaiseEvent DailyEndTimeShownChanged(Me, evArgs)
    End Sub

    ''' <summary>Occurs when the value of the <see cref="DailyEndTimeShown"/> property changes.</summary>
    Public Custom Event DailyEndTimeShownChanged As RoutedEventHandler
        AddHandler(value As RoutedEventHandler)
            MyBase.AddHandler(DailyEndTimeShownChangedEvent, value)
        End AddHandler
        RemoveHandler(value As RoutedEventHandler)
            MyBase.RemoveHandler(DailyEndTimeShownChangedEvent, value)
        End RemoveHandler
        RaiseEvent(sender As Object, e As RoutedEventArgs)
            MyBase.RaiseEvent(e)
        End RaiseEvent
    End Event

    ''' <summary>Raised when the value of <see cref="ColumnWidth"/> has changed.</summary>
    Protected Sub OnColumnWidthChanged()
        ' The bound cell widths update through the binding whether or not anyone handles this
        ' event.
        Dim evArgs As New RoutedEventArgs(ColumnWidthChangedEvent)
        ' Call RaiseEvent to notify any listening controls that the
        ' ColumnWidth property has changed.
        RaiseEvent ColumnWidthChanged(Me, evArgs)
    End Sub

    ''' <summary>Occurs when the value of the <see cref="ColumnWidth"/> property changes.</summary>
    Public Custom Event ColumnWidthChanged As RoutedEventHandler
        AddHandler(value As RoutedEventHandler)
            MyBase.AddHandler(ColumnWidthChangedEvent, value)
        End AddHandler
        RemoveHandler(value As RoutedEventHandler)
            MyBase.RemoveHandler(ColumnWidthChangedEvent, value)
        End RemoveHandler
        RaiseEvent(sender As Object, e As RoutedEventArgs)
            MyBase.RaiseEvent(e)
        End RaiseEvent
    End Event

    ''' <summary>Raised when the value of <see cref="FontInfo"/> has changed.</summary>
    Protected Sub OnFontInfoChanged()
        ' The args do not carry the FontInfo, so listeners must read the property from the
        ' control.
        Dim evArgs As New RoutedEventArgs(FontInfoChangedEvent)
        ' Call RaiseEvent to notify any listening controls that the
        ' FontInfo property has changed.
        RaiseEvent FontInfoChanged(Me, evArgs)
    End Sub

    ''' <summary>Occurs when the value of the <see cref="FontInfo"/> property changes.</summary>
    Public Custom Event FontInfoChanged As RoutedEventHandler
        AddHandler(value As RoutedEventHandler)
            MyBase.AddHandler(FontInfoChangedEvent, value)
        End AddHandler
        RemoveHandler(value As RoutedEventHandler)
            MyBase.RemoveHandler(FontInfoChangedEvent, value)
        End RemoveHandler
        RaiseEvent(sender As Object, e As RoutedEventArgs)
            MyBase.RaiseEvent(e)
        End RaiseEvent
    End Event

    ''' <summary>Raised when the value of <see cref="MinRowHeight"/> has changed.</summary>
    Protected Sub OnMinRowHeightChanged()
        ' Row MinHeight follows through the binding regardless of any handler on this event.
        Dim evArgs As New RoutedEventArgs(MinRowHeightChangedEvent)
        ' Call RaiseEvent to notify any listening controls that the
        ' MinRowHeight property has changed.
        RaiseEvent MinRowHeightChanged(Me, evArgs)
    End Sub

    ''' <summary>Occurs when the value of the <see cref="MinRowHeight"/> property changes.</summary>
    Public Custom Event MinRowHeightChanged As RoutedEventHandler
        AddHandler(value As RoutedEventHandler)
            MyBase.AddHandler(MinRowHeightChangedEvent, value)
        End AddHandler
        RemoveHandler(value As RoutedEventHandler)
            MyBase.RemoveHandler(MinRowHeightChangedEvent, value)
        End RemoveHandler
        RaiseEvent(sender As Object, e As RoutedEventArgs)
            MyBase.RaiseEvent(e)
        End RaiseEvent
    End Event


    ''' <summary>Raised when the value of <see cref="CellContextMenu"/> has changed.</summary>
    Protected Sub OnCellContextMenuChanged()
        ' Cells pick up the new menu through their binding. This event is only a notification.
        Dim evArgs As New RoutedEventArgs(CellContextMenuChangedEvent)
        ' Call RaiseEvent to notify any listening controls that the
        ' CellContextMenu property has changed.
        RaiseEvent CellContextMenuChanged(Me, evArgs)
    End Sub

    ''' <summary>Occurs when the value of the <see cref="CellContextMenu"/> property changes.</summary>
    Public Custom Event CellContextMenuChanged As RoutedEventHandler
        AddHandler(value As RoutedEventHandler)
            MyBase.AddHandler(CellContextMenuChangedEvent, value)
        End AddHandler
        RemoveHandler(value As RoutedEventHandler)
            MyBase.RemoveHandler(CellContextMenuChangedEvent, value)
        End RemoveHandler
        RaiseEvent(sender As Object, e As RoutedEventArgs)
            MyBase.RaiseEvent(e)
        End RaiseEvent
    End Event


    ''' <summary>Raised when the value of <see cref="TimeUnit"/> has changed.</summary>
    Protected Sub OnTimeUnitChanged()
        ' This only notifies listeners. The control itself does not rebuild HeadersSource when the
        ' unit changes.
        Dim evArgs As New RoutedEventArgs(TimeUnitChangedEvent)
        ' Call RaiseEvent to notify any listening controls that the
        ' TimeUnit property has changed.
        RaiseEvent TimeUnitChanged(Me, evArgs)
    End Sub

    ''' <summary>Occurs when the value of the <see cref="TimeUnit"/> property changes.</summary>
    Public Custom Event TimeUnitChanged As RoutedEventHandler
        AddHandler(value As RoutedEventHandler)
            MyBase.AddHandler(TimeUnitChangedEvent, value)
        End AddHandler
        RemoveHandler(value As RoutedEventHandler)
            MyBase.RemoveHandler(TimeUnitChangedEvent, value)
        End RemoveHandler
        RaiseEvent(sender As Object, e As RoutedEventArgs)
            MyBase.RaiseEvent(e)
        End RaiseEvent
    End Event


#End Region

#Region " Public Static Routed Events "
    ''' <summary>Represents the SelectedEventChanged event.</summary>
    Public Shared ReadOnly SelectedEventChangedEvent As RoutedEvent =
        EventManager.RegisterRoutedEvent("SelectedEventChanged", RoutingStrategy.Bubble,
                                         GetType(RoutedEventHandler), GetType(DailyPeriodTimelineVisualizerControl))
    ''' <summary>Represents the SelectedTimeChanged event.</summary>
    Public Shared ReadOnly SelectedTimeChangedEvent As RoutedEvent =
        EventManager.RegisterRoutedEvent("SelectedTimeChanged", RoutingStrategy.Bubble,
                                         GetType(RoutedEventHandler), GetType(DailyPeriodTimelineVisualizerControl))
    ''' <summary>Represents the SelectedGroupChanged event.</summary>
    Public Shared ReadOnly SelectedGroupChangedEvent As RoutedEvent =
        EventManager.RegisterRoutedEvent("SelectedGroupChanged", RoutingStrategy.Bubble,
                                         GetType(RoutedEventHandler), GetType(DailyPeriodTimelineVisualizerControl))
    ''' <summary>Represents the HeadersSourceChanged event.</summary>
    Public Shared ReadOnly HeadersSourceChangedEvent As RoutedEvent =
        EventManager.RegisterRoutedEvent("HeadersSourceChanged", RoutingStrategy.Bubble,
                                         GetType(RoutedEventHandler), GetType(DailyPeriodTimelineVisualizerControl))
    ''' <summary>Represents the TimelinesSourceChanged event.</summary>
    Public Shared ReadOnly TimelinesSourceChangedEvent As RoutedEvent =
        EventManager.RegisterRoutedEvent("TimelinesSourceChanged", RoutingStrategy.Bubble,
                                         GetType(RoutedEventHandler), GetType(DailyPeriodTimelineVisualizerControl))
    ''' <summary>Represents the StartTimeVisualizedChanged event.</summary>
    Public Shared ReadOnly StartTimeVisualizedChangedEvent As RoutedEvent =
        EventManager.RegisterRoutedEvent("StartTimeVisualizedChanged", RoutingStrategy.Bubble,
                                         GetType(RoutedEventHandler), GetType(DailyPeriodTimelineVisualizerControl))
    ''' <summary>Represents the EndTimeVisualizedChanged event.</summary>
    Public Shared ReadOnly EndTimeVisualizedChangedEvent As RoutedEvent =
        EventManager.RegisterRoutedEvent("EndTimeVisualizedChanged", RoutingStrategy.Bubble,
                                         GetType(RoutedEventHandler), GetType(DailyPeriodTimelineVisualizerControl))

    ''' <summary>Represents the DailyStartTimeShownChanged event.</summary>
    Public Shared ReadOnly DailyStartTimeShownChangedEvent As RoutedEvent =
        EventManager.RegisterRoutedEvent("DailyStartTimeShownChanged", RoutingStrategy.Bubble,
                                         GetType(RoutedEventHandler), GetType(DailyPeriodTimelineVisualizerControl))
    ''' <summary>Represents the DailyEndTimeShownChanged event.</summary>
    Public Shared ReadOnly DailyEndTimeShownChangedEvent As RoutedEvent =
        EventManager.RegisterRoutedEvent("DailyEndTimeShownChanged", RoutingStrategy.Bubble,
                                         GetType(RoutedEventHandler), GetType(DailyPeriodTimelineVisualizerControl))
    ''' <summary>Represents the ColumnWidthChanged event.</summary>
    Public Shared ReadOnly ColumnWidthChangedEvent As RoutedEvent =
        EventManager.RegisterRoutedEvent("ColumnWidthChanged", RoutingStrategy.Bubble,
                                         GetType(RoutedEventHandler), GetType(DailyPeriodTimelineVisualizerControl))
    ''' <summary>Represents the FontInfoChanged event.</summary>
    Public Shared ReadOnly FontInfoChangedEvent As RoutedEvent =
        EventManager.RegisterRoutedEvent("FontInfoChanged", RoutingStrategy.Bubble,
                                         GetType(RoutedEventHandler), GetType(DailyPeriodTimelineVisualizerControl))
    ''' <summary>Represents the MinRowHeightChanged event.</summary>
    Public Shared ReadOnly MinRowHeightChangedEvent As RoutedEvent =
        EventManager.RegisterRoutedEvent("MinRowHeightChanged", RoutingStrategy.Bubble,
                                         GetType(RoutedEventHandler), GetType(DailyPeriodTimelineVisualizerControl))
    ''' <summary>Represents the CellContextMenuChanged event.</summary>
    Public Shared ReadOnly CellContextMenuChangedEvent As RoutedEvent =
        EventManager.RegisterRoutedEvent("CellContextMenuChanged", RoutingStrategy.Bubble,
                                         GetType(RoutedEventHandler), GetType(DailyPeriodTimelineVisualizerControl))
    ''' <summary>Represents the TimeUnitChanged event.</summary>
    Public Shared ReadOnly TimeUnitChangedEvent As RoutedEvent =
        EventManager.RegisterRoutedEvent("TimeUnitChanged", RoutingStrategy.Bubble,
                                         GetType(RoutedEventHandler), GetType(DailyPeriodTimelineVisualizerControl))
#End Region

End Class
