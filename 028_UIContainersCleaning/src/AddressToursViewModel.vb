' Manages which tours are assigned to one address and which containers are linked to each of those
' tour assignments. The application's managers are registered under string keys and read back
' through typed properties. The ToursAdrs collection is built lazily for the current address and
' discarded whenever the address changes. Most reactions run through the OnPropertyChanged
' override: changes to the address, the selection, the filters, the selected container or the
' combo index trigger filtering, a rebuild of the mirror-target list, or mirroring of the selected
' container onto another tour. Handlers on the selected tour assignment and container keep
' mirrored copies in step and enforce activation rules, while Save, Delete and CreateNew also
' resync the tour's location list and any open tour management window.
Imports Api.ContainersCleaning
Imports Ixtelix.UserManagement.Api
Imports Ixtelix.Windows.Tools
Imports Ixtelix.Windows.Controls
Imports Ixtelix.Windows.Controls.Core
Imports System.Windows
Imports System.Windows.Controls
Imports System.Windows.Input
Imports System.Windows.Threading
Imports Ixtelix.Data.Windows.Tools

Public Class AddressToursViewModel : Inherits Ixtelix.Data.BaseManager(Of Gallanix.Dal.GallanixDataSet)
	Implements IMainViewModel

	''' <summary>
	''' Display text of the placeholder entry kept at index 0 of ToursComboBox. CreateMirror
	''' compares ToStringTour against it, so choosing the placeholder never creates a mirror.
	''' </summary>
	Private Const PLUS_TOUR As String = "Tour wählen"
	Private ReadOnly _app As Api.Application
	Private _curAddress As Api.Address.Address
	''' <summary>
	''' Declared WithEvents so the handlers below follow whichever tour assignment is currently
	''' selected. Assigning a new value moves the subscription to that object.
	''' </summary>
	Private WithEvents _selectedToursAdr As ToursAdr
	Private _showInactiveTours As Boolean
	Private _showInactiveContainers As Boolean
	''' <summary>
	''' Declared WithEvents for the same reason: edits to the currently selected container reach
	''' _selectedContainer_PropertyChanged.
	''' </summary>
	Private WithEvents _selectedContainer As ContToAdrTour
	Private _IsEnabledToursComboBox As Boolean
	Private _selIndexToursComboBox As Integer
	Private _IsIscTourFocused As Boolean

	''' <summary>
	''' We use this flag if we add  or delete items to the ToursComboBox collection.
	''' We set this to true and call "ReloadAddComboBox" to add items and after that
	''' we set it back to false.
	''' We must do this because adding and deleting items directly changes the selected index
	''' where we are using this as a reaction to this changes and we must not because then we are
	''' stuck in a loop
	''' </summary>
	''' <remarks></remarks>
	Private toursReloadInProgress As Boolean

	''' <summary>
	''' Filled only by ReloadAddComboBox. Index 0 holds the placeholder and the remaining entries
	''' are other assignments of this address that the selected container can still be mirrored to.
	''' </summary>
	Dim _ToursComboBox As New ObjectModel.ObservableCollection(Of ToursAdr)


	Public Sub New(app As Api.Application)
		MyBase.New(Gallanix.Dal.GallanixDataSet.GetInstance)

		If app Is Nothing Then Throw New ArgumentNullException("app")
		_app = app

		' The keys used here must match the ones the manager properties below pass to GetManager.
		SetManager("BaseDataManager", _app.BaseDataManager)
		SetManager("AddressManager", _app.AddressManager)
		SetManager("ContainersCleaningManager", _app.ContainersCleaningManager)

		' No address has been set yet, so ToursAdrs yields Nothing unless the base already holds a
		' collection under that key. In the usual case nothing is selected here.
		If ToursAdrs IsNot Nothing Then
			SelectedToursAdr = ToursAdrs.FirstOrDefault
		End If
	End Sub


	Public ReadOnly Property BaseDataManager As Api.Base.BaseDataManager
		Get
			Return GetManager(Of Api.Base.BaseDataManager)("BaseDataManager")
		End Get
	End Property


	Public ReadOnly Property AddressManager As Api.Address.AddressManager
		Get
			Return GetManager(Of Api.Address.AddressManager)("AddressManager")
		End Get
	End Property


	Public ReadOnly Property ContainersCleaningManager As Api.ContainersCleaning.ContainersCleaningManager
		Get
			Return GetManager(Of Api.ContainersCleaning.ContainersCleaningManager)("ContainersCleaningManager")
		End Get
	End Property


	Public Property CurrentAddress() As Api.Address.Address
		Get
			Return _curAddress
		End Get
		Set(ByVal value As Api.Address.Address)
			If Not Object.Equals(_curAddress, value) Then
				_curAddress = value 'set this first, needs to be before next line
				' The override drops the cached ToursAdrs here, so the next read builds it from
				' the new address key.
				OnPropertyChanged("CurrentAddress")
			End If
		End Set
	End Property

	''' <summary>
	''' Cached under "ToursAdrs" once built. It returns Nothing while CurrentAddress is Nothing and
	''' is rebuilt on first read after the address changes.
	''' </summary>
	Public ReadOnly Property ToursAdrs As ToursAdrs
		Get
			If GetCollection("ToursAdrs") Is Nothing Then
				If CurrentAddress Is Nothing Then Return Nothing
				SetCollection("ToursAdrs", New ToursAdrs(ContainersCleaningManager, CurrentAddress.Key))
			End If
			Return GetCollection("ToursAdrs")
		End Get
	End Property

	Public Property SelectedToursAdr() As ToursAdr
		Get
			Return _selectedToursAdr
		End Get
		Set(ByVal value As ToursAdr)
			If Not Object.Equals(_selectedToursAdr, value) Then
				_selectedToursAdr = value
				OnPropertyChanged("SelectedToursAdr")
			End If
		End Set
	End Property

	Public Property ShowInactiveTours() As Boolean
		Get
			Return _showInactiveTours
		End Get
		Set(ByVal value As Boolean)
			If Not Me.Equals(_showInactiveTours = value) Then
				_showInactiveTours = value
				OnPropertyChanged("ShowInactiveTours")
			End If
		End Set
	End Property

	Public Property ShowInactiveContainers() As Boolean
		Get
			Return _showInactiveContainers
		End Get
		Set(ByVal value As Boolean)
			If Not Me.Equals(_showInactiveContainers = value) Then
				_showInactiveContainers = value
				OnPropertyChanged("ShowInactiveContainers")
			End If
		End Set
	End Property

	Public Property SelectedContainer() As ContToAdrTour
		Get
			Return _selectedContainer
		End Get
		Set(ByVal value As ContToAdrTour)
			If Not Object.Equals(_selectedContainer, value) Then
				_selectedContainer = value
				OnPropertyChanged("SelectedContainer")
			End If
		End Set
	End Property

	''' <summary>
	''' Always the same collection instance, so bindings stay attached. Only its contents are
	''' cleared and refilled.
	''' </summary>
	Public ReadOnly Property ToursComboBox() As ObjectModel.ObservableCollection(Of ToursAdr)
		Get
			Return _ToursComboBox
		End Get
	End Property

	Public Property IsEnabledToursComboBox() As Boolean
		Get
			Return _IsEnabledToursComboBox
		End Get
		Set(ByVal value As Boolean)
			If Not Me.Equals(_IsEnabledToursComboBox = value) Then
				_IsEnabledToursComboBox = value
				OnPropertyChanged("IsEnabledToursComboBox")
			End If
		End Set
	End Property
	''' <summary>
	''' -1 means the list is empty and 0 is the placeholder. Only a value of 1 or more set while no
	''' reload is running leads to CreateMirror.
	''' </summary>
	Public Property SelIndexToursComboBox() As Integer
		Get
			Return _selIndexToursComboBox
		End Get
		Set(ByVal value As Integer)
			If _selIndexToursComboBox <> value Then
				_selIndexToursComboBox = value
				OnPropertyChanged("SelIndexToursComboBox")
			End If
		End Set
	End Property


	''' <summary>
	''' Only CreateNew sets this, to True, after adding a row. Nothing in this class sets it back to
	''' False.
	''' </summary>
	Public Property IsIscTourFocused() As Boolean
		Get
			Return _IsIscTourFocused
		End Get
		Set(ByVal value As Boolean)
			If _IsIscTourFocused <> value Then
				_IsIscTourFocused = value
				OnPropertyChanged("IsIscTourFocused")
			End If

		End Set
	End Property


	''' <summary>
	''' Central dispatcher for reactions to property changes. Each case runs before the base raises
	''' the event, so listeners see the filters and combo list already updated. Nested
	''' OnPropertyChanged calls raise their own events first.
	''' </summary>
	Protected Overrides Sub OnPropertyChanged(propertyName As String)
		Select Case propertyName
			Case "CurrentAddress"
				RemoveCollection("ToursAdrs", True)
				Me.ShowInactiveTours = False
				' The mirror-target list depends on the address's assignments, so it is rebuilt
				' for the new address.
				ReloadAddComboBox()
			Case "ToursAdrs"
				' ItemsSource returns the same collection, so its notification is raised along
				' with this one.
				OnPropertyChanged("ItemsSource")
			Case "SelectedToursAdr"
				OnPropertyChanged("CurrentToursAdr")
				OnPropertyChanged("ShowInactiveContainers")
			Case "ShowInactiveTours"
				If ToursAdrs Is Nothing Then
					Exit Select
				Else
					' Pending edits are put to the user (save or discard) before the filter is
					' swapped. An empty filter shows all assignments; "IsActive = 1" shows only
					' active ones.
					If ToursAdrs.HasChanges Then
						SaveDataMessage()
					End If

					If ShowInactiveTours Then
						ToursAdrs.Filter = ""
					Else
						ToursAdrs.Filter = "IsActive = 1"
					End If
				End If
			Case "ShowInactiveContainers"
				If SelectedToursAdr Is Nothing Then
					Exit Select
				End If

				' With inactive containers hidden, the filter built by CreateValidToFilter for
				' today is applied. ResetContToAdrTours then makes the child list reflect
				' whichever filter was set.
				If Not ShowInactiveContainers Then
					SelectedToursAdr.ContToAdrTours.Filter = CreateFilterFunctions.CreateValidToFilter(Date.Today)
				Else
					SelectedToursAdr.ContToAdrTours.Filter = ""
				End If
				SelectedToursAdr.ResetContToAdrTours()
			Case "SelIndexToursComboBox"
				' Guards against re-entry: ReloadAddComboBox resets the index to 0 or -1 while the
				' flag is set. Index 0 is the placeholder, so nothing happens for it. Example: the
				' user picks entry 2, CreateMirror copies the container to that assignment, and
				' the reload returns the index to 0.
				If toursReloadInProgress Then Exit Select
				If SelIndexToursComboBox < 1 Then Exit Select

				CreateMirror()
				ReloadAddComboBox()
			Case "SelectedContainer"
				' The list depends on the selected container: mirrors get no targets, and
				' assignments that already hold its mirror are left out.
				ReloadAddComboBox()
		End Select

		MyBase.OnPropertyChanged(propertyName)
	End Sub

	Private Sub _SelectedToursAdr_PropertyChanged(sender As Object, e As System.ComponentModel.PropertyChangedEventArgs) Handles _selectedToursAdr.PropertyChanged
		If SelectedToursAdr Is Nothing Then Exit Sub
		Select Case e.PropertyName
			Case "IsActive"
				' Only IsActive changes are checked. CheckActiveTourExistence may set IsActive
				' back to False, which re-enters here and then exits at its own IsActive test.
				CheckActiveTourExistence()
		End Select
	End Sub

	Private Sub _selectedToursAdr_RelCollectionChanged(sender As Object, e As Ixtelix.Data.RelCollectionChangedEventArgs) Handles _selectedToursAdr.RelCollectionChanged
		If e.PropertyName = "ContToAdrTours" Then
			' When containers are removed from the selected assignment, their mirrored copies in
			' the other assignments are removed through RemoveItemsWithMirror.
			If e.NotifyCollectionChangedEventArgs.Action = Collections.Specialized.NotifyCollectionChangedAction.Remove Then
				For Each item In e.NotifyCollectionChangedEventArgs.OldItems
					ToursAdrs.RemoveItemsWithMirror(DirectCast(item, ContToAdrTour))
				Next
			End If
		End If
	End Sub

	Private Sub _selectedContainer_PropertyChanged(sender As Object, e As System.ComponentModel.PropertyChangedEventArgs) Handles _selectedContainer.PropertyChanged
		If ToursAdrs Is Nothing Then Exit Sub
		' Every change to the selected container is first copied to its mirrors before the checks
		' below run.
		ToursAdrs.UpdateItemsWithMirror(TryCast(sender, ContToAdrTour))
		Select Case e.PropertyName
			Case "ValidTo"
				' Warns when the end date is tomorrow or earlier while a ScanId is still set.
				' Example: ValidTo equal to tomorrow passes the check and shows the warning; a
				' later day does not.
				If SelectedContainer.ValidTo <= Date.Today.AddDays(1) Then
					If Not String.IsNullOrEmpty(SelectedContainer.ScanId) Then
						MessageBox.Show("Achtung! Dieser Behälter befindet sich zurzeit noch am Stellplatz!",
										ContainersCleaningStrings.MsgTitleTourManagement, MessageBoxButton.OK, MessageBoxImage.Exclamation)
					End If
				End If
			Case "Amount", "ScanId"
				' A ScanId is only allowed with Amount 1, so the field that just changed is rolled
				' back. Either Amount is set to 1 or ScanId is cleared. The rollback re-enters
				' this handler, but then the condition no longer holds, so the loop ends.
				If SelectedContainer.Amount IsNot Nothing AndAlso SelectedContainer.Amount <> 1 Then
					If Not String.IsNullOrWhiteSpace(SelectedContainer.ScanId) Then
						MessageBox.Show(ContainersCleaningStrings.MsgScanIdCanOnlyBeChangedfQuantityEqualsOne,
										ContainersCleaningStrings.TitleRegisteringScanIdWithIncorrectAmount, MessageBoxButton.OK, MessageBoxImage.Error)

						If e.PropertyName = "Amount" Then
							SelectedContainer.Amount = 1
						Else
							SelectedContainer.ScanId = ""
						End If
					End If
				End If
		End Select
	End Sub


	Friend Sub RefreshAdrsTours()
		If SelectedToursAdr Is Nothing Then Exit Sub
		If SelectedToursAdr.Tour Is Nothing Then Exit Sub
		' Does nothing when no assignment or no tour is selected.
		SelectedToursAdr.Tour.ResetAdrsTours()
	End Sub

	Private Sub SaveDataMessage()
		' Yes saves through Save and No discards through Cancel; both act only on the selected
		' assignment.
		Select Case MessageBox.Show(UI.Common.GlobalStrings.MsgQuestionSaveChanges,
							 UI.Common.GlobalStrings.MsgTitleSaveChanges, MessageBoxButton.YesNo, MessageBoxImage.Question)

			Case MessageBoxResult.Yes
				Me.Save()
			Case MessageBoxResult.No
				Me.Cancel()
		End Select
	End Sub

	''' <summary>
	''' Reverts IsActive to False in two cases: when the tour itself is no longer active, or when
	''' ExistsActive reports another active assignment for the same tour and address. The
	''' assignment's own key is passed along with the tour and address keys. A missing TourKey is
	''' passed as the Guid default.
	''' </summary>
	Private Sub CheckActiveTourExistence()
		If SelectedToursAdr Is Nothing Then Exit Sub
		If SelectedToursAdr.Tour Is Nothing Then Exit Sub
		If SelectedToursAdr.IsActive = False Then Exit Sub

		If Not SelectedToursAdr.Tour.TourActive Then
			'nicht mehr vergebene Tour im Dialog aktiviert, meldung daruaf und zurücksetzen...
			MessageBox.Show(String.Format(ContainersCleaningStrings.MsgTextTourDeactivatedActivateInManager,
											 SelectedToursAdr.Tour.ToString),
							"Adressen Touren",
							MessageBoxButton.OK, MessageBoxImage.Exclamation)
			SelectedToursAdr.IsActive = False
			Exit Sub
		End If

		If ToursAdrs.ExistsActive(SelectedToursAdr.TourKey.GetValueOrDefault, SelectedToursAdr.AdrKey, SelectedToursAdr.Key) Then
			MessageBox.Show(String.Format(ContainersCleaningStrings.MsgTextSameTourAlreadyActiveAtThisAddress,
											 SelectedToursAdr.Tour, SelectedToursAdr.Adr),
							"Adressen Touren", MessageBoxButton.OK, MessageBoxImage.Exclamation)
			SelectedToursAdr.IsActive = False
			Exit Sub
		End If
	End Sub

	''' <summary>
	''' Runs only when the combo offers a real target, a container is selected and an entry above
	''' the placeholder is chosen. Pending changes must be saved through TrySave first; otherwise
	''' mirroring is abandoned.
	''' </summary>
	Private Sub CreateMirror()
		'kopie bzw Müpiegeln des aktuell selektierten Container(Containers/Routen-Link)
		If Not IsEnabledToursComboBox Then Exit Sub
		If SelectedContainer Is Nothing Then Exit Sub
		If SelIndexToursComboBox < 1 Then Exit Sub

		If Not DataUIHelper.TrySave(ToursAdrs, UI.Common.GlobalStrings.MsgTitleSaveChanges, True, True, False) Then Exit Sub

		Dim _newToursAdr = ToursComboBox.Item(SelIndexToursComboBox)
		If _newToursAdr Is Nothing Then Exit Sub
		' Compared by display text, so any entry whose ToStringTour equals the placeholder text is
		' skipped.
		If _newToursAdr.ToStringTour.Equals(PLUS_TOUR) Then Exit Sub

		SelectedContainer.CreateMirror(_newToursAdr)
		MessageBox.Show(String.Format(ContainersCleaningStrings.MsgTextContainerWasMirroredForTour, SelectedContainer,
											 _newToursAdr.TourInfo),
							   ContainersCleaningStrings.MsgTitleContainersMirrored, MessageBoxButton.OK, MessageBoxImage.Information)
	End Sub

	Private Sub ReloadAddComboBox()
		' The flag makes nested calls return at once; the Finally block is what resets it.
		If toursReloadInProgress Then Exit Sub

		toursReloadInProgress = True
		Try
			' Cleared first, so every early exit below leaves an empty list. The placeholder is
			' added only for a non-mirror container whose assignment has containers.
			ToursComboBox.Clear()
			If SelectedContainer Is Nothing Then Exit Sub
			If SelectedContainer.IsMirror Then Exit Sub
			If SelectedToursAdr Is Nothing Then Exit Sub
			If SelectedToursAdr.ContToAdrTours.Count = 0 Then Exit Sub
			ToursComboBox.Add(New ToursAdr() With {.ToStringTour = PLUS_TOUR})

			If ToursAdrs Is Nothing Then Exit Sub
			If ToursAdrs.Count = 0 Then Exit Sub

			' Targets are the address's other assignments. One is added when it has no containers,
			' or when none of its containers is a mirror of the selected container. Example:
			' assignments A (selected), B and C, where C already mirrors the container, give the
			' list placeholder, B.
			Dim baseTours = (From item In ToursAdrs
							Where item.Key <> SelectedToursAdr.Key
						).ToList

			For Each toursAdr In baseTours
				If toursAdr.ContToAdrTours.Count = 0 Then
					ToursComboBox.Add(toursAdr)
				ElseIf (From itm2 In toursAdr.ContToAdrTours
						Where (itm2.IsMirror AndAlso (SelectedContainer IsNot Nothing) AndAlso itm2.MirrorKey.Equals(SelectedContainer.Key))
						).Count = 0 Then
					ToursComboBox.Add(toursAdr)
				End If
			Next
		Finally
			' Runs on every exit. The combo is enabled only when it holds more than the
			' placeholder. The index is reset while the flag is still set, so the
			' SelIndexToursComboBox case ignores that reset.
			OnPropertyChanged("ToursComboBox")
			IsEnabledToursComboBox = ToursComboBox.Count > 1
			SelIndexToursComboBox = If(ToursComboBox.Count = 0, -1, 0)
			toursReloadInProgress = False
		End Try
	End Sub

	''' <summary>
	''' Rows that have cleaning records in Cleaneds are soft-deleted: IsDeleted is set and ScanId
	''' cleared, because they are not removed. Rows without records are removed from their list. The
	''' linked rows in ContToAdrTours get the same treatment and are saved one by one; the lists are
	''' copied with ToList because Remove changes them during the loop.
	''' </summary>
	Private Sub RemoveSelToAdrTour(selContToAdrTour As ContToAdrTour)
		If selContToAdrTour.Cleaneds.Count > 0 Then
			selContToAdrTour.IsDeleted = True
			selContToAdrTour.ScanId = Nothing

			Dim _selContToAdrTours = selContToAdrTour.ContToAdrTours.ToList
			For Each itm In _selContToAdrTours
				If itm.Cleaneds.Count > 0 Then
					itm.IsDeleted = True
					itm.ScanId = Nothing
				Else
					selContToAdrTour.ContToAdrTours.Remove(itm)
				End If
				itm.Save()
			Next

		Else
			If selContToAdrTour.ContToAdrTours.Count > 0 Then
				Dim tmp = selContToAdrTour.ContToAdrTours.ToList
				For Each itm In tmp
					If itm.Cleaneds.Count > 0 Then
						itm.IsDeleted = True
						itm.ScanId = Nothing
					Else
						selContToAdrTour.ContToAdrTours.Remove(itm)
					End If
					itm.Save()
				Next
			End If

			' A parent without cleaning records is removed only when none of its linked rows
			' survived as soft-deleted entries. Otherwise it is soft-deleted too.
			If selContToAdrTour.ContToAdrTours.Count > 0 Then
				selContToAdrTour.IsDeleted = True
				selContToAdrTour.ScanId = Nothing
			Else
				'Delete selected From frontend
				SelectedToursAdr.ContToAdrTours.Remove(selContToAdrTour)
			End If
		End If

		' Changes are saved and both lists refreshed, so soft-deleted and removed rows are
		' reflected in the display.
		SelectedToursAdr.ContToAdrTours.Save()
		SelectedToursAdr.ContToAdrTours.Refresh()
		ToursAdrs.Refresh()
	End Sub

	''' <summary>
	''' Updates the open TourManagementWindow, if there is one, when its selected tour contains this
	''' assignment. The tour is either re-sorted by place, or its locations are saved if changed and
	''' requeried. DirectCast requires that window's DataContext to be a ContainerTrackingViewModel.
	''' </summary>
	Private Sub UpdateTourWinList(CurrenntTourAdr As Api.ContainersCleaning.ToursAdr)
		If CurrenntTourAdr Is Nothing Then Exit Sub

		Dim tmWin As Window = (From win In UI.Common.WindowsManager.ListOfOpenedWindows
							   Where TypeOf win Is TourManagementWindow).FirstOrDefault

		If tmWin Is Nothing Then Exit Sub

		Dim _tmRu As ContainerTrackingViewModel = DirectCast(tmWin.DataContext, ContainerTrackingViewModel)
		If _tmRu.LocationListVM Is Nothing Then Exit Sub
		If _tmRu.LocationListVM.SelectedTour Is Nothing Then Exit Sub

		If _tmRu.LocationListVM.SelectedTour.Locations.Exists(CurrenntTourAdr) Then
			If _tmRu.LocationListVM.SelectedTour.SortByPlace Then
				_tmRu.LocationListVM.SelectedTour.SetSortNrByPlace()
			Else
				If _tmRu.LocationListVM.SelectedTour.Locations.HasChanges Then
					_tmRu.LocationListVM.SelectedTour.Locations.Save(False)
				End If
				_tmRu.LocationListVM.SelectedTour.Locations.Requery()
				If Not SelectedToursAdr.Tour Is Nothing Then
					SelectedToursAdr.Tour.UpdateTourList()
				End If
			End If
		End If

		' Refreshes the window's location list even when this assignment is not among its
		' locations.
		_tmRu.LocationListVM.SelectedTour.Locations.Refresh()
	End Sub


	Public ReadOnly Property ItemsSource As Collections.IEnumerable
		Get
			Return ToursAdrs
		End Get
	End Property

	Public Property Current As Object
		Get
			Return SelectedToursAdr
		End Get
		Set(value As Object)
			' A value that is not a ToursAdr clears the selection, because TryCast yields Nothing.
			SelectedToursAdr = TryCast(value, ToursAdr)
		End Set
	End Property

	''' <summary>
	''' Needs CurrentAddress to be set, since ToursAdrs and the address key both come from it. The
	''' new row is selected before IsActive is set, so the IsActive handler runs
	''' CheckActiveTourExistence for it.
	''' </summary>
	Public Function CreateNew() As Boolean Implements IMainViewModel.CreateNew
		UIServices.SetBusyState()
		SelectedToursAdr = ToursAdrs.AddNew()
		SelectedToursAdr.AdrKey = CurrentAddress.Key
		SelectedToursAdr.IsActive = True
		SelectedToursAdr.CollectionSiteMngt = False
		SelectedToursAdr.IsCollectionSite = False
		IsIscTourFocused = True
		Return True
	End Function

	''' <summary>
	''' Returns False without saving when nothing is selected or CheckData rejects the row. After
	''' saving, the tour's locations are saved if changed and requeried, and the tour window list is
	''' updated.
	''' </summary>
	Public Function Save() As Boolean Implements IMainViewModel.Save
		If SelectedToursAdr Is Nothing Then Return False
		If DataUIHelper.CheckData(SelectedToursAdr, "Adressen Touren") = False Then Return False

		UIServices.SetBusyState()
		SelectedToursAdr.Save()
		If Not SelectedToursAdr.Tour Is Nothing Then
			If SelectedToursAdr.Tour.Locations.HasChanges Then
				SelectedToursAdr.Tour.Locations.Save()
			End If
			SelectedToursAdr.Tour.Locations.Requery()
			SelectedToursAdr.Tour.UpdateTourList()
		End If
		UpdateTourWinList(SelectedToursAdr)
		Return True
	End Function

	Public Function Cancel() As Boolean Implements IMainViewModel.Cancel
		If SelectedToursAdr Is Nothing Then Return False
		UIServices.SetBusyState()
		SelectedToursAdr.Cancel()
		' Refreshes the manager's ToursAdrs collection, not the address-bound collection cached in
		' this class.
		ContainersCleaningManager.ToursAdrs.Refresh()
		Return True
	End Function
	Public Function Delete() As Boolean Implements IMainViewModel.Delete
		If SelectedToursAdr Is Nothing Then Return False
		UIServices.SetBusyState()

		' An assignment whose own ToursAdrs list is not empty cannot be deleted. The user is told
		' why and False is returned.
		If SelectedToursAdr.ToursAdrs.Count > 0 Then
			MessageBox.Show(ContainersCleaningStrings.MsgTextTourChargingLocationsCannotBeDeleted,
										"Adressen Touren",
										MessageBoxButton.OK, MessageBoxImage.Exclamation)
			Return False
		End If

		' The selected row is kept in a local so the tour refresh and Dispose act on the deleted
		' row, even if SelectedToursAdr changes during the delete.
		Dim _selToursAdr = SelectedToursAdr
		If DataUIHelper.DeleteWithMsg(SelectedToursAdr, "Adressen Touren") Then
			If Not _selToursAdr.Tour Is Nothing Then
				If _selToursAdr.Tour.Locations.HasChanges Then
					_selToursAdr.Tour.Locations.Save()
				End If
				_selToursAdr.Tour.Locations.Requery()
				_selToursAdr.Tour.UpdateTourList()
			End If
			_selToursAdr.Dispose()
			Return True
		Else
			Return False
		End If
	End Function

	Private _RemoveContToAdrTour As System.Windows.Input.ICommand
	<ComponentModel.DisplayName("Tour Entfernen")>
	Public ReadOnly Property RemoveContToAdrTourCommand As System.Windows.Input.ICommand
		Get
			' Created once and cached. It can execute only with a parameter and a selected
			' container.
			If _RemoveContToAdrTour Is Nothing Then _RemoveContToAdrTour = New UMRelayCommand(Of Object)(Me.GetType.Name,
				Sub(selItm)
					RemoveContToAdrTour(TryCast(selItm, ContToAdrTour))
				End Sub,
				Function(selItm)
					If selItm Is Nothing Then Return False
					If SelectedContainer Is Nothing Then Return False

					Return True
				End Function, NameOf(RemoveContToAdrTourCommand)
				)
			Return _RemoveContToAdrTour
		End Get
	End Property

	Private Sub RemoveContToAdrTour(selContToAdrTour As ContToAdrTour)
		If selContToAdrTour Is Nothing Then Exit Sub

		UIServices.SetBusyState()
		' A row with an empty ContTypeKey is removed at once without asking, and the wait cursor
		' set by SetBusyState is removed. Other rows need a Yes answer; the dialog defaults to No
		' and uses a different message when the container has mirrors.
		If selContToAdrTour.ContTypeKey.Equals(Guid.Empty) Then
			SelectedToursAdr.ContToAdrTours.Remove(selContToAdrTour)
			UIHelper.RemoveWaitCursor()
		Else
			Dim _msgStrSureWant As String = String.Empty
			If selContToAdrTour.HasMirrors = True Then
				_msgStrSureWant = String.Format(ContainersCleaningStrings.MsgQuestionContainerMirroredDeleteFromAllTours, selContToAdrTour)
			Else
				_msgStrSureWant = String.Format(ContainersCleaningStrings.MsgQuestionSureWantToDeleteContainer, selContToAdrTour)
			End If
			If MessageBox.Show(_msgStrSureWant, ContainersCleaningStrings.MsgTitleDeleteContainer, MessageBoxButton.YesNo, MessageBoxImage.Question, MessageBoxResult.No) = MessageBoxResult.Yes Then
				RemoveSelToAdrTour(selContToAdrTour)
			End If
		End If
	End Sub

	Private _AddContToAdrTour As System.Windows.Input.ICommand
	<ComponentModel.DisplayName("Tour Hinzufügen")>
	Public ReadOnly Property AddContToAdrTourCommand As System.Windows.Input.ICommand
		Get
			' Created once and cached. The parameter must be the DataGrid, which receives focus
			' after the new row is added.
			If _AddContToAdrTour Is Nothing Then _AddContToAdrTour = New UMRelayCommand(Of Object)(Me.GetType.Name,
				Sub(dg)
					AddContToAdrTour(TryCast(dg, DataGrid))
				End Sub,
				Function(dg)
					If Not TypeOf dg Is DataGrid Then Return False
					Return True
				End Function, NameOf(AddContToAdrTourCommand)
				)
			Return _AddContToAdrTour
		End Get
	End Property

	Private Sub AddContToAdrTour(dg As DataGrid)
		If dg Is Nothing Then Exit Sub

		' Ends the pending edit on the assignment before adding the row. SelectedToursAdr must be
		' set here, because the command's CanExecute does not check it.
		SelectedToursAdr.EndEdit()
		SelectedContainer = SelectedToursAdr.ContToAdrTours.AddNew()
		SelectedContainer.TourAdrKey = SelectedToursAdr.Key
		' ValidFrom is the first day of the current month, whatever today's day number is.
		SelectedContainer.ValidFrom = New Date(Now.Year, Now.Month, 1)
		SelectedContainer.ValidTo = (New Date(2100, 1, 1)).AddDays(-1)
		dg.TrySetFocusAndSelectCell()
	End Sub

	Dim _CopyTour As System.Windows.Input.ICommand
	Public ReadOnly Property CopyTourCommand As System.Windows.Input.ICommand
		Get
			' Created once and cached. It can execute only with a control parameter and a selected
			' assignment.
			If _CopyTour Is Nothing Then _CopyTour = New UMRelayCommand(Of Object)(Me.GetType.Name,
				Sub(ctrl)
					CopyTour(TryCast(ctrl, TourMngmntControl))
				End Sub,
				Function(ctrl)
					If ctrl Is Nothing Then Return False
					If SelectedToursAdr Is Nothing Then Return False
					Return True
				End Function, NameOf(CopyTourCommand)
				)
			Return _CopyTour
		End Get
	End Property

	Private Sub CopyTour(tourMngmntControl As TourMngmntControl)
		If tourMngmntControl Is Nothing Then Exit Sub
		If SelectedToursAdr Is Nothing Then
			MessageBox.Show(ContainersCleaningStrings.MsgTextTourIsNotSelected,
										"Adressen Touren",
										MessageBoxButton.OK, MessageBoxImage.Exclamation)
			Exit Sub
		End If

		' Unsaved edits are put to the user first, so the copy starts from a saved or discarded
		' state.
		If SelectedToursAdr.HasChanges Then
			SaveDataMessage()
		End If

		UIServices.SetBusyState()
		' The copy returned by CopyTour becomes the selection, which re-subscribes the WithEvents
		' handlers to it.
		SelectedToursAdr = SelectedToursAdr.CopyTour(ToursAdrs)
		If Not SelectedToursAdr.Tour Is Nothing Then
			SelectedToursAdr.Tour.UpdateTourList()
		End If

		' Moves both logical and keyboard focus to the tour field of the detail control for the
		' new copy.
		tourMngmntControl.TourMngmntDet.iscTour.Focus()
		Keyboard.Focus(tourMngmntControl.TourMngmntDet.iscTour)
	End Sub
End Class
