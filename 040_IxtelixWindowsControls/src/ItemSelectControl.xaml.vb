Imports System.Collections
Imports System.Windows
Imports System.Windows.Controls
Imports System.Windows.Input

''' <summary>
''' Auswahlfeld für einen Datensatz aus ItemsSource: das Textfeld zeigt DisplayMemberPath des
''' gewählten Eintrags; ein eingegebener Text sucht den passenden Eintrag (Enter oder Verlassen),
''' der Knopf öffnet die Liste (BrowserWindow). SelectedValue ist SelectedValuePath des Eintrags.
''' </summary>
Partial Public Class ItemSelectControl

    ''' <summary>
    ''' ItemsSource has a change callback. When a SelectedValue arrived before any item could be
    ''' found for it, the callback now looks up that item in the new list. Otherwise it only
    ''' rewrites the shown text for the current item.
    ''' </summary>
    Public Shared ReadOnly ItemsSourceProperty As DependencyProperty = DependencyProperty.Register(
        "ItemsSource", GetType(IEnumerable), GetType(ItemSelectControl), New PropertyMetadata(Nothing, AddressOf OnItemsSourceChanged))
    ''' <summary>
    ''' SelectedItem binds two-way by default. Each change first rewrites the text, then derives
    ''' SelectedValue through SelectedValuePath, and then raises SelectedItemChanged, in that order.
    ''' </summary>
    Public Shared ReadOnly SelectedItemProperty As DependencyProperty = DependencyProperty.Register(
        "SelectedItem", GetType(Object), GetType(ItemSelectControl), New FrameworkPropertyMetadata(Nothing, FrameworkPropertyMetadataOptions.BindsTwoWayByDefault, AddressOf OnSelectedItemChanged))
    ''' <summary>
    ''' SelectedValue binds two-way as well. When a new value does not match the current item's
    ''' value, the matching item is looked up in ItemsSource and becomes SelectedItem.
    ''' </summary>
    Public Shared ReadOnly SelectedValueProperty As DependencyProperty = DependencyProperty.Register(
        "SelectedValue", GetType(Object), GetType(ItemSelectControl), New FrameworkPropertyMetadata(Nothing, FrameworkPropertyMetadataOptions.BindsTwoWayByDefault, AddressOf OnSelectedValueChanged))
    ''' <summary>
    ''' SelectedValuePath has no change callback. Changing only the path does not re-derive
    ''' SelectedValue or reselect an item; the new path is used at the next item or value change.
    ''' </summary>
    Public Shared ReadOnly SelectedValuePathProperty As DependencyProperty = DependencyProperty.Register(
        "SelectedValuePath", GetType(String), GetType(ItemSelectControl))
    ''' <summary>
    ''' DisplayMemberPath shares the ItemsSource callback. A new display path therefore rewrites the
    ''' text of the current item, or resolves a pending SelectedValue.
    ''' </summary>
    Public Shared ReadOnly DisplayMemberPathProperty As DependencyProperty = DependencyProperty.Register(
        "DisplayMemberPath", GetType(String), GetType(ItemSelectControl), New PropertyMetadata(Nothing, AddressOf OnItemsSourceChanged))
    ''' <summary>
    ''' SearchText defaults to an empty string, not Nothing. Its callback copies it into txtSearch,
    ''' so a binding that sets SearchText also changes the visible text.
    ''' </summary>
    Public Shared ReadOnly SearchTextProperty As DependencyProperty = DependencyProperty.Register(
        "SearchText", GetType(String), GetType(ItemSelectControl), New FrameworkPropertyMetadata("", FrameworkPropertyMetadataOptions.BindsTwoWayByDefault, AddressOf OnSearchTextChanged))
    Public Shared ReadOnly IsReadOnlyProperty As DependencyProperty = DependencyProperty.Register(
        "IsReadOnly", GetType(Boolean), GetType(ItemSelectControl), New PropertyMetadata(False, AddressOf OnIsReadOnlyChanged))

    ''' <summary>
    ''' All four events bubble, so a container can handle them for every ItemSelectControl inside
    ''' it. The class handlers registered in the shared constructor check OriginalSource so that
    ''' they ignore events from nested controls.
    ''' </summary>
    Public Shared ReadOnly SelectedItemChangedEvent As RoutedEvent = EventManager.RegisterRoutedEvent("SelectedItemChanged", RoutingStrategy.Bubble, GetType(RoutedEventHandler), GetType(ItemSelectControl))
    Public Shared ReadOnly SelectedValueChangedEvent As RoutedEvent = EventManager.RegisterRoutedEvent("SelectedValueChanged", RoutingStrategy.Bubble, GetType(RoutedEventHandler), GetType(ItemSelectControl))
    Public Shared ReadOnly SearchTextChangedEvent As RoutedEvent = EventManager.RegisterRoutedEvent("SearchTextChanged", RoutingStrategy.Bubble, GetType(RoutedEventHandler), GetType(ItemSelectControl))
    Public Shared ReadOnly BrowserOpeningEvent As RoutedEvent = EventManager.RegisterRoutedEvent("BrowserOpening", RoutingStrategy.Bubble, GetType(RoutedEventHandler), GetType(ItemSelectControl))

    ''' <summary>
    ''' This flag is True only while ShowSelectedText writes the text itself. During that time
    ''' txtSearch_TextChanged does not copy the box back into SearchText.
    ''' </summary>
    Private _updating As Boolean

    ''' <summary>
    ''' The control can take Focus() calls but is skipped by Tab; ItemSelectControl_GotFocus passes
    ''' the focus on to the text box.
    ''' </summary>
    Public Sub New()
        InitializeComponent()
        ' Focus() auf das Feld soll möglich sein; die Tabulatortaste hält im Textfeld.
        Focusable = True
        IsTabStop = False
    End Sub

#Region "Events"

    ''' <summary>
    ''' The RaiseEvent block only forwards the arguments, so the sender passed to it is ignored; the
    ''' sender handlers see comes from the args.
    ''' </summary>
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

    Public Custom Event SelectedValueChanged As RoutedEventHandler
        AddHandler(value As RoutedEventHandler)
            [AddHandler](SelectedValueChangedEvent, value)
        End AddHandler
        RemoveHandler(value As RoutedEventHandler)
            [RemoveHandler](SelectedValueChangedEvent, value)
        End RemoveHandler
        RaiseEvent(sender As Object, e As RoutedEventArgs)
            [RaiseEvent](e)
        End RaiseEvent
    End Event

    Public Custom Event SearchTextChanged As RoutedEventHandler
        AddHandler(value As RoutedEventHandler)
            [AddHandler](SearchTextChangedEvent, value)
        End AddHandler
        RemoveHandler(value As RoutedEventHandler)
            [RemoveHandler](SearchTextChangedEvent, value)
        End RemoveHandler
        RaiseEvent(sender As Object, e As RoutedEventArgs)
            [RaiseEvent](e)
        End RaiseEvent
    End Event

    ''' <summary>
    ''' Bevor die Liste geöffnet wird, z.B. um die Einträge zu filtern.
    ''' </summary>
    Public Custom Event BrowserOpening As RoutedEventHandler
        AddHandler(value As RoutedEventHandler)
            [AddHandler](BrowserOpeningEvent, value)
        End AddHandler
        RemoveHandler(value As RoutedEventHandler)
            [RemoveHandler](BrowserOpeningEvent, value)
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

    Public Property SelectedValue As Object
        Get
            Return GetValue(SelectedValueProperty)
        End Get
        Set(value As Object)
            SetValue(SelectedValueProperty, value)
        End Set
    End Property

    Public Property SelectedValuePath As String
        Get
            Return CStr(GetValue(SelectedValuePathProperty))
        End Get
        Set(value As String)
            SetValue(SelectedValuePathProperty, value)
        End Set
    End Property

    Public Property DisplayMemberPath As String
        Get
            Return CStr(GetValue(DisplayMemberPathProperty))
        End Get
        Set(value As String)
            SetValue(DisplayMemberPathProperty, value)
        End Set
    End Property

    ''' <summary>
    ''' Der eingegebene Text.
    ''' </summary>
    Public Property SearchText As String
        Get
            Return CStr(GetValue(SearchTextProperty))
        End Get
        Set(value As String)
            SetValue(SearchTextProperty, value)
        End Set
    End Property

    Public Property IsReadOnly As Boolean
        Get
            Return CBool(GetValue(IsReadOnlyProperty))
        End Get
        Set(value As Boolean)
            SetValue(IsReadOnlyProperty, value)
        End Set
    End Property

    ''' <summary>
    ''' Der angezeigte Text des gewählten Eintrags, Nothing ohne Auswahl.
    ''' </summary>
    Public ReadOnly Property DisplayMemberValue As String
        Get
            ' DisplayMemberValue is a plain computed property with no change notification, so a
            ' binding to it is not refreshed when the selection changes.
            Return If(SelectedItem Is Nothing, Nothing, GetDisplayText(SelectedItem))
        End Get
    End Property

#End Region

    ''' <summary>
    ''' Sucht den Eintrag zum eingegebenen Text: gleicher oder einziger passender Anzeigetext wird
    ''' gewählt, sonst öffnet sich die Liste. Ein leerer Text hebt die Auswahl auf. False, wenn kein
    ''' Eintrag gewählt ist, obwohl Text eingegeben wurde.
    ''' </summary>
    Public Function SearchItem() As Boolean
        ' The search takes the text from SearchText, not from the box; txtSearch_TextChanged keeps
        ' the two equal while the user types.
        Dim text As String = SearchText
        ' Whitespace-only text counts as empty. Clearing SelectedItem makes OnSelectedItemChanged
        ' reset the text to an empty string and clear SelectedValue when a path is set.
        If String.IsNullOrWhiteSpace(text) Then
            SelectedItem = Nothing
            Return True
        End If
        ' If the text already names the current item, ignoring case by the current culture,
        ' nothing is searched and nothing changes. This is what stops leaving the box from
        ' reopening the list for "müller" when "Müller" is selected.
        If SelectedItem IsNot Nothing AndAlso String.Equals(GetDisplayText(SelectedItem), text, StringComparison.CurrentCultureIgnoreCase) Then Return True
        Dim matches As New List(Of Object)
        If ItemsSource IsNot Nothing Then
            ' Items are scanned in list order. The first case-insensitive full match is taken at
            ' once, even if substring matches came earlier. Example: "Bern" in the list "Berlin",
            ' "Bern" selects "Bern". Every other item whose text contains the input is collected
            ' as a candidate.
            For Each itm As Object In ItemsSource
                Dim display As String = GetDisplayText(itm)
                If String.Equals(display, text, StringComparison.CurrentCultureIgnoreCase) Then
                    SelectedItem = itm
                    Return True
                End If
                If display IsNot Nothing AndAlso display.IndexOf(text, StringComparison.CurrentCultureIgnoreCase) >= 0 Then matches.Add(itm)
            Next
        End If
        ' Exactly one candidate is selected without asking. Example: "brem" in the list "Berlin",
        ' "Bern", "Bremen" gives one candidate and selects "Bremen". "ber" gives two candidates
        ' and opens the list, as does text with no candidate.
        If matches.Count = 1 Then
            SelectedItem = matches(0)
            Return True
        End If
        Return OpenBrowser()
    End Function

    Private Function OpenBrowser() As Boolean
        ' BrowserOpening is raised before the window is built. The class handler can then fill
        ' ItemsSource through TypeName and run Command before the With block reads ItemsSource.
        [RaiseEvent](New RoutedEventArgs(BrowserOpeningEvent, Me))
        Dim win As New BrowserWindow With {.ItemsSource = ItemsSource, .SelectedItem = SelectedItem, .Owner = Window.GetWindow(Me)}
        ' ShowDialog returns a nullable Boolean; only an explicit True takes the window's
        ' selection.
        If win.ShowDialog() = True Then
            SelectedItem = win.SelectedItem
            Return True
        End If
        ' On cancel, typed text is replaced by the current item's text, or an empty string. The
        ' result reports whether an item is still selected, so cancelling with an earlier
        ' selection still returns True.
        ShowSelectedText()
        Return SelectedItem IsNot Nothing
    End Function

    ''' <summary>
    ''' With no DisplayMemberPath, the shown text is the item's own ToString. A missing property or
    ''' a Nothing value gives Nothing, which never equals typed text.
    ''' </summary>
    Private Function GetDisplayText(item As Object) As String
        If item Is Nothing Then Return Nothing
        Dim value As Object = GetPathValue(item, DisplayMemberPath)
        Return If(value Is Nothing, Nothing, value.ToString())
    End Function

    ''' <summary>
    ''' The path is split at dots and each part is read by reflection as a public property of the
    ''' current object's runtime type. A Nothing object or an unknown name at any step returns
    ''' Nothing instead of throwing. Example: "A.B" on an item whose A is Nothing returns Nothing.
    ''' An empty path returns the item itself.
    ''' </summary>
    Private Shared Function GetPathValue(item As Object, path As String) As Object
        If item Is Nothing Then Return Nothing
        If String.IsNullOrEmpty(path) Then Return item
        Dim value As Object = item
        For Each part As String In path.Split("."c)
            If value Is Nothing Then Return Nothing
            Dim prop = value.GetType().GetProperty(part)
            If prop Is Nothing Then Return Nothing
            value = prop.GetValue(value)
        Next
        Return value
    End Function

    Private Sub ShowSelectedText()
        _updating = True
        ' SearchText is set and the box is also written directly. That way the box shows the text
        ' even when SearchText already had this value and its callback did not run; the flag
        ' blocks the write-back from TextChanged.
        SearchText = If(GetDisplayText(SelectedItem), "")
        txtSearch.Text = SearchText
        _updating = False
    End Sub

    ''' <summary>
    ''' This covers bindings that deliver SelectedValue before the list. Example: SelectedValue 5
    ''' arrives while ItemsSource is Nothing, so SelectItemByValue returns early. When the list
    ''' arrives, the item whose value is 5 is selected here.
    ''' </summary>
    Private Shared Sub OnItemsSourceChanged(d As DependencyObject, e As DependencyPropertyChangedEventArgs)
        Dim ctrl As ItemSelectControl = CType(d, ItemSelectControl)
        If ctrl.SelectedItem Is Nothing AndAlso ctrl.SelectedValue IsNot Nothing Then
            ctrl.SelectItemByValue(ctrl.SelectedValue)
        Else
            ctrl.ShowSelectedText()
        End If
    End Sub

    Private Shared Sub OnSelectedItemChanged(d As DependencyObject, e As DependencyPropertyChangedEventArgs)
        Dim ctrl As ItemSelectControl = CType(d, ItemSelectControl)
        ctrl.ShowSelectedText()
        ' Only with a value path is SelectedValue derived. A Nothing item gives a Nothing value.
        ' Writing SelectedValue triggers OnSelectedValueChanged, which finds the item's value
        ' equal and does not reselect; the Equals checks stop the loop.
        If Not String.IsNullOrEmpty(ctrl.SelectedValuePath) Then
            Dim newValue As Object = GetPathValue(e.NewValue, ctrl.SelectedValuePath)
            If Not Object.Equals(newValue, ctrl.SelectedValue) Then ctrl.SelectedValue = newValue
        End If
        ctrl.RaiseEvent(New RoutedEventArgs(SelectedItemChangedEvent, ctrl))
    End Sub

    Private Shared Sub OnSelectedValueChanged(d As DependencyObject, e As DependencyPropertyChangedEventArgs)
        Dim ctrl As ItemSelectControl = CType(d, ItemSelectControl)
        ' With an empty SelectedValuePath, GetPathValue returns the item itself, so the comparison
        ' is made with the item. In that case SelectItemByValue returns without changing anything.
        If Not Object.Equals(GetPathValue(ctrl.SelectedItem, ctrl.SelectedValuePath), e.NewValue) Then ctrl.SelectItemByValue(e.NewValue)
        ctrl.RaiseEvent(New RoutedEventArgs(SelectedValueChangedEvent, ctrl))
    End Sub

    Private Sub SelectItemByValue(value As Object)
        ' With no path or no list, the current selection is kept. Otherwise the first item whose
        ' value Equals the given value wins, and no match or a Nothing value clears the selection.
        If String.IsNullOrEmpty(SelectedValuePath) OrElse ItemsSource Is Nothing Then Return
        Dim found As Object = Nothing
        If value IsNot Nothing Then
            For Each itm As Object In ItemsSource
                ' Object.Equals compares boxed values by type as well, so an Integer 5 does not
                ' find an item whose value is the Long 5.
                If Object.Equals(GetPathValue(itm, SelectedValuePath), value) Then
                    found = itm
                    Exit For
                End If
            Next
        End If
        SelectedItem = found
    End Sub

    Private Shared Sub OnSearchTextChanged(d As DependencyObject, e As DependencyPropertyChangedEventArgs)
        Dim ctrl As ItemSelectControl = CType(d, ItemSelectControl)
        ' The box is written only when it differs, so text that came from the box itself is not
        ' written back into it. The event is raised on every change, including those made by
        ' ShowSelectedText.
        If ctrl.txtSearch.Text <> CStr(e.NewValue) Then ctrl.txtSearch.Text = CStr(e.NewValue)
        ctrl.RaiseEvent(New RoutedEventArgs(SearchTextChangedEvent, ctrl))
    End Sub

    Private Shared Sub OnIsReadOnlyChanged(d As DependencyObject, e As DependencyPropertyChangedEventArgs)
        Dim ctrl As ItemSelectControl = CType(d, ItemSelectControl)
        ctrl.txtSearch.IsReadOnly = CBool(e.NewValue)
        ctrl.btnBrowse.IsEnabled = Not CBool(e.NewValue)
    End Sub

    Private Sub txtSearch_TextChanged(sender As Object, e As TextChangedEventArgs) Handles txtSearch.TextChanged
        ' While the user types, SearchText follows the box; the selection changes only at Enter or
        ' when the box loses focus.
        If Not _updating Then SearchText = txtSearch.Text
    End Sub

    Private Sub txtSearch_KeyDown(sender As Object, e As KeyEventArgs) Handles txtSearch.KeyDown
        If e.Key = Key.Enter AndAlso Not IsReadOnly Then
            SearchItem()
            ' Enter is marked handled so that it does not bubble further. In read-only mode, Enter
            ' is left to the parent.
            e.Handled = True
        End If
    End Sub

    Private Sub txtSearch_LostKeyboardFocus(sender As Object, e As KeyboardFocusChangedEventArgs) Handles txtSearch.LostKeyboardFocus
        ' The comparison here is ordinal and case-sensitive, unlike the one in SearchItem.
        ' "müller" typed over "Müller" therefore calls SearchItem, which returns at the
        ' current-item check without changing anything.
        If Not IsReadOnly AndAlso Not String.Equals(SearchText, If(GetDisplayText(SelectedItem), "")) Then SearchItem()
    End Sub

    Private Sub btnBrowse_Click(sender As Object, e As RoutedEventArgs) Handles btnBrowse.Click
        ' The list opens without a search, and the result of OpenBrowser is not used here.
        OpenBrowser()
    End Sub

    Public Sub SetFocusInTextBox()
        txtSearch.Focus()
        Keyboard.Focus(txtSearch)
    End Sub

    ''' <summary>
    ''' Der Fokus geht ins Textfeld.
    ''' </summary>
    Private Sub ItemSelectControl_GotFocus(sender As Object, e As RoutedEventArgs) Handles Me.GotFocus
        ' GotFocus bubbles, so focus arriving in the text box also reaches this handler. The
        ' OriginalSource check limits the forwarding to focus given to the control itself.
        If e.OriginalSource Is Me Then SetFocusInTextBox()
    End Sub


#Region "Weitere Namen aus der XAML der Module"

    ''' <summary>
    ''' Key is an alias for SelectedValue. Setting it supplies "Key" as the value path when none is
    ''' set and tries to find the list through TypeName.
    ''' </summary>
    Public Shared ReadOnly KeyProperty As DependencyProperty = DependencyProperty.Register(
        "Key", GetType(Object), GetType(ItemSelectControl), New FrameworkPropertyMetadata(Nothing, FrameworkPropertyMetadataOptions.BindsTwoWayByDefault, AddressOf OnKeyChanged))
    ''' <summary>
    ''' Item and Source both mirror SelectedItem in both directions. OnItemAliasChanged passes a new
    ''' value in, and OnSelectionChangedForAliases writes the selection back.
    ''' </summary>
    Public Shared ReadOnly ItemProperty As DependencyProperty = DependencyProperty.Register(
        "Item", GetType(Object), GetType(ItemSelectControl), New FrameworkPropertyMetadata(Nothing, FrameworkPropertyMetadataOptions.BindsTwoWayByDefault, AddressOf OnItemAliasChanged))
    Public Shared ReadOnly SourceProperty As DependencyProperty = DependencyProperty.Register(
        "Source", GetType(Object), GetType(ItemSelectControl), New FrameworkPropertyMetadata(Nothing, FrameworkPropertyMetadataOptions.BindsTwoWayByDefault, AddressOf OnItemAliasChanged))
    ''' <summary>
    ''' The list aliases are copied into ItemsSource one way only; later changes to ItemsSource are
    ''' not copied back into them. A Nothing value clears ItemsSource.
    ''' </summary>
    Public Shared ReadOnly AvailableItemsProperty As DependencyProperty = DependencyProperty.Register(
        "AvailableItems", GetType(IEnumerable), GetType(ItemSelectControl), New PropertyMetadata(Nothing, AddressOf OnListAliasChanged))
    Public Shared ReadOnly SpecializedListManagerProperty As DependencyProperty = DependencyProperty.Register(
        "SpecializedListManager", GetType(IEnumerable), GetType(ItemSelectControl), New PropertyMetadata(Nothing, AddressOf OnListAliasChanged))
    Public Shared ReadOnly HeaderProperty As DependencyProperty = DependencyProperty.Register("Header", GetType(Object), GetType(ItemSelectControl))
    Public Shared ReadOnly ItemTemplateProperty As DependencyProperty = DependencyProperty.Register("ItemTemplate", GetType(DataTemplate), GetType(ItemSelectControl))
    ''' <summary>
    ''' Command is run with CommandParameter by the BrowserOpening class handler, once CanExecute
    ''' returns True.
    ''' </summary>
    Public Shared ReadOnly CommandProperty As DependencyProperty = DependencyProperty.Register("Command", GetType(ICommand), GetType(ItemSelectControl))
    Public Shared ReadOnly CommandParameterProperty As DependencyProperty = DependencyProperty.Register("CommandParameter", GetType(Object), GetType(ItemSelectControl))

    ''' <summary>
    ''' Class handlers are registered once for the type and run before instance handlers of the same
    ''' event.
    ''' </summary>
    Shared Sub New()
        EventManager.RegisterClassHandler(GetType(ItemSelectControl), SelectedItemChangedEvent, New RoutedEventHandler(AddressOf OnSelectionChangedForAliases))
        EventManager.RegisterClassHandler(GetType(ItemSelectControl), SelectedValueChangedEvent, New RoutedEventHandler(AddressOf OnSelectionChangedForAliases))
        EventManager.RegisterClassHandler(GetType(ItemSelectControl), BrowserOpeningEvent, New RoutedEventHandler(AddressOf OnBrowserOpeningForCommand))
    End Sub

    ''' <summary>
    ''' Schlüssel des gewählten Eintrags (SelectedValue über SelectedValuePath, sonst "Key").
    ''' </summary>
    Public Property Key As Object
        Get
            Return GetValue(KeyProperty)
        End Get
        Set(value As Object)
            SetValue(KeyProperty, value)
        End Set
    End Property

    ''' <summary>
    ''' Der gewählte Eintrag (wie SelectedItem).
    ''' </summary>
    Public Property Item As Object
        Get
            Return GetValue(ItemProperty)
        End Get
        Set(value As Object)
            SetValue(ItemProperty, value)
        End Set
    End Property

    ''' <summary>
    ''' Der gewählte Eintrag (wie SelectedItem).
    ''' </summary>
    Public Property Source As Object
        Get
            Return GetValue(SourceProperty)
        End Get
        Set(value As Object)
            SetValue(SourceProperty, value)
        End Set
    End Property

    ''' <summary>
    ''' Die Einträge (wie ItemsSource).
    ''' </summary>
    Public Property AvailableItems As IEnumerable
        Get
            Return CType(GetValue(AvailableItemsProperty), IEnumerable)
        End Get
        Set(value As IEnumerable)
            SetValue(AvailableItemsProperty, value)
        End Set
    End Property

    ''' <summary>
    ''' Die Liste einer Tabelle als Einträge (wie ItemsSource).
    ''' </summary>
    Public Property SpecializedListManager As IEnumerable
        Get
            Return CType(GetValue(SpecializedListManagerProperty), IEnumerable)
        End Get
        Set(value As IEnumerable)
            SetValue(SpecializedListManagerProperty, value)
        End Set
    End Property

    ''' <summary>
    ''' Beschriftung des Feldes.
    ''' </summary>
    Public Property Header As Object
        Get
            Return GetValue(HeaderProperty)
        End Get
        Set(value As Object)
            SetValue(HeaderProperty, value)
        End Set
    End Property

    ''' <summary>
    ''' Vorlage der Einträge in der Liste.
    ''' </summary>
    Public Property ItemTemplate As DataTemplate
        Get
            Return CType(GetValue(ItemTemplateProperty), DataTemplate)
        End Get
        Set(value As DataTemplate)
            SetValue(ItemTemplateProperty, value)
        End Set
    End Property

    ''' <summary>
    ''' Befehl, der vor dem Öffnen der Liste mit CommandParameter ausgeführt wird.
    ''' </summary>
    Public Property Command As ICommand
        Get
            Return CType(GetValue(CommandProperty), ICommand)
        End Get
        Set(value As ICommand)
            SetValue(CommandProperty, value)
        End Set
    End Property

    Public Property CommandParameter As Object
        Get
            Return GetValue(CommandParameterProperty)
        End Get
        Set(value As Object)
            SetValue(CommandParameterProperty, value)
        End Set
    End Property

    ''' <summary>
    ''' Anzeigetext der Einträge (wie DisplayMemberPath).
    ''' </summary>
    Public Property DisplayMember As String
        Get
            Return DisplayMemberPath
        End Get
        Set(value As String)
            DisplayMemberPath = value
        End Set
    End Property

    Public Property ItemsToDisplayMemberPath As String
        Get
            Return DisplayMemberPath
        End Get
        Set(value As String)
            DisplayMemberPath = value
        End Set
    End Property

    Public Property ItemTextPath As String
        Get
            Return DisplayMemberPath
        End Get
        Set(value As String)
            DisplayMemberPath = value
        End Set
    End Property

    ''' <summary>
    ''' Wert der Einträge (wie SelectedValuePath).
    ''' </summary>
    Public Property ItemValuePath As String
        Get
            Return SelectedValuePath
        End Get
        Set(value As String)
            SelectedValuePath = value
        End Set
    End Property

    ''' <summary>
    ''' Name der Liste der Einträge (z. B. "Contacts"): ohne ItemsSource wird sie beim DataContext,
    ''' seinem Manager oder dessen Application und deren Managern unter diesem Namen gesucht.
    ''' </summary>
    Public Property TypeName As String

    ''' <summary>
    ''' Name der Nachschlageliste, aus der die Einträge stammen.
    ''' </summary>
    Public Property LookUpDescription As String

    ''' <summary>
    ''' Wann die Auswahl übernommen wird; gesucht wird bei Enter und beim Verlassen des Feldes.
    ''' </summary>
    Public Property SelectedItemChangedTrigger As SelectedItemChangedTrigger = SelectedItemChangedTrigger.Immediately

    Public Property EditMode As ItemSelectEditMode = ItemSelectEditMode.Browser

    Public Property IsEditable As Boolean = True

    ''' <summary>
    ''' Kennung des Agenten, dessen Liste der Befehl liefert.
    ''' </summary>
    Public Property AgentId As Guid

    Private Shared Sub OnKeyChanged(d As DependencyObject, e As DependencyPropertyChangedEventArgs)
        Dim ctrl As ItemSelectControl = CType(d, ItemSelectControl)
        ' The default path is set before the list is fetched and the value is copied. Example: Key
        ' 42 with no path sets the path to "Key", looks up the list by TypeName, and then selects
        ' the item whose Key is 42.
        If String.IsNullOrEmpty(ctrl.SelectedValuePath) Then ctrl.SelectedValuePath = "Key"
        ' The list must exist before SelectedValue is set, or SelectItemByValue returns early.
        ' Without a DataContext this call does nothing, and the DataContextChanged handler tries
        ' again later.
        ctrl.EnsureItemsSource()
        If Not Object.Equals(ctrl.SelectedValue, e.NewValue) Then ctrl.SelectedValue = e.NewValue
    End Sub

    Private Shared Sub OnItemAliasChanged(d As DependencyObject, e As DependencyPropertyChangedEventArgs)
        Dim ctrl As ItemSelectControl = CType(d, ItemSelectControl)
        ' The Equals check ends the loop in which SelectedItem raises SelectedItemChanged, the
        ' class handler writes Item, and Item writes SelectedItem again.
        If Not Object.Equals(ctrl.SelectedItem, e.NewValue) Then ctrl.SelectedItem = e.NewValue
    End Sub

    Private Shared Sub OnListAliasChanged(d As DependencyObject, e As DependencyPropertyChangedEventArgs)
        CType(d, ItemSelectControl).ItemsSource = CType(e.NewValue, IEnumerable)
    End Sub

    Private Shared Sub OnSelectionChangedForAliases(sender As Object, e As RoutedEventArgs)
        Dim ctrl As ItemSelectControl = TryCast(sender, ItemSelectControl)
        ' The handler runs for both SelectedItemChanged and SelectedValueChanged; events bubbling
        ' up from nested controls are ignored.
        If ctrl Is Nothing OrElse e.OriginalSource IsNot ctrl Then Return
        If Not Object.Equals(ctrl.Item, ctrl.SelectedItem) Then ctrl.Item = ctrl.SelectedItem
        If Not Object.Equals(ctrl.Source, ctrl.SelectedItem) Then ctrl.Source = ctrl.SelectedItem
        ' Key is written only when an item is selected and a path is set. Clearing the selection
        ' leaves Key at its last value.
        If ctrl.SelectedItem IsNot Nothing AndAlso Not String.IsNullOrEmpty(ctrl.SelectedValuePath) Then
            Dim value As Object = GetPathValue(ctrl.SelectedItem, ctrl.SelectedValuePath)
            If Not Object.Equals(ctrl.Key, value) Then ctrl.Key = value
        End If
    End Sub

    Private Shared Sub OnBrowserOpeningForCommand(sender As Object, e As RoutedEventArgs)
        Dim ctrl As ItemSelectControl = TryCast(sender, ItemSelectControl)
        If ctrl Is Nothing OrElse e.OriginalSource IsNot ctrl Then Return
        ' The list is fetched before Command runs, so the command and the window that follows both
        ' see it.
        ctrl.EnsureItemsSource()
        If ctrl.Command IsNot Nothing AndAlso ctrl.Command.CanExecute(ctrl.CommandParameter) Then ctrl.Command.Execute(ctrl.CommandParameter)
    End Sub

    ''' <summary>
    ''' Holt die Liste über TypeName, wenn keine ItemsSource gesetzt ist.
    ''' </summary>
    Private Sub EnsureItemsSource()
        ' The list is fetched only when there is no ItemsSource yet, a TypeName is set, and a
        ' DataContext exists. An explicitly set list is never replaced.
        If ItemsSource IsNot Nothing OrElse String.IsNullOrEmpty(TypeName) OrElse DataContext Is Nothing Then Return
        Dim manager As Object = GetPathValue(DataContext, "Manager")
        Dim app As Object = GetPathValue(manager, "Application")
        ' The lookup order is the DataContext, then its Manager property, then that manager's
        ' Application property, each read as a property named TypeName. Example: with TypeName
        ' "Contacts", DataContext.Contacts is tried first and
        ' DataContext.Manager.Application.Contacts last. An owner that is Nothing simply gives
        ' Nothing.
        For Each owner As Object In {DataContext, manager, app}
            Dim list As IEnumerable = TryCast(GetPathValue(owner, TypeName), IEnumerable)
            ' A String is an IEnumerable of characters, so a text property with that name is not
            ' taken as the list.
            If list IsNot Nothing AndAlso TypeOf list IsNot String Then
                ItemsSource = list
                Return
            End If
        Next
        If app Is Nothing Then Return
        ' As a last step, every non-indexed property of the application whose name ends in
        ' "Manager" is asked for TypeName, in the order reflection returns them. The first
        ' IEnumerable found is used.
        For Each prop In app.GetType().GetProperties()
            If prop.GetIndexParameters().Length > 0 OrElse Not prop.Name.EndsWith("Manager") Then Continue For
            Dim list As IEnumerable = TryCast(GetPathValue(prop.GetValue(app), TypeName), IEnumerable)
            If list IsNot Nothing Then
                ItemsSource = list
                Return
            End If
        Next
    End Sub

    Private Sub ItemSelectControl_DataContextChangedForTypeName(sender As Object, e As DependencyPropertyChangedEventArgs) Handles Me.DataContextChanged
        ' This retries when Key arrived before the DataContext. If SelectedValue already equals
        ' Key, the assignment changes nothing. The item is then found because setting ItemsSource
        ' runs OnItemsSourceChanged with SelectedItem empty and SelectedValue set.
        If Key IsNot Nothing AndAlso SelectedItem Is Nothing Then
            EnsureItemsSource()
            SelectedValue = Key
        End If
    End Sub

#End Region

End Class

''' <summary>
''' Wann ItemSelectControl die Auswahl übernimmt.
''' </summary>
Public Enum SelectedItemChangedTrigger
    Immediately
    AfterLostFocus
End Enum

''' <summary>
''' Art der Auswahl in ItemSelectControl: Liste im Fenster oder aufklappend.
''' </summary>
Public Enum ItemSelectEditMode
    Browser
    Dropdown
End Enum
