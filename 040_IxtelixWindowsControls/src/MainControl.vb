Imports System.Collections
Imports System.Windows
Imports System.Windows.Controls
Imports System.Windows.Data
Imports Ixtelix.Data
Imports Ixtelix.Data.Windows.Tools
Imports Ixtelix.Windows.Controls.Core
Imports Ixtelix.Windows.Tools

''' <summary>
''' Hauptbereich eines Fensters: links die Liste (BrowserControl), unten die Bearbeitungsleiste
''' (EditButtonsControl), im Inhalt die Details. DataContext ist ein View-Model (IMainViewModel mit
''' ItemsSource und Current) oder direkt eine Tabelle (IDataTableObject); die Details erben diesen
''' DataContext und finden den aktuellen Datensatz in Current.
''' </summary>
<System.Windows.Markup.ContentProperty("Children")>
<TemplatePart(Name:="PART_Browser", Type:=GetType(BrowserControl))>
<TemplatePart(Name:="PART_EditButtons", Type:=GetType(EditButtonsControl))>
Public Class MainControl
    Inherits UserControl

    ''' <summary>
    ''' Current binds two-way; OnDataContextChanged binds it to the view model's Current. Each
    ''' change goes to the edit bar, to the browser selection when there is no CurrentPath, and out
    ''' as CurrentChanged.
    ''' </summary>
    Public Shared ReadOnly CurrentProperty As DependencyProperty = DependencyProperty.Register(
        "Current", GetType(Object), GetType(MainControl), New FrameworkPropertyMetadata(Nothing, FrameworkPropertyMetadataOptions.BindsTwoWayByDefault, AddressOf OnCurrentChanged))
    ''' <summary>
    ''' A list set here takes precedence over the view model's ItemsSource and over an enumerable
    ''' DataContext; see UpdateBrowserList.
    ''' </summary>
    Public Shared ReadOnly BrowserItemsSourceProperty As DependencyProperty = DependencyProperty.Register(
        "BrowserItemsSource", GetType(IEnumerable), GetType(MainControl), New PropertyMetadata(Nothing, AddressOf OnListChanged))
    ''' <summary>
    ''' This private property is only the target of the binding to the view model's ItemsSource. Its
    ''' callback rebuilds the browser list whenever the view model replaces its list.
    ''' </summary>
    Private Shared ReadOnly ViewModelItemsSourceProperty As DependencyProperty = DependencyProperty.Register(
        "ViewModelItemsSource", GetType(IEnumerable), GetType(MainControl), New PropertyMetadata(Nothing, AddressOf OnListChanged))
    Public Shared ReadOnly ButtonContentProperty As DependencyProperty = DependencyProperty.Register("ButtonContent", GetType(Object), GetType(MainControl))
    Public Shared ReadOnly ButtonFootContentProperty As DependencyProperty = DependencyProperty.Register("ButtonFootContent", GetType(Object), GetType(MainControl))
    Public Shared ReadOnly IsViewOnlyProperty As DependencyProperty = DependencyProperty.Register(
        "IsViewOnly", GetType(Boolean), GetType(MainControl), New PropertyMetadata(False, AddressOf OnRightsChanged))

    Public Shared ReadOnly CurrentChangedEvent As RoutedEvent = EventManager.RegisterRoutedEvent("CurrentChanged", RoutingStrategy.Bubble, GetType(RoutedEventHandler), GetType(MainControl))
    Public Shared ReadOnly AfterRefreshDataEvent As RoutedEvent = EventManager.RegisterRoutedEvent("AfterRefreshData", RoutingStrategy.Bubble, GetType(RoutedEventHandler), GetType(MainControl))
    ''' <summary>
    ''' ButtonClick uses its own handler type so that handlers receive the button type and can set
    ''' Cancel.
    ''' </summary>
    Public Shared ReadOnly ButtonClickEvent As RoutedEvent = EventManager.RegisterRoutedEvent("ButtonClick", RoutingStrategy.Bubble, GetType(ButtonClickRoutedEventHandler), GetType(MainControl))

    ''' <summary>
    ''' The template parts stay Nothing until OnApplyTemplate runs, and also when the template lacks
    ''' them; every use checks for Nothing first.
    ''' </summary>
    Private _browser As BrowserControl
    Private _editButtons As EditButtonsControl
    ''' <summary>
    ''' The rights are plain fields, not dependency properties. Their setters push them to the edit
    ''' bar, and OnApplyTemplate pushes them again once the bar exists.
    ''' </summary>
    Private _newButtonVisibility As Visibility = Visibility.Visible
    Private _userCanAdd As Boolean = True
    Private _userCanDelete As Boolean = True
    Private _currentPath As String

    Shared Sub New()
        ' The default style key is set to MainControl so that the style for this type supplies the
        ' template with PART_Browser and PART_EditButtons.
        DefaultStyleKeyProperty.OverrideMetadata(GetType(MainControl), New FrameworkPropertyMetadata(GetType(MainControl)))
    End Sub

#Region "Events"

    Public Custom Event CurrentChanged As RoutedEventHandler
        AddHandler(value As RoutedEventHandler)
            [AddHandler](CurrentChangedEvent, value)
        End AddHandler
        RemoveHandler(value As RoutedEventHandler)
            [RemoveHandler](CurrentChangedEvent, value)
        End RemoveHandler
        RaiseEvent(sender As Object, e As RoutedEventArgs)
            [RaiseEvent](e)
        End RaiseEvent
    End Event

    ''' <summary>
    ''' Nach Speichern, Abbrechen und Löschen, wenn die Daten neu stehen.
    ''' </summary>
    Public Custom Event AfterRefreshData As RoutedEventHandler
        AddHandler(value As RoutedEventHandler)
            [AddHandler](AfterRefreshDataEvent, value)
        End AddHandler
        RemoveHandler(value As RoutedEventHandler)
            [RemoveHandler](AfterRefreshDataEvent, value)
        End RemoveHandler
        RaiseEvent(sender As Object, e As RoutedEventArgs)
            [RaiseEvent](e)
        End RaiseEvent
    End Event

    ''' <summary>
    ''' Vor jeder Aktion der Bearbeitungsleiste; e.Cancel unterbindet sie.
    ''' </summary>
    Public Custom Event ButtonClick As ButtonClickRoutedEventHandler
        AddHandler(value As ButtonClickRoutedEventHandler)
            [AddHandler](ButtonClickEvent, value)
        End AddHandler
        RemoveHandler(value As ButtonClickRoutedEventHandler)
            [RemoveHandler](ButtonClickEvent, value)
        End RemoveHandler
        RaiseEvent(sender As Object, e As ButtonClickRoutedEventArgs)
            [RaiseEvent](e)
        End RaiseEvent
    End Event

#End Region

#Region "Properties"

    Public Property Current As Object
        Get
            Return GetValue(CurrentProperty)
        End Get
        Set(value As Object)
            SetValue(CurrentProperty, value)
        End Set
    End Property

    ''' <summary>
    ''' Eine andere Liste für den Browser; ihre Einträge führen über CurrentPath zum Datensatz.
    ''' </summary>
    Public Property BrowserItemsSource As IEnumerable
        Get
            Return CType(GetValue(BrowserItemsSourceProperty), IEnumerable)
        End Get
        Set(value As IEnumerable)
            SetValue(BrowserItemsSourceProperty, value)
        End Set
    End Property

    ''' <summary>
    ''' Eigenschaft des gewählten Browser-Eintrags, die den aktuellen Datensatz liefert (z.B. "Adr"
    ''' eines Kontakts); leer: der Eintrag selbst.
    ''' </summary>
    Public Property CurrentPath As String
        Get
            Return _currentPath
        End Get
        Set(value As String)
            _currentPath = value
        End Set
    End Property

    ''' <summary>
    ''' Zusätzliche Knöpfe über dem Inhalt.
    ''' </summary>
    Public Property ButtonContent As Object
        Get
            Return GetValue(ButtonContentProperty)
        End Get
        Set(value As Object)
            SetValue(ButtonContentProperty, value)
        End Set
    End Property

    ''' <summary>
    ''' Zusätzliche Knöpfe neben der Bearbeitungsleiste.
    ''' </summary>
    Public Property ButtonFootContent As Object
        Get
            Return GetValue(ButtonFootContentProperty)
        End Get
        Set(value As Object)
            SetValue(ButtonFootContentProperty, value)
        End Set
    End Property

    ''' <summary>
    ''' True: nur ansehen, die Bearbeitungsleiste ist gesperrt.
    ''' </summary>
    Public Property IsViewOnly As Boolean
        Get
            Return CBool(GetValue(IsViewOnlyProperty))
        End Get
        Set(value As Boolean)
            SetValue(IsViewOnlyProperty, value)
        End Set
    End Property

    Public Property NewButtonVisibility As Visibility
        Get
            Return _newButtonVisibility
        End Get
        Set(value As Visibility)
            _newButtonVisibility = value
            UpdateRights()
        End Set
    End Property

    Public Property UserCanAdd As Boolean
        Get
            Return _userCanAdd
        End Get
        Set(value As Boolean)
            _userCanAdd = value
            UpdateRights()
        End Set
    End Property

    Public Property UserCanDelete As Boolean
        Get
            Return _userCanDelete
        End Get
        Set(value As Boolean)
            _userCanDelete = value
            UpdateRights()
        End Set
    End Property

    ''' <summary>
    ''' True: Speichern wird verweigert, solange eine Eingabe im Inhalt ungültig ist.
    ''' </summary>
    Public Property ValidationIsFaildCanNotSave As Boolean

    ''' <summary>
    ''' The view model is checked before the table in every action, so a DataContext that implements
    ''' both is handled as a view model.
    ''' </summary>
    Private ReadOnly Property ViewModel As IMainViewModel
        Get
            Return TryCast(DataContext, IMainViewModel)
        End Get
    End Property

    Private ReadOnly Property Table As IDataTableObject
        Get
            Return TryCast(DataContext, IDataTableObject)
        End Get
    End Property

#End Region

    Public Overrides Sub OnApplyTemplate()
        MyBase.OnApplyTemplate()
        ' Handlers are removed from the old parts before new ones are looked up, so a reapplied
        ' template leaves no handlers on parts that are discarded.
        If _browser IsNot Nothing Then RemoveHandler _browser.SelectedItemChanged, AddressOf Browser_SelectedItemChanged
        If _editButtons IsNot Nothing Then RemoveEditButtonHandlers()
        _browser = TryCast(GetTemplateChild("PART_Browser"), BrowserControl)
        _editButtons = TryCast(GetTemplateChild("PART_EditButtons"), EditButtonsControl)
        If _browser IsNot Nothing Then AddHandler _browser.SelectedItemChanged, AddressOf Browser_SelectedItemChanged
        If _editButtons IsNot Nothing Then
            ' Die Leiste soll nur melden; Neu, Speichern usw. führt MainControl aus.
            _editButtons.DataContext = Nothing
            AddHandler _editButtons.NewButtonClick, AddressOf EditButtons_NewButtonClick
            AddHandler _editButtons.SaveButtonClick, AddressOf EditButtons_SaveButtonClick
            AddHandler _editButtons.CancelButtonClick, AddressOf EditButtons_CancelButtonClick
            AddHandler _editButtons.DeleteButtonClick, AddressOf EditButtons_DeleteButtonClick
            ' The bar gets the current record at once, because OnCurrentChanged only reports later
            ' changes.
            _editButtons.Current = Current
        End If
        ' The list and rights may have been set before the template existed; they reach the new
        ' parts only through these two calls.
        UpdateBrowserList()
        UpdateRights()
    End Sub

    Private Sub RemoveEditButtonHandlers()
        RemoveHandler _editButtons.NewButtonClick, AddressOf EditButtons_NewButtonClick
        RemoveHandler _editButtons.SaveButtonClick, AddressOf EditButtons_SaveButtonClick
        RemoveHandler _editButtons.CancelButtonClick, AddressOf EditButtons_CancelButtonClick
        RemoveHandler _editButtons.DeleteButtonClick, AddressOf EditButtons_DeleteButtonClick
    End Sub

    ''' <summary>
    ''' Ein View-Model mit Current und ItemsSource wird an Current und die Liste gebunden.
    ''' </summary>
    Private Sub MainControl_DataContextChanged(sender As Object, e As DependencyPropertyChangedEventArgs) Handles Me.DataContextChanged
        ' Old bindings are cleared first, so the previous DataContext stays bound to nothing.
        ' Clearing also returns Current to its default Nothing, which goes through
        ' OnCurrentChanged.
        BindingOperations.ClearBinding(Me, CurrentProperty)
        BindingOperations.ClearBinding(Me, ViewModelItemsSourceProperty)
        If e.NewValue Is Nothing Then Return
        ' The runtime type of the new DataContext is checked for public properties named Current
        ' and ItemsSource. A table DataContext without them leaves Current unbound, and the
        ' browser uses the DataContext itself as its list.
        If e.NewValue.GetType().GetProperty("Current") IsNot Nothing Then SetBinding(CurrentProperty, New Binding("Current") With {.Mode = BindingMode.TwoWay})
        If e.NewValue.GetType().GetProperty("ItemsSource") IsNot Nothing Then SetBinding(ViewModelItemsSourceProperty, New Binding("ItemsSource"))
        UpdateBrowserList()
    End Sub

    Private Shared Sub OnCurrentChanged(d As DependencyObject, e As DependencyPropertyChangedEventArgs)
        Dim ctrl As MainControl = CType(d, MainControl)
        If ctrl._editButtons IsNot Nothing Then ctrl._editButtons.Current = e.NewValue
        ' With a CurrentPath, Current is a property of the browser item rather than the item
        ' itself, so the browser selection is not changed to match it.
        If ctrl._browser IsNot Nothing AndAlso String.IsNullOrEmpty(ctrl.CurrentPath) Then ctrl._browser.SelectedItem = e.NewValue
        ctrl.RaiseEvent(New RoutedEventArgs(CurrentChangedEvent, ctrl))
    End Sub

    Private Shared Sub OnListChanged(d As DependencyObject, e As DependencyPropertyChangedEventArgs)
        CType(d, MainControl).UpdateBrowserList()
    End Sub

    Private Shared Sub OnRightsChanged(d As DependencyObject, e As DependencyPropertyChangedEventArgs)
        CType(d, MainControl).UpdateRights()
    End Sub

    Private Sub UpdateBrowserList()
        If _browser Is Nothing Then Return
        ' The list is chosen in this order: BrowserItemsSource, then the view model's ItemsSource,
        ' then the DataContext when it is enumerable; if none is set, the browser list is Nothing.
        Dim list As IEnumerable = BrowserItemsSource
        If list Is Nothing Then list = CType(GetValue(ViewModelItemsSourceProperty), IEnumerable)
        If list Is Nothing Then list = TryCast(DataContext, IEnumerable)
        _browser.ItemsSource = list
        ' Current is selected in the browser only when the browser shows the records themselves,
        ' not the separate BrowserItemsSource.
        If BrowserItemsSource Is Nothing Then _browser.SelectedItem = Current
    End Sub

    Private Sub UpdateRights()
        If _editButtons Is Nothing Then Return
        _editButtons.AllowEditing = Not IsViewOnly
        _editButtons.NewButtonVisibility = NewButtonVisibility
        _editButtons.UserCanAdd = UserCanAdd
        _editButtons.UserCanDelete = UserCanDelete
    End Sub

    Private Sub Browser_SelectedItemChanged(sender As Object, e As RoutedEventArgs)
        ' Selection events from browsers nested deeper in the tree are ignored.
        If e.OriginalSource IsNot _browser Then Return
        Dim selected As Object = _browser.SelectedItem
        ' CurrentPath is read as a single property name with no dots. Example: CurrentPath "Adr"
        ' makes Current the Adr value of the selected entry.
        If selected IsNot Nothing AndAlso Not String.IsNullOrEmpty(CurrentPath) Then
            Dim prop = selected.GetType().GetProperty(CurrentPath)
            selected = If(prop Is Nothing, Nothing, prop.GetValue(selected))
        End If
        ' A missing property or a Nothing value leaves Current unchanged when a CurrentPath is
        ' set. Without a path, an empty selection clears Current.
        If selected IsNot Nothing OrElse String.IsNullOrEmpty(CurrentPath) Then Current = selected
    End Sub

#Region "Bearbeitungsleiste"

    ''' <summary>
    ''' Meldet den Klick; False, wenn ein Handler abgebrochen hat.
    ''' </summary>
    Private Function RaiseButtonClick(button As ButtonType) As Boolean
        ' Handlers run synchronously inside RaiseEvent, so Cancel is already final when it is
        ' read. Any handler that sets it stops the action.
        Dim args As New ButtonClickRoutedEventArgs(ButtonClickEvent, Me, button)
        [RaiseEvent](args)
        Return Not args.Cancel
    End Function

    Private Sub EditButtons_NewButtonClick(sender As Object, e As CancelRoutedEventArgs)
        ' Handled tells the bar that MainControl has taken the action. Cancel reports to the bar
        ' that the action did not happen.
        e.Handled = True
        If Not RaiseButtonClick(ButtonType.[New]) Then
            e.Cancel = True
        ElseIf ViewModel IsNot Nothing Then
            e.Cancel = Not ViewModel.CreateNew()
        ElseIf Table IsNot Nothing Then
            ' With neither a view model nor a table, nothing is created and Cancel stays False.
            Current = Table.AddNew()
        End If
    End Sub

    Private Sub EditButtons_SaveButtonClick(sender As Object, e As CancelRoutedEventArgs)
        e.Handled = True
        ' The window title serves for the messages. In the table branch a blank title is replaced
        ' by the control's Name.
        Dim title As String = UIHelper.GetWindowTitle(Me)
        If Not RaiseButtonClick(ButtonType.Save) Then
            e.Cancel = True
        ElseIf ValidationIsFaildCanNotSave AndAlso HasValidationError(TryCast(Content, DependencyObject)) Then
            MessageBox.Show("Es gibt ungültige Eingaben, die zuerst korrigiert werden müssen.", title, MessageBoxButton.OK, MessageBoxImage.Exclamation)
            e.Cancel = True
        ElseIf ViewModel IsNot Nothing Then
            e.Cancel = Not ViewModel.Save()
        ElseIf Table IsNot Nothing Then
            UIServices.SetBusyState()
            ' OrElse skips Table.Save when CheckData fails, so unchecked data is never saved.
            e.Cancel = Not DataUIHelper.CheckData(Table, If(String.IsNullOrWhiteSpace(title), Name, title)) OrElse Not Table.Save(False)
        End If
        ' AfterRefreshData is also raised when the DataContext is neither a view model nor a
        ' table, because Cancel is then still False.
        If Not e.Cancel Then [RaiseEvent](New RoutedEventArgs(AfterRefreshDataEvent, Me))
    End Sub

    Private Sub EditButtons_CancelButtonClick(sender As Object, e As CancelRoutedEventArgs)
        e.Handled = True
        If Not RaiseButtonClick(ButtonType.Cancel) Then
            e.Cancel = True
            Return
        End If
        If ViewModel IsNot Nothing Then
            e.Cancel = Not ViewModel.Cancel()
        ElseIf Table IsNot Nothing Then
            UIServices.SetBusyState()
            ' The result of Table.Cancel is not used, so the table branch never cancels the
            ' action. If Current is a row marked IsNew, Current is set to Nothing.
            Table.Cancel()
            Dim row As IDataRowObject = TryCast(Current, IDataRowObject)
            If row IsNot Nothing AndAlso row.IsNew Then Current = Nothing
        End If
        If Not e.Cancel Then [RaiseEvent](New RoutedEventArgs(AfterRefreshDataEvent, Me))
    End Sub

    Private Sub EditButtons_DeleteButtonClick(sender As Object, e As CancelRoutedEventArgs)
        e.Handled = True
        If Not RaiseButtonClick(ButtonType.Delete) Then
            e.Cancel = True
            Return
        End If
        If ViewModel IsNot Nothing Then
            e.Cancel = Not ViewModel.Delete()
        Else
            ' Without a view model, deleting needs only a row in Current, not a table DataContext.
            ' If no row is there, Cancel is True and no message is shown.
            Dim row As IDataRowObject = TryCast(Current, IDataRowObject)
            e.Cancel = row Is Nothing OrElse Not DataUIHelper.DeleteWithMsg(row, UIHelper.GetWindowTitle(Me))
            If Not e.Cancel Then Current = Nothing
        End If
        If Not e.Cancel Then [RaiseEvent](New RoutedEventArgs(AfterRefreshDataEvent, Me))
    End Sub

    Private Shared Function HasValidationError(element As DependencyObject) As Boolean
        ' The search goes depth-first over logical children only. Children that are not
        ' DependencyObjects, such as plain text, become Nothing and count as valid.
        If element Is Nothing Then Return False
        If Validation.GetHasError(element) Then Return True
        For Each child As Object In LogicalTreeHelper.GetChildren(element)
            If HasValidationError(TryCast(child, DependencyObject)) Then Return True
        Next
        Return False
    End Function

#End Region

    ''' <summary>
    ''' Sichtbarkeit der übrigen Knöpfe der Bearbeitungsleiste (Masken ohne Bearbeitung, z. B. ein
    ''' Archivdokument, blenden sie aus); wirkt auf die Leiste, sobald die Vorlage angewendet ist.
    ''' </summary>
    Public Property SaveButtonVisibility As Visibility
        Get
            ' These values are not stored in MainControl. With no edit bar, the getter returns
            ' Visible and the setter has no effect.
            Return If(_editButtons Is Nothing, Visibility.Visible, _editButtons.SaveButtonVisibility)
        End Get
        Set(value As Visibility)
            If _editButtons IsNot Nothing Then _editButtons.SaveButtonVisibility = value
        End Set
    End Property

    Public Property CancelButtonVisibility As Visibility
        Get
            Return If(_editButtons Is Nothing, Visibility.Visible, _editButtons.CancelButtonVisibility)
        End Get
        Set(value As Visibility)
            If _editButtons IsNot Nothing Then _editButtons.CancelButtonVisibility = value
        End Set
    End Property

    Public Property DeleteButtonVisibility As Visibility
        Get
            Return If(_editButtons Is Nothing, Visibility.Visible, _editButtons.DeleteButtonVisibility)
        End Get
        Set(value As Visibility)
            If _editButtons IsNot Nothing Then _editButtons.DeleteButtonVisibility = value
        End Set
    End Property


#Region "Zeilen und Listenvorlage aus der XAML der Module"

    ''' <summary>
    ''' The XAML parser fills these collections through the Children content property before
    ''' OnInitialized moves their elements.
    ''' </summary>
    Private ReadOnly _children As New System.Collections.ObjectModel.Collection(Of UIElement)
    Private ReadOnly _rowDefinitions As New System.Collections.ObjectModel.Collection(Of RowDefinition)

    ''' <summary>
    ''' Die Elemente des Inhalts, wie in der XAML angegeben: ein einzelnes wird der Inhalt, mehrere
    ''' (oder RowDefinitions) werden in ein Grid mit diesen Zeilen gestellt.
    ''' </summary>
    Public ReadOnly Property Children As System.Collections.ObjectModel.Collection(Of UIElement)
        Get
            Return _children
        End Get
    End Property

    ''' <summary>
    ''' Zeilen des Inhalts-Grids (Grid.Row der Elemente gilt darin).
    ''' </summary>
    Public ReadOnly Property RowDefinitions As System.Collections.ObjectModel.Collection(Of RowDefinition)
        Get
            Return _rowDefinitions
        End Get
    End Property

    ''' <summary>
    ''' Vorlage der Einträge im Browser; ersetzt dessen Spalten durch eine Spalte mit dieser Vorlage.
    ''' </summary>
    Public Property ItemsTemplate As DataTemplate

    Protected Overrides Sub OnInitialized(e As EventArgs)
        ' A single child with no rows becomes Content itself. Example: two children and no rows
        ' give a Grid with one implicit row, where both children sit in row 0. No children and no
        ' rows leave Content as it was.
        If _children.Count = 1 AndAlso _rowDefinitions.Count = 0 Then
            Content = _children(0)
            _children.Clear()
        ElseIf _children.Count > 0 OrElse _rowDefinitions.Count > 0 Then
            Dim grd As New Grid
            For Each rd As RowDefinition In _rowDefinitions
                grd.RowDefinitions.Add(rd)
            Next
            For Each child As UIElement In _children
                grd.Children.Add(child)
            Next
            ' The elements are removed from the collection once the Grid owns them, so they are
            ' not added to a second parent.
            _children.Clear()
            Content = grd
        End If
        ' The base call comes after the move, so Initialized handlers already see the final
        ' Content.
        MyBase.OnInitialized(e)
    End Sub

    Private Sub MainControl_LoadedForItemsTemplate(sender As Object, e As RoutedEventArgs) Handles Me.Loaded
        ' Loaded can run more than once. When a template column is already present, the columns
        ' are not rebuilt.
        If ItemsTemplate Is Nothing OrElse _browser Is Nothing OrElse _browser.dgItems.Columns.OfType(Of DataGridTemplateColumn).Any() Then Return
        _browser.dgItems.AutoGenerateColumns = False
        _browser.dgItems.Columns.Clear()
        ' A single star-width column fills the whole width of the grid with the template.
        _browser.dgItems.Columns.Add(New DataGridTemplateColumn With {.CellTemplate = ItemsTemplate, .Width = New DataGridLength(1, DataGridLengthUnitType.Star)})
    End Sub

#End Region

End Class
