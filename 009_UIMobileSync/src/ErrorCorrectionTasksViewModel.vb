' Drives a window for working through error-correction tasks. Each selected task's scanned object
' is matched against either a container at an address tour location or a cleaning record, and the
' matching item is edited in memory as a proposal. Selecting a task runs CreateProposal, which
' clears the previous suggestion and uses LoadData to point the container-tracking and
' address-tour view models at the scan's tour, date and location. It then builds the address or
' cleaning proposal and raises change notifications for the derived properties. The proposed edits
' are written only by CorrectNow, and changing the selection first calls Cancel on the same
' objects.
Imports System.ComponentModel
Imports System.Runtime.CompilerServices
Imports System.Text
Imports System.Windows
Imports System.Windows.Controls
Imports System.Windows.Input
Imports Api
Imports Api.ContainersCleaning
Imports Api.MobileSync
Imports Api.TechnicalData
Imports Ixtelix.Data
Imports Ixtelix.UserManagement.Api
Imports Ixtelix.Windows.Controls.Core
Imports Ixtelix.Windows.Tools
Imports UI.ContainersCleaning

''' <summary>
''' The suggestion fields below are written directly, not through property setters.
''' ResetSuggestProperties must therefore follow any change to them, or bound views will not see it.
''' </summary>
Public Class ErrorCorrectionTasksViewModel
    Inherits ViewModelBase

#Region "Constructor"
    ''' <summary>
    ''' Throws ArgumentNullException on a null app before any field is set. The error-correction
    ''' manager is built on the same TechnicalDataManager exposed through TechDataMngr, and the two
    ''' child view models get their own managers from app.
    ''' </summary>
    Public Sub New(ByVal app As Api.Application)
        If app Is Nothing Then Throw New ArgumentNullException("app")
        _TechDataMngr = app.TechnicalDataManager
        errCorrTaskMngr = New ErrorCorrectionTasksManager(TechDataMngr)
        _ContTrackingVM = New UI.ContainersCleaning.ContainerTrackingViewModel(app.ContainersCleaningManager)
        _AdrToursVM = New AddressToursViewModel(app)
    End Sub
#End Region ' Constructor

#Region "Fields"
    ''' <summary>
    ''' Used only to create correction tasks for a selected key and to delete all tasks.
    ''' </summary>
    ReadOnly errCorrTaskMngr As ErrorCorrectionTasksManager
#End Region ' Fields

#Region "Properties"
    ReadOnly Property TechDataMngr As TechnicalDataManager

    ReadOnly Property ContTrackingVM As ContainerTrackingViewModel
    ReadOnly Property AdrToursVM As AddressToursViewModel

    ''' <summary>
    ''' Key passed to CreateTasks; while it is Guid.Empty that command does nothing.
    ''' </summary>
    Property SelectedProtKey As Guid
        Get
            Return _SelectedProtKey
        End Get
        Set(value As Guid)
            If Not Object.Equals(_SelectedProtKey, value) Then
                OnPropertyChanging("SelectedProtKey")
                _SelectedProtKey = value
                OnPropertyChanged("SelectedProtKey")
            End If
        End Set
    End Property
    Dim _SelectedProtKey As Guid

    ''' <summary>
    ''' Setting this property is the entry point for a proposal: OnPropertyChanging cancels the old
    ''' one and OnPropertyChanged builds the new one. Assigning an equal value skips both.
    ''' </summary>
    Property SelectedTask() As ErrorCorrectionTask
        Get
            Return _SelectedTask
        End Get
        Set(ByVal value As ErrorCorrectionTask)
            If Not Object.Equals(_SelectedTask, value) Then
                OnPropertyChanging("SelectedTask")
                _SelectedTask = value
                OnPropertyChanged("SelectedTask")
            End If
        End Set
    End Property
    Private _SelectedTask As ErrorCorrectionTask

    ''' <summary>
    ''' Has no backing field, so bindings learn of changes only through the notification raised in
    ''' OnPropertyChanged when SelectedTask changes.
    ''' </summary>
    ReadOnly Property SelectedScanedObjItm As ScanedObjectItem
        Get
            Return If(SelectedTask Is Nothing, Nothing, SelectedTask.ScanedObjItm)
        End Get
    End Property

    ''' <summary>
    ''' The container entry the scanned item was recorded against, as opposed to
    ''' SuggestContToAdrTour. Its notification is raised in ResetSuggestProperties.
    ''' </summary>
    ReadOnly Property OrigContToAdrTour As ContToAdrTour
        Get
            Return If(SelectedScanedObjItm Is Nothing, Nothing, SelectedScanedObjItm.ContToAdrTour)
        End Get
    End Property

    ''' <summary>
    ''' Tab shown for the proposal: CreateProposal sets 1 for cleaning tasks and 0 for address
    ''' tasks.
    ''' </summary>
    Property SelTabIdx As Integer
        Get
            Return _SelTabIdx
        End Get
        Set(value As Integer)
            If Not Object.Equals(_SelTabIdx, value) Then
                OnPropertyChanging("SelTabIdx")
                _SelTabIdx = value
                OnPropertyChanged("SelTabIdx")
            End If
        End Set
    End Property
    Dim _SelTabIdx As Integer


    ''' <summary>
    ''' Tour location the scan belongs to, resolved by LoadData. For a scan at a load place this is
    ''' the collection site's location, and LoadLocation holds the load place.
    ''' </summary>
    ReadOnly Property Location As ToursAdr
        Get
            Return _Location
        End Get
    End Property
    Dim _Location As ToursAdr

    ReadOnly Property LoadLocation As ToursAdr
        Get
            Return _LoadLocation
        End Get
    End Property
    Dim _LoadLocation As ToursAdr

    ReadOnly Property SuggestContToAdrTour As ContToAdrTour
        Get
            Return _suggestContToAdrTour
        End Get
    End Property
    Dim _suggestContToAdrTour As ContToAdrTour

    ReadOnly Property SuggestContTrackingItem As ContainerTrackingItem

        Get
            Return _suggestContTrackingItem
        End Get

    End Property
    Dim _suggestContTrackingItem As ContainerTrackingItem

    ''' <summary>
    ''' Set when the scanned ID already sits on the matching item, or after CorrectNow. It disables
    ''' CorrectNowCommand and, while ContNotFound is false, enables DoneCommand.
    ''' </summary>
    ReadOnly Property IsCorrected As Boolean
        Get
            Return _IsCorrected
        End Get
    End Property
    Dim _IsCorrected As Boolean

    ReadOnly Property ContNotFound As Boolean
        Get
            Return _ContNotFound
        End Get
    End Property
    Dim _ContNotFound As Boolean

    ReadOnly Property InfoText As String
        Get
            Return _InfoText
        End Get
    End Property
    Dim _InfoText As String
#End Region ' Properties

#Region "Methods, Properties Changed"
    ''' <summary>
    ''' Cancel runs while SelectedTask and the suggestion fields still describe the old task, which
    ''' is why it hangs on the changing event rather than the changed one. Blank names are dropped
    ''' without reaching the base class.
    ''' </summary>
    Protected Overrides Sub OnPropertyChanging(<CallerMemberName> Optional ByVal propertyName As String = Nothing)
        If Not String.IsNullOrWhiteSpace(propertyName) Then
            Select Case propertyName
                Case "SelectedTask"
                    Call Cancel()
            End Select
            MyBase.OnPropertyChanging(propertyName)
        End If
    End Sub

    ''' <summary>
    ''' After SelectedTask changes, the derived SelectedScanedObjItm is announced and a fresh
    ''' proposal is built, all before the base notification for SelectedTask itself is raised.
    ''' </summary>
    Protected Overrides Sub OnPropertyChanged(<CallerMemberName> Optional ByVal propertyName As String = Nothing)
        If Not String.IsNullOrWhiteSpace(propertyName) Then
            Select Case propertyName
                Case "SelectedTask"
                    Call OnPropertyChanged("SelectedScanedObjItm")
                    Call CreateProposal()
            End Select
            MyBase.OnPropertyChanged(propertyName)
        End If
    End Sub
#End Region ' Methods, Properties Changed

#Region "Methods, Load / Unload Data"

    ''' <summary>
    ''' A task without a scanned object leaves the previous suggestion fields untouched. Fields are
    ''' cleared first, and LoadData must set tour, date and location before the proposal methods
    ''' read Location and CleanedsView. ResetSuggestProperties comes last because those methods
    ''' write backing fields directly. A proposal type other than Cleaning or Address loads data but
    ''' builds nothing.
    ''' </summary>
    Private Sub CreateProposal()
        If (SelectedTask IsNot Nothing) AndAlso (SelectedTask.ScanedObjItm IsNot Nothing) Then
            Call ClearSuggestProperties()
            Call LoadData()
            Select Case SelectedTask.ProposalType
                Case ProposalType.Cleaning
                    Me.SelTabIdx = 1
                    Call CreateCleaningProposal()
                Case ProposalType.Address
                    Me.SelTabIdx = 0
                    Call CreateAddressProposal()
            End Select
            Call ResetSuggestProperties()
        End If
    End Sub


    ''' <summary>
    ''' Points ContTrackingVM at the scan's tour and at the calendar day of its mobile edit time,
    ''' with live updates switched off. It then resolves Location and LoadLocation from that tour's
    ''' locations.
    ''' </summary>
    Private Sub LoadData()
        If (SelectedTask IsNot Nothing) AndAlso (SelectedScanedObjItm IsNot Nothing) Then
            UIServices.SetBusyState()
            ContTrackingVM.DataLiveUpdateActive = False
            ContTrackingVM.SelectedTourKey = SelectedScanedObjItm.TourKey
            ContTrackingVM.SelectedCleanedDate = SelectedScanedObjItm.DateEditedMobile.Date
            ' If the tour key finds no tour, or the scan has no tour address, Location and
            ' LoadLocation stay as ClearSuggestProperties left them.
            If (ContTrackingVM.SelectedTour IsNot Nothing) AndAlso (SelectedScanedObjItm.TourToAdr IsNot Nothing) Then

                ' DirectCast throws if TourToAdr is not a ToursAdr.
                Dim tourAdr As ToursAdr = DirectCast(SelectedScanedObjItm.TourToAdr, ToursAdr)
                ' A scan at a load place is looked up through its collection site: Location
                ' becomes the collection site's tour location, and LoadLocation the load place
                ' under it with key TourToAdrKey. Any other scan is looked up directly by
                ' TourToAdrKey.
                If (tourAdr IsNot Nothing) AndAlso (tourAdr.LocationType = LocationType.LoadPlace) AndAlso (tourAdr.CollectionSite IsNot Nothing) Then
                    Me._Location = ContTrackingVM.SelectedTour.Locations.Where(Function(itm) itm.Key = tourAdr.CollectionSite.Key).FirstOrDefault
                    If Me._Location IsNot Nothing Then
                        Me._LoadLocation = Location.LoadLocations.Where(Function(itm) itm.Key = SelectedScanedObjItm.TourToAdrKey).FirstOrDefault
                    Else
                        Me._LoadLocation = Nothing
                    End If
                Else
                    Me._Location = ContTrackingVM.SelectedTour.Locations.Where(Function(itm) itm.Key = SelectedScanedObjItm.TourToAdrKey).FirstOrDefault
                    Me._LoadLocation = Nothing
                End If
                ' Location and load location are handed to the tracking view before LoadCleaneds,
                ' so the loaded cleaning records belong to them. CreateCleaningProposal reads
                ' those records next.
                If Me.Location IsNot Nothing Then
                    ContTrackingVM.SelectedLocation = Me.Location
                    ContTrackingVM.SelectedLoadLocation = Me.LoadLocation
                    ContTrackingVM.LoadCleaneds()
                    AdrToursVM.CurrentAddress = Me.Location.Address
                    AdrToursVM.SelectedToursAdr = Me.Location
                End If
            End If
        End If
    End Sub

    ''' <summary>
    ''' Searches the location's containers in a fixed order and stops at the first hit. The order
    ''' is: the entry keyed ContToAdrTourKey, then one holding the same scan ID ignoring case, then
    ''' an unscanned one of the scan's object type, then the one of that type with the earliest
    ''' deputy date before the scan day.
    ''' </summary>
    Private Sub CreateAddressProposal()
        If Location Is Nothing Then
            Me._ContNotFound = True
            Me._InfoText = "Kein entsprechender Behälter gefunden"
            Return
        End If
        Me._suggestContToAdrTour = Location.ContToAdrTours.Where(Function(itm) itm.Key = SelectedScanedObjItm.ContToAdrTourKey).FirstOrDefault
        If _suggestContToAdrTour Is Nothing Then
            Me._suggestContToAdrTour = Location.ContToAdrTours.Where(Function(itm) (itm.ObjectItem IsNot Nothing) AndAlso String.Equals(itm.ScanId, SelectedScanedObjItm.ScanId, StringComparison.CurrentCultureIgnoreCase)).FirstOrDefault
            If _suggestContToAdrTour Is Nothing Then

                ' Only entries with an empty or whitespace scan ID and an object item of the
                ' scanned object type qualify.
                Me._suggestContToAdrTour = Location.ContToAdrTours.Where(Function(itm) (String.IsNullOrWhiteSpace(itm.ScanId) AndAlso (itm.ObjectItem IsNot Nothing)) AndAlso (itm.ObjectItem.ObjectTypeKey = SelectedScanedObjItm.ObjectTypeKey)).FirstOrDefault
                If _suggestContToAdrTour Is Nothing Then
                    ' A missing DeputyDate counts as earlier than any scan day, and OrderBy sorts
                    ' Nothing first, so such entries win. Example: entries with deputy dates 2 and
                    ' 6 days before the scan plus one on the scan day; the scan-day entry is
                    ' excluded and the 6-days-before one is picked.
                    Me._suggestContToAdrTour = (From itm In Location.ContToAdrTours Where (itm.ObjectItem IsNot Nothing) AndAlso (itm.DeputyDate.GetValueOrDefault.Date < SelectedScanedObjItm.DateEditedMobile.Date) AndAlso (itm.ObjectItem.ObjectTypeKey = SelectedScanedObjItm.ObjectTypeKey)).OrderBy(Function(itm) itm.DeputyDate).FirstOrDefault
                End If
            Else
                ' A match found by scan ID means the ID is already in place, so the task counts as
                ' corrected.
                Me._IsCorrected = True
            End If
            ' The suggestion, possibly Nothing, is selected in the address view either way.
            AdrToursVM.SelectedContainer = Me._suggestContToAdrTour
        Else
            ' A key match counts as already corrected only if it already carries the scanned ID;
            ' otherwise it is proposed for overwriting.
            If String.Equals(Me._suggestContToAdrTour.ScanId, SelectedScanedObjItm.ScanId, StringComparison.CurrentCultureIgnoreCase) Then
                Me._IsCorrected = True
            End If
            AdrToursVM.SelectedContainer = Me._suggestContToAdrTour
        End If

        If Me._IsCorrected = True Then
            Me._InfoText = "Daten wurden bereits Korrigiert."
        Else
            If Me._suggestContToAdrTour Is Nothing Then
                Me._ContNotFound = True
                Me._InfoText = "Kein entsprechender Behälter gefunden"
            Else
                ' The info text names the ID being replaced, if any, then lists other entries at
                ' this location that lose the scanned ID. Example: a suggestion holding another ID
                ' plus two other holders give the replace question, a line break, the removal
                ' header and one line per location.
                Dim otherScanId As String = ""
                If Not String.IsNullOrWhiteSpace(Me._suggestContToAdrTour.ScanId) Then
                    otherScanId = Me._suggestContToAdrTour.ScanId
                    Me._InfoText = $"Scan-ID {otherScanId} mit der Scan-ID {SelectedScanedObjItm.ScanId} ersetzen?"
                Else
                    Me._InfoText = $"Die Scan-ID {SelectedScanedObjItm.ScanId} wird eingetragen"
                End If

                ' Entries at the same location already holding the scanned ID have their IDs
                ' cleared here, in memory only. The collection is kept in otherContAdrTours so
                ' CorrectNow can save it, and Cancel or ClearSuggestProperties can release it.
                otherContAdrTours = Location.ContToAdrTours.FindByScanId(SelectedScanedObjItm.ScanId)

                If otherContAdrTours.Count > 0 Then
                    Dim strBuilder As New System.Text.StringBuilder
                    If otherContAdrTours.Count = 1 Then
                        strBuilder.AppendFormat("Die Scan-ID {0} wird am Standort {1} entfernt.", SelectedScanedObjItm.ScanId, otherContAdrTours(0).TourAdr)
                        otherContAdrTours(0).ScanId = ""
                    Else
                        strBuilder.AppendFormat("Die Scan-ID {0} wird an folgenden Standorten entfernt:", SelectedScanedObjItm.ScanId)
                        For Each itm As ContToAdrTour In otherContAdrTours
                            strBuilder.AppendLine()
                            strBuilder.Append(itm.TourAdr)
                            itm.ScanId = ""
                        Next
                    End If
                    If Me._InfoText.Length > 0 Then
                        Me._InfoText += vbCrLf
                    End If
                    Me._InfoText += strBuilder.ToString
                End If
                ' The suggestion takes the scanned ID, its old deputy date moves to LastEmptying,
                ' and the scan's mobile edit time becomes the new deputy date. None of this is
                ' saved until CorrectNow.
                Me._suggestContToAdrTour.ScanId = SelectedScanedObjItm.ScanId
                Me._suggestContToAdrTour.LastEmptying = Me._suggestContToAdrTour.DeputyDate
                Me._suggestContToAdrTour.DeputyDate = SelectedScanedObjItm.DateEditedMobile
            End If
        End If

    End Sub

    ''' <summary>
    ''' Works on a list copy of CleanedsView as filled by LoadData. A record whose cleaned scan ID
    ''' equals the scan's ID, ignoring case, means the task is already corrected. Failing that, the
    ''' first record with no cleaned scan ID and the scan's object type is proposed; an empty view
    ''' gives no suggestion.
    ''' </summary>
    Private Sub CreateCleaningProposal()
        Me._suggestContTrackingItem = Nothing
        Dim lstCleanedItems As New List(Of ContainerTrackingItem)(From itm As ContainerTrackingItem In ContTrackingVM.CleanedsView)
        If lstCleanedItems.Count > 0 Then
            Me._suggestContTrackingItem = (From itm As ContainerTrackingItem In lstCleanedItems Where String.Equals(itm.CleanedScanId, SelectedScanedObjItm.ScanId, StringComparison.CurrentCultureIgnoreCase)).FirstOrDefault
            If _suggestContTrackingItem Is Nothing Then
                Me._suggestContTrackingItem = (From itm As ContainerTrackingItem In lstCleanedItems Where (String.IsNullOrWhiteSpace(itm.CleanedScanId) AndAlso (itm.ObjectTypeKey = SelectedScanedObjItm.ObjectTypeKey))).FirstOrDefault
            Else
                Me._IsCorrected = True
            End If
        End If
        ' Assigned even when Nothing, so a selection left over from an earlier task is cleared.
        ContTrackingVM.SelectedContTrackingItm = Me._suggestContTrackingItem


        If Me.IsCorrected Then
            Me._InfoText = "Daten wurden bereits Korrigiert."
        Else
            If Me._suggestContTrackingItem Is Nothing Then
                Me._ContNotFound = True
                Me._InfoText = "Kein entsprechender Behälter gefunden"
            Else
                Me._InfoText = "Die Scan-ID wird eingetragen"
                ' Only the in-memory record gets the ID; CorrectNow stores it.
                Me._suggestContTrackingItem.CleanedScanId = SelectedScanedObjItm.ScanId
            End If
        End If
    End Sub


    ''' <summary>
    ''' Setting SelectedTask to Nothing triggers Cancel for any pending proposal. The later calls
    ''' reset the child view models' selections and clear the fields that CreateProposal skips for a
    ''' null task.
    ''' </summary>
    Private Sub UnloadData()
        Me.SelectedTask = Nothing
        ContTrackingVM.SelectedTourKey = Nothing
        ContTrackingVM.SelectedCleanedDate = Nothing
        ContTrackingVM.SelectedContTrackingItm = Nothing
        AdrToursVM.CurrentAddress = Nothing
        AdrToursVM.SelectedToursAdr = Nothing
        AdrToursVM.SelectedContainer = Nothing
        Call ClearSuggestProperties()
        Call ResetSuggestProperties()
    End Sub

    ''' <summary>
    ''' Disposes the previous otherContAdrTours before dropping it. Called at the start of every
    ''' proposal and on unload.
    ''' </summary>
    Private Sub ClearSuggestProperties()
        Me._Location = Nothing
        Me._LoadLocation = Nothing
        Me._suggestContToAdrTour = Nothing
        If Me.otherContAdrTours IsNot Nothing Then
            Me.otherContAdrTours.Dispose()
        End If
        Me.otherContAdrTours = Nothing
        Me._suggestContTrackingItem = Nothing
        Me._IsCorrected = False
        Me._ContNotFound = False
        Me._InfoText = ""
    End Sub
    ''' <summary>
    ''' Raises change notifications for every property whose backing field is written directly; must
    ''' follow any such write.
    ''' </summary>
    Private Sub ResetSuggestProperties()
        OnPropertyChanged("OrigContToAdrTour")
        OnPropertyChanged("Location")
        OnPropertyChanged("LoadLocation")
        OnPropertyChanged("SuggestContTrackingItem")
        OnPropertyChanged("SuggestContToAdrTour")
        OnPropertyChanged("InfoText")
        OnPropertyChanged("ContNotFound")
        OnPropertyChanged("IsCorrected")
    End Sub

    ''' <summary>
    ''' Calls Cancel on each object a proposal may have edited in memory. The changing handler calls
    ''' this before the selection moves, so those unsaved edits still belong to the old task.
    ''' </summary>
    Private Sub Cancel()
        If Me.SuggestContToAdrTour IsNot Nothing Then
            Me.SuggestContToAdrTour.Cancel()
        End If
        If Me.otherContAdrTours IsNot Nothing Then
            Me.otherContAdrTours.Cancel()
        End If
        If Me.SuggestContTrackingItem IsNot Nothing Then
            Me.SuggestContTrackingItem.Cancel()
        End If
    End Sub

#End Region ' Methods, Load / Unload Data

#Region "Command, User Action"
    ''' <summary>
    ''' Enabled only for a selected task whose proposal found a container and is not yet corrected.
    ''' The command is created on first access and then cached.
    ''' </summary>
    ReadOnly Property CorrectNowCommand As ICommand
        Get
            If _CorrectNow Is Nothing Then
                _CorrectNow = New UMRelayCommand(Me.GetType.Name,
                    Sub()
                        Call CorrectNow()
                    End Sub,
                    Function()
                        If SelectedTask Is Nothing Then
                            Return False
                        ElseIf ContNotFound Then
                            Return False
                        ElseIf IsCorrected Then
                            Return False
                        Else
                            Return True
                        End If
                    End Function, "CorrectNowCommand")
            End If
            Return _CorrectNow
        End Get
    End Property
    Dim _CorrectNow As ICommand

    ''' <summary>
    ''' For address tasks, the suggested entry and the entries whose scan ID was cleared are saved.
    ''' For cleaning tasks, the record is updated or added and its scan ID is removed from locations
    ''' via the container manager. Afterwards the task counts as corrected, which enables
    ''' DoneCommand while ContNotFound is false.
    ''' </summary>
    Private Sub CorrectNow()
        If SelectedTask.ProposalType = ProposalType.Address Then
            If Me.SuggestContToAdrTour IsNot Nothing Then
                Me.SuggestContToAdrTour.Save()
            End If
            If Me.otherContAdrTours IsNot Nothing Then
                Me.otherContAdrTours.Save()
            End If
        End If
        If (SelectedTask.ProposalType = ProposalType.Cleaning) AndAlso (Me.SuggestContTrackingItem IsNot Nothing) Then
            ContTrackingVM.UpdateOrAddNew(Me.SuggestContTrackingItem)
            ContTrackingVM.ContManager.RemoveScanIdFromLocation(Me.SuggestContTrackingItem.CleanedScanId)
        End If
        Me._IsCorrected = True
        Me._InfoText = "Korrektur gespeichert"
        Call ResetSuggestProperties()
    End Sub

    ''' <summary>
    ''' The command parameter is the task list box; execution needs it plus a corrected task with a
    ''' found container.
    ''' </summary>
    ReadOnly Property DoneCommand As ICommand
        Get
            If _Done Is Nothing Then
                _Done = New UMRelayCommand(Of Object)(Me.GetType.Name,
                    Sub(tskListBox)
                        Call Done(tskListBox)
                    End Sub,
                    Function(tskListBox)
                        If tskListBox Is Nothing Then
                            Return False
                        ElseIf SelectedTask Is Nothing Then
                            Return False
                        ElseIf IsCorrected AndAlso Not ContNotFound Then
                            Return True
                        Else
                            Return False
                        End If
                    End Function, "DoneCommand")
            End If
            Return _Done
        End Get
    End Property
    Dim _Done As ICommand

    ''' <summary>
    ''' Deletes and saves the selected task, then reselects the old index if it is still below the
    ''' task collection's count. Example: index 4 is only reselected while at least five tasks
    ''' remain.
    ''' </summary>
    Private Sub Done(ByVal tskListBox As ListBox)
        If (tskListBox IsNot Nothing) AndAlso (SelectedTask IsNot Nothing) Then
            Dim intSelIdx As Integer = tskListBox.SelectedIndex
            SelectedTask.Delete()
            TechDataMngr.ErrorCorrectionTasks.Save()
            If (intSelIdx >= 0) AndAlso (intSelIdx < TechDataMngr.ErrorCorrectionTasks.Count) Then
                tskListBox.SelectedIndex = intSelIdx
            End If
        End If
    End Sub

    ReadOnly Property CreateTasksCommand As ICommand
        Get
            If _CreateTasks Is Nothing Then
                _CreateTasks = New UMRelayCommand(Me.GetType.Name,
                    Sub()
                        Me.CreateTasks()
                    End Sub,
                    Function()
                        Return True
                    End Function, "CreateTasksCommand")
            End If
            Return _CreateTasks
        End Get
    End Property
    Dim _CreateTasks As ICommand

    ''' <summary>
    ''' Does nothing while no key is selected.
    ''' </summary>
    Private Sub CreateTasks()
        If Not SelectedProtKey = Guid.Empty Then
            UIServices.SetBusyState()
            Me.errCorrTaskMngr.CreateCorrectionTasks(Me.SelectedProtKey)
        End If
    End Sub

    ReadOnly Property DeleteAllTasksCommand As ICommand
        Get
            If _DeleteAllTasks Is Nothing Then
                _DeleteAllTasks = New UMRelayCommand(Me.GetType.Name,
                    Sub()
                        Me.DeleteAllTasks()
                    End Sub,
                    Function()
                        Return True
                    End Function, "DeleteAllTasksCommand")
            End If
            Return _DeleteAllTasks
        End Get
    End Property
    Dim _DeleteAllTasks As ICommand

    ''' <summary>
    ''' Returns at once on No. The selection and proposals are unloaded before the manager deletes
    ''' the tasks, and its Boolean result picks the message shown.
    ''' </summary>
    Private Sub DeleteAllTasks()
        Dim strcaption As String = "Aufgaben Löschen"
        If MessageBox.Show("Sind Sie sicherr, dass Sie alle Aufgaben unwiederruflich löschen wollen?", strcaption, MessageBoxButton.YesNo, MessageBoxImage.Exclamation) = MessageBoxResult.No Then Return
        UIServices.SetBusyState()

        Me.UnloadData()
        If Me.errCorrTaskMngr.DeleteAllTasks Then
            MessageBox.Show("Alle Aufgaben wurden erfolgreich gelöscht.", "Aufgaben löschen", MessageBoxButton.OK, MessageBoxImage.Information)
        Else
            MessageBox.Show("Aufgaben konnten nicht gelöscht werden!", "Aufgaben löschen", MessageBoxButton.OK, MessageBoxImage.Exclamation)
        End If
    End Sub

    ReadOnly Property DeleteDoublScanIdsCommand As ICommand
        Get
            If _DeleteDoublScanIds Is Nothing Then
                _DeleteDoublScanIds = New UMRelayCommand(Me.GetType.Name,
                    Sub()
                        Me.DeleteDoublScanIds()
                    End Sub,
                    Function()
                        Return True
                    End Function, "DeleteDoublScanIdsCommand")
            End If
            Return _DeleteDoublScanIds
        End Get
    End Property
    Dim _DeleteDoublScanIds As ICommand

    ''' <summary>
    ''' Same flow as DeleteAllTasks, with duplicate removal done by the container tracking view
    ''' model's manager.
    ''' </summary>
    Private Sub DeleteDoublScanIds()
        Dim strcaption As String = "Doppelte Scan ID's löschen"
        If MessageBox.Show("Sind Sie sicher, dass Sie alle Doppelten Scan ID's unwiederruflich löschen wollen?", strcaption, MessageBoxButton.YesNo, MessageBoxImage.Question) = MessageBoxResult.No Then Return
        UIServices.SetBusyState()

        Me.UnloadData()
        If ContTrackingVM.ContManager.DeleteDuplicateScanIds Then
            MessageBox.Show("Doppelte Scan-ID's wurden erfrolgreich entfernt.", strcaption, MessageBoxButton.OK, MessageBoxImage.Information)
        Else
            MessageBox.Show("Doppelte Scan-ID's konnten nicht entfernt werden.", strcaption, MessageBoxButton.OK, MessageBoxImage.Exclamation)
        End If
    End Sub

    ReadOnly Property CloseWinCommand As ICommand
        Get
            If _CloseWin Is Nothing Then
                _CloseWin = New UMRelayCommand(Of Window)(Me.GetType.Name,
                    Sub(win)
                        Call CloseWin(win)
                    End Sub,
                    Function(win)
                        If win Is Nothing Then
                            Return False
                        Else
                            Return True
                        End If
                    End Function, "CloseWinCommand")
            End If
            Return _CloseWin
        End Get
    End Property
    Dim _CloseWin As ICommand

    ''' <summary>
    ''' Clearing SelectedTask first lets the changing handler cancel any unsaved proposal before the
    ''' window closes.
    ''' </summary>
    Private Sub CloseWin(ByVal win As Window)
        If win IsNot Nothing Then
            Me.SelectedTask = Nothing
            win.Close()
        End If
    End Sub
#End Region ' Command, User Action


    ''' <summary>
    ''' Result of the scan ID lookup in CreateAddressProposal, whose members had that ID cleared. It
    ''' is Nothing until a proposal reaches that lookup and again after ClearSuggestProperties.
    ''' </summary>
    Dim otherContAdrTours As ContToAdrTours
End Class
