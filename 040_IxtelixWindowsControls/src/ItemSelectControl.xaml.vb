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

    Public Shared ReadOnly ItemsSourceProperty As DependencyProperty = DependencyProperty.Register(
        "ItemsSource", GetType(IEnumerable), GetType(ItemSelectControl), New PropertyMetadata(Nothing, AddressOf OnItemsSourceChanged))
    Public Shared ReadOnly SelectedItemProperty As DependencyProperty = DependencyProperty.Register(
        "SelectedItem", GetType(Object), GetType(ItemSelectControl), New FrameworkPropertyMetadata(Nothing, FrameworkPropertyMetadataOptions.BindsTwoWayByDefault, AddressOf OnSelectedItemChanged))
    Public Shared ReadOnly SelectedValueProperty As DependencyProperty = DependencyProperty.Register(
        "SelectedValue", GetType(Object), GetType(ItemSelectControl), New FrameworkPropertyMetadata(Nothing, FrameworkPropertyMetadataOptions.BindsTwoWayByDefault, AddressOf OnSelectedValueChanged))
    Public Shared ReadOnly SelectedValuePathProperty As DependencyProperty = DependencyProperty.Register(
        "SelectedValuePath", GetType(String), GetType(ItemSelectControl))
    Public Shared ReadOnly DisplayMemberPathProperty As DependencyProperty = DependencyProperty.Register(
        "DisplayMemberPath", GetType(String), GetType(ItemSelectControl), New PropertyMetadata(Nothing, AddressOf OnItemsSourceChanged))
    Public Shared ReadOnly SearchTextProperty As DependencyProperty = DependencyProperty.Register(
        "SearchText", GetType(String), GetType(ItemSelectControl), New FrameworkPropertyMetadata("", FrameworkPropertyMetadataOptions.BindsTwoWayByDefault, AddressOf OnSearchTextChanged))
    Public Shared ReadOnly IsReadOnlyProperty As DependencyProperty = DependencyProperty.Register(
        "IsReadOnly", GetType(Boolean), GetType(ItemSelectControl), New PropertyMetadata(False, AddressOf OnIsReadOnlyChanged))

    Public Shared ReadOnly SelectedItemChangedEvent As RoutedEvent = EventManager.RegisterRoutedEvent("SelectedItemChanged", RoutingStrategy.Bubble, GetType(RoutedEventHandler), GetType(ItemSelectControl))
    Public Shared ReadOnly SelectedValueChangedEvent As RoutedEvent = EventManager.RegisterRoutedEvent("SelectedValueChanged", RoutingStrategy.Bubble, GetType(RoutedEventHandler), GetType(ItemSelectControl))
    Public Shared ReadOnly SearchTextChangedEvent As RoutedEvent = EventManager.RegisterRoutedEvent("SearchTextChanged", RoutingStrategy.Bubble, GetType(RoutedEventHandler), GetType(ItemSelectControl))
    Public Shared ReadOnly BrowserOpeningEvent As RoutedEvent = EventManager.RegisterRoutedEvent("BrowserOpening", RoutingStrategy.Bubble, GetType(RoutedEventHandler), GetType(ItemSelectControl))

    Private _updating As Boolean

    Public Sub New()
        InitializeComponent()
        ' Focus() auf das Feld soll möglich sein; die Tabulatortaste hält im Textfeld.
        Focusable = True
        IsTabStop = False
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
        Dim text As String = SearchText
        If String.IsNullOrWhiteSpace(text) Then
            SelectedItem = Nothing
            Return True
        End If
        If SelectedItem IsNot Nothing AndAlso String.Equals(GetDisplayText(SelectedItem), text, StringComparison.CurrentCultureIgnoreCase) Then Return True
        Dim matches As New List(Of Object)
        If ItemsSource IsNot Nothing Then
            For Each itm As Object In ItemsSource
                Dim display As String = GetDisplayText(itm)
                If String.Equals(display, text, StringComparison.CurrentCultureIgnoreCase) Then
                    SelectedItem = itm
                    Return True
                End If
                If display IsNot Nothing AndAlso display.IndexOf(text, StringComparison.CurrentCultureIgnoreCase) >= 0 Then matches.Add(itm)
            Next
        End If
        If matches.Count = 1 Then
            SelectedItem = matches(0)
            Return True
        End If
        Return OpenBrowser()
    End Function

    Private Function OpenBrowser() As Boolean
        [RaiseEvent](New RoutedEventArgs(BrowserOpeningEvent, Me))
        Dim win As New BrowserWindow With {.ItemsSource = ItemsSource, .SelectedItem = SelectedItem, .Owner = Window.GetWindow(Me)}
        If win.ShowDialog() = True Then
            SelectedItem = win.SelectedItem
            Return True
        End If
        ShowSelectedText()
        Return SelectedItem IsNot Nothing
    End Function

    Private Function GetDisplayText(item As Object) As String
        If item Is Nothing Then Return Nothing
        Dim value As Object = GetPathValue(item, DisplayMemberPath)
        Return If(value Is Nothing, Nothing, value.ToString())
    End Function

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
        SearchText = If(GetDisplayText(SelectedItem), "")
        txtSearch.Text = SearchText
        _updating = False
    End Sub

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
        If Not String.IsNullOrEmpty(ctrl.SelectedValuePath) Then
            Dim newValue As Object = GetPathValue(e.NewValue, ctrl.SelectedValuePath)
            If Not Object.Equals(newValue, ctrl.SelectedValue) Then ctrl.SelectedValue = newValue
        End If
        ctrl.RaiseEvent(New RoutedEventArgs(SelectedItemChangedEvent, ctrl))
    End Sub

    Private Shared Sub OnSelectedValueChanged(d As DependencyObject, e As DependencyPropertyChangedEventArgs)
        Dim ctrl As ItemSelectControl = CType(d, ItemSelectControl)
        If Not Object.Equals(GetPathValue(ctrl.SelectedItem, ctrl.SelectedValuePath), e.NewValue) Then ctrl.SelectItemByValue(e.NewValue)
        ctrl.RaiseEvent(New RoutedEventArgs(SelectedValueChangedEvent, ctrl))
    End Sub

    Private Sub SelectItemByValue(value As Object)
        If String.IsNullOrEmpty(SelectedValuePath) OrElse ItemsSource Is Nothing Then Return
        Dim found As Object = Nothing
        If value IsNot Nothing Then
            For Each itm As Object In ItemsSource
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
        If ctrl.txtSearch.Text <> CStr(e.NewValue) Then ctrl.txtSearch.Text = CStr(e.NewValue)
        ctrl.RaiseEvent(New RoutedEventArgs(SearchTextChangedEvent, ctrl))
    End Sub

    Private Shared Sub OnIsReadOnlyChanged(d As DependencyObject, e As DependencyPropertyChangedEventArgs)
        Dim ctrl As ItemSelectControl = CType(d, ItemSelectControl)
        ctrl.txtSearch.IsReadOnly = CBool(e.NewValue)
        ctrl.btnBrowse.IsEnabled = Not CBool(e.NewValue)
    End Sub

    Private Sub txtSearch_TextChanged(sender As Object, e As TextChangedEventArgs) Handles txtSearch.TextChanged
        If Not _updating Then SearchText = txtSearch.Text
    End Sub

    Private Sub txtSearch_KeyDown(sender As Object, e As KeyEventArgs) Handles txtSearch.KeyDown
        If e.Key = Key.Enter AndAlso Not IsReadOnly Then
            SearchItem()
            e.Handled = True
        End If
    End Sub

    Private Sub txtSearch_LostKeyboardFocus(sender As Object, e As KeyboardFocusChangedEventArgs) Handles txtSearch.LostKeyboardFocus
        If Not IsReadOnly AndAlso Not String.Equals(SearchText, If(GetDisplayText(SelectedItem), "")) Then SearchItem()
    End Sub

    Private Sub btnBrowse_Click(sender As Object, e As RoutedEventArgs) Handles btnBrowse.Click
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
        If e.OriginalSource Is Me Then SetFocusInTextBox()
    End Sub

End Class
