' A modal selection dialog built around the list control iscDevice and the text block
' txbDescription, driven by six dependency properties. Each property's change callback is guarded
' by an equality check; it copies the new value to the matching control and then raises a matching
' bubbling routed event on the window. In the other direction, only iscDevice's
' SelectedItemChanged is copied back, into SelectedItem. OK requires a selection before it closes
' with DialogResult True, and Cancel closes with False, so callers should read SelectedItem only
' after ShowDialog returns True.
Imports Ixtelix.Windows.Controls
Imports System.Windows
Imports System.Windows.Input

Imports Ixtelix.UserManagement.UI

Public Class SelectObjectWindow
  Inherits UMWindowRights

#Region " Initialization "

  '----------------------------------------------------------------
  Public Sub New()
    InitializeComponent()
  End Sub

#End Region

#Region " Dependency Properties "

  '----------------------------------------------------------------
  Public Shared ReadOnly DescriptionProperty As DependencyProperty =
                        DependencyProperty.Register("Description",
                                                    GetType(String),
                                                    GetType(SelectObjectWindow),
                                                    New FrameworkPropertyMetadata(String.Empty,
                                                                                  FrameworkPropertyMetadataOptions.BindsTwoWayByDefault,
                                                                                  AddressOf OnDescriptionChanged))

  '-------------------------------------------------------------------
  Public Property Description() As String
    Get
      ' GetValue returns Object, and this relies on an implicit conversion to String. Because the
      ' registration binds two-way by default, a binding on Description writes back to its source
      ' without an explicit Mode.
      Return GetValue(DescriptionProperty)
    End Get
    Set(value As String)
      ' The change callback runs only when the stored value really changes. The default
      ' String.Empty is therefore never pushed, and txbDescription keeps its markup text until
      ' Description is assigned a different value.
      SetValue(DescriptionProperty, value)
    End Set
  End Property

  '----------------------------------------------------------------
  Public Shared ReadOnly SelectedItemProperty As DependencyProperty =
                        DependencyProperty.Register("SelectedItem",
                                                    GetType(Object),
                                                    GetType(SelectObjectWindow),
                                                    New FrameworkPropertyMetadata(Nothing,
                                                                                  FrameworkPropertyMetadataOptions.BindsTwoWayByDefault,
                                                                                  AddressOf OnSelectedItemChanged))

  '-------------------------------------------------------------------
  Public Property SelectedItem() As Object
    Get
      ' The default is Nothing, which cmdOK_Click treats as "no selection yet".
      Return GetValue(SelectedItemProperty)
    End Get
    Set(value As Object)
      ' Both callers and iscDevice_SelectedItemChanged assign this. Either way,
      ' OnSelectedItemChanged writes the value to iscDevice and raises SelectedItemChanged.
      SetValue(SelectedItemProperty, value)
    End Set
  End Property

  '----------------------------------------------------------------
  Public Shared ReadOnly ItemsSourceProperty As DependencyProperty =
                        DependencyProperty.Register("ItemsSource",
                                                    GetType(IEnumerable),
                                                    GetType(SelectObjectWindow),
                                                    New FrameworkPropertyMetadata(Nothing,
                                                                                  FrameworkPropertyMetadataOptions.None,
                                                                                  AddressOf OnItemsSourceChanged))

  '-------------------------------------------------------------------
  Public Property ItemsSource() As IEnumerable
    Get
      ' This is the only one of the six properties registered with
      ' FrameworkPropertyMetadataOptions.None, so bindings on it are one-way unless stated
      ' otherwise.
      Return GetValue(ItemsSourceProperty)
    End Get
    Set(value As IEnumerable)
      ' Assigning the same collection instance again is skipped by the equality guard in the
      ' callback, so iscDevice is not fed it a second time.
      SetValue(ItemsSourceProperty, value)
    End Set
  End Property

  '----------------------------------------------------------------
  Public Shared ReadOnly SelectedValueProperty As DependencyProperty =
                        DependencyProperty.Register("SelectedValue",
                                                    GetType(Object),
                                                    GetType(SelectObjectWindow),
                                                    New FrameworkPropertyMetadata(Nothing,
                                                                                  FrameworkPropertyMetadataOptions.BindsTwoWayByDefault,
                                                                                  AddressOf OnSelectedValueChanged))

  '-------------------------------------------------------------------
  Public Property SelectedValue() As Object
    Get
      ' No code in this class reads iscDevice.SelectedValue back; only SelectedItem is copied from
      ' the control.
      Return GetValue(SelectedValueProperty)
    End Get
    Set(value As Object)
      ' Example: with SelectedValuePath "Id", setting 5 sends 5 to iscDevice.SelectedValue and
      ' then raises SelectedValueChanged.
      SetValue(SelectedValueProperty, value)
    End Set
  End Property

  '----------------------------------------------------------------
  Public Shared ReadOnly SelectedValuePathProperty As DependencyProperty =
                        DependencyProperty.Register("SelectedValuePath",
                                                    GetType(String),
                                                    GetType(SelectObjectWindow),
                                                    New FrameworkPropertyMetadata(String.Empty,
                                                                                  FrameworkPropertyMetadataOptions.BindsTwoWayByDefault,
                                                                                  AddressOf OnSelectedValuePathChanged))

  '-------------------------------------------------------------------
  Public Property SelectedValuePath() As String
    Get
      ' The default String.Empty never reaches iscDevice.SelectedValuePath, because the callback
      ' runs only on a change.
      Return GetValue(SelectedValuePathProperty)
    End Get
    Set(value As String)
      ' Every new, different string is copied to iscDevice by OnSelectedValuePathChanged.
      SetValue(SelectedValuePathProperty, value)
    End Set
  End Property

  '----------------------------------------------------------------
  Public Shared ReadOnly DisplayMemberPathProperty As DependencyProperty =
                        DependencyProperty.Register("DisplayMemberPath",
                                                    GetType(String),
                                                    GetType(SelectObjectWindow),
                                                    New FrameworkPropertyMetadata(String.Empty,
                                                                                  FrameworkPropertyMetadataOptions.BindsTwoWayByDefault,
                                                                                  AddressOf OnDisplayMemberPathChanged))

  '-------------------------------------------------------------------
  Public Property DisplayMemberPath() As String
    Get
      ' Like SelectedValuePath, the default String.Empty is not forwarded to iscDevice.
      Return GetValue(DisplayMemberPathProperty)
    End Get
    Set(value As String)
      ' A different path string reaches iscDevice.DisplayMemberPath through
      ' OnDisplayMemberPathChanged.
      SetValue(DisplayMemberPathProperty, value)
    End Set
  End Property

  '----------------------------------------------------------------
  Private Shared Sub OnDescriptionChanged(ByVal source As DependencyObject, ByVal e As DependencyPropertyChangedEventArgs)

    ' Object.Equals accepts Nothing on either side, so changes to or from Nothing are compared
    ' without an exception. Example: Description going from "" to "Pick" is forwarded and raises
    ' DescriptionChanged, while setting "Pick" a second time does nothing.
    If Not Object.Equals(e.OldValue, e.NewValue) Then
      ' The shared callback only receives a DependencyObject. Because the property is registered
      ' with owner type SelectObjectWindow, the cast back to reach the instance method succeeds.
      CType(source, SelectObjectWindow).OnDescriptionChanged()
    End If

  End Sub

  '----------------------------------------------------------------
  Private Shared Sub OnSelectedItemChanged(ByVal source As DependencyObject, ByVal e As DependencyPropertyChangedEventArgs)

    ' This path is also reached when the user picks an item. In that case the instance method
    ' writes the same object back to iscDevice.
    If Not Object.Equals(e.OldValue, e.NewValue) Then
      CType(source, SelectObjectWindow).OnSelectedItemChanged()
    End If

  End Sub

  '----------------------------------------------------------------
  Private Shared Sub OnItemsSourceChanged(ByVal source As DependencyObject, ByVal e As DependencyPropertyChangedEventArgs)

    ' The comparison is by reference or by the collection's own Equals, not by content.
    If Not Object.Equals(e.OldValue, e.NewValue) Then
      CType(source, SelectObjectWindow).OnItemsSourceChanged()
    End If

  End Sub

  '----------------------------------------------------------------
  Private Shared Sub OnSelectedValueChanged(ByVal source As DependencyObject, ByVal e As DependencyPropertyChangedEventArgs)

    ' An unchanged value skips both the control update and SelectedValueChanged.
    If Not Object.Equals(e.OldValue, e.NewValue) Then
      CType(source, SelectObjectWindow).OnSelectedValueChanged()
    End If

  End Sub

  '----------------------------------------------------------------
  Private Shared Sub OnSelectedValuePathChanged(ByVal source As DependencyObject, ByVal e As DependencyPropertyChangedEventArgs)

    ' The same guard applies: only a different path string is forwarded.
    If Not Object.Equals(e.OldValue, e.NewValue) Then
      CType(source, SelectObjectWindow).OnSelectedValuePathChanged()
    End If

  End Sub

  '----------------------------------------------------------------
  Private Shared Sub OnDisplayMemberPathChanged(ByVal source As DependencyObject, ByVal e As DependencyPropertyChangedEventArgs)

    ' As with the other five callbacks, equal old and new values end here without touching
    ' iscDevice.
    If Not Object.Equals(e.OldValue, e.NewValue) Then
      CType(source, SelectObjectWindow).OnDisplayMemberPathChanged()
    End If

  End Sub

#End Region

#Region " Events "

  '----------------------------------------------------------------
  Public Shared ReadOnly DescriptionChangedEvent As RoutedEvent =
                        EventManager.RegisterRoutedEvent("DescriptionChanged",
                                                         RoutingStrategy.Bubble,
                                                         GetType(RoutedEventHandler),
                                                         GetType(SelectObjectWindow))

  '----------------------------------------------------------------
  ' Provide CLR accessors for the event 
  Public Custom Event DescriptionChanged As RoutedEventHandler
    AddHandler(value As RoutedEventHandler)
      ' The handler is kept in the element's routed-event handler store under
      ' DescriptionChangedEvent, not in a delegate field. Handlers added here and ones added with
      ' AddHandler(DescriptionChangedEvent, ...) therefore share one list.
      [AddHandler](DescriptionChangedEvent, value)
    End AddHandler
    RemoveHandler(value As RoutedEventHandler)
      [RemoveHandler](DescriptionChangedEvent, value)
    End RemoveHandler
    RaiseEvent(sender As Object, e As RoutedEventArgs)
      ' The sender argument is ignored; the routed event and its source come from e.
      Me.RaiseEvent(e)
    End RaiseEvent
  End Event

  '----------------------------------------------------------------
  Public Shared ReadOnly SelectedItemChangedEvent As RoutedEvent =
                        EventManager.RegisterRoutedEvent("SelectedItemChanged",
                                                         RoutingStrategy.Bubble,
                                                         GetType(RoutedEventHandler),
                                                         GetType(SelectObjectWindow))

  '----------------------------------------------------------------
  ' Provide CLR accessors for the event 
  Public Custom Event SelectedItemChanged As RoutedEventHandler
    AddHandler(value As RoutedEventHandler)
      ' Uses the same handler store as DescriptionChanged, keyed by SelectedItemChangedEvent.
      [AddHandler](SelectedItemChangedEvent, value)
    End AddHandler
    RemoveHandler(value As RoutedEventHandler)
      [RemoveHandler](SelectedItemChangedEvent, value)
    End RemoveHandler
    RaiseEvent(sender As Object, e As RoutedEventArgs)
      ' This is raised for user picks as well as for programmatic assignments, because both pass
      ' through the SelectedItem property.
      Me.RaiseEvent(e)
    End RaiseEvent
  End Event

  '----------------------------------------------------------------
  Public Shared ReadOnly ItemsSourceChangedEvent As RoutedEvent =
                        EventManager.RegisterRoutedEvent("ItemsSourceChanged",
                                                         RoutingStrategy.Bubble,
                                                         GetType(RoutedEventHandler),
                                                         GetType(SelectObjectWindow))

  '----------------------------------------------------------------
  ' Provide CLR accessors for the event 
  Public Custom Event ItemsSourceChanged As RoutedEventHandler
    AddHandler(value As RoutedEventHandler)
      ' Handlers are stored under ItemsSourceChangedEvent in the element's routed-event store.
      [AddHandler](ItemsSourceChangedEvent, value)
    End AddHandler
    RemoveHandler(value As RoutedEventHandler)
      [RemoveHandler](ItemsSourceChangedEvent, value)
    End RemoveHandler
    RaiseEvent(sender As Object, e As RoutedEventArgs)
      Me.RaiseEvent(e)
    End RaiseEvent
  End Event

  '----------------------------------------------------------------
  Public Shared ReadOnly SelectedValueChangedEvent As RoutedEvent =
                        EventManager.RegisterRoutedEvent("SelectedValueChanged",
                                                         RoutingStrategy.Bubble,
                                                         GetType(RoutedEventHandler),
                                                         GetType(SelectObjectWindow))

  '----------------------------------------------------------------
  ' Provide CLR accessors for the event 
  Public Custom Event SelectedValueChanged As RoutedEventHandler
    AddHandler(value As RoutedEventHandler)
      ' Handlers are stored under SelectedValueChangedEvent.
      [AddHandler](SelectedValueChangedEvent, value)
    End AddHandler
    RemoveHandler(value As RoutedEventHandler)
      [RemoveHandler](SelectedValueChangedEvent, value)
    End RemoveHandler
    RaiseEvent(sender As Object, e As RoutedEventArgs)
      Me.RaiseEvent(e)
    End RaiseEvent
  End Event

  '----------------------------------------------------------------
  Public Shared ReadOnly SelectedValuePathChangedEvent As RoutedEvent =
                        EventManager.RegisterRoutedEvent("SelectedValuePathChanged",
                                                         RoutingStrategy.Bubble,
                                                         GetType(RoutedEventHandler),
                                                         GetType(SelectObjectWindow))

  '----------------------------------------------------------------
  ' Provide CLR accessors for the event 
  Public Custom Event SelectedValuePathChanged As RoutedEventHandler
    AddHandler(value As RoutedEventHandler)
      ' Handlers are stored under SelectedValuePathChangedEvent.
      [AddHandler](SelectedValuePathChangedEvent, value)
    End AddHandler
    RemoveHandler(value As RoutedEventHandler)
      [RemoveHandler](SelectedValuePathChangedEvent, value)
    End RemoveHandler
    RaiseEvent(sender As Object, e As RoutedEventArgs)
      Me.RaiseEvent(e)
    End RaiseEvent
  End Event

  '----------------------------------------------------------------
  Public Shared ReadOnly DisplayMemberPathChangedEvent As RoutedEvent =
                        EventManager.RegisterRoutedEvent("DisplayMemberPathChanged",
                                                         RoutingStrategy.Bubble,
                                                         GetType(RoutedEventHandler),
                                                         GetType(SelectObjectWindow))

  '----------------------------------------------------------------
  ' Provide CLR accessors for the event 
  Public Custom Event DisplayMemberPathChanged As RoutedEventHandler
    AddHandler(value As RoutedEventHandler)
      ' Handlers are stored under DisplayMemberPathChangedEvent, the last of the six paired
      ' events.
      [AddHandler](DisplayMemberPathChangedEvent, value)
    End AddHandler
    RemoveHandler(value As RoutedEventHandler)
      [RemoveHandler](DisplayMemberPathChangedEvent, value)
    End RemoveHandler
    RaiseEvent(sender As Object, e As RoutedEventArgs)
      Me.RaiseEvent(e)
    End RaiseEvent
  End Event

#End Region

#Region " Event Handlers "

  Private Sub SelectObjectWindow_Loaded(sender As Object, e As RoutedEventArgs) Handles Me.Loaded

    ' Focus sets logical focus and Keyboard.Focus moves keyboard input, so the list can be
    ' navigated with keys as soon as the dialog appears.
    iscDevice.Focus()
    Keyboard.Focus(iscDevice)

  End Sub

  '----------------------------------------------------------------
  Private Sub iscDevice_SelectedItemChanged(sender As Object, e As RoutedEventArgs) Handles iscDevice.SelectedItemChanged
    ' The user's choice enters the window here. The property callback then raises the window's own
    ' SelectedItemChanged, which is a different routed event from iscDevice's, so this handler is
    ' not re-entered by it.
    SelectedItem = iscDevice.SelectedItem
  End Sub

  Private Sub cmdOK_Click(sender As Object, e As RoutedEventArgs) Handles cmdOK.Click

    ' With no selection, the dialog stays open: the warning shows under the window's title and
    ' focus returns to the list.
    If SelectedItem Is Nothing Then
      MessageBox.Show(GlobalStrings.MsgTxtSelectObj, Me.Title, MessageBoxButton.OK, MessageBoxImage.Exclamation)
      iscDevice.Focus()
      Keyboard.Focus(iscDevice)
      Exit Sub
    End If

    ' Setting DialogResult on a window opened with ShowDialog ends the modal loop and makes
    ' ShowDialog return True. On a window opened with Show, it throws InvalidOperationException.
    Me.DialogResult = True
    Me.Close()
  End Sub

  Private Sub cmdCancel_Click(sender As Object, e As RoutedEventArgs) Handles cmdCancel.Click
    ' SelectedItem may still hold the last pick after Cancel, which is why callers must check the
    ' dialog result first.
    Me.DialogResult = False
    Me.Close()
  End Sub

  '----------------------------------------------------------------
  Protected Sub OnDescriptionChanged()
    ' This runs after the new value has been stored, so Description already returns it.
    txbDescription.Text = Description

    ' The event is built only after the text block has been updated, so handlers see the new text
    ' already on screen.
    Dim args As RoutedEventArgs = New RoutedEventArgs([SelectObjectWindow].DescriptionChangedEvent)

    Me.RaiseEvent(args)
  End Sub

  '----------------------------------------------------------------
  Protected Sub OnSelectedItemChanged()
    ' When reached from iscDevice_SelectedItemChanged, this gives the control back the object it
    ' already holds.
    iscDevice.SelectedItem = SelectedItem

    Dim args As RoutedEventArgs = New RoutedEventArgs(SelectObjectWindow.SelectedItemChangedEvent)

    Me.RaiseEvent(args)
  End Sub

  '----------------------------------------------------------------
  Protected Sub OnItemsSourceChanged()
    ' The window's collection reference is passed to the control as it is.
    iscDevice.ItemsSource = ItemsSource

    Dim args As RoutedEventArgs = New RoutedEventArgs([SelectObjectWindow].ItemsSourceChangedEvent)

    Me.RaiseEvent(args)
  End Sub

  '----------------------------------------------------------------
  Protected Sub OnSelectedValueChanged()
    ' If iscDevice changes its selection in response, its SelectedItemChanged flows back through
    ' iscDevice_SelectedItemChanged into SelectedItem.
    iscDevice.SelectedValue = SelectedValue

    Dim args As RoutedEventArgs = New RoutedEventArgs([SelectObjectWindow].SelectedValueChangedEvent)

    Me.RaiseEvent(args)
  End Sub

  '----------------------------------------------------------------
  Protected Sub OnSelectedValuePathChanged()
    ' The path is forwarded as a plain string; resolving it against the items is left to
    ' iscDevice.
    iscDevice.SelectedValuePath = SelectedValuePath

    Dim args As RoutedEventArgs = New RoutedEventArgs([SelectObjectWindow].SelectedValuePathChangedEvent)

    Me.RaiseEvent(args)
  End Sub

  '----------------------------------------------------------------
  Protected Sub OnDisplayMemberPathChanged()
    ' Only different strings get here, because of the guard in the shared callback.
    iscDevice.DisplayMemberPath = DisplayMemberPath

    Dim args As RoutedEventArgs = New RoutedEventArgs([SelectObjectWindow].DisplayMemberPathChangedEvent)

    ' In every change method the control is updated first and the routed event is raised last, so
    ' handlers never observe the control lagging behind the property.
    Me.RaiseEvent(args)
  End Sub

#End Region

#Region " Methods "


#End Region

End Class
