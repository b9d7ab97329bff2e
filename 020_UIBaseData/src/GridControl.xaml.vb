' Hosts a data grid (browser_control) above a detail panel (bottom_panel) and keeps both in step
' with four dependency properties, each of which raises a matching bubbling routed event when it
' changes. Assigning ItemsSourceInfo pushes its items into the grid and builds the detail control
' whose type it names. Selection flows from the grid into SelectedItem, which then rebinds the
' detail control's DataContext. Admin mode is mirrored up from the grid. Enter and Escape save or
' cancel the items source when it implements Ixtelix.Data.IDataTableObject.
Imports System.Windows
Imports System.Windows.Controls
Imports System.Windows.Input

Public Class GridControl

    ' Custom events.
    '
    Public Shared ReadOnly ItemsSourceInfoChangedEvent As RoutedEvent =
        EventManager.RegisterRoutedEvent("ItemsSourceInfoChanged", RoutingStrategy.Bubble, GetType(RoutedEventHandler), GetType(GridControl))
    Public Shared ReadOnly SelectedItemChangedEvent As RoutedEvent =
        EventManager.RegisterRoutedEvent("SelectedItemChanged", RoutingStrategy.Bubble, GetType(RoutedEventHandler), GetType(GridControl))
    Public Shared ReadOnly DetailsControlChangedEvent As RoutedEvent =
        EventManager.RegisterRoutedEvent("DetailsControlChanged", RoutingStrategy.Bubble, GetType(RoutedEventHandler), GetType(GridControl))
    Public Shared ReadOnly IsAdminModeOnChangedEvent As RoutedEvent =
        EventManager.RegisterRoutedEvent("IsAdminModeOnChanged", RoutingStrategy.Bubble, GetType(RoutedEventHandler), GetType(GridControl))

    ''' <summary>
    ''' Add and remove go through the routed event system rather than a delegate field, so handlers
    ''' attached on ancestors through bubbling also receive the event.
    ''' </summary>
    Public Custom Event ItemsSourceInfoChanged As RoutedEventHandler
        AddHandler(value As RoutedEventHandler)
            Me.AddHandler(ItemsSourceInfoChangedEvent, value)
        End AddHandler
        RemoveHandler(value As RoutedEventHandler)
            Me.RemoveHandler(ItemsSourceInfoChangedEvent, value)
        End RemoveHandler
        RaiseEvent(sender As Object, e As RoutedEventArgs)
            Me.RaiseEvent(e)
        End RaiseEvent
    End Event

    Public Custom Event SelectedItemChanged As RoutedEventHandler
        AddHandler(value As RoutedEventHandler)
            Me.AddHandler(SelectedItemChangedEvent, value)
        End AddHandler
        RemoveHandler(value As RoutedEventHandler)
            Me.RemoveHandler(SelectedItemChangedEvent, value)
        End RemoveHandler
        RaiseEvent(sender As Object, e As RoutedEventArgs)
            Me.RaiseEvent(e)
        End RaiseEvent
    End Event

    Public Custom Event DetailsControlChanged As RoutedEventHandler
        AddHandler(value As RoutedEventHandler)
            Me.AddHandler(DetailsControlChangedEvent, value)
        End AddHandler
        RemoveHandler(value As RoutedEventHandler)
            Me.RemoveHandler(DetailsControlChangedEvent, value)
        End RemoveHandler
        RaiseEvent(sender As Object, e As RoutedEventArgs)
            Me.RaiseEvent(e)
        End RaiseEvent
    End Event

    Public Custom Event IsAdminModeOnChanged As RoutedEventHandler
        AddHandler(value As RoutedEventHandler)
            Me.AddHandler(IsAdminModeOnChangedEvent, value)
        End AddHandler
        RemoveHandler(value As RoutedEventHandler)
            Me.RemoveHandler(IsAdminModeOnChangedEvent, value)
        End RemoveHandler
        RaiseEvent(sender As Object, e As RoutedEventArgs)
            Me.RaiseEvent(e)
        End RaiseEvent
    End Event

    ' Custom properties.
    '
    Public Shared ReadOnly ItemsSourceInfoProperty As DependencyProperty =
        DependencyProperty.Register("ItemsSourceInfo", GetType(ItemsSourceInfo), GetType(GridControl),
            New FrameworkPropertyMetadata(Nothing, FrameworkPropertyMetadataOptions.BindsTwoWayByDefault,
                New PropertyChangedCallback(AddressOf OnItemsSourceInfoChanged)))
    ''' <summary>
    ''' Two-way by default, so a bound view model receives the row picked in the grid without the
    ''' binding declaring Mode.
    ''' </summary>
    Public Shared ReadOnly SelectedItemProperty As DependencyProperty =
        DependencyProperty.Register("SelectedItem", GetType(Object), GetType(GridControl),
            New FrameworkPropertyMetadata(Nothing, FrameworkPropertyMetadataOptions.BindsTwoWayByDefault,
                New PropertyChangedCallback(AddressOf OnSelectedItemChanged)))
    Public Shared ReadOnly DetailsControlProperty As DependencyProperty =
        DependencyProperty.Register("DetailsControl", GetType(UserControl), GetType(GridControl),
            New FrameworkPropertyMetadata(Nothing, FrameworkPropertyMetadataOptions.BindsTwoWayByDefault,
                New PropertyChangedCallback(AddressOf OnDetailsControlChanged)))
    ''' <summary>
    ''' Unlike the other three properties, this one defaults to False and uses one-way binding
    ''' unless the binding asks otherwise.
    ''' </summary>
    Public Shared ReadOnly IsAdminModeOnProperty As DependencyProperty =
        DependencyProperty.Register("IsAdminModeOn", GetType(Boolean), GetType(GridControl),
            New FrameworkPropertyMetadata(False, FrameworkPropertyMetadataOptions.None,
                New PropertyChangedCallback(AddressOf OnIsAdminModeOnChanged)))

    Public Property ItemsSourceInfo As ItemsSourceInfo
        Get
            Return GetValue(ItemsSourceInfoProperty)
        End Get
        Set(value As ItemsSourceInfo)
            SetValue(ItemsSourceInfoProperty, value)
        End Set
    End Property
    Public Property SelectedItem As Object
        Get
            Return GetValue(SelectedItemProperty)
        End Get
        Set(value As Object)
            SetValue(SelectedItemProperty, value)
        End Set
    End Property
    Public Property DetailsControl As UserControl
        Get
            Return GetValue(DetailsControlProperty)
        End Get
        Set(value As UserControl)
            SetValue(DetailsControlProperty, value)
        End Set
    End Property
    Public Property IsAdminModeOn As Boolean
        Get
            Return GetValue(IsAdminModeOnProperty)
        End Get
        Set(value As Boolean)
            SetValue(IsAdminModeOnProperty, value)
        End Set
    End Property

    ' The custom property OnChanged events.
    '
    Private Shared Sub OnItemsSourceInfoChanged(source As DependencyObject, e As DependencyPropertyChangedEventArgs)
        ' The instance method is called only when the old and new values differ under
        ' Object.Equals, so replacing a value with an equal one raises no routed event.
        If (Not Equals(e.OldValue, e.NewValue)) Then DirectCast(source, GridControl).OnItemsSourceInfoChanged()
    End Sub

    Private Shared Sub OnSelectedItemChanged(source As DependencyObject, e As DependencyPropertyChangedEventArgs)
        If (Not Equals(e.OldValue, e.NewValue)) Then DirectCast(source, GridControl).OnSelectedItemChanged()
    End Sub

    Private Shared Sub OnDetailsControlChanged(source As DependencyObject, e As DependencyPropertyChangedEventArgs)
        If (Not Equals(e.OldValue, e.NewValue)) Then DirectCast(source, GridControl).OnDetailsControlChanged()
    End Sub

    Private Shared Sub OnIsAdminModeOnChanged(source As DependencyObject, e As DependencyPropertyChangedEventArgs)
        If (Not Equals(e.OldValue, e.NewValue)) Then DirectCast(source, GridControl).OnIsAdminModeOnChanged()
    End Sub


    ''' <summary>
    ''' Returns Nothing when browser_control is Nothing.
    ''' </summary>
    Public Function GetCell(row As Integer, column As Integer) As DataGridCell
        Return browser_control?.GetCell(row, column)
    End Function

    Private Sub browser_control_SelectedItemChanged(sender As Object, e As RoutedEventArgs) Handles browser_control.SelectedItemChanged
        ' Copies the grid's selection into the dependency property; its change callback then
        ' writes the same item back to the grid and rebinds the detail panel.
        Me.SelectedItem = browser_control.SelectedItem
    End Sub


    ''' <summary>
    ''' Rebuilds the detail area from scratch for a new source. Admin mode is allowed only when no
    ''' detail type is given and the grid is not editable: New ItemsSourceInfo(list, False) enables
    ''' it, New ItemsSourceInfo(list, True) does not.
    ''' </summary>
    Private Sub InitDetailControl(itmSourceInfo As ItemsSourceInfo)
        bottom_panel.Children.Clear()
        Me.DetailsControl = Nothing
        browser_control.AllowAdminMode = False
            If itmSourceInfo.DetailControlType Is Nothing Then
            If itmSourceInfo.GridEditable = False Then
                browser_control.AllowAdminMode = True
            End If
            ' With no detail type, the panel stays empty and DetailsControl stays Nothing, which
            ' makes OnSelectedItemChanged skip all detail binding.
            Exit Sub
            End If

        ' Activator.CreateInstance needs a public parameterless constructor on the type, and the
        ' result must be a UserControl to be stored here.
        Me.DetailsControl = Activator.CreateInstance(itmSourceInfo.DetailControlType)
        ' An empty source leaves the control disabled until items exist.
        Me.DetailsControl.IsEnabled = Me.ItemsSourceInfo.ItemsSource.Count <> 0
        bottom_panel.Children.Add(Me.DetailsControl)
        ' Nothing is bound until a selection arrives through OnSelectedItemChanged.
        Me.DetailsControl.DataContext = Nothing
        bottom_panel.HorizontalAlignment = HorizontalAlignment.Left
    End Sub

    Private Sub browser_control_IsAdminModeOnChanged(sender As Object, e As RoutedEventArgs) Handles browser_control.IsAdminModeOnChanged
        Me.IsAdminModeOn = browser_control.IsAdminModeOn
    End Sub

    Private Sub GridControl_PreviewKeyDown(sender As Object, e As KeyEventArgs) Handles Me.PreviewKeyDown
        Select Case e.Key
            Case Key.Enter
                ' Enter saves only when the source is an IDataTableObject reporting no errors, so
                ' invalid rows are never passed to Save.
                Dim ovm = TryCast(browser_control.ItemsSource, Ixtelix.Data.IDataTableObject)
                If ovm Is Nothing OrElse ovm.HasErrors Then Exit Sub
                If ovm IsNot Nothing Then ovm.Save(False)

            Case Key.Escape
                Dim ovm1 = TryCast(browser_control.ItemsSource, Ixtelix.Data.IDataTableObject)
                ' Escape cancels pending changes on the same kind of source and does nothing for
                ' other sources.
                If ovm1 IsNot Nothing Then ovm1.Cancel()
            Case Else
        End Select
    End Sub

    ' The protected OnChanged methods raise the custom routed events.
    '
    Protected Sub OnItemsSourceInfoChanged()
        ' The grid receives the new items before InitDetailControl runs, and the routed event is
        ' raised last, so handlers see both the grid and the detail panel already updated.
        browser_control.ItemsSource = Me.ItemsSourceInfo.ItemsSource

        InitDetailControl(Me.ItemsSourceInfo)

        Dim args As New RoutedEventArgs(ItemsSourceInfoChangedEvent)
        Me.RaiseEvent(args)
    End Sub

    Protected Sub OnSelectedItemChanged()
        ' Keeps the grid in step when SelectedItem is set from a binding rather than from the
        ' grid.
        browser_control.SelectedItem = Me.SelectedItem
        If Me.DetailsControl IsNot Nothing Then
          If browser_control.SelectedItem IsNot Nothing AndAlso Me.ItemsSourceInfo.ItemsSource.Count > 0 Then
             ' The detail control is bound only when the selected item has the same type as the
             ' source's first item and the current detail control is of the type the info names.
             ' For example, with Customer rows and a Customer selected, DataContext becomes that
             ' row and the control takes focus. A mismatch clears and disables it.
             If Me.ItemsSourceInfo.ItemsSource.FirstOrDefault.GetType.Equals(Me.SelectedItem.GetType) And Me.ItemsSourceInfo.DetailControlType.Equals(Me.DetailsControl.GetType) Then
                   Me.DetailsControl.IsEnabled = Me.ItemsSourceInfo.ItemsSource.Count <> 0
                   Me.DetailsControl.DataContext = browser_control.SelectedItem
                   Me.DetailsControl.Focus()
                Else
                    Me.DetailsControl.DataContext = Nothing
                    Me.DetailsControl.IsEnabled = False
                End If
           Else
                    ' No selection or an empty source leaves the detail control blank and
                    ' disabled.
                    Me.DetailsControl.DataContext = Nothing
                    Me.DetailsControl.IsEnabled = False
                End If
        End If

        ' Raised after the detail panel is updated, so handlers see the new binding.
        Dim args As New RoutedEventArgs(SelectedItemChangedEvent)
        Me.RaiseEvent(args)
    End Sub

    ''' <summary>
    ''' Only re-raises the change as a routed event; the panel contents themselves are managed by
    ''' InitDetailControl.
    ''' </summary>
    Protected Sub OnDetailsControlChanged()
        Dim args As New RoutedEventArgs(DetailsControlChangedEvent)
        Me.RaiseEvent(args)
    End Sub

    Protected Sub OnIsAdminModeOnChanged()
        Dim args As New RoutedEventArgs(IsAdminModeOnChangedEvent)
        Me.RaiseEvent(args)
    End Sub

End Class

''' <summary>
''' Immutable description of what the grid shows and what detail editor, if any, accompanies it;
''' GridControl reads it when its ItemsSourceInfo property is set.
''' </summary>
Public Class ItemsSourceInfo

    ' Read-only public properties.
    '
    Public ReadOnly Property ItemsSource As System.Collections.IEnumerable
    ''' <summary>
    ''' Nothing means the grid is shown with no detail panel.
    ''' </summary>
    Public ReadOnly Property DetailControlType As Type
    Public ReadOnly Property FocusControlName As String
    ''' <summary>
    ''' Taken into account by InitDetailControl only when DetailControlType is Nothing.
    ''' </summary>
    Public ReadOnly Property GridEditable As Boolean
    
    ' Constructors.
    '
    Public Sub New(itemsSource As System.Collections.IEnumerable, detailControlType As Type, focusControlName As String)
        ' This constructor leaves GridEditable False, so admin mode depends only on whether
        ' detailControlType is Nothing.
        _ItemsSource = itemsSource
        _DetailControlType = detailControlType
        _FocusControlName = focusControlName
    End Sub

    ''' <summary>
    ''' Leaves DetailControlType and FocusControlName as Nothing, giving a grid with no detail panel
    ''' whose admin mode depends on gridEditable.
    ''' </summary>
    Public Sub New(itemsSource As System.Collections.IEnumerable, gridEditable As Boolean)
        _ItemsSource = itemsSource
        _GridEditable = gridEditable
    End Sub
End Class
