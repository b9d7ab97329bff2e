' Backs a WPF container-cleaning tracking screen. For a selected tour and cleaning date, it merges
' the containers assigned to the tour's locations with the Cleaned records stored for that date
' into one sorted, filtered list of ContainerTrackingItem rows. Selection changes pass through the
' overridden OnPropertyChanged, which either rebuilds the list (LoadCleanedsCore) or reapplies the
' view filter (SetFilter), and a LocationListViewModel is kept in step through its PropertyChanged
' event. Edits to a row's count or scan id are written back by UpdateOrAddNewCore, which creates,
' updates or removes the matching Cleaned and saves it. Boolean in-progress flags stop the reload,
' save and tour-activation paths from re-entering through the change notifications they raise.
Imports System.Collections.ObjectModel
Imports System.ComponentModel
Imports System.Runtime.CompilerServices
Imports System.Windows
Imports System.Windows.Data
Imports System.Windows.Input
Imports Api.Address.FavItemManager
Imports Api.AppSettings
Imports Api.Common
Imports Api.ContainersCleaning
Imports Ixtelix.Core
Imports Ixtelix.Data
Imports Ixtelix.Data.Windows.Tools
Imports Ixtelix.ReportServer.Api
Imports Ixtelix.UserManagement.Api
Imports Ixtelix.Windows.Controls.Core
Imports Ixtelix.Windows.Tools

Public Class ContainerTrackingViewModel
    Inherits ViewModelBase

    Private ReadOnly appSettingsMngr As AppSettingsManager

    ''' <summary>
    ''' Requires a manager and throws ArgumentNullException without one. Builds the backing
    ''' collection and its default view, sorted first by HasEntry descending so rows with an entry
    ''' come before free ones, then by ObjectItemInfo ascending. The settings manager is taken from
    ''' the manager's application and is read later by Init.
    ''' </summary>
    Sub New(contManager As ContainersCleaningManager)
        If contManager Is Nothing Then
            Throw New ArgumentNullException(NameOf(contManager))
        End If
        _ContManager = contManager
        _MergedCleaneds = New ObservableCollection(Of ContainerTrackingItem)
        _CleanedsView = CollectionViewSource.GetDefaultView(MergedCleaneds)
        _CleanedsView.SortDescriptions.Add(New ComponentModel.SortDescription("HasEntry", ListSortDirection.Descending))
        _CleanedsView.SortDescriptions.Add(New ComponentModel.SortDescription("ObjectItemInfo", ListSortDirection.Ascending))
        appSettingsMngr = contManager.Application.AppSettingsManager
    End Sub

    ''' <summary>
    ''' Declared WithEvents so _locationListVM_PropertyChanged receives its selection changes, while
    ''' OnPropertyChanged pushes this model's selections into it. The equality checks in both sets
    ''' of setters end the round trip when the same value comes back.
    ''' </summary>
    Private WithEvents _locationListVM As New LocationListViewModel
    Public ReadOnly Property LocationListVM As LocationListViewModel
        Get
            Return _locationListVM
        End Get
    End Property

    Public ReadOnly Property ContManager As ContainersCleaningManager

    ''' <summary>
    ''' Defaults to True. While False, LoadCleanedsCore and UpdateOrAddNewCore return early without
    ''' touching data. LoadCleaneds and UpdateOrAddNew write this backing field directly, so they
    ''' can force one run without triggering the setter's reload.
    ''' </summary>
    Private _DataLiveUpdateActive As Boolean = True
    Friend Property DataLiveUpdateActive As Boolean
        Set
            If Equals(_DataLiveUpdateActive, Value) = False Then
                _DataLiveUpdateActive = Value
                ' Only the False-to-True change acts, reloading at once. Turning live updates off
                ' has no other effect, and the setter raises no property-change notification.
                If _DataLiveUpdateActive Then
                    'Required due to deadlock with loading cleaneds by selected cleaned date.
                    UIServices.SetBusyState()

                    'If DataLiveUpdate was set too true then reload actual data
                    LoadCleanedsCore()
                End If
            End If
        End Set
        Get
            Return _DataLiveUpdateActive
        End Get
    End Property

    Private _selectedTourKey As Guid
    ''' <summary>
    ''' A change reaches OnPropertyChanged, which drops the cached tour and rebuilds the merged list
    ''' for the new one.
    ''' </summary>
    Public Property SelectedTourKey As Guid
        Set(value As Guid)
            If Equals(_selectedTourKey, value) = False Then
                OnPropertyChanging(NameOf(SelectedTourKey))
                _selectedTourKey = value
                OnPropertyChanged(NameOf(SelectedTourKey))
            End If
        End Set
        Get
            Return _selectedTourKey
        End Get
    End Property

    ''' <summary>
    ''' Declared WithEvents so _selectedTour_PropertyChanged follows whichever tour is cached.
    ''' Setting the field to Nothing in OnPropertyChanged detaches the previous tour before the next
    ''' one is resolved.
    ''' </summary>
    Private WithEvents _selectedTour As Tour
    Public ReadOnly Property SelectedTour As Tour
        Get
            If _selectedTour Is Nothing Then
                ' Resolved lazily from the manager's tours by SelectedTourKey and cached until the
                ' key changes. If the key matches no tour, the result stays Nothing and the lookup
                ' is retried on each read.
                _selectedTour = ContManager.Tours.ItemByPk(SelectedTourKey)
            End If
            Return _selectedTour
        End Get

    End Property

    Private _SelectedCleanedDate As Date?
    ''' <summary>
    ''' Nothing means no date is chosen. In that case LoadCleanedsCore leaves the merged list empty
    ''' and CleanedsByDate returns Nothing, which also disables saving.
    ''' </summary>
    Public Property SelectedCleanedDate As Date?
        Set(ByVal value As Date?)
            If Not Object.Equals(_SelectedCleanedDate, value) Then
                OnPropertyChanging(NameOf(SelectedCleanedDate))
                _SelectedCleanedDate = value
                OnPropertyChanged(NameOf(SelectedCleanedDate))
            End If
        End Set
        Get
            Return _SelectedCleanedDate
        End Get
    End Property

    ''' <summary>
    ''' Has no setter of its own, so OnPropertyChanged raises its change whenever
    ''' SelectedCleanedDate changes.
    ''' </summary>
    Public ReadOnly Property IsCleanedDateEmpty As Boolean
        Get
            Return (SelectedCleanedDate.HasValue = False)
        End Get
    End Property

    Private _SelectedLocation As ToursAdr
    Public Property SelectedLocation As ToursAdr
        Set(value As ToursAdr)
            If Equals(_SelectedLocation, value) = False Then
                OnPropertyChanging(NameOf(SelectedLocation))
                _SelectedLocation = value
                OnPropertyChanged(NameOf(SelectedLocation))
            End If
        End Set
        Get
            Return _SelectedLocation
        End Get
    End Property

    Private _SelectedLoadLocation As ToursAdr
    Public Property SelectedLoadLocation As ToursAdr
        Set(value As ToursAdr)
            If Not Equals(_SelectedLoadLocation, value) Then
                OnPropertyChanging(NameOf(SelectedLoadLocation))
                _SelectedLoadLocation = value
                OnPropertyChanged(NameOf(SelectedLoadLocation))
            End If
        End Set
        Get
            Return _SelectedLoadLocation
        End Get
    End Property

    Private _SelectedContTrackingItm As ContainerTrackingItem
    Public Property SelectedContTrackingItm As ContainerTrackingItem
        Set(value As ContainerTrackingItem)
            If Equals(_SelectedContTrackingItm, value) = False Then
                OnPropertyChanging(NameOf(SelectedContTrackingItm))
                _SelectedContTrackingItm = value
                OnPropertyChanged(NameOf(SelectedContTrackingItm))
            End If
        End Set
        Get
            Return _SelectedContTrackingItm
        End Get
    End Property


    ''' <summary>
    ''' Returns selected <see cref="SelectedLoadLocation"/> if available otherwise
    ''' returns selected <see cref="SelectedLocation"/>.
    ''' </summary>
    Private ReadOnly Property CurLocation As ToursAdr
        Get
            If SelectedLoadLocation Is Nothing Then
                Return SelectedLocation
            Else
                Return SelectedLoadLocation
            End If
        End Get
    End Property

    Private ReadOnly _CleanedsView As ListCollectionView
    Public ReadOnly Property [CleanedsView] As listCollectionView
        Get
            Return Me._CleanedsView
        End Get
    End Property

    ''' <summary>
    ''' The only source collection behind CleanedsView. LoadCleanedsCore clears and refills it as a
    ''' whole, and only RemoveSelToAdrTour removes a single row.
    ''' </summary>
    Private ReadOnly _MergedCleaneds As ObservableCollection(Of ContainerTrackingItem)
    Private ReadOnly Property MergedCleaneds As ObservableCollection(Of ContainerTrackingItem)
        Get
            Return _MergedCleaneds
        End Get
    End Property

    Private _CleanedsByDate As Cleaneds
    Private ReadOnly Property CleanedsByDate As Cleaneds
        Get
            ' With no date, this returns Nothing and leaves the cached field as it is.
            If SelectedCleanedDate.HasValue = False Then
                Return Nothing
            End If

            ' LoadCleanedsCore disposes the cached collection and sets the field to Nothing. The
            ' next read therefore builds a new Cleaneds for the current tour and date and
            ' requeries it once.
            If _CleanedsByDate Is Nothing Then
                _CleanedsByDate = New Cleaneds(ContManager, SelectedTour, SelectedCleanedDate.GetValueOrDefault)
                _CleanedsByDate.Requery()
            End If
            Return _CleanedsByDate
        End Get
    End Property

    Private _newCleanedContainer As Cleaned
    Public Property NewCleanedContainer As Cleaned
        Get
            Return Me._newCleanedContainer
        End Get
        Set(value As Cleaned)
            Me._newCleanedContainer = value
        End Set
    End Property

    Private _InfoText As String
    Public ReadOnly Property InfoText As String
        Get
            Return _InfoText
        End Get
    End Property

    Private _FilteredCleanedData As Cleaneds
    Public ReadOnly Property FilteredCleanedData As Cleaneds
        Get
            ' The first read runs Init(False), so by default only the window of recent days
            ' configured in the settings is loaded.
            If _FilteredCleanedData Is Nothing Then
                Init(False)
            End If
            Return _FilteredCleanedData
        End Get
    End Property

#Region "Property Handling"
    ''' <summary>
    ''' Collects the view model's reactions to its own changes. Blank names are dropped completely,
    ''' without reaching the base class. Side effects run before the base notification, so bound
    ''' controls see data that is already updated. The nested OnPropertyChanged calls for
    ''' SelectedTour and IsCleanedDateEmpty re-enter this method, match no case and only notify.
    ''' </summary>
    Protected Overrides Sub OnPropertyChanged(<CallerMemberName> Optional propertyName As String = Nothing)
        If String.IsNullOrWhiteSpace(propertyName) = False Then
            UIServices.SetBusyState()
            Select Case propertyName
                Case NameOf(SelectedTourKey)
                    ' Clearing the cache first makes the SelectedTour getter resolve the tour for
                    ' the new key. Everything below in this case reads that new tour.
                    _selectedTour = Nothing
                    OnPropertyChanged(NameOf(SelectedTour))
                    LocationListVM.SelectedTour = SelectedTour
                    LoadCleanedsCore()

                    If Not SelectedTour Is Nothing Then
                        ' Publishes the new tour's key to the report server as the ActTour
                        ' variable. This is skipped when the key resolves to no tour.
                        ContManager.Application.ReportServer.Variables.Update(RptVariables.ActTour, SelectedTour.Key)

                        If Not LocationListVM Is Nothing Then
                            SelectedTour.SetShowAddresses(LocationListVM.ShowAllAddresses)
                        End If
                    End If


                Case NameOf(SelectedCleanedDate)
                    OnPropertyChanged(NameOf(IsCleanedDateEmpty))
                    LoadCleanedsCore()
                ' Location changes only refilter the view. The merged list already holds rows for
                ' all locations of the tour, so no reload is needed.
                Case NameOf(SelectedLocation)
                    LocationListVM.SelectedLocation = SelectedLocation
                    SetFilter()
                Case NameOf(SelectedLoadLocation)
                    LocationListVM.SelectedLoadLocation = SelectedLoadLocation
                    SetFilter()
            End Select
            MyBase.OnPropertyChanged(propertyName)
        End If

    End Sub

    ''' <summary>
    ''' Mirrors the location list's selection back into this model. Each setter then runs
    ''' OnPropertyChanged, which writes the same value into the list again (a no-op) and calls
    ''' SetFilter.
    ''' </summary>
    Private Sub _locationListVM_PropertyChanged(sender As Object, e As PropertyChangedEventArgs) Handles _locationListVM.PropertyChanged
        Select Case e.PropertyName
            Case NameOf(LocationListVM.SelectedLocation)
                SelectedLocation = LocationListVM.SelectedLocation
            Case NameOf(LocationListVM.SelectedLoadLocation)
                SelectedLoadLocation = LocationListVM.SelectedLoadLocation
        End Select
    End Sub
#End Region

#Region "Filter Handling"
    ''' <summary>
    ''' Decides row visibility. Nothing shows until a location is selected. A row must lie under the
    ''' selected location (matching ParentAdrKey), and any Cleaned it holds must have been recorded
    ''' at CurLocation's AdrKey, with an inventory key that is either unset or equal. Example: with
    ''' only a location selected, CurLocation is that same location, so the row's own AdrKey and
    ''' AdrInvKey must match it too. When a load location with a different Key is chosen, the row's
    ''' own address test is skipped and only the Cleaned's address must match the load location.
    ''' </summary>
    Private Function Filtering(itm As ContainerTrackingItem) As Boolean
        If itm Is Nothing Then Return False
        If SelectedLocation Is Nothing Then Return False
        If CurLocation Is Nothing Then Return False

        If itm.ParentAdrKey = SelectedLocation.AdrKey AndAlso
            (SelectedLocation.Key <> CurLocation.Key OrElse
                (itm.AdrKey = CurLocation.AdrKey AndAlso (Not itm.AdrInvKey.HasValue OrElse Object.Equals(itm.AdrInvKey, CurLocation.AdrInvKey)))) AndAlso
            (itm.Cleaned Is Nothing OrElse
                    (itm.Cleaned.AdrKey = CurLocation.AdrKey AndAlso
                        (Not itm.Cleaned.AdrInvKey.HasValue OrElse Object.Equals(itm.Cleaned.AdrInvKey, CurLocation.AdrInvKey)))) Then
            Return True
        Else
            Return False
        End If
    End Function

    ''' <summary>
    ''' ListCollectionView throws InvalidOperationException when Filter is set during an add or an
    ''' edit, so any pending transaction is committed first. Clearing the filter and then assigning
    ''' a fresh predicate makes the view run Filtering again against the current selections.
    ''' </summary>
    Private Sub SetFilter()
        If Me._CleanedsView.IsAddingNew Then
            Me._CleanedsView.CommitNew()
        End If
        If Me._CleanedsView.IsEditingItem Then
            Me._CleanedsView.CommitEdit()
        End If
        Me._CleanedsView.Filter = Nothing
        Dim pred As New Predicate(Of Object)(Function(item) Filtering(TryCast(item, ContainerTrackingItem)))
        Me._CleanedsView.Filter = pred
    End Sub

#End Region


    ''' <summary>
    ''' Forces a rebuild even while live updates are off, and restores the previous flag afterwards.
    ''' It returns False when a rebuild is already running or when no tour or date is selected.
    ''' </summary>
    Friend Function LoadCleaneds() As Boolean
        UIServices.SetBusyState()

        Dim tmp = DataLiveUpdateActive

        _DataLiveUpdateActive = True
        Dim ret = LoadCleanedsCore()

        _DataLiveUpdateActive = tmp

        Return ret
    End Function

    Dim loadCleanedsInProgress As Boolean
    ''' <summary>
    ''' Rebuilds the merged list in four steps. It clears the rows and disposes the cached Cleaneds.
    ''' It adds one row per container valid on the date at each tour location. It resolves each
    ''' stored Cleaned for the date to a parent address. Finally, it attaches each Cleaned to a free
    ''' container row or gives it its own row. The Finally block reapplies the filter and clears the
    ''' flag on every exit, including early returns. The function returns True only after a full
    ''' pass.
    ''' </summary>
    Private Function LoadCleanedsCore() As Boolean
        If DataLiveUpdateActive = False Then Return False
        ' Row construction and SetCleaned raise item changes during the rebuild. This flag makes
        ' newItm_PropertyChanged ignore them, and it also stops nested rebuilds, for example from
        ' a Locations change on the tour.
        If loadCleanedsInProgress Then Return False
        loadCleanedsInProgress = True
        Try
            MergedCleaneds.Clear()
            If _CleanedsByDate IsNot Nothing Then
                _CleanedsByDate.Dispose()
            End If
            _CleanedsByDate = Nothing

            ' These returns happen after the list has been cleared, so the view ends up empty.
            If SelectedTour Is Nothing Then Return False
            If SelectedCleanedDate Is Nothing Then Return False

            Dim TourAdrS = SelectedTour.Locations.ToList

            For Each Adr In TourAdrS
                For Each Cont In Adr.ValidContainers(SelectedCleanedDate.GetValueOrDefault)
                    AddContToMergedCleaneds(Cont)
                Next
            Next

            If Not CleanedsByDate Is Nothing Then
                If CleanedsByDate.Count > 0 Then
                    For Each cln In CleanedsByDate
                        Dim tourAdr = SelectedTour.GetToursAdr(cln.AdrKey, cln.TourKey)
                        If Not tourAdr Is Nothing Then
                            Dim adrKey As Guid
                            ' At a collection-type location that has a collection site, the
                            ' Cleaned is matched against rows whose parent is the site's address.
                            ' Otherwise it is matched against rows of the location's own address.
                            If tourAdr.LocationType = LocationTypeEnum.Coll AndAlso (Not tourAdr.CollectionSite Is Nothing) Then
                                adrKey = tourAdr.CollectionSite.AdrKey
                            Else
                                adrKey = tourAdr.AdrKey
                            End If

                            If Not cln.ObjectItem Is Nothing Then
                                ' A missing ContToAdrTourKey becomes Guid.Empty. The first pass of
                                ' FindEmptyCont then matches only rows whose original key is also
                                ' empty, and otherwise falls back to any free row of that type.
                                Dim ent = FindEmptyCont(adrKey, cln.ObjectItem.ObjectTypeKey, cln.ContToAdrTourKey.GetValueOrDefault)
                                If Not ent Is Nothing Then
                                    ent.SetCleaned(cln)
                                Else
                                    AddContToMergedCleaneds(adrKey, cln)
                                End If
                            Else
                                ' A Cleaned without an ObjectItem cannot be matched by container
                                ' type, so it always gets a row of its own.
                                AddContToMergedCleaneds(adrKey, cln)
                            End If
                        End If
                    Next
                End If
            End If

        Finally
            SetFilter()
            loadCleanedsInProgress = False
        End Try

        Return True
    End Function

    ''' <summary>
    ''' One row per container assignment valid on the date. The handler is attached only after the
    ''' row is finished and added, so the setup does not reach newItm_PropertyChanged.
    ''' </summary>
    Private Sub AddContToMergedCleaneds(contToAdrTour As ContToAdrTour)
        Dim nItm = New ContainerTrackingItem(SelectedTour, contToAdrTour)
        nItm.EndEdit()

        MergedCleaneds.Add(nItm)

        AddHandler nItm.PropertyChanged, AddressOf newItm_PropertyChanged

    End Sub

    ''' <summary>
    ''' Used for a Cleaned that found no free container row. parentAdrKey places the row under the
    ''' resolved parent address so that Filtering's ParentAdrKey test can show it.
    ''' </summary>
    Private Sub AddContToMergedCleaneds(parentAdrKey As Guid, cleaned As Cleaned)

        Dim nItm = New ContainerTrackingItem(SelectedTour, parentAdrKey, cleaned)
        nItm.EndEdit()
        MergedCleaneds.Add(nItm)

        AddHandler nItm.PropertyChanged, AddressOf newItm_PropertyChanged

    End Sub

    ''' <summary>
    ''' Only changes to the count or scan id lead to a save. They are ignored during a rebuild and
    ''' during a save already running, because UpdateOrAddNewCore writes to the row itself.
    ''' </summary>
    Private Sub newItm_PropertyChanged(sender As Object, e As PropertyChangedEventArgs)

        Select Case e.PropertyName
            Case NameOf(ContainerTrackingItem.CleanedNbr),
                NameOf(ContainerTrackingItem.CleanedScanId)
                If loadCleanedsInProgress Then Return
                If updateOrAddNewInProgress Then Return
                Dim trckItm = TryCast(sender, ContainerTrackingItem)
                If trckItm Is Nothing Then Return
                UpdateOrAddNewCore(trckItm)
        End Select

    End Sub

    ''' <summary>
    ''' Try to find an unused <see cref="ContToAdrTour"/> entry.
    ''' </summary>
    ''' <remarks>First entries with the same <paramref name="contToAdrTourKey"/>
    ''' will be searched.</remarks>
    Private Function FindEmptyCont(parentAdrKey As Guid, objectTypeKey As Guid, contToAdrTourKey As Guid) As ContainerTrackingItem
        ' Returns Nothing for empty keys or an empty list. Free means HasEntry is False. Example:
        ' if two free rows of the same type sit under one parent and only the second has
        ' OrigContToAdrTourKey K, a Cleaned carrying K takes the second row.
        If parentAdrKey = Guid.Empty Then Return Nothing
        If objectTypeKey = Guid.Empty Then Return Nothing
        If MergedCleaneds.Count = 0 Then Return Nothing

        'First try to find entries with the same contToAdrTour.Key
        Dim entr = MergedCleaneds.FirstOrDefault(
            Function(itm) itm.ParentAdrKey = parentAdrKey AndAlso
                itm.ObjectTypeKey = objectTypeKey AndAlso
                itm.HasEntry = False AndAlso
                itm.OrigContToAdrTourKey = contToAdrTourKey)

        If Not entr Is Nothing Then
            Return entr
        Else
            'Then try to find different contToAdrTour entries
            Return MergedCleaneds.FirstOrDefault(
                Function(itm) itm.ParentAdrKey = parentAdrKey AndAlso
            itm.ObjectTypeKey = objectTypeKey AndAlso
            itm.HasEntry = False)
        End If
    End Function

    ''' <summary>
    ''' Removes the selected assignment. Any assignment that still has Cleaneds is only marked
    ''' IsDeleted, with its ScanId cleared, so its records stay. Assignments without Cleaneds are
    ''' removed. Each child assignment is handled this way and saved. If the selected assignment has
    ''' Cleaneds, it is always marked deleted. Otherwise it is removed only when no children remain.
    ''' The selected row is then dropped, and the location's assignments are saved and refreshed
    ''' before the manager's ToursAdrs refresh.
    ''' </summary>
    Private Sub RemoveSelToAdrTour(selContToAdrTour As ContToAdrTour)
        If selContToAdrTour.Cleaneds.Count > 0 Then
            selContToAdrTour.IsDeleted = True
            selContToAdrTour.ScanId = Nothing
            Dim myContToAdrTours As ContToAdrTours = selContToAdrTour.ContToAdrTours
            For Each ctTour As ContToAdrTour In myContToAdrTours.ToList
                If ctTour.Cleaneds.Count > 0 Then
                    ctTour.IsDeleted = True
                    ctTour.ScanId = Nothing
                Else
                    selContToAdrTour.ContToAdrTours.Remove(ctTour)
                End If
                ctTour.Save()
            Next
        Else
            'remove all subtour entries which has not cleaneds
            'and mark other with deleted.
            If (selContToAdrTour.ContToAdrTours.Count > 0) Then
                For Each adr In selContToAdrTour.ContToAdrTours.ToList
                    If adr.Cleaneds.Count > 0 Then
                        adr.IsDeleted = True
                        adr.ScanId = Nothing
                    Else
                        selContToAdrTour.ContToAdrTours.Remove(adr)
                    End If
                    adr.Save()
                Next
            End If
            'if there still exist sub locations then mark the current selected 
            'to addresstour as deleted.
            If selContToAdrTour.ContToAdrTours.Count > 0 Then
                selContToAdrTour.IsDeleted = True
                selContToAdrTour.ScanId = Nothing
            Else
                SelectedLocation.ContToAdrTours.Remove(selContToAdrTour)
            End If
        End If
        MergedCleaneds.Remove(SelectedContTrackingItm)


        SelectedLocation.ContToAdrTours.Save()
        SelectedLocation.ContToAdrTours.Refresh()

        ContManager.ToursAdrs.Refresh()
    End Sub


    Dim updateOrAddNewInProgress As Boolean
    ''' <summary>
    ''' Public entry for saving a row. It throws on a missing row before touching any state, then
    ''' forces one save even while live updates are off and restores the previous flag afterwards.
    ''' </summary>
    Friend Function UpdateOrAddNew(trackingItem As ContainerTrackingItem) As Cleaned
        If trackingItem Is Nothing Then
            Throw New ArgumentNullException(NameOf(trackingItem))
        End If
        UIServices.SetBusyState()

        Dim tmp = DataLiveUpdateActive

        _DataLiveUpdateActive = True
        Dim ret = UpdateOrAddNewCore(trackingItem)
        _DataLiveUpdateActive = tmp

        Return ret

    End Function

    ''' <summary>
    ''' Returns Nothing without saving when live updates are off, no date is set, no CurLocation
    ''' exists, or a save is already running. The row is stamped with the current location's keys.
    ''' The Cleaned is then updated, created or removed, depending on whether the row has one and
    ''' whether its count or scan id is set. Example: typing 2 into a free row creates and saves a
    ''' Cleaned. Setting it back to 0 with an empty scan id removes that Cleaned and saves the
    ''' removal.
    ''' </summary>
    Private Function UpdateOrAddNewCore(trackingItem As ContainerTrackingItem) As Cleaned
        If DataLiveUpdateActive = False Then Return Nothing
        If trackingItem Is Nothing Then
            Throw New ArgumentNullException(NameOf(trackingItem))
        End If

        If CleanedsByDate Is Nothing Then Return Nothing
        If CurLocation Is Nothing Then Return Nothing

        If updateOrAddNewInProgress Then Return Nothing
        updateOrAddNewInProgress = True
        Try

        ' Date.MinValue marks a row that has no date yet, so it takes the selected date.
        If trackingItem.CleanedDate = Date.MinValue Then
            trackingItem.CleanedDate = SelectedCleanedDate.GetValueOrDefault
        End If
        trackingItem.AdrKey = CurLocation.AdrKey
        trackingItem.AdrInvKey = CurLocation.AdrInvKey

        Dim curCleaned As Cleaned = trackingItem.Cleaned

        If Not curCleaned Is Nothing Then
            If trackingItem.CleanedNbr > 0 OrElse Not String.IsNullOrWhiteSpace(trackingItem.CleanedScanId) Then
                ' The update is skipped when ExistWithSameScanID reports a match for this scan id
                ' and date. The existing Cleaned is still re-attached and saved below.
                If Not ExistWithSameScanID(trackingItem.CleanedScanId, SelectedCleanedDate.GetValueOrDefault) Then
                    UpdateCleaned(curCleaned, trackingItem)
                End If
            Else

                ' Clearing both the count and the scan id removes the record from the date's
                ' collection. Save below then persists the removal, and SetCleaned(Nothing) frees
                ' the row.
                If Not curCleaned Is Nothing Then
                    CleanedsByDate.Remove(curCleaned)
                End If

                curCleaned = Nothing
            End If
        ElseIf trackingItem.CleanedNbr > 0 OrElse Not String.IsNullOrWhiteSpace(trackingItem.CleanedScanId) Then
            If Not ExistWithSameScanID(trackingItem.CleanedScanId, SelectedCleanedDate.GetValueOrDefault) Then
                curCleaned = CreateCleaned(trackingItem)
            End If
        End If

        trackingItem.SetCleaned(curCleaned)

        ' A Cleaned with validation errors is not saved. The row is revalidated so the errors
        ' show, and the Finally block also clears the flag.
        If Not curCleaned Is Nothing AndAlso curCleaned.HasErrors = True Then
            trackingItem.CallValidating()
            updateOrAddNewInProgress = False
            Return curCleaned
        End If

        ' The whole date collection is saved, followed by the tour. UpdateCleanedFields then
        ' refreshes the row from the stored Cleaned.
        CleanedsByDate.Save()

        trackingItem.UpdateCleanedFields()

        If Not SelectedTour Is Nothing Then
            SelectedTour.Save()
        End If

        Return curCleaned
        Finally
            updateOrAddNewInProgress = False
        End Try

    End Function

    ''' <summary>
    ''' The Cleaned is created through AddNew on the date's collection so that its Save persists it.
    ''' A count of 0 or less is raised to 1, so an entry with only a scan id counts as one cleaning.
    ''' The resulting CleanedNbr change on the row is ignored, because the save flag is already set.
    ''' </summary>
    Private Function CreateCleaned(trackingItem As ContainerTrackingItem) As Cleaned
        If trackingItem Is Nothing Then
            Throw New ArgumentNullException(NameOf(trackingItem))
        End If

        If CleanedsByDate Is Nothing Then Return Nothing
        Dim cln As Cleaned = CleanedsByDate.AddNew
        cln.Creator = ContManager.CurrentUser

        If trackingItem.CleanedNbr <= 0 Then
            trackingItem.CleanedNbr = 1
        End If

        UpdateCleaned(cln, trackingItem)

        Return cln
    End Function


    ''' <summary>
    ''' Copies the row into the Cleaned after BeginEdit: keys, date, scan id and count. The type key
    ''' is overwritten only when the row has an ObjectItem. Prices and text codes come from the
    ''' row's original assignment, and distance pricing and the cleaning-only flag come from that
    ''' assignment's location. Being Shared, it reads no view-model state.
    ''' </summary>
    Private Shared Sub UpdateCleaned(curCleaned As Cleaned, trackingItem As ContainerTrackingItem)
        If curCleaned Is Nothing Then
            Throw New ArgumentNullException(NameOf(curCleaned))
        End If
        If trackingItem Is Nothing Then
            Throw New ArgumentNullException(NameOf(trackingItem))
        End If

        curCleaned.BeginEdit()

        curCleaned.AdrKey = trackingItem.AdrKey
        curCleaned.AdrInvKey = trackingItem.AdrInvKey

        If Not trackingItem.ObjectItem Is Nothing Then
            curCleaned.ContTypeKey = trackingItem.ObjectItem.Key
        End If
        curCleaned.TourKey = trackingItem.Tour.Key
        curCleaned.ContToAdrTourKey = trackingItem.OrigContToAdrTourKey
        curCleaned.CleanDate = trackingItem.CleanedDate
        curCleaned.CleanID = trackingItem.CleanedScanId
        curCleaned.NbrCleaned = trackingItem.CleanedNbr

        curCleaned.Price1 = trackingItem.OrigContToAdrTour.Price1
        curCleaned.TextCode1Key = trackingItem.OrigContToAdrTour.TextCode1Key
        curCleaned.Price2 = trackingItem.OrigContToAdrTour.Price2
        curCleaned.TextCode2Key = trackingItem.OrigContToAdrTour.TextCode2Key
        curCleaned.DistancePricing = trackingItem.OrigContToAdrTour.TourAdr.DistancePricing
        curCleaned.DistancePrice = trackingItem.OrigContToAdrTour.TourAdr.DistancePrice
        curCleaned.CleanedOnly = trackingItem.OrigContToAdrTour.TourAdr.CleaningOnly
    End Sub

    ''' <summary>
    ''' Does nothing for rows without a Cleaned or while a save is running. The record is deleted
    ''' and saved only when DeleteWithMsg returns True. The list is rebuilt either way, and the flag
    ''' is held during the rebuild so row changes trigger no save.
    ''' </summary>
    Friend Sub CleanedRemove(trackingItem As ContainerTrackingItem)
        If trackingItem Is Nothing Then
            Throw New ArgumentNullException(NameOf(trackingItem))
        End If
        If trackingItem.Cleaned Is Nothing Then Return
        If updateOrAddNewInProgress Then Return
        updateOrAddNewInProgress = True
        If DeleteWithMsg(trackingItem.Cleaned, "Tour Management") Then
            CleanedsByDate.Remove(trackingItem.Cleaned)
            trackingItem.SetCleaned(Nothing)
            CleanedsByDate.Save()
            If Not SelectedTour Is Nothing Then
                SelectedTour.Save()
            End If
        End If
        LoadCleaneds()
        updateOrAddNewInProgress = False
    End Sub

    ''' <summary>
    ''' Replaces FilteredCleanedData with a new Cleaneds, wrapped in Changing and Changed
    ''' notifications for it and for InfoText. showAll selects every record. Otherwise the
    ''' configured number of days applies. Example: with 30, records whose CleanDate is on or after
    ''' midnight 30 days before today are selected, and the date is written with the invariant
    ''' culture. With 0 or less, no Select runs and InfoText is left as it was.
    ''' </summary>
    Private Sub Init(showAll As Boolean)
        OnPropertyChanging(NameOf(FilteredCleanedData))
        OnPropertyChanging(NameOf(InfoText))

        UIServices.SetBusyState()

        _FilteredCleanedData = New Cleaneds(ContManager, True)

        If showAll = True Then
            _FilteredCleanedData.Select()
            _InfoText = String.Format("Alle Reinigungsdaten werden angezeigt")
        Else
            Dim daysToShow = AppSettingsHelper.GetNumberOfLastDaysCleaningData(appSettingsMngr)
            If 0 < daysToShow Then
                _InfoText = String.Format("Es werden nur Bereinigungsdaten der letzten {0} Tage angezeigt", daysToShow)
                _FilteredCleanedData.Select("[CleanDate] >= '" & DateAdd(DateInterval.Day, -(daysToShow), DateTime.Today).ToString(Globalization.DateTimeFormatInfo.InvariantInfo) & "'")
            End If
        End If
        OnPropertyChanged(NameOf(InfoText))
        OnPropertyChanged(NameOf(FilteredCleanedData))
    End Sub

    ''' <summary>
    ''' Set while ActivateTours or DeactivateTours runs, so a TourActive change raised during that
    ''' run is ignored instead of prompting again.
    ''' </summary>
    Dim _tourActiveChangingInProgress As Boolean

    ''' <summary>
    ''' Reacts to changes on the cached tour. A TourActive toggle asks the user to apply it to all
    ''' locations. A Locations change rebuilds the merged list. Turning SortByPlace on asks for
    ''' confirmation: on Yes, locations are renumbered by place and saved, and on No, the flag is
    ''' reset. Turning it off is saved directly.
    ''' </summary>
    Private Sub _selectedTour_PropertyChanged(sender As Object, e As PropertyChangedEventArgs) Handles _selectedTour.PropertyChanged
        Select Case e.PropertyName
            Case NameOf(_selectedTour.TourActive)
                If _tourActiveChangingInProgress Then
                    Exit Sub
                Else
                    _tourActiveChangingInProgress = True
                End If

                If SelectedTour.TourActive = False Then
                    DeactivateTours()
                Else
                    ActivateTours()
                End If

                _tourActiveChangingInProgress = False
            Case NameOf(_selectedTour.Locations)
                LoadCleanedsCore()
            Case NameOf(_selectedTour.SortByPlace)
                If SelectedTour.SortByPlace Then
                    Dim ret = MessageBox.Show(String.Format(ContainersCleaningStrings.MsgQstnSortLocationsByPlace, SelectedTour),
                                              ContainersCleaningStrings.MsgTitleTourManagement,
                                              MessageBoxButton.YesNo,
                                              MessageBoxImage.Exclamation)
                    If ret = MessageBoxResult.Yes Then
                        SelectedTour.SetSortNrByPlace()
                        ' The shared NoUpdateReferenceData flag is set only around this save and
                        ' is reset right after it.
                        DataRowObject.NoUpdateReferenceData = True
                        SelectedTour.Save()
                        DataRowObject.NoUpdateReferenceData = False
                    Else
                        SelectedTour.SortByPlace = False
                    End If
                Else
                    SelectedTour.Save()
                End If
        End Select
    End Sub

#Region "Locations"

    ''' <summary>
    ''' On OK, every location in AllLocations becomes inactive. The locations are saved, then the
    ''' tour, and the tour list is updated. Cancel calls the tour's Cancel, which handles the
    ''' pending deactivation.
    ''' </summary>
    Private Sub DeactivateTours()
        If SelectedTour Is Nothing Then Return
        Dim Result = MessageBox.Show(ContainersCleaningStrings.MsgTextTourWillBeDeactivatedForAllCustomers,
                                     ContainersCleaningStrings.MsgTitleTourManagement,
                                     MessageBoxButton.OKCancel,
                                     MessageBoxImage.Exclamation)
        If Result = MessageBoxResult.OK Then
            UIServices.SetBusyState()
            For Each adr In SelectedTour.AllLocations
                adr.IsActive = False
            Next
            SelectedTour.AllLocations.Save()

            SelectedTour.Save()
            UpdateTourList(SelectedTour)
        Else
            SelectedTour.Cancel()
        End If

    End Sub

    ''' <summary>
    ''' On OK, a location is reactivated only when ExistsActive returns False for this tour key, its
    ''' address key and its own key. Saving and Cancel follow the same pattern as DeactivateTours.
    ''' </summary>
    Private Sub ActivateTours()
        If SelectedTour Is Nothing Then Return
        Dim Result = MessageBox.Show(ContainersCleaningStrings.MsgTextActivateForAllCostomers,
                                     ContainersCleaningStrings.MsgTitleTourManagement,
                                     MessageBoxButton.OKCancel,
                                     MessageBoxImage.Information)
        If Result = MessageBoxResult.OK Then
            UIServices.SetBusyState()
            For Each adr In SelectedTour.AllLocations
                If SelectedTour.AllLocations.ExistsActive(SelectedTourKey, adr.AdrKey, adr.Key) = False Then
                    adr.IsActive = True
                End If
            Next
            SelectedTour.AllLocations.Save()
            SelectedTour.Save()
            UpdateTourList(SelectedTour)
        Else
            SelectedTour.Cancel()
        End If

    End Sub

    ''' <summary>
    ''' Saves pending changes to the manager's ToursAdrs, then requeries them so they reload.
    ''' </summary>
    Private Sub RefreshTourAdrs()
        ContManager.ToursAdrs.Save()
        ContManager.ToursAdrs.Requery()
    End Sub

#End Region

#Region "Commands"
    Private _CurrentDate As ICommand
    Public ReadOnly Property CurrentDateCommand As ICommand
        Get
            ' Created once on first read and always executable. Setting today's date flows through
            ' OnPropertyChanged and rebuilds the list.
            If _CurrentDate Is Nothing Then
                _CurrentDate = New UMRelayCommand(Me.GetType.Name,
                                                 AddressOf CurrentDate, Function() True,
                                                 NameOf(CurrentDateCommand))
            End If
            Return _CurrentDate
        End Get
    End Property

    Private Sub CurrentDate()
        SelectedCleanedDate = Date.Today
    End Sub

    Private _AddCleanedContainer As ICommand
    <System.ComponentModel.DisplayName("Container hinzufügen")>
    Public ReadOnly Property AddCleanedContainerCmd As ICommand
        Get
            If _AddCleanedContainer Is Nothing Then
                ' The parameter is the owner window. TryCast yields Nothing for any other value,
                ' leaving the dialog without an owner. The command is enabled only when a location
                ' and a date are selected.
                _AddCleanedContainer = New UMRelayCommand(Of Object)(Me.GetType().Name, Sub(win) AddCleanedContainer(TryCast(win, Window)),
                                                              Function(win)
                                                                  If SelectedLocation Is Nothing Then Return False
                                                                  If SelectedCleanedDate.HasValue = False Then Return False
                                                                  Return True
                                                              End Function,
                                                              NameOf(AddCleanedContainerCmd))
            End If

            Return _AddCleanedContainer
        End Get
    End Property

    Dim AddCleanedWin As AddCleanedContainerWindow
    ''' <summary>
    ''' Prepares a new Cleaned in the date's collection, prefilled from SelectedLocation (not the
    ''' load location) with a count of 1 and the current user as creator. It then opens a modal
    ''' dialog bound to this view model, which saves through SaveCleanedContainerCmd. The wait
    ''' cursor is cleared before ShowDialog, because that call blocks until the dialog closes.
    ''' </summary>
    Private Sub AddCleanedContainer(Ownerwin As Window)
        Mouse.OverrideCursor = Cursors.Wait

        NewCleanedContainer = CleanedsByDate.AddNew

        NewCleanedContainer.AdrKey = SelectedLocation.AdrKey
        NewCleanedContainer.TourKey = SelectedLocation.TourKey.GetValueOrDefault

        NewCleanedContainer.NbrCleaned = 1
        NewCleanedContainer.Creator = ContManager.CurrentUser

        NewCleanedContainer.AdrInvKey = SelectedLocation.AdrInvKey

        AddCleanedWin = New AddCleanedContainerWindow
        AddCleanedWin.DataContext = Me
        AddCleanedWin.Owner = Ownerwin
        AddCleanedWin.WindowStartupLocation = WindowStartupLocation.CenterOwner
        Mouse.OverrideCursor = Nothing
        AddCleanedWin.ShowDialog()
    End Sub

    Private _SaveCleanedContainer As ICommand
    <System.ComponentModel.DisplayName("Container hinzufügen")>
    Public ReadOnly Property SaveCleanedContainerCmd As ICommand
        Get
            If _SaveCleanedContainer Is Nothing Then
                _SaveCleanedContainer = New UMRelayCommand(Of Object)(Me.GetType().Name, Sub() SaveCleanedContainer(),
                                                              Function()
                                                                  ' Saving is enabled only with a positive count and a
                                                                  ' container type chosen.
                                                                  If NewCleanedContainer.NbrCleaned <= 0 Then Return False
                                                                  If NewCleanedContainer.NbrCleaned.ToString = String.Empty Then Return False
                                                                  If NewCleanedContainer.ContTypeKey = Guid.Empty Then Return False
                                                                  Return True
                                                              End Function,
                                                              NameOf(SaveCleanedContainerCmd))
            End If

            Return _SaveCleanedContainer
        End Get
    End Property

    ''' <summary>
    ''' Commits pending location edits and stamps the Cleaned with the date part of the selected
    ''' date. On a successful save, it requeries the date's records, rebuilds the list through
    ''' LoadCleaneds (so this works even with live updates off) and closes the dialog. A failed save
    ''' leaves the dialog open.
    ''' </summary>
    Private Sub SaveCleanedContainer()

        SelectedLocation.EndEdit()

        NewCleanedContainer.CleanDate = SelectedCleanedDate.GetValueOrDefault.Date
        If NewCleanedContainer.Save Then
            CleanedsByDate.Requery()
            LoadCleaneds()
            AddCleanedWin.Close()
        End If


    End Sub

    Private _Close As ICommand
    Public ReadOnly Property CloseCommand As ICommand
        Get
            If _Close Is Nothing Then
                ' CType turns Nothing into Nothing, which Close ignores. Any other parameter that
                ' is not a Window throws InvalidCastException.
                _Close = New UMRelayCommand(Of Object)(Me.GetType().Name, Sub(win) Close(CType(win, Window)),
                                                      Function() True,
                                                      NameOf(CloseCommand))
            End If

            Return _Close
        End Get
    End Property

    Private Sub Close(win As Window)
        If win Is Nothing Then Exit Sub
        win.Close()
    End Sub


    Private _ShowAll As ICommand
    Public ReadOnly Property ShowAllCommand As ICommand
        Get
            If _ShowAll Is Nothing Then
                ' Reloads FilteredCleanedData through Init(True), which removes the recent-days
                ' limit.
                _ShowAll = New UMRelayCommand(Me.GetType.Name,
                                                 AddressOf ShowAll, Function() True,
                                                 NameOf(ShowAllCommand))
            End If
            Return _ShowAll
        End Get
    End Property

    Private Sub ShowAll()
        Init(True)
    End Sub
#End Region

End Class
