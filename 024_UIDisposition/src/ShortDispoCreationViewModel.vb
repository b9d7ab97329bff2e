' Drives the editing screen for short dispositions: it tracks the current DispoShort from the base
' MainViewModel's collection and mirrors that disposition's detail rows into selectable part and
' object lists, plus one free-text manual entry per line type. Selecting or deselecting a part or
' object, or editing a manual text or amount, adds, updates or removes DispoShortDetail rows.
' Switching or reverting the disposition replays those rows back onto the lists, under a guard
' flag that keeps the change handlers from writing back. Commands fill or clear the two address
' blocks, and create, save, cancel and delete refresh an attached dashboard.
Imports System.ComponentModel
Imports System.Runtime.CompilerServices
Imports System.Windows.Input
Imports Api
Imports Api.Address
Imports Api.Disposition
Imports Ixtelix.Data
Imports Ixtelix.UserManagement.Api
Imports Ixtelix.Windows.Controls
Imports Ixtelix.Windows.Controls.Core
Imports Ixtelix.Windows.Tools
Imports Ixtelix.Data.Windows.Tools

Public Class ShortDispoCreationViewModel
    Inherits MainViewModel
    Private _app As Api.Application
    Private _currentShortDisposition As DispoShort
    ''' <summary>
    ''' Starts at 1, the same value ManageCurrentShortDispositionChanged resets it to when no manual
    ''' object entry exists.
    ''' </summary>
    Private _objectManualAmount As Integer = 1
    Private _objectManualText As String
    Private _partManualAmount As Integer = 1
    Private _partManualText As String
    ''' <summary>
    ''' Shared, so it is one flag for every instance; it is raised only for the duration of
    ''' CreateNew so the CurrentChanged handler does not overwrite the new item while AddNew runs.
    ''' </summary>
    Friend Shared AddNewInProgress As Boolean
    ''' <summary>
    ''' Reentrancy guard: true while selection state is being rebuilt or the disposition is being
    ''' reverted, so the part/object handlers and the manual text/amount branches of
    ''' OnPropertyChanged ignore the changes they would otherwise copy into the details.
    ''' </summary>
    Private _isCurrentShortDispoBeingChanged As Boolean
    Private _DispoDashboardViewModel As DispositionDashboardViewModel
    Private _SearchInvAddressCommand As ICommand
    Private _SearchAddressCommand As ICommand
    Private _DeleteInvAddressInfoCommand As ICommand
    Private _DeleteAddressInfoCommand As ICommand


    ''' <summary>
    ''' The base receives the manager's DispoShorts collection as its items source, which CreateNew
    ''' later casts back to DispoShorts.
    ''' </summary>
    Public Sub New(ByVal app As Api.Application)
        MyBase.New(app.DispositionManager.DispoShorts)

        If app Is Nothing Then Throw New ArgumentNullException("app")
        _app = app
        ' Uses the weak PropertyChangedEventManager with String.Empty, which delivers changes of
        ' every property; only parts and objects present in the manager at this moment are
        ' subscribed, and UnsuscribeEventListeners removes exactly these.
        For Each part As DispoShortPart In DispositionManager.DispoShortParts
            PropertyChangedEventManager.AddHandler(part, AddressOf DispoShortPart_PropertyChanged, String.Empty)
        Next
        For Each obj As DispoShortObject In DispositionManager.DispoShortObjects
            PropertyChangedEventManager.AddHandler(obj, AddressOf DispoShortObject_PropertyChanged, String.Empty)
        Next
        ' Builds the initial selection and manual entries from whatever disposition is current at
        ' construction.
        ManageCurrentShortDispositionChanged()
    End Sub

    Public ReadOnly Property App As Api.Application
        Get
            Return _app
        End Get
    End Property

    Public ReadOnly Property DispositionManager As DispositionManager
        Get
            Return _app.DispositionManager
        End Get
    End Property

    ''' <summary>
    ''' True when there is no manager or disposition, or when any ObjectItem detail has an empty
    ''' object key, which marks the manual text entry; while a manual object line exists the object
    ''' grid is locked.
    ''' </summary>
    Public ReadOnly Property IsObjectGridReadOnly As Boolean
        Get
            If DispositionManager Is Nothing Then Return True
            If CurrentShortDisposition Is Nothing Then Return True

            For Each detail As DispoShortDetail In CurrentShortDisposition.DispoShortDetails
                If detail.EntryTypeKey = CType(Api.Disposition.EntryType.ObjectItem, Integer?) Then
                    If detail.DispoShortObjectKey = Guid.Empty Then
                        Return True
                    End If
                End If
            Next
            Return False
        End Get
    End Property

    ''' <summary>
    ''' Same rule as IsObjectGridReadOnly applied to Article details and their part key.
    ''' </summary>
    Public ReadOnly Property IsPartGridReadOnly As Boolean
        Get
            If DispositionManager Is Nothing Then Return True
            If CurrentShortDisposition Is Nothing Then Return True

            For Each detail As DispoShortDetail In CurrentShortDisposition.DispoShortDetails
                If detail.EntryTypeKey = CType(Api.Disposition.EntryType.Article, Integer?) Then
                    If detail.DispoShortPartKey = Guid.Empty Then
                        Return True
                    End If
                End If
            Next
            Return False
        End Get
    End Property

    Public Property DispoDashboardViewModel As DispositionDashboardViewModel
        Get
            Return _DispoDashboardViewModel
        End Get

        Set(ByVal value As DispositionDashboardViewModel)
            _DispoDashboardViewModel = value
        End Set
    End Property


    Public Property CurrentShortDisposition As DispoShort
        Get
            ' Falls back lazily to the base Current only while the field is still Nothing; once
            ' set, the field wins until the setter replaces it.
            If _currentShortDisposition Is Nothing Then
                _currentShortDisposition = TryCast(Current, DispoShort)
            End If
            Return _currentShortDisposition
        End Get
        Set(ByVal value As DispoShort)
            If Not Equals(value, _currentShortDisposition) Then
                _currentShortDisposition = value
                ' Routed through the overridden OnPropertyChanged, which pushes the value into the
                ' base Current and rebuilds the selection state.
                OnPropertyChanged("CurrentShortDisposition")
            End If
        End Set
    End Property

    Public Property ObjectManualAmount As Integer
        Get
            Return _objectManualAmount
        End Get
        Set(ByVal value As Integer)
            If Not Equals(value, _objectManualAmount) Then
                _objectManualAmount = value
                OnPropertyChanged("ObjectManualAmount")
            End If
        End Set
    End Property

    Public Property PartManualAmount As Integer
        Get
            Return _partManualAmount
        End Get
        Set(ByVal value As Integer)
            If Not Equals(value, _partManualAmount) Then
                _partManualAmount = value
                OnPropertyChanged("PartManualAmount")
            End If
        End Set
    End Property

    Public Property ObjectManualText As String
        Get
            Return _objectManualText
        End Get
        Set(ByVal value As String)
            If Not Equals(value, _objectManualText) Then
                _objectManualText = value
                OnPropertyChanged("ObjectManualText")
            End If
        End Set
    End Property

    Public Property PartManualText As String
        Get
            Return _partManualText
        End Get
        Set(ByVal value As String)
            If Not Equals(value, _partManualText) Then
                _partManualText = value
                OnPropertyChanged("PartManualText")
            End If
        End Set
    End Property

    ''' <summary>
    ''' Mirror of the registration in the constructor; call it when the view model is discarded so
    ''' the weak handlers stop reacting to the shared part and object instances.
    ''' </summary>
    Friend Sub UnsuscribeEventListeners()
        For Each part As DispoShortPart In DispositionManager.DispoShortParts
            PropertyChangedEventManager.RemoveHandler(part, AddressOf DispoShortPart_PropertyChanged, String.Empty)
        Next
        For Each obj As DispoShortObject In DispositionManager.DispoShortObjects
            PropertyChangedEventManager.RemoveHandler(obj, AddressOf DispoShortObject_PropertyChanged, String.Empty)
        Next

    End Sub


    ''' <summary>
    ''' Removes only the first detail of the given type whose linked key matches; passing Guid.Empty
    ''' removes the manual entry of that type. Iterates a ToList copy so removal does not disturb
    ''' the enumeration.
    ''' </summary>
    Friend Sub RemoveDispoShortDetail(ByVal lineType As Api.Disposition.EntryType, ByVal key As Guid)
        If CurrentShortDisposition Is Nothing Then
            Return
        End If
        Dim detailList = CurrentShortDisposition.DispoShortDetails.ToList
        For Each detail In detailList
            If detail.EntryTypeKey = lineType Then
                Select Case lineType
                    Case Api.Disposition.EntryType.ObjectItem
                        If detail.DispoShortObjectKey = key Then
                            CurrentShortDisposition.DispoShortDetails.Remove(detail)
                            Return
                        End If
                    Case Api.Disposition.EntryType.Article
                        If detail.DispoShortPartKey = key Then
                            CurrentShortDisposition.DispoShortDetails.Remove(detail)
                            Return
                        End If
                End Select
            End If
        Next
    End Sub

    ''' <summary>
    ''' Adds one detail row for a selected item or manual text, then enforces exclusivity among rows
    ''' of the same type. A manual entry (empty key) or an item flagged single replaces every other
    ''' row of that type; a non-single item only displaces single items and the manual entry, so
    ''' several non-single items can coexist.
    ''' </summary>
    Friend Sub CreatDispoShortDetail(ByVal lineType As Api.Disposition.EntryType, ByVal key As Guid,
                                     ByVal text As String, ByVal amount As Integer, ByVal isSingle As Boolean)
        If CurrentShortDisposition Is Nothing Then
            Return
        End If
        Dim detail = CurrentShortDisposition.DispoShortDetails.AddNew
        detail.EntryTypeKey = lineType
        detail.EntryText = text
        Select Case lineType
            Case Api.Disposition.EntryType.ObjectItem
                detail.DispoShortObjectKey = key
            Case Api.Disposition.EntryType.Article
                detail.DispoShortPartKey = key
        End Select
        detail.Amount = amount

        ' Types other than Article and ObjectItem get no exclusivity handling, only the grid lock
        ' refresh.
        If lineType <> Api.Disposition.EntryType.Article AndAlso lineType <> Api.Disposition.EntryType.ObjectItem Then
            MyBase.OnPropertyChanged("IsObjectGridReadOnly")
            MyBase.OnPropertyChanged("IsPartGridReadOnly")
            Return
        End If

        Dim detailList As List(Of DispoShortDetail)
        ' An empty key is a manual entry, which is always treated as single, so typing manual text
        ' clears every selected item of that type.
        If key = Guid.Empty Then
            isSingle = True
        End If
        ' Example: with parts A and B selected, choosing single part C keeps C's new row and
        ' removes A and B, unchecking them first so the grid matches the details.
        If isSingle Then
            ' Snapshot via ToList because rows are removed inside the loop.
            detailList = CurrentShortDisposition.DispoShortDetails.ToList
            For Each det In detailList
                If det.EntryTypeKey = lineType Then
                    Select Case lineType
                        Case Api.Disposition.EntryType.ObjectItem
                            If det.DispoShortObjectKey <> key Then
                                ' wenn ein anderes Teil dazugefügt wird soll Checkbox der vorhanden Objekte deaktiviert werden
                                If det.DispoShortObject IsNot Nothing Then
                                    det.DispoShortObject.IsItemSelected = False
                                End If
                                CurrentShortDisposition.DispoShortDetails.Remove(det)
                            End If
                        Case Api.Disposition.EntryType.Article
                            If det.DispoShortPartKey <> key Then
                                ' wenn ein anderes Teil dazugefügt wird soll Checkbox der vorhanden Objekte deaktiviert werden
                                If det.DispoShortPart IsNot Nothing Then
                                    det.DispoShortPart.IsItemSelected = False
                                End If
                                CurrentShortDisposition.DispoShortDetails.Remove(det)
                            End If
                    End Select
                End If
            Next
        Else
            ' Example: with single part A selected, choosing non-single part B unchecks and
            ' removes A and also drops any manual part row, but another non-single part already
            ' selected stays.
            detailList = CurrentShortDisposition.DispoShortDetails.ToList
            For Each det In detailList
                If det.EntryTypeKey = lineType Then
                    Select Case lineType
                        Case Api.Disposition.EntryType.ObjectItem
                            If det.DispoShortObjectKey <> key Then
                                If det.DispoShortObject IsNot Nothing AndAlso det.DispoShortObject.IsSingle Then
                                    det.DispoShortObject.IsItemSelected = False
                                    CurrentShortDisposition.DispoShortDetails.Remove(det)
                                ElseIf det.DispoShortObjectKey = Guid.Empty Then
                                    CurrentShortDisposition.DispoShortDetails.Remove(det)
                                End If
                            End If
                        Case Api.Disposition.EntryType.Article
                            If det.DispoShortPartKey <> key Then
                                If det.DispoShortPart IsNot Nothing AndAlso det.DispoShortPart.IsSingle Then
                                    det.DispoShortPart.IsItemSelected = False
                                    CurrentShortDisposition.DispoShortDetails.Remove(det)
                                ElseIf det.DispoShortPartKey = Guid.Empty Then
                                    CurrentShortDisposition.DispoShortDetails.Remove(det)
                                End If
                            End If
                    End Select
                End If
            Next
        End If
        ' Adding or removing manual rows changes whether a grid is locked, so both lock properties
        ' are re-raised.
        MyBase.OnPropertyChanged("IsObjectGridReadOnly")
        MyBase.OnPropertyChanged("IsPartGridReadOnly")
    End Sub

    ''' <summary>
    ''' Keeps the single manual row of a type in step with its text: blank or whitespace text
    ''' removes it, otherwise the first manual row gets the new text, and if none exists one is
    ''' created with the current manual amount, which displaces all selected items of that type.
    ''' </summary>
    Friend Sub ManageManualTextChanged(ByVal lineType As Api.Disposition.EntryType, ByVal text As String, ByVal amount As Integer)
        If CurrentShortDisposition Is Nothing Then
            Return
        End If
        If String.IsNullOrWhiteSpace(text) Then
            RemoveDispoShortDetail(lineType, Guid.Empty)
            Return
        End If
        For Each detail In CurrentShortDisposition.DispoShortDetails
            Select Case lineType
                Case Api.Disposition.EntryType.ObjectItem
                    If detail.EntryTypeKey = Api.Disposition.EntryType.ObjectItem AndAlso detail.DispoShortObjectKey = Guid.Empty Then
                        detail.EntryText = text
                        ' Only the text is updated here; the amount of an existing manual row is
                        ' changed through ManageManualAmountChanged.
                        Return
                    End If
                Case Api.Disposition.EntryType.Article
                    If detail.EntryTypeKey = Api.Disposition.EntryType.Article AndAlso detail.DispoShortPartKey = Guid.Empty Then
                        detail.EntryText = text
                        Return
                    End If
            End Select
        Next
        CreatDispoShortDetail(lineType, Guid.Empty, text, amount, True)
    End Sub

    ''' <summary>
    ''' Writes the amount onto the manual row of that type only; with no manual row the value just
    ''' stays in the property and is used once text creates the row.
    ''' </summary>
    Friend Sub ManageManualAmountChanged(ByVal lineType As Api.Disposition.EntryType, ByVal amount As Integer)
        If CurrentShortDisposition Is Nothing Then
            Return
        End If
        For Each detail In CurrentShortDisposition.DispoShortDetails
            Select Case lineType
                Case Api.Disposition.EntryType.ObjectItem
                    If detail.EntryTypeKey = Api.Disposition.EntryType.ObjectItem AndAlso detail.DispoShortObjectKey = Guid.Empty Then
                        detail.Amount = amount
                        Return
                    End If
                Case Api.Disposition.EntryType.Article
                    If detail.EntryTypeKey = Api.Disposition.EntryType.Article AndAlso detail.DispoShortPartKey = Guid.Empty Then
                        detail.Amount = amount
                        Return
                    End If
            End Select
        Next
    End Sub

    ''' <summary>
    ''' Rebuilds the UI state from the current disposition: every part and object is unchecked with
    ''' amount 1, manual fields are cleared, then each detail is replayed. A row with an empty key
    ''' fills the manual text and amount, any other row checks its linked item and copies its
    ''' amount; a null amount becomes 0 through GetValueOrDefault.
    ''' </summary>
    Private Sub ManageCurrentShortDispositionChanged()
        ' Set first so the resets below, which raise PropertyChanged on parts, objects and the
        ' manual fields, are not written back into the disposition's details.
        _isCurrentShortDispoBeingChanged = True
        For Each part In DispositionManager.DispoShortParts
            part.IsItemSelected = False
            part.ItemAmount = 1
        Next
        For Each obj In DispositionManager.DispoShortObjects
            obj.IsItemSelected = False
            obj.ItemAmount = 1
        Next
        ObjectManualText = ""
        PartManualText = ""
        ObjectManualAmount = 1
        PartManualAmount = 1
        If CurrentShortDisposition IsNot Nothing Then
            For Each detail In CurrentShortDisposition.DispoShortDetails
                Select Case detail.EntryTypeKey
                    Case Api.Disposition.EntryType.ObjectItem
                        If detail.DispoShortObjectKey = Guid.Empty Then
                            ObjectManualText = detail.EntryText
                            ObjectManualAmount = detail.Amount.GetValueOrDefault()
                        ElseIf detail.DispoShortObject IsNot Nothing Then
                            detail.DispoShortObject.IsItemSelected = True
                            detail.DispoShortObject.ItemAmount = detail.Amount.GetValueOrDefault()
                        End If

                    Case Api.Disposition.EntryType.Article
                        If detail.DispoShortPartKey = Guid.Empty Then
                            PartManualText = detail.EntryText
                            PartManualAmount = detail.Amount.GetValueOrDefault()
                        ElseIf detail.DispoShortPart IsNot Nothing Then
                            detail.DispoShortPart.IsItemSelected = True
                            detail.DispoShortPart.ItemAmount = detail.Amount.GetValueOrDefault()
                        End If
                End Select
            Next
        End If
        ' Cleared before raising the lock properties so later user edits flow into the details
        ' again.
        _isCurrentShortDispoBeingChanged = False
        MyBase.OnPropertyChanged("IsObjectGridReadOnly")
        MyBase.OnPropertyChanged("IsPartGridReadOnly")
    End Sub

    ''' <summary>
    ''' Asks the dashboard to re-read SchedulableEvents; does nothing when no dashboard is attached.
    ''' </summary>
    Private Sub UpdateDispoDashBoard()

        If DispoDashboardViewModel IsNot Nothing Then
            DispoDashboardViewModel.OnPropertyChanged("SchedulableEvents")
        End If

    End Sub


    ''' <summary>
    ''' Rounds to the nearest ten minutes with a 5 rounding up, and drops seconds. Examples: 14:03
    ''' gives 14:00, 14:34 gives 14:30, 14:37 gives 14:40, and 14:55 rounds to 60, which rolls to
    ''' 15:00.
    ''' </summary>
    Private Function RoundToNearestTime(ByVal dt As Date) As Date
        Dim minute As Integer = dt.Minute
        If minute < 5 Then
            minute = 0
        End If
        Dim rounded As Integer
        If minute Mod 10 < 5 Then
            rounded = (minute \ 10) * 10
        Else
            rounded = (minute \ 10 + 1) * 10
        End If
        If rounded = 60 Then
            ' AddHours also carries into the next day, so 23:55 becomes 00:00 of the following
            ' date before the new Date is built.
            dt = dt.AddHours(1)
            rounded = 0
        End If
        Return New Date(dt.Year, dt.Month, dt.Day, dt.Hour, rounded, 0)
    End Function

    <DisplayName("Inv Adresse Suchen")>
    Public ReadOnly Property SearchInvAddressCommand As ICommand
        Get
            If _SearchInvAddressCommand Is Nothing Then
                ' Created once and cached; it can run only while a current disposition exists.
                _SearchInvAddressCommand = New UMRelayCommand(Me.GetType().Name, Sub()
                                                                                     SearchInvAddress()

                                                                                 End Sub,
                                                        Function() CurrentShortDisposition IsNot Nothing, "SearchInvAddressCommand")
            End If
            Return _SearchInvAddressCommand
        End Get
    End Property

    ''' <summary>
    ''' Opens a modal address browser over all addresses and, when the dialog is confirmed with a
    ''' selection, copies names, street, zip and place into the Inv fields of the current
    ''' disposition.
    ''' </summary>
    Private Sub SearchInvAddress()


        If CurrentShortDisposition IsNot Nothing Then
            Dim browser As New BrowserWindow
            browser.ItemsSource = _app.AddressManager.Addresses

            If browser.ShowDialog Then
                If browser.SelectedItem IsNot Nothing Then
                    Dim selectedAddress As Api.Address.Address = TryCast(browser.SelectedItem, Api.Address.Address)
                    CurrentShortDisposition.InvName1 = selectedAddress.Name1
                    CurrentShortDisposition.InvName2 = selectedAddress.Name2
                    CurrentShortDisposition.Invname3 = selectedAddress.Name3
                    CurrentShortDisposition.InvStreet = selectedAddress.Street
                    CurrentShortDisposition.InvPlaceZip = selectedAddress.Zip
                    CurrentShortDisposition.InvPlace = selectedAddress.Place
                End If
            End If
        End If

    End Sub

    <DisplayName("Adresse Suchen")>
    Public ReadOnly Property SearchAddressCommand As ICommand
        Get
            If _SearchAddressCommand Is Nothing Then
                _SearchAddressCommand = New UMRelayCommand(Me.GetType().Name, Sub()
                                                                                  SearchAddress()

                                                                              End Sub,
                                                        Function() CurrentShortDisposition IsNot Nothing, "SearchAddressCommand")
            End If
            Return _SearchAddressCommand
        End Get
    End Property

    ''' <summary>
    ''' Same flow as SearchInvAddress, but the chosen address fills the Place fields instead of the
    ''' Inv fields.
    ''' </summary>
    Private Sub SearchAddress()
        If CurrentShortDisposition IsNot Nothing Then
            Dim browser As New BrowserWindow
            browser.ItemsSource = _app.AddressManager.Addresses

            If browser.ShowDialog Then
                If browser.SelectedItem IsNot Nothing Then
                    Dim selectedAddress As Api.Address.Address = TryCast(browser.SelectedItem, Api.Address.Address)
                    CurrentShortDisposition.PlaceName1 = selectedAddress.Name1
                    CurrentShortDisposition.PlaceName2 = selectedAddress.Name2
                    CurrentShortDisposition.PlaceName3 = selectedAddress.Name3
                    CurrentShortDisposition.PlaceStreet = selectedAddress.Street
                    CurrentShortDisposition.PlaceZip = selectedAddress.Zip
                    CurrentShortDisposition.PlaceName = selectedAddress.Place
                End If
            End If
        End If
    End Sub


    <DisplayName("Inv Adressinformationen löschen")>
    Public ReadOnly Property DeleteInvAddressInfoCommand As ICommand
        Get
            If _DeleteInvAddressInfoCommand Is Nothing Then
                _DeleteInvAddressInfoCommand = New UMRelayCommand(Me.GetType().Name, Sub()
                                                                                         DeleteInvAddressInfo()

                                                                                     End Sub,
                                                        Function() CurrentShortDisposition IsNot Nothing, "DeleteInvAddressInfoCommand")
            End If
            Return _DeleteInvAddressInfoCommand
        End Get
    End Property

    ''' <summary>
    ''' Clears the six Inv address fields to empty strings rather than Nothing.
    ''' </summary>
    Private Sub DeleteInvAddressInfo()
        If CurrentShortDisposition IsNot Nothing Then
            CurrentShortDisposition.InvName1 = ""
            CurrentShortDisposition.InvName2 = ""
            CurrentShortDisposition.Invname3 = ""
            CurrentShortDisposition.InvStreet = ""
            CurrentShortDisposition.InvPlaceZip = ""
            CurrentShortDisposition.InvPlace = ""
        End If
    End Sub

    <DisplayName("Adressinformationen löschen")>
    Public ReadOnly Property DeleteAddressInfoCommand As ICommand
        Get
            If _DeleteAddressInfoCommand Is Nothing Then
                _DeleteAddressInfoCommand = New UMRelayCommand(Me.GetType().Name, Sub()
                                                                                      DeleteAddressInfo()

                                                                                  End Sub,
                                                       Function() CurrentShortDisposition IsNot Nothing, "DeleteAddressInfoCommand")
            End If
            Return _DeleteAddressInfoCommand
        End Get
    End Property

    ''' <summary>
    ''' Clears the six Place address fields to empty strings rather than Nothing.
    ''' </summary>
    Private Sub DeleteAddressInfo()
        If CurrentShortDisposition IsNot Nothing Then
            CurrentShortDisposition.PlaceName1 = ""
            CurrentShortDisposition.PlaceName2 = ""
            CurrentShortDisposition.PlaceName3 = ""
            CurrentShortDisposition.PlaceStreet = ""
            CurrentShortDisposition.PlaceZip = ""
            CurrentShortDisposition.PlaceName = ""
        End If
    End Sub


    ''' <summary>
    ''' Turns checkbox and amount edits in the part grid into detail changes; it ignores non-part
    ''' senders, the case of no current disposition, and changes made while the guard flag is set.
    ''' </summary>
    Private Sub DispoShortPart_PropertyChanged(ByVal sender As Object, ByVal e As PropertyChangedEventArgs)
        Dim part As DispoShortPart
        part = TryCast(sender, DispoShortPart)
        If part Is Nothing OrElse CurrentShortDisposition Is Nothing OrElse _isCurrentShortDispoBeingChanged Then
            Return
        End If

        Select Case e.PropertyName
            ' Checking adds an Article row, with the part's single flag deciding which other rows
            ' are displaced; unchecking removes that part's row.
            Case "IsItemSelected"
                If part.IsItemSelected Then
                    CreatDispoShortDetail(Api.Disposition.EntryType.Article, part.Key, part.Text, part.ItemAmount, part.IsSingle)
                Else
                    RemoveDispoShortDetail(Api.Disposition.EntryType.Article, part.Key)
                End If
            ' An amount change matters only for a checked part; it updates the first Article row
            ' linked to that part and stops.
            Case "ItemAmount"
                If part.IsItemSelected Then
                    For Each detail In CurrentShortDisposition.DispoShortDetails
                        If detail.EntryTypeKey = Api.Disposition.EntryType.Article AndAlso detail.DispoShortPartKey = part.Key Then
                            If part IsNot Nothing Then
                                detail.Amount = part.ItemAmount
                            End If
                            Return
                        End If
                    Next
                End If
        End Select
    End Sub

    ''' <summary>
    ''' Object counterpart of DispoShortPart_PropertyChanged, producing ObjectItem rows keyed by the
    ''' object's key.
    ''' </summary>
    Private Sub DispoShortObject_PropertyChanged(ByVal sender As Object, ByVal e As PropertyChangedEventArgs)
        Dim obj As DispoShortObject
        obj = TryCast(sender, DispoShortObject)
        If obj Is Nothing OrElse CurrentShortDisposition Is Nothing OrElse _isCurrentShortDispoBeingChanged Then
            Return
        End If

        Select Case e.PropertyName
            Case "IsItemSelected"
                If obj.IsItemSelected Then
                    CreatDispoShortDetail(Api.Disposition.EntryType.ObjectItem, obj.Key, obj.Text, obj.ItemAmount, obj.IsSingle)
                Else
                    RemoveDispoShortDetail(Api.Disposition.EntryType.ObjectItem, obj.Key)
                End If
            Case "ItemAmount"
                If obj.IsItemSelected Then
                    For Each detail In CurrentShortDisposition.DispoShortDetails
                        If detail.EntryTypeKey = Api.Disposition.EntryType.ObjectItem AndAlso detail.DispoShortObjectKey = obj.Key Then
                            If obj IsNot Nothing Then
                                detail.Amount = obj.ItemAmount
                            End If
                            Return
                        End If
                    Next
                End If
        End Select
    End Sub

    ''' <summary>
    ''' Follows navigation in the base collection; suppressed during CreateNew, which assigns the
    ''' new item itself.
    ''' </summary>
    Private Sub ShortDispoCreationViewModel_CurrentChanged(ByVal sender As Object, ByVal e As EventArgs) Handles Me.CurrentChanged
        If Not AddNewInProgress Then
            CurrentShortDisposition = DirectCast(Current, DispoShort)
        End If
    End Sub


    ''' <summary>
    ''' Adds a new short disposition starting at the current time rounded by RoundToNearestTime,
    ''' with place and pickup dates on that day, and makes it current. Returns False when the items
    ''' source is not a DispoShorts collection.
    ''' </summary>
    Public Overrides Function CreateNew() As Boolean
        Dim shortDispositions = TryCast(ItemsSource, DispoShorts)
        If shortDispositions Is Nothing Then
            Return False
        End If

        AddNewInProgress = True
        Dim newItem = shortDispositions.AddNew

        newItem.PlaceTimeFrom = RoundToNearestTime(Date.Now)
        newItem.PlaceDate = newItem.PlaceTimeFrom.Value.Date
        newItem.PickupDate = newItem.PlaceTimeFrom.Value.Date
        ' The end time is normally one hour after the start, but a start in hour 23 ends at 23:59
        ' so the slot stays on the same day; e.g. 23:20 gives 23:59, while 22:40 gives 23:40.
        If newItem.PlaceTimeFrom.GetValueOrDefault().TimeOfDay.Hours = 23 Then
            newItem.PlaceTimeTo = newItem.PlaceTimeFrom.GetValueOrDefault().Date.Add(New TimeSpan(23, 59, 0))
        Else
            newItem.PlaceTimeTo = newItem.PlaceTimeFrom.GetValueOrDefault().AddHours(1)
        End If
        CurrentShortDisposition = newItem
        AddNewInProgress = False

        UpdateDispoDashBoard()

        Return True
    End Function

    ''' <summary>
    ''' Returns False without saving when validation fails; the wait cursor is shown only around the
    ''' save call itself.
    ''' </summary>
    Public Overrides Function Save() As Boolean
        If CurrentShortDisposition Is Nothing Then
            Return False
        End If
        Dim result = False
        If DataUIHelper.CheckData(CurrentShortDisposition, DispositionStrings.TitleSaveShortDisposition, False, False) Then
            UIHelper.SetWaitCursor()
            result = CurrentShortDisposition.Save(False)
            UIHelper.RemoveWaitCursor()
        End If

        ' The dashboard is refreshed whether or not the save succeeded.
        UpdateDispoDashBoard()

        Return result
    End Function

    Public Overrides Function Cancel() As Boolean
        If CurrentShortDisposition Is Nothing Then
            Return False
        End If
        ' The guard flag keeps the handlers from reacting to the values the revert restores;
        ' afterwards the selection state is rebuilt from the reverted details.
        _isCurrentShortDispoBeingChanged = True
        CurrentShortDisposition.Cancel()
        _isCurrentShortDispoBeingChanged = False
        ManageCurrentShortDispositionChanged()

        UpdateDispoDashBoard()

        Return True
    End Function

    Public Overrides Function Delete() As Boolean
        If CurrentShortDisposition Is Nothing Then
            Return False
        End If
        ' The dashboard is refreshed only when the deletion went through.
        If DataUIHelper.DeleteWithMsg(CurrentShortDisposition, DispositionStrings.TitleDeleteShortDisposition) Then
            UpdateDispoDashBoard()
            Return True
        Else
            Return False
        End If

    End Function

    ''' <summary>
    ''' Central reaction to this model's own property changes before the base raises them. A new
    ''' current disposition is pushed into the base Current and replayed onto the lists; manual text
    ''' and amount edits are copied into the details unless the guard flag shows a replay is in
    ''' progress.
    ''' </summary>
    Protected Overrides Sub OnPropertyChanged(<CallerMemberName> Optional ByVal propertyName As String = Nothing)
        Select Case propertyName
            Case "CurrentShortDisposition"
                Current = _currentShortDisposition
                ManageCurrentShortDispositionChanged()
            Case "ObjectManualText"
                If _isCurrentShortDispoBeingChanged Then
                    Exit Select
                End If
                ManageManualTextChanged(Api.Disposition.EntryType.ObjectItem, ObjectManualText, ObjectManualAmount)
                ' Text edits can create or remove the manual row, so both grid locks are
                ' re-raised; amount edits never change locking.
                MyBase.OnPropertyChanged("IsObjectGridReadOnly")
                MyBase.OnPropertyChanged("IsPartGridReadOnly")
            Case "PartManualText"
                If _isCurrentShortDispoBeingChanged Then
                    Exit Select
                End If
                ManageManualTextChanged(Api.Disposition.EntryType.Article, PartManualText, PartManualAmount)
                MyBase.OnPropertyChanged("IsObjectGridReadOnly")
                MyBase.OnPropertyChanged("IsPartGridReadOnly")
            Case "ObjectManualAmount"
                If _isCurrentShortDispoBeingChanged Then
                    Exit Select
                End If
                ManageManualAmountChanged(Api.Disposition.EntryType.ObjectItem, ObjectManualAmount)
            Case "PartManualAmount"
                If _isCurrentShortDispoBeingChanged Then
                    Exit Select
                End If
                ManageManualAmountChanged(Api.Disposition.EntryType.Article, PartManualAmount)
        End Select
        ' Raised for every property name, including those handled above, so bindings always see
        ' the change.
        MyBase.OnPropertyChanged(propertyName)
    End Sub

End Class
