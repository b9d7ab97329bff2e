' Keeps one cached instance of each container, tour, cleaning and statistics table collection, and
' offers upkeep of scan IDs on container-to-tour assignments. Each table property looks up its
' collection by name through the base manager's GetCollection and creates it with SetCollection on
' first access. Later reads return that same object until a Reset or selection change removes it.
' The interface region hands out those same cached objects as IDataTableObject. The scan ID
' methods work on their own short-lived ContToAdrTours and save it themselves.
Imports Ixtelix.Data
Imports Gallanix.Dal

Imports Api.Common

<ComponentModel.DisplayName("ContainersCleaningManager")>
<ComponentModel.Description("Lädt die Daten aus der Danbank und ermöglicht den Zugriff auf die Entitätsklassen.")>
Public Class ContainersCleaningManager
    Inherits BaseManager(Of Gallanix.Dal.GallanixDataSet)
    Implements Api.Common.IContainersCleaningManager

    Private _selectedTourKey As Guid
    Private _selectedTour As Tour
    Private _SelectedCleanedDate As DateTime?
    Private _canEditCleanedStatistic As Boolean
    ''' <summary>
    ''' Raises PropertyChanged only when the value actually changes, so bound views are not
    ''' refreshed by repeated writes of the same value.
    ''' </summary>
    Public Property CanEditCleanedStatistic As Boolean
        Get
            Return _canEditCleanedStatistic
        End Get
        Set(value As Boolean)
            If _canEditCleanedStatistic = value Then Exit Property
            _canEditCleanedStatistic = value
            OnPropertyChanged("CanEditCleanedStatistic")
        End Set
    End Property

    Friend Const EditStatisticPass As String = "behälter"


    ''' <summary>
    ''' Remember the range behind the cached CleanedsByDateRange collection, so a call with a
    ''' different range can tell that the cache is stale.
    ''' </summary>
    Private lastDateFromC As DateTime
    Private lastDateToC As DateTime
    ''' <summary>
    ''' Only one range is cached at a time. A call with the same start but another end drops the
    ''' cached collection and builds it again, while repeating the exact pair returns the cached
    ''' one. Callers that alternate between two ranges therefore rebuild it on every call.
    ''' </summary>
    Default Public ReadOnly Property CleanedsByDateRange(dateFrom As DateTime, dateTo As DateTime) As Cleaneds
        Get
            If dateFrom <> lastDateFromC Then
                lastDateFromC = dateFrom
                RemoveCollection(NameOf(CleanedsByDateRange), False)
            End If
            If dateTo <> lastDateToC Then
                lastDateToC = dateTo
                RemoveCollection(NameOf(CleanedsByDateRange), False)
            End If
            If GetCollection(NameOf(CleanedsByDateRange)) Is Nothing Then SetCollection(NameOf(CleanedsByDateRange), New Cleaneds(Me, dateFrom, dateTo))
            Return GetCollection(NameOf(CleanedsByDateRange))
        End Get
    End Property

    Private _SelectedAdrKey As Guid
    ''' <summary>
    ''' Changing the key raises PropertyChanging and PropertyChanged and drops the collections built
    ''' for the old address. The next read of CleanedsAdrsByAdrKey then loads rows for the new key.
    ''' Setting the same key again does nothing.
    ''' </summary>
    Friend Property SelectedAdrKey As Guid

        Get
            Return Me._SelectedAdrKey
        End Get

        Set(value As Guid)

            If Not Me._SelectedAdrKey = value Then
                Me.OnPropertyChanging("SelectedAdrKey")
                Me._SelectedAdrKey = value
                Me.OnPropertyChanged("SelectedAdrKey")
                Me.RemoveCollection("ToursAdrsByAdrKey", True)
                Me.RemoveCollection(NameOf(Me.CleanedsAdrsByAdrKey), True)
            End If
        End Set

    End Property

    ''' <summary>
    ''' Returns True when there is nothing to check: no address, tour or assignment key. Otherwise
    ''' it builds a fresh ToursAdrs for the address. The caller's collection is used instead when
    ''' its row count equals the fresh one's, and count is the only comparison made. The result is
    ''' True when no active entry matches the three keys.
    ''' </summary>
    Friend Function ValidateActiveTours(myCollection As ToursAdrs, tourKey As Guid, adrKey As Guid, toursAdrKey As Guid) As Boolean

        If adrKey = Guid.Empty Then Return True

        Dim mCollection As ToursAdrs
        If tourKey = Guid.Empty Then Return True
        If toursAdrKey = Guid.Empty Then Return True

        mCollection = New ToursAdrs(Me, adrKey)
        If myCollection IsNot Nothing AndAlso myCollection.Count = mCollection.Count Then
            Return Not myCollection.ExistsActive(tourKey, adrKey, toursAdrKey)
        Else
            Return Not mCollection.ExistsActive(tourKey, adrKey, toursAdrKey)
        End If

    End Function

    ''' <summary>
    ''' Built for whatever SelectedAdrKey holds at first access, and kept until that key changes or
    ''' ResetCleaneds runs.
    ''' </summary>
    Friend ReadOnly Property CleanedsAdrsByAdrKey As Cleaneds
        Get
            If Me.GetCollection(NameOf(CleanedsAdrsByAdrKey)) Is Nothing Then
                Me.SetCollection(NameOf(CleanedsAdrsByAdrKey), New Cleaneds(Me, Me.SelectedAdrKey))
            End If
            Return Me.GetCollection(NameOf(CleanedsAdrsByAdrKey))
        End Get
    End Property

    ''' <summary>
    ''' Blank or whitespace IDs are ignored. The True argument is the value ContToAdrToursNld passes
    ''' as noLoadData, so rows come only from the Select below.
    ''' </summary>
    Public Sub RemoveScanIdFromLocation(scanId As String)
        If String.IsNullOrWhiteSpace(scanId) Then Return
        Using cs As ContToAdrTours = New ContToAdrTours(Me, True)
            ' Single quotes are doubled so the ID stays one literal inside the filter expression.
            ' Matching here is exact, unlike the trimmed, case-insensitive grouping in
            ' DeleteDuplicateScanIds.
            cs.Select($"(ScanId = '{scanId.Replace("'", "''")}')", "ScanId")
            If cs.Count > 0 Then
                For Each ct In cs
                    ' Freeing the container records its placement date as the last emptying. A
                    ' pending on-demand cleaning is cancelled along with it.
                    ct.LastEmptying = ct.DeputyDate
                    ct.ScanId = ""
                    If ct.CleanOnDemand = True Then
                        If ct.CleanNextTime = True Then ct.CleanNextTime = False
                    End If
                Next
                ' Saving happens only when at least one row matched.
                cs.Save(False)
            End If
        End Using
    End Sub

    ''' <summary>
    ''' Leaves each scan ID on one container only: of the containers (mirrors and deleted rows
    ''' aside) that carry the same scan ID, the one placed last keeps it, and the others lose it as
    ''' RemoveScanIdFromLocation does. Two cleaning-only places of one address may share a scan ID.
    ''' False when the changes could not be saved.
    ''' </summary>
    Public Function DeleteDuplicateScanIds() As Boolean
        Try
            Using cs As New ContToAdrTours(Me, True)
                ' Leaves out deleted rows, rows without a scan ID and mirror rows, so only real
                ' placements compete for an ID.
                cs.Select($"([IsDeleted] = 0) AND ([ScanId] <> '') AND ([MirrorKey] IS NULL OR [MirrorKey] = '{Guid.Empty}')", "ScanId")
                ' Grouping trims and ignores case under the current culture, so " ab" and "AB"
                ' fall into one group. Groups of one are left alone.
                For Each grp In cs.GroupBy(Function(itm) itm.ScanId.Trim(), StringComparer.CurrentCultureIgnoreCase).Where(Function(g) g.Count > 1)
                    ' A missing DeputyDate counts as DateTime's default and so loses to any set
                    ' date. On equal dates, the descending sort keeps the rows' existing order and
                    ' the first row wins.
                    Dim keep As ContToAdrTour = grp.OrderByDescending(Function(itm) itm.DeputyDate.GetValueOrDefault).First
                    For Each ct In grp
                        If ct Is keep Then Continue For
                        ' The cleaning-only exception is checked only against the kept row. Two
                        ' other rows of one group always lose the ID unless each matches the
                        ' keeper's address.
                        If ct.TourAdr IsNot Nothing AndAlso keep.TourAdr IsNot Nothing AndAlso ct.TourAdr.AdrKey = keep.TourAdr.AdrKey AndAlso
                           ct.TourAdr.CleaningOnly AndAlso keep.TourAdr.CleaningOnly Then Continue For
                        ct.LastEmptying = ct.DeputyDate
                        ct.ScanId = ""
                        If ct.CleanOnDemand AndAlso ct.CleanNextTime Then ct.CleanNextTime = False
                    Next
                Next
                ' With no edits, nothing is written and the result is True. Otherwise the result
                ' is whatever Save reports.
                Return Not cs.HasChanges OrElse cs.Save(False)
            End Using
        Catch ex As Exception
            Return False
        End Try
    End Function

    ''' <summary>
    ''' Drops every cached cleaned collection, so the next read of each property loads fresh rows.
    ''' </summary>
    Friend Sub ResetCleaneds()
        Me.RemoveCollection(NameOf(Me.Cleaneds), True)
        Me.RemoveCollection(NameOf(Me.CleanedsAdrsByAdrKey), True)
        Me.RemoveCollection(NameOf(Me.CleanedsByDateRange), True)
    End Sub

    Friend Sub ResetCleanedStatistics()
        Me.RemoveCollection(NameOf(Me.CleanedStatistics), True)
    End Sub
#Region "IManager"


    Private _application As IApplication
    ''' <summary>
    ''' All table collections work on the data set returned by GallanixDataSet.GetInstance. The
    ''' application reference is only stored and handed out.
    ''' </summary>
    Public Sub New(application As Api.Common.IApplication)
        MyBase.New(GallanixDataSet.GetInstance)
        Me._application = application
    End Sub

    Public Overloads ReadOnly Property Application As IApplication Implements IManager.Application
        Get
            Return Me._application
        End Get
    End Property

    ''' <summary>
    ''' User, company and year are held on the data set rather than on this manager, so the set
    ''' accessors change it directly.
    ''' </summary>
    Public Overloads Property CurrentUser As String Implements IManager.CurrentUser
        Get
            Return Me.DS.CurrentUser
        End Get
        Set(Value As String)
            Me.DS.CurrentUser = Value
        End Set
    End Property

    Public Overloads Property CompanyNr As Integer Implements IManager.CompanyNr
        Get
            Return Me.DS.CompanyNr
        End Get
        Set(Value As Integer)
            Me.DS.CompanyNr = Value
        End Set
    End Property

    Public Overloads Property FinYearNr As Integer Implements IManager.FinYearNr
        Get
            Return Me.DS.FinYearNr
        End Get
        Set(Value As Integer)
            Me.DS.FinYearNr = Value
        End Set
    End Property
#End Region

#Region "Tables"


    ''' <summary>
    ''' Each property in this region creates its collection once and caches it under its own name.
    ''' </summary>
    Public ReadOnly Property Tours As Tours
        Get
            If Me.GetCollection(NameOf(Tours)) Is Nothing Then
                Me.SetCollection(NameOf(Tours), New Tours(Me))
            End If
            Return Me.GetCollection(NameOf(Tours))
        End Get
    End Property

    ''' <summary>
    ''' noLoadData counts only on first creation. Later calls return the cached collection whatever
    ''' they pass, so ToursNld(False) after ToursNld(True) still gives the unloaded one. It is
    ''' cached apart from Tours, so both can exist at once.
    ''' </summary>
    Public ReadOnly Property ToursNld(noLoadData As Boolean) As Tours
        Get
            If Me.GetCollection(NameOf(ToursNld)) Is Nothing Then
                Me.SetCollection(NameOf(ToursNld), New Tours(Me, noLoadData))
            End If
            Return Me.GetCollection(NameOf(ToursNld))
        End Get
    End Property

    Public ReadOnly Property TourTypes As TourTypes
        Get
            If Me.GetCollection(NameOf(TourTypes)) Is Nothing Then
                Me.SetCollection(NameOf(TourTypes), New TourTypes(Me))
            End If
            Return Me.GetCollection(NameOf(TourTypes))
        End Get
    End Property

    Public ReadOnly Property TourTypesNld(noLoadData As Boolean) As TourTypes
        Get
            If Me.GetCollection(NameOf(TourTypesNld)) Is Nothing Then
                Me.SetCollection(NameOf(TourTypesNld), New TourTypes(Me, noLoadData))
            End If
            Return Me.GetCollection(NameOf(TourTypesNld))
        End Get
    End Property

    Public ReadOnly Property ContToAdrTours As ContToAdrTours
        Get
            If Me.GetCollection(NameOf(ContToAdrTours)) Is Nothing Then
                Me.SetCollection(NameOf(ContToAdrTours), New ContToAdrTours(Me))
            End If
            Return Me.GetCollection(NameOf(ContToAdrTours))
        End Get
    End Property

    Public ReadOnly Property ContToAdrToursNld(noLoadData As Boolean) As ContToAdrTours
        Get
            If Me.GetCollection(NameOf(ContToAdrToursNld)) Is Nothing Then
                Me.SetCollection(NameOf(ContToAdrToursNld), New ContToAdrTours(Me, noLoadData))
            End If
            Return Me.GetCollection(NameOf(ContToAdrToursNld))
        End Get
    End Property


    Public ReadOnly Property ToursAdrs As ToursAdrs
        Get
            If Me.GetCollection(NameOf(ToursAdrs)) Is Nothing Then
                Me.SetCollection(NameOf(ToursAdrs), New ToursAdrs(Me))
            End If
            Return Me.GetCollection(NameOf(ToursAdrs))
        End Get
    End Property

    Public ReadOnly Property ToursAdrsNld(noLoadData As Boolean) As ToursAdrs
        Get
            If Me.GetCollection(NameOf(ToursAdrsNld)) Is Nothing Then
                Me.SetCollection(NameOf(ToursAdrsNld), New ToursAdrs(Me, noLoadData))
            End If
            Return Me.GetCollection(NameOf(ToursAdrsNld))
        End Get
    End Property


    Public ReadOnly Property Cleaneds As Cleaneds
        Get
            If Me.GetCollection(NameOf(Cleaneds)) Is Nothing Then
                Me.SetCollection(NameOf(Cleaneds), New Cleaneds(Me))
            End If
            Return Me.GetCollection(NameOf(Cleaneds))
        End Get
    End Property

    Public ReadOnly Property CleanedsNld(noLoadData As Boolean) As Cleaneds
        Get
            If Me.GetCollection(NameOf(CleanedsNld)) Is Nothing Then
                Me.SetCollection(NameOf(CleanedsNld), New Cleaneds(Me, noLoadData))
            End If
            Return Me.GetCollection(NameOf(CleanedsNld))
        End Get
    End Property

    Public ReadOnly Property CleanedStatistics As CleanedStatistics
        Get
            If Me.GetCollection(NameOf(CleanedStatistics)) Is Nothing Then
                Me.SetCollection(NameOf(CleanedStatistics), New CleanedStatistics(Me))
            End If
            Return Me.GetCollection(NameOf(CleanedStatistics))
        End Get
    End Property

    Public ReadOnly Property CleanedStatisticsNld(noLoadData As Boolean) As CleanedStatistics
        Get
            If Me.GetCollection(NameOf(CleanedStatisticsNld)) Is Nothing Then
                Me.SetCollection(NameOf(CleanedStatisticsNld), New CleanedStatistics(Me, noLoadData))
            End If
            Return Me.GetCollection(NameOf(CleanedStatisticsNld))
        End Get
    End Property

#End Region

#Region "IContainersCleaningManager"

    ''' <summary>
    ''' Each interface member returns the same cached instance as the public property, so changes
    ''' made through the interface are seen by callers using the typed property.
    ''' </summary>
    Private ReadOnly Property IContainersCleaningManager_Tours As IDataTableObject Implements IContainersCleaningManager.Tours
        Get
            Return Me.Tours
        End Get
    End Property

    Private ReadOnly Property IContainersCleaningManager_ToursNld(noLoadData As Boolean) As IDataTableObject Implements IContainersCleaningManager.ToursNld
        Get
            Return Me.ToursNld(noLoadData)
        End Get
    End Property

    Private ReadOnly Property IContainersCleaningManager_TourTypes As IDataTableObject Implements IContainersCleaningManager.TourTypes
        Get
            Return Me.TourTypes
        End Get
    End Property

    Private ReadOnly Property IContainersCleaningManager_TourTypesNld(noLoadData As Boolean) As IDataTableObject Implements IContainersCleaningManager.TourTypesNld
        Get
            Return Me.TourTypesNld(noLoadData)
        End Get
    End Property

    Private ReadOnly Property IContainersCleaningManager_ContToAdrTours As IDataTableObject Implements IContainersCleaningManager.ContToAdrTours
        Get
            Return Me.ContToAdrTours
        End Get
    End Property

    Private ReadOnly Property IContainersCleaningManager_ContToAdrToursNld(noLoadData As Boolean) As IDataTableObject Implements IContainersCleaningManager.ContToAdrToursNld
        Get
            Return Me.ContToAdrToursNld(noLoadData)
        End Get
    End Property

    Private ReadOnly Property IContainersCleaningManager_ToursAdrs As IDataTableObject Implements IContainersCleaningManager.ToursAdrs
        Get
            Return Me.ToursAdrs
        End Get
    End Property

    Private ReadOnly Property IContainersCleaningManager_ToursAdrsNld(noLoadData As Boolean) As IDataTableObject Implements IContainersCleaningManager.ToursAdrsNld
        Get
            Return Me.ToursAdrsNld(noLoadData)
        End Get
    End Property

    Private ReadOnly Property IContainersCleaningManager_Cleaneds As IDataTableObject Implements IContainersCleaningManager.Cleaneds
        Get
            Return Me.Cleaneds
        End Get
    End Property

    Private ReadOnly Property IContainersCleaningManager_CleanedsNld(noLoadData As Boolean) As IDataTableObject Implements IContainersCleaningManager.CleanedsNld
        Get
            Return Me.CleanedsNld(noLoadData)
        End Get
    End Property

    Private ReadOnly Property IContainersCleaningManager_CleanedStatistics As IDataTableObject Implements IContainersCleaningManager.CleanedStatistics
        Get
            Return Me.CleanedStatistics
        End Get
    End Property

    Private ReadOnly Property IContainersCleaningManager_CleanedStatisticsNld(noLoadData As Boolean) As IDataTableObject Implements IContainersCleaningManager.CleanedStatisticsNld
        Get
            Return Me.CleanedStatisticsNld(noLoadData)
        End Get
    End Property

#End Region
End Class
