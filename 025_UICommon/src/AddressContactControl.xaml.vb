' A WPF user control for choosing an address and one of its contacts. The address comes from a
' modal BrowserWindow and the contact is typed or picked in iscContacts. Every public value is a
' dependency property whose static callback forwards real changes to an instance method; that
' method updates the child controls and raises a bubbling routed event of the same name. Setting
' SelectedItem drives the rest: InitContact loads that address's key and contacts into the contact
' picker, and the notes button is shown or hidden to match. ContactFullName and
' iscContacts.SearchText mirror each other, and isInitContactInProgress keeps that mirroring from
' running while InitContact resets the picker.
Imports System.ComponentModel
Imports System.Windows
Imports System.Windows.Controls

Imports Api.Address
Imports Ixtelix.Windows.Controls
Imports Ixtelix.Windows.Tools

Partial Public Class AddressContactControl
    Inherits UserControl

    ''' <summary>
    ''' Set only while InitContact runs. Any SearchTextChanged or SelectedItemChanged that
    ''' iscContacts raises during the reset is then ignored. Without it, clearing
    ''' iscContacts.SelectedItem could write "" into ContactFullName before the next step copies the
    ''' old name back.
    ''' </summary>
    Dim isInitContactInProgress As Boolean

#Region "Properties"

    ''' <summary>
    ''' The address list handed to BrowserWindow. A change here only raises ItemsSourceChanged; it
    ''' does not touch the current selection.
    ''' </summary>
    Public Shared ReadOnly ItemsSourceProperty As DependencyProperty =
        DependencyProperty.Register("ItemsSource", GetType(IEnumerable(Of Object)), GetType(AddressContactControl),
            New FrameworkPropertyMetadata(Nothing, FrameworkPropertyMetadataOptions.None, New PropertyChangedCallback(AddressOf OnItemsSourceChanged)))

    Public Property ItemsSource As IEnumerable(Of Object)
        Get
            Return CType(GetValue(ItemsSourceProperty), IEnumerable(Of Object))
        End Get
        Set(ByVal value As IEnumerable(Of Object))
            SetValue(ItemsSourceProperty, value)
        End Set
    End Property

    ''' <summary>
    ''' The chosen address. It binds two-way by default, so a bound source receives the pick from
    ''' the browser dialog. Its callback is the entry point that reloads the contact picker.
    ''' </summary>
    Public Shared ReadOnly SelectedItemProperty As DependencyProperty =
       DependencyProperty.Register("SelectedItem", GetType(Object), GetType(AddressContactControl),
           New FrameworkPropertyMetadata(Nothing, FrameworkPropertyMetadataOptions.BindsTwoWayByDefault, New PropertyChangedCallback(AddressOf OnSelectedItemChanged)))

    Public Property SelectedItem As Object
        Get
            Return GetValue(SelectedItemProperty)
        End Get
        Set(ByVal value As Object)
            SetValue(SelectedItemProperty, value)
        End Set
    End Property

    ''' <summary>
    ''' Text shown in lblTitle; the callback copies it across on each change.
    ''' </summary>
    Public Shared ReadOnly TitleProperty As DependencyProperty =
       DependencyProperty.Register("Title", GetType(String), GetType(AddressContactControl),
           New FrameworkPropertyMetadata(Nothing, FrameworkPropertyMetadataOptions.None, New PropertyChangedCallback(AddressOf OnTitleChanged)))

    Public Property Title As String
        Get
            Return CStr(GetValue(TitleProperty))
        End Get
        Set(ByVal value As String)
            SetValue(TitleProperty, value)
        End Set
    End Property

    ''' <summary>
    ''' The contacts of the current address. Its callback pushes the value into
    ''' iscContacts.ItemsSource, so InitContact fills the picker just by assigning this property.
    ''' </summary>
    Public Shared ReadOnly ContactItemsSourceProperty As DependencyProperty =
        DependencyProperty.Register("ContactItemsSource", GetType(IEnumerable(Of Object)), GetType(AddressContactControl),
            New FrameworkPropertyMetadata(Nothing, FrameworkPropertyMetadataOptions.None, New PropertyChangedCallback(AddressOf OnContactItemsSourceChanged)))

    Public Property ContactItemsSource As IEnumerable(Of Object)
        Get
            Return CType(GetValue(ContactItemsSourceProperty), IEnumerable(Of Object))
        End Get
        Set(ByVal value As IEnumerable(Of Object))
            SetValue(ContactItemsSourceProperty, value)
        End Set
    End Property

    ''' <summary>
    ''' The contact name entered or picked. It is kept in step with iscContacts.SearchText in both
    ''' directions, and the Object.Equals guard in the callback ends the round trip once both hold
    ''' the same string.
    ''' </summary>
    Public Shared ReadOnly ContactFullNameProperty As DependencyProperty =
       DependencyProperty.Register("ContactFullName", GetType(String), GetType(AddressContactControl),
           New FrameworkPropertyMetadata(Nothing, FrameworkPropertyMetadataOptions.BindsTwoWayByDefault, New PropertyChangedCallback(AddressOf OnContactFullNamePropertyChanged)))

    Public Property ContactFullName As String
        Get
            Return CStr(GetValue(ContactFullNameProperty))
        End Get
        Set(ByVal value As String)
            SetValue(ContactFullNameProperty, value)
        End Set
    End Property

    ''' <summary>
    ''' Nothing in this class writes AddressPreview; the control only mirrors whatever the binding
    ''' supplies into txtAddressPreview.
    ''' </summary>
    Public Shared ReadOnly AddressPreviewProperty As DependencyProperty =
       DependencyProperty.Register("AddressPreview", GetType(String), GetType(AddressContactControl),
           New FrameworkPropertyMetadata(Nothing, FrameworkPropertyMetadataOptions.BindsTwoWayByDefault, New PropertyChangedCallback(AddressOf OnAddressPreviewPropertyChanged)))

    Public Property AddressPreview As String
        Get
            Return CStr(GetValue(AddressPreviewProperty))
        End Get
        Set(ByVal value As String)
            SetValue(AddressPreviewProperty, value)
        End Set
    End Property

    ''' <summary>
    ''' Key of the chosen address. The default is Guid.Empty, which is also what the delete button
    ''' writes to mean no address.
    ''' </summary>
    Public Shared ReadOnly SelectedAddressKeyProperty As DependencyProperty =
       DependencyProperty.Register("SelectedAddressKey", GetType(Guid), GetType(AddressContactControl),
           New FrameworkPropertyMetadata(Guid.Empty, FrameworkPropertyMetadataOptions.BindsTwoWayByDefault, New PropertyChangedCallback(AddressOf OnSelectedAddressKeyPropertyChanged)))

    Public Property SelectedAddressKey As Guid
        Get
            ' A missing value is read as Guid.Empty, so callers never get Nothing from this Guid
            ' property.
            Dim obj = GetValue(SelectedAddressKeyProperty)
            If obj Is Nothing Then
                Return Guid.Empty
            End If
            Return CType(obj, Guid)
        End Get
        Set(ByVal value As Guid)
            SetValue(SelectedAddressKeyProperty, value)
        End Set
    End Property

    ''' <summary>
    ''' When True, the contact picker stays disabled and choosing an address does not overwrite the
    ''' contact name with the address's own contact.
    ''' </summary>
    Public Shared ReadOnly IsContactSearchDisabledProperty As DependencyProperty =
       DependencyProperty.Register("IsContactSearchDisabled", GetType(Boolean), GetType(AddressContactControl),
           New FrameworkPropertyMetadata(False, FrameworkPropertyMetadataOptions.BindsTwoWayByDefault, New PropertyChangedCallback(AddressOf OnIsContactSearchDisabledPropertyChanged)))

    Public Property IsContactSearchDisabled As Boolean
        Get
            Return CBool(GetValue(IsContactSearchDisabledProperty))
        End Get
        Set(ByVal value As Boolean)
            SetValue(IsContactSearchDisabledProperty, value)
        End Set
    End Property


    ''' <summary>
    ''' Passed to BrowserWindow when it opens, so the address browser starts filtered. A change here
    ''' only raises FilterPropertyChanged.
    ''' </summary>
    Public Shared ReadOnly FilterPropertyProperty As DependencyProperty =
       DependencyProperty.Register("FilterProperty",
                              GetType(FilterProperty),
                              GetType(AddressContactControl),
                              New FrameworkPropertyMetadata(Nothing,
                                                            FrameworkPropertyMetadataOptions.BindsTwoWayByDefault,
                                                            New PropertyChangedCallback(AddressOf OnFilterPropertyChanged)))

    <Description("Determine if there is a filter for the main control browser"), Category("Common")>
    Public Property FilterProperty As FilterProperty
        Get
            Return CType(GetValue(FilterPropertyProperty), FilterProperty)
        End Get
        Set(ByVal value As FilterProperty)
            SetValue(FilterPropertyProperty, value)
        End Set
    End Property

    ''' <summary>
    ''' Each static callback casts the sender back to this control and calls the instance handler
    ''' only when Object.Equals says the old and new values differ. For boxed Guid and Boolean
    ''' values this is a value comparison, not a reference one.
    ''' </summary>
    Private Shared Sub OnItemsSourceChanged(ByVal source As DependencyObject, ByVal e As DependencyPropertyChangedEventArgs)
        If Not Object.Equals(e.OldValue, e.NewValue) Then
            CType(source, AddressContactControl).OnItemsSourceChanged()
        End If
    End Sub

    Private Shared Sub OnSelectedItemChanged(ByVal source As DependencyObject, ByVal e As DependencyPropertyChangedEventArgs)
        If Not Object.Equals(e.OldValue, e.NewValue) Then
            CType(source, AddressContactControl).OnSelectedItemChanged()
        End If
    End Sub

    Private Shared Sub OnTitleChanged(ByVal source As DependencyObject, ByVal e As DependencyPropertyChangedEventArgs)
        If Not Object.Equals(e.OldValue, e.NewValue) Then
            CType(source, AddressContactControl).OnTitleChanged()
        End If
    End Sub

    Private Shared Sub OnContactItemsSourceChanged(ByVal source As DependencyObject, ByVal e As DependencyPropertyChangedEventArgs)
        If Not Object.Equals(e.OldValue, e.NewValue) Then
            CType(source, AddressContactControl).OnContactItemsSourceChanged()
        End If
    End Sub

    Private Shared Sub OnContactFullNamePropertyChanged(ByVal source As DependencyObject, ByVal e As DependencyPropertyChangedEventArgs)
        If Not Object.Equals(e.OldValue, e.NewValue) Then
            CType(source, AddressContactControl).OnContactFullNameChanged()
        End If
    End Sub

    Private Shared Sub OnAddressPreviewPropertyChanged(ByVal source As DependencyObject, ByVal e As DependencyPropertyChangedEventArgs)
        If Not Object.Equals(e.OldValue, e.NewValue) Then
            CType(source, AddressContactControl).OnAddressPreviewChanged()
        End If
    End Sub

    Private Shared Sub OnSelectedAddressKeyPropertyChanged(ByVal source As DependencyObject, ByVal e As DependencyPropertyChangedEventArgs)
        If Not Object.Equals(e.OldValue, e.NewValue) Then
            CType(source, AddressContactControl).OnSelectedAddressKeyChanged()
        End If
    End Sub

    Private Shared Sub OnIsContactSearchDisabledPropertyChanged(ByVal source As DependencyObject, ByVal e As DependencyPropertyChangedEventArgs)
        If Not Object.Equals(e.OldValue, e.NewValue) Then
            CType(source, AddressContactControl).OnIsContactSearchDisabledChanged()
        End If
    End Sub

    Private Shared Sub OnFilterPropertyChanged(ByVal source As DependencyObject, ByVal e As DependencyPropertyChangedEventArgs)
        If Not Object.Equals(e.OldValue, e.NewValue) Then
            CType(source, AddressContactControl).OnFilterPropertyChanged()
        End If
    End Sub

#End Region

    ' Gestion de l'affichage du bouton Notes de l'adresse 
    Public Sub ManageAddressNotesBtnVisibility()
        ' The notes button appears only for an address whose Desc holds more than whitespace. A
        ' null selection or a blank Desc collapses it.
        Dim selectedAddress = CType(SelectedItem, Api.Address.Address)
        If selectedAddress IsNot Nothing AndAlso Not String.IsNullOrWhiteSpace(selectedAddress.Desc) Then
            cmdOpenAddressNotes.Visibility = Visibility.Visible
        Else
            cmdOpenAddressNotes.Visibility = Visibility.Collapsed
        End If
    End Sub

    ''' <summary>
    ''' Opens the notes window for the current address and does nothing when no address is chosen.
    ''' </summary>
    Private Sub cmdOpenAddressNotes_Click(sender As Object, e As RoutedEventArgs)
        Dim selectedAddress = CType(SelectedItem, Api.Address.Address)
        If selectedAddress IsNot Nothing Then
            ' The first open AddressNotesWindow is closed before a new one opens, so notes for an
            ' earlier address are not left on screen next to the new ones.
            Dim foundWindow = WindowsManager.ListOfOpenedWindows.Find(Function(w As Window) TypeOf (w) Is AddressNotesWindow)

            If foundWindow IsNot Nothing Then
                foundWindow.Close()
            End If

            ' The window containing this control is passed as the owner of the notes window.
            WindowsManager.OpenWindow(Of AddressNotesWindow)(selectedAddress, False, "", UIHelper.GetWindow(Me), Nothing)
        End If
    End Sub

    ''' <summary>
    ''' Lets the user pick an address in a modal BrowserWindow and loads its contacts on OK.
    ''' </summary>
    Private Sub cmdSearchAddress_Click(sender As Object, e As RoutedEventArgs)
        UIHelper.SetWaitCursor()

        ' The browser starts with this control's list, current selection and filter, so it opens
        ' on the address already chosen.
        Dim frm = New BrowserWindow With {
            .ItemsSource = ItemsSource,
            .SelectedItem = SelectedItem,
            .FilterProperty = FilterProperty
        }

        ' ShowDialog returns a nullable Boolean. Only True counts as a choice; False or Nothing
        ' leaves every property as it was. Both branches remove the wait cursor, because the
        ' dialog must close before either one runs.
        If frm.ShowDialog = True Then
            UIHelper.RemoveWaitCursor()

            Dim adr = CType(frm.SelectedItem, Address)
            ' If the dialog returns a different address, this assignment alone already runs
            ' InitContact through OnSelectedItemChanged.
            SelectedItem = adr
            ' Called again here because the callback skips unchanged values. If the user confirms
            ' the same address, the contacts and key are still reloaded.
            InitContact(adr)

            ' Runs after InitContact, so the address's InvContactFullName replaces the name
            ' InitContact restored from ContactFullName. For example, a previous name "A" and an
            ' address contact "B" end with both the search box and ContactFullName holding "B".
            If Not IsContactSearchDisabled Then
                iscContacts.SearchText = adr.InvContactFullName
                ContactFullName = adr.InvContactFullName
            End If
        Else
            UIHelper.RemoveWaitCursor()
        End If
    End Sub

    ''' <summary>
    ''' Loads an address into the contact part of the control. A Nothing address changes nothing, so
    ''' clearing is left to cmdDeleteAddress_Click.
    ''' </summary>
    Private Sub InitContact(adr As Address)
        If adr IsNot Nothing Then
            isInitContactInProgress = True

            SelectedAddressKey = adr.Key
            ContactItemsSource = adr.Contacts
            ' The picker selection is cleared and the search text is reset to the current
            ' ContactFullName. A name typed before the address changed therefore survives, even
            ' though the contact list has been replaced.
            iscContacts.SelectedItem = Nothing
            iscContacts.SearchText = ContactFullName
            ' Only enables the controls. Disabling when contact search is turned off is done by
            ' OnIsContactSearchDisabledChanged and the Loaded handler.
            If Not IsContactSearchDisabled Then
                iscContacts.IsEnabled = True
                lbContacts.IsEnabled = True
            End If

            ' Cleared here only when the address was not Nothing. An exception between the two
            ' assignments would leave the flag set and mute the contact handlers.
            isInitContactInProgress = False
        End If
    End Sub

    ''' <summary>
    ''' Resets the control to having no address. The contact controls are disabled whatever
    ''' IsContactSearchDisabled holds, because there is no contact list left.
    ''' </summary>
    Private Sub cmdDeleteAddress_Click(sender As Object, e As RoutedEventArgs)
        UIHelper.SetWaitCursor()

        ' Runs OnSelectedItemChanged first. InitContact ignores the Nothing value there, and the
        ' notes button collapses. The lines below then clear the key and contacts by hand.
        SelectedItem = Nothing
        SelectedAddressKey = Guid.Empty
        iscContacts.SelectedItem = Nothing
        ' ContactFullName is not cleared directly. If iscContacts raises SearchTextChanged for
        ' this assignment, the handler sets it to "".
        iscContacts.SearchText = Nothing
        ContactItemsSource = Nothing

        iscContacts.IsEnabled = False
        lbContacts.IsEnabled = False

        UIHelper.RemoveWaitCursor()
    End Sub

    ''' <summary>
    ''' Copies user typing into ContactFullName, turning null or whitespace-only text into "".
    ''' During InitContact the flag makes this a no-op.
    ''' </summary>
    Private Sub iscContacts_SearchTextChanged(sender As Object, e As RoutedEventArgs) Handles iscContacts.SearchTextChanged
        If sender Is iscContacts AndAlso Not isInitContactInProgress Then
            If Not String.IsNullOrWhiteSpace(iscContacts.SearchText) Then
                ContactFullName = iscContacts.SearchText
            Else
                ' An empty string rather than Nothing. Example: ContactFullName Nothing makes the
                ' search text "", this handler then stores "", and the next round trip stops
                ' because "" equals "".
                ContactFullName = ""
            End If
        End If
    End Sub

    ''' <summary>
    ''' Picking a contact sets ContactFullName to its FullName. Clearing the pick, or picking an
    ''' item that is not a Contact, sets it to "".
    ''' </summary>
    Private Sub iscContacts_SelectedItemChanged(sender As Object, e As RoutedEventArgs) Handles iscContacts.SelectedItemChanged
        If sender Is iscContacts AndAlso Not isInitContactInProgress Then
            If iscContacts.SelectedItem IsNot Nothing Then
                Dim selectedContact = TryCast(iscContacts.SelectedItem, Contact)
                If selectedContact IsNot Nothing Then
                    ContactFullName = selectedContact.FullName
                Else
                    ContactFullName = ""
                End If
            Else
                ContactFullName = ""
            End If
        End If
    End Sub

    ''' <summary>
    ''' At load time the contact controls are disabled when no address is chosen or contact search
    ''' is off. Later enabling is left to InitContact and OnIsContactSearchDisabledChanged.
    ''' </summary>
    Private Sub InvoiceAddressControl_Loaded(sender As Object, e As RoutedEventArgs) Handles MyBase.Loaded
        If SelectedItem Is Nothing OrElse IsContactSearchDisabled Then
            iscContacts.IsEnabled = False
            lbContacts.IsEnabled = False
        End If

        ' Gestion de l'affiche du bouton Notes de l'adresse 
        ManageAddressNotesBtnVisibility()
    End Sub


#Region "Custom Events"
    ''' <summary>
    ''' All routed events of this control use the bubble strategy, so a parent element can handle a
    ''' change from any number of these controls with one handler.
    ''' </summary>
    Public Shared ReadOnly ItemsSourceChangedEvent As RoutedEvent =
   EventManager.RegisterRoutedEvent("ItemsSourceChanged", RoutingStrategy.Bubble, GetType(RoutedEventHandler), GetType(AddressContactControl))

    ''' <summary>
    ''' The custom event accessors store handlers in WPF's routed event system instead of a delegate
    ''' field.
    ''' </summary>
    Custom Event ItemsSourceChanged As RoutedEventHandler
        AddHandler(value As RoutedEventHandler)
            [AddHandler](ItemsSourceChangedEvent, value)
        End AddHandler

        RemoveHandler(value As RoutedEventHandler)
            [RemoveHandler](ItemsSourceChangedEvent, value)
        End RemoveHandler

        RaiseEvent(sender As Object, e As RoutedEventArgs)
            ' The sender argument is not used; WPF sets the routed args' source to this control
            ' when it raises the event.
            [RaiseEvent](e)
        End RaiseEvent
    End Event

    ''' <summary>
    ''' Only raises the routed event; the address list is read when the browser opens.
    ''' </summary>
    Protected Sub OnItemsSourceChanged()
        Dim args As New RoutedEventArgs(ItemsSourceChangedEvent)
        RaiseEvent ItemsSourceChanged(Me, args)
    End Sub

#End Region

#Region "Custom Events"
    Public Shared ReadOnly SelectedItemChangedEvent As RoutedEvent =
   EventManager.RegisterRoutedEvent("SelectedItemChanged", RoutingStrategy.Bubble, GetType(RoutedEventHandler), GetType(AddressContactControl))

    Custom Event SelectedItemChanged As RoutedEventHandler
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

    ''' <summary>
    ''' Reacts to a new address from a binding, the browser or the delete button. TryCast makes
    ''' anything that is not an Address skip InitContact.
    ''' </summary>
    Protected Sub OnSelectedItemChanged()
        'On change l'adresse dans le control du contact
        InitContact(TryCast(SelectedItem, Address))

        ' Gestion de l'affichage du bouton Notes de l'adresse 
        ManageAddressNotesBtnVisibility()

        ' Raised last, so listeners see the contact picker and notes button already updated.
        Dim args As New RoutedEventArgs(SelectedItemChangedEvent)
        RaiseEvent SelectedItemChanged(Me, args)
    End Sub

#End Region

#Region "Custom Events"
    Public Shared ReadOnly TitleChangedEvent As RoutedEvent =
    EventManager.RegisterRoutedEvent("TitleChanged", RoutingStrategy.Bubble, GetType(RoutedEventHandler), GetType(AddressContactControl))

    Custom Event TitleChanged As RoutedEventHandler
        AddHandler(value As RoutedEventHandler)
            [AddHandler](TitleChangedEvent, value)
        End AddHandler

        RemoveHandler(value As RoutedEventHandler)
            [RemoveHandler](TitleChangedEvent, value)
        End RemoveHandler

        RaiseEvent(sender As Object, e As RoutedEventArgs)
            [RaiseEvent](e)
        End RaiseEvent
    End Event

    ''' <summary>
    ''' Updates the label before raising TitleChanged.
    ''' </summary>
    Protected Sub OnTitleChanged()
        lblTitle.Content = Title

        Dim args As New RoutedEventArgs(TitleChangedEvent)
        RaiseEvent TitleChanged(Me, args)
    End Sub

#End Region

#Region "Custom Events"
    Public Shared ReadOnly ContactItemsSourceChangedEvent As RoutedEvent =
   EventManager.RegisterRoutedEvent("ContactItemsSourceChanged", RoutingStrategy.Bubble, GetType(RoutedEventHandler), GetType(AddressContactControl))

    Custom Event ContactItemsSourceChanged As RoutedEventHandler
        AddHandler(value As RoutedEventHandler)
            [AddHandler](ContactItemsSourceChangedEvent, value)
        End AddHandler

        RemoveHandler(value As RoutedEventHandler)
            [RemoveHandler](ContactItemsSourceChangedEvent, value)
        End RemoveHandler

        RaiseEvent(sender As Object, e As RoutedEventArgs)
            [RaiseEvent](e)
        End RaiseEvent
    End Event

    ''' <summary>
    ''' The picker's list is replaced before listeners hear of the change.
    ''' </summary>
    Protected Sub OnContactItemsSourceChanged()
        iscContacts.ItemsSource = ContactItemsSource

        Dim args As New RoutedEventArgs(ContactItemsSourceChangedEvent)
        RaiseEvent ContactItemsSourceChanged(Me, args)
    End Sub

#End Region

#Region "Custom Events"
    Public Shared ReadOnly ContactFullNameChangedEvent As RoutedEvent =
   EventManager.RegisterRoutedEvent("ContactFullNameChanged", RoutingStrategy.Bubble, GetType(RoutedEventHandler), GetType(AddressContactControl))

    Custom Event ContactFullNameChanged As RoutedEventHandler
        AddHandler(value As RoutedEventHandler)
            [AddHandler](ContactFullNameChangedEvent, value)
        End AddHandler

        RemoveHandler(value As RoutedEventHandler)
            [RemoveHandler](ContactFullNameChangedEvent, value)
        End RemoveHandler

        RaiseEvent(sender As Object, e As RoutedEventArgs)
            [RaiseEvent](e)
        End RaiseEvent
    End Event

    ''' <summary>
    ''' Writing SearchText here can fire iscContacts_SearchTextChanged, which writes back the same
    ''' text. The Object.Equals guard in the static callback then stops the loop.
    ''' </summary>
    Protected Sub OnContactFullNameChanged()
        ' Nothing is shown as an empty search box.
        If ContactFullName IsNot Nothing Then
            iscContacts.SearchText = ContactFullName
        Else
            iscContacts.SearchText = ""
        End If

        Dim args As New RoutedEventArgs(ContactFullNameChangedEvent)
        RaiseEvent ContactFullNameChanged(Me, args)
    End Sub

#End Region

#Region "Custom Events"
    Public Shared ReadOnly AddressPreviewChangedEvent As RoutedEvent =
   EventManager.RegisterRoutedEvent("AddressPreviewChanged", RoutingStrategy.Bubble, GetType(RoutedEventHandler), GetType(AddressContactControl))

    Custom Event AddressPreviewChanged As RoutedEventHandler
        AddHandler(value As RoutedEventHandler)
            [AddHandler](AddressPreviewChangedEvent, value)
        End AddHandler

        RemoveHandler(value As RoutedEventHandler)
            [RemoveHandler](AddressPreviewChangedEvent, value)
        End RemoveHandler

        RaiseEvent(sender As Object, e As RoutedEventArgs)
            [RaiseEvent](e)
        End RaiseEvent
    End Event

    ''' <summary>
    ''' Mirrors the preview text into txtAddressPreview.
    ''' </summary>
    Protected Sub OnAddressPreviewChanged()
        txtAddressPreview.Text = AddressPreview

        Dim args As New RoutedEventArgs(AddressPreviewChangedEvent)
        RaiseEvent AddressPreviewChanged(Me, args)
    End Sub

#End Region

#Region "Custom Events"
    Public Shared ReadOnly SelectedAddressKeyChangedEvent As RoutedEvent =
   EventManager.RegisterRoutedEvent("SelectedAddressKeyChanged", RoutingStrategy.Bubble, GetType(RoutedEventHandler), GetType(AddressContactControl))

    Custom Event SelectedAddressKeyChanged As RoutedEventHandler
        AddHandler(value As RoutedEventHandler)
            [AddHandler](SelectedAddressKeyChangedEvent, value)
        End AddHandler

        RemoveHandler(value As RoutedEventHandler)
            [RemoveHandler](SelectedAddressKeyChangedEvent, value)
        End RemoveHandler

        RaiseEvent(sender As Object, e As RoutedEventArgs)
            [RaiseEvent](e)
        End RaiseEvent
    End Event

    ''' <summary>
    ''' Only raises the routed event; nothing inside the control reads SelectedAddressKey.
    ''' </summary>
    Protected Sub OnSelectedAddressKeyChanged()
        Dim args As New RoutedEventArgs(SelectedAddressKeyChangedEvent)
        RaiseEvent SelectedAddressKeyChanged(Me, args)
    End Sub

#End Region

#Region "Custom Events"
    Public Shared ReadOnly IsContactSearchDisabledChangedEvent As RoutedEvent =
   EventManager.RegisterRoutedEvent("IsContactSearchDisabledChanged", RoutingStrategy.Bubble, GetType(RoutedEventHandler), GetType(AddressContactControl))

    Custom Event IsContactSearchDisabledChanged As RoutedEventHandler
        AddHandler(value As RoutedEventHandler)
            [AddHandler](IsContactSearchDisabledChangedEvent, value)
        End AddHandler

        RemoveHandler(value As RoutedEventHandler)
            [RemoveHandler](IsContactSearchDisabledChangedEvent, value)
        End RemoveHandler

        RaiseEvent(sender As Object, e As RoutedEventArgs)
            [RaiseEvent](e)
        End RaiseEvent
    End Event

    ''' <summary>
    ''' Turning search off always disables the contact controls. Turning it back on enables them
    ''' only when a contact list is loaded.
    ''' </summary>
    Private Sub OnIsContactSearchDisabledChanged()
        If IsContactSearchDisabled Then
            iscContacts.IsEnabled = False
            lbContacts.IsEnabled = False
        Else
            ' A ContactItemsSource that is not Nothing is the sign that an address has gone
            ' through InitContact.
            If ContactItemsSource IsNot Nothing Then
                iscContacts.IsEnabled = True
                lbContacts.IsEnabled = True
            End If
        End If

        Dim args As New RoutedEventArgs(IsContactSearchDisabledChangedEvent)
        RaiseEvent IsContactSearchDisabledChanged(Me, args)
    End Sub
#End Region

#Region "Filter"
    ''' <summary>
    ''' Raised when FilterProperty changes, which takes effect the next time the browser dialog
    ''' opens.
    ''' </summary>
    Public Shared ReadOnly FilterPropertyChangedEvent As RoutedEvent =
        EventManager.RegisterRoutedEvent("FilterPropertyChanged", RoutingStrategy.Bubble,
        GetType(RoutedEventHandler), GetType(AddressContactControl))

    Custom Event FilterPropertyChanged As RoutedEventHandler
        AddHandler(value As RoutedEventHandler)
            [AddHandler](FilterPropertyChangedEvent, value)
        End AddHandler

        RemoveHandler(value As RoutedEventHandler)
            [RemoveHandler](FilterPropertyChangedEvent, value)
        End RemoveHandler

        RaiseEvent(sender As Object, e As RoutedEventArgs)
            [RaiseEvent](e)
        End RaiseEvent
    End Event

    ''' <summary>
    ''' Only raises the routed event; the filter is read when cmdSearchAddress_Click builds the
    ''' browser.
    ''' </summary>
    Protected Sub OnFilterPropertyChanged()
        Dim args = New RoutedEventArgs(FilterPropertyChangedEvent)
        RaiseEvent FilterPropertyChanged(Me, args)
    End Sub

#End Region


End Class
