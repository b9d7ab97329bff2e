Imports System.Collections
Imports System.ComponentModel
Imports System.Windows
Imports System.Windows.Controls
Imports System.Windows.Data
Imports System.Windows.Input
Imports Ixtelix.Windows.Controls.Core

''' <summary>
''' Liste zum Durchsuchen und Auswählen von Datensätzen: oben ein Suchfeld, das die Liste auf die
''' Einträge einschränkt, deren angezeigte Werte den Text enthalten; FilterProperty schränkt sie
''' zusätzlich fest ein.
''' </summary>
Partial Public Class BrowserControl

    ''' <summary>
    ''' Setting this makes OnItemsSourceChanged build a view over the list, and the grid is bound to
    ''' that view rather than to the list itself.
    ''' </summary>
    Public Shared ReadOnly ItemsSourceProperty As DependencyProperty = DependencyProperty.Register(
        "ItemsSource", GetType(IEnumerable), GetType(BrowserControl), New PropertyMetadata(Nothing, AddressOf OnItemsSourceChanged))
    ''' <summary>
    ''' Two-way by default and kept in step with the grid's selection in both directions. _syncing
    ''' breaks the loop between OnSelectedItemChanged and dgItems_SelectionChanged.
    ''' </summary>
    Public Shared ReadOnly SelectedItemProperty As DependencyProperty = DependencyProperty.Register(
        "SelectedItem", GetType(Object), GetType(BrowserControl), New FrameworkPropertyMetadata(Nothing, FrameworkPropertyMetadataOptions.BindsTwoWayByDefault, AddressOf OnSelectedItemChanged))
    ''' <summary>
    ''' Changing this re-runs FilterItem over the current view through RefreshView.
    ''' </summary>
    Public Shared ReadOnly FilterPropertyProperty As DependencyProperty = DependencyProperty.Register(
        "FilterProperty", GetType(FilterProperty), GetType(BrowserControl), New PropertyMetadata(Nothing, AddressOf OnFilterChanged))

    ''' <summary>
    ''' Raised from OnSelectedItemChanged on each change of SelectedItem, whether the change came
    ''' from a binding or from the grid.
    ''' </summary>
    Public Shared ReadOnly SelectedItemChangedEvent As RoutedEvent = EventManager.RegisterRoutedEvent("SelectedItemChanged", RoutingStrategy.Bubble, GetType(RoutedEventHandler), GetType(BrowserControl))
    ''' <summary>
    ''' Raised from dgItems_SelectionChanged after each selection change of the grid itself, so
    ''' listeners can read SelectedItems, which may hold several rows.
    ''' </summary>
    Public Shared ReadOnly SelectedItemsChangedEvent As RoutedEvent = EventManager.RegisterRoutedEvent("SelectedItemsChanged", RoutingStrategy.Bubble, GetType(RoutedEventHandler), GetType(BrowserControl))
    ''' <summary>
    ''' Raised only for a double click while the grid has a selected item.
    ''' </summary>
    Public Shared ReadOnly RowDoubleClickEvent As RoutedEvent = EventManager.RegisterRoutedEvent("RowDoubleClick", RoutingStrategy.Bubble, GetType(RoutedEventHandler), GetType(BrowserControl))
    ''' <summary>
    ''' Raised after each click on the admin menu item, including when the check has just been taken
    ''' back.
    ''' </summary>
    Public Shared ReadOnly IsAdminModeOnChangedEvent As RoutedEvent = EventManager.RegisterRoutedEvent("IsAdminModeOnChanged", RoutingStrategy.Bubble, GetType(RoutedEventHandler), GetType(BrowserControl))

    ''' <summary>
    ''' The view the grid shows. It is Nothing while ItemsSource is Nothing, and then RefreshView
    ''' does nothing.
    ''' </summary>
    Private _view As ICollectionView
    ''' <summary>
    ''' True while one side of the selection sync is writing to the other. Each handler checks it so
    ''' that the write does not echo back.
    ''' </summary>
    Private _syncing As Boolean

    Public Sub New()
        InitializeComponent()
    End Sub

#Region "Events"

    Public Custom Event SelectedItemChanged As RoutedEventHandler
        AddHandler(value As RoutedEventHandler)
            [AddHandler](SelectedItemChangedEvent, value)
        End AddHandler
        RemoveHandler(value As RoutedEventHandler)
            [RemoveHandler](SelectedItemChangedEvent, value)
        End RemoveHandler
        RaiseEvent(sender As Object, e As RoutedEventArgs)
            [RaiseEvent](e)
        End RaiseEvent
    End Event

    Public Custom Event SelectedItemsChanged As RoutedEventHandler
        AddHandler(value As RoutedEventHandler)
            [AddHandler](SelectedItemsChangedEvent, value)
        End AddHandler
        RemoveHandler(value As RoutedEventHandler)
            [RemoveHandler](SelectedItemsChangedEvent, value)
        End RemoveHandler
        RaiseEvent(sender As Object, e As RoutedEventArgs)
            [RaiseEvent](e)
        End RaiseEvent
    End Event

    Public Custom Event RowDoubleClick As RoutedEventHandler
        AddHandler(value As RoutedEventHandler)
            [AddHandler](RowDoubleClickEvent, value)
        End AddHandler
        RemoveHandler(value As RoutedEventHandler)
            [RemoveHandler](RowDoubleClickEvent, value)
        End RemoveHandler
        RaiseEvent(sender As Object, e As RoutedEventArgs)
            [RaiseEvent](e)
        End RaiseEvent
    End Event

    Public Custom Event IsAdminModeOnChanged As RoutedEventHandler
        AddHandler(value As RoutedEventHandler)
            [AddHandler](IsAdminModeOnChangedEvent, value)
        End AddHandler
        RemoveHandler(value As RoutedEventHandler)
            [RemoveHandler](IsAdminModeOnChangedEvent, value)
        End RemoveHandler
        RaiseEvent(sender As Object, e As RoutedEventArgs)
            [RaiseEvent](e)
        End RaiseEvent
    End Event

#End Region

#Region "Properties"

    Public Property ItemsSource As IEnumerable
        Get
            Return CType(GetValue(ItemsSourceProperty), IEnumerable)
        End Get
        Set(value As IEnumerable)
            SetValue(ItemsSourceProperty, value)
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

    ''' <summary>
    ''' Read straight from the grid, so it always reflects the grid's current selection but is not a
    ''' bindable property.
    ''' </summary>
    Public ReadOnly Property SelectedItems As IList
        Get
            Return dgItems.SelectedItems
        End Get
    End Property

    Public Property FilterProperty As FilterProperty
        Get
            Return CType(GetValue(FilterPropertyProperty), FilterProperty)
        End Get
        Set(value As FilterProperty)
            SetValue(FilterPropertyProperty, value)
        End Set
    End Property

    ''' <summary>
    ''' True: das Kontextmenü bietet den Admin-Modus an.
    ''' </summary>
    Public Property AllowAdminMode As Boolean
        Get
            ' The value is stored only as the menu item's visibility, so Hidden set elsewhere
            ' would also read as False.
            Return mnuAdminMode.Visibility = Visibility.Visible
        End Get
        Set(value As Boolean)
            mnuAdminMode.Visibility = If(value, Visibility.Visible, Visibility.Collapsed)
        End Set
    End Property

    Public Property IsAdminModeOn As Boolean
        Get
            Return mnuAdminMode.IsChecked
        End Get
        Set(value As Boolean)
            ' Setting the check in code does not run mnuAdminMode_Click, so neither the
            ' AdminModeHelper check nor IsAdminModeOnChanged takes place.
            mnuAdminMode.IsChecked = value
        End Set
    End Property

    ''' <summary>
    ''' True: die Liste kann direkt bearbeitet werden.
    ''' </summary>
    Public Property AllowEditable As Boolean
        Get
            Return Not dgItems.IsReadOnly
        End Get
        Set(value As Boolean)
            dgItems.IsReadOnly = Not value
        End Set
    End Property

    Public Property SelectionMode As DataGridSelectionMode
        Get
            Return dgItems.SelectionMode
        End Get
        Set(value As DataGridSelectionMode)
            dgItems.SelectionMode = value
        End Set
    End Property

    Public Property SelectionUnit As DataGridSelectionUnit
        Get
            Return dgItems.SelectionUnit
        End Get
        Set(value As DataGridSelectionUnit)
            dgItems.SelectionUnit = value
        End Set
    End Property

#End Region

    Public Function GetCell(row As Integer, column As Integer) As DataGridCell
        ' Row and column indexes are handed unchanged to the grid's GetCell.
        Return dgItems.GetCell(row, column)
    End Function

    ''' <summary>
    ''' For an IList a new ListCollectionView is created. Any other enumerable uses the default
    ''' view, which other controls bound to the same collection share, so the search filter would
    ''' then apply to them as well.
    ''' </summary>
    Private Shared Sub OnItemsSourceChanged(d As DependencyObject, e As DependencyPropertyChangedEventArgs)
        Dim ctrl As BrowserControl = CType(d, BrowserControl)
        Dim list As IEnumerable = CType(e.NewValue, IEnumerable)
        ' Eine eigene Sicht, damit Suche und Filter die anderen Anzeigen derselben Liste nicht berühren.
        ctrl._view = If(list Is Nothing, Nothing, If(TypeOf list Is IList, New ListCollectionView(CType(list, IList)), CollectionViewSource.GetDefaultView(list)))
        ' From here on, FilterItem decides for every item whether it is shown. It is evaluated
        ' again on each Refresh.
        If ctrl._view IsNot Nothing Then ctrl._view.Filter = AddressOf ctrl.FilterItem
        ' With _syncing True, the SelectionChanged raised by the new ItemsSource does not write
        ' back, so the bound SelectedItem survives the list swap. It is then re-applied to the
        ' grid.
        ctrl._syncing = True
        ctrl.dgItems.ItemsSource = ctrl._view
        ctrl.dgItems.SelectedItem = ctrl.SelectedItem
        ctrl._syncing = False
    End Sub

    ''' <summary>
    ''' Pushes the new value into the grid unless the change came from the grid itself.
    ''' SelectedItemChanged is raised in both cases.
    ''' </summary>
    Private Shared Sub OnSelectedItemChanged(d As DependencyObject, e As DependencyPropertyChangedEventArgs)
        Dim ctrl As BrowserControl = CType(d, BrowserControl)
        If Not ctrl._syncing Then
            ctrl._syncing = True
            ctrl.dgItems.SelectedItem = e.NewValue
            ' Scrolls a selection set from outside into view. For Nothing there is nothing to
            ' show, so scrolling is skipped.
            If e.NewValue IsNot Nothing Then ctrl.dgItems.ScrollIntoView(e.NewValue)
            ctrl._syncing = False
        End If
        ctrl.RaiseEvent(New RoutedEventArgs(SelectedItemChangedEvent, ctrl))
    End Sub

    Private Shared Sub OnFilterChanged(d As DependencyObject, e As DependencyPropertyChangedEventArgs)
        CType(d, BrowserControl).RefreshView()
    End Sub

    ''' <summary>
    ''' Used for both search-text and FilterProperty changes; it re-evaluates FilterItem for every
    ''' item in the view.
    ''' </summary>
    Private Sub RefreshView()
        If _view IsNot Nothing Then _view.Refresh()
    End Sub

    ''' <summary>
    ''' Ein Eintrag bleibt, wenn er FilterProperty erfüllt und einer der angezeigten Werte den
    ''' Suchtext enthält.
    ''' </summary>
    Private Function FilterItem(item As Object) As Boolean
        ' Null entries are never shown.
        If item Is Nothing Then Return False
        ' The fixed filter is checked first, so the search can only narrow what FilterProperty
        ' already lets through.
        If FilterProperty IsNot Nothing AndAlso Not FilterProperty.IsMatch(item) Then Return False
        Dim text As String = txtSearch.Text
        ' Blank or whitespace-only search text keeps every item that passed the fixed filter.
        If String.IsNullOrWhiteSpace(text) Then Return True
        For Each col In dgItems.Columns
            ' Only columns with a SortMemberPath are searched. The path is looked up as a single
            ' property name by reflection, so a dotted path such as "Address.City" finds no
            ' property and that column never matches.
            If String.IsNullOrEmpty(col.SortMemberPath) Then Continue For
            Dim prop = item.GetType().GetProperty(col.SortMemberPath)
            Dim value As Object = If(prop Is Nothing, Nothing, prop.GetValue(item))
            ' Example: the search text "mei" matches a value of "Meier", because the comparison
            ' ignores case under the current culture. The first matching column ends the loop.
            If value IsNot Nothing AndAlso value.ToString().IndexOf(text, StringComparison.CurrentCultureIgnoreCase) >= 0 Then Return True
        Next
        Return False
    End Function

    Private Sub txtSearch_TextChanged(sender As Object, e As TextChangedEventArgs) Handles txtSearch.TextChanged
        ' Each change of the search text re-filters the view immediately.
        RefreshView()
    End Sub

    Private Sub dgItems_SelectionChanged(sender As Object, e As SelectionChangedEventArgs) Handles dgItems.SelectionChanged
        ' SelectionChanged also bubbles up from selectors inside cells, such as combo boxes. Only
        ' the grid's own selection changes are handled here.
        If e.OriginalSource IsNot dgItems Then Return
        If Not _syncing Then
            _syncing = True
            ' With _syncing set, OnSelectedItemChanged does not push the value back into the grid,
            ' but it still raises SelectedItemChanged.
            SelectedItem = dgItems.SelectedItem
            _syncing = False
        End If
        ' Raised even while syncing, so it follows every selection change of the grid.
        [RaiseEvent](New RoutedEventArgs(SelectedItemsChangedEvent, Me))
    End Sub

    Private Sub dgItems_MouseDoubleClick(sender As Object, e As MouseButtonEventArgs) Handles dgItems.MouseDoubleClick
        ' Only SelectedItem is checked, so a double click anywhere in the grid counts as long as
        ' some row is already selected.
        If dgItems.SelectedItem IsNot Nothing Then [RaiseEvent](New RoutedEventArgs(RowDoubleClickEvent, Me))
    End Sub

    Private Sub mnuAdminMode_Click(sender As Object, e As RoutedEventArgs) Handles mnuAdminMode.Click
        ' Turning admin mode on is undone when AdminModeHelper.AdminMode() returns False, while
        ' turning it off always stands. The event is raised in either case.
        If mnuAdminMode.IsChecked AndAlso Not AdminModeHelper.AdminMode() Then mnuAdminMode.IsChecked = False
        [RaiseEvent](New RoutedEventArgs(IsAdminModeOnChangedEvent, Me))
    End Sub

End Class
