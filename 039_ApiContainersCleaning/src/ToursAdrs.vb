' Holds the tour-to-address assignment rows of tblTourToAdr. A list can be scoped to a parent
' Tour, to a parent collection site (another ToursAdr) or to one address through a filter string,
' and inserts stamp the parent keys on new rows. Move sends a reorder to either the load locations
' (LocationType 3) or the other locations of the same tour. MoveCore then shifts SortOrder values,
' saves, recomputes the report order, resets the tour's cached lists and refreshes.
' SetCorrectlySort and SetSortOrderRpt renumber rows per tour. The mirror methods keep container
' values consistent across the other assignments held in this list.
Imports System.Data
Imports System.Text
Imports Api.Parts
Imports Api.Address
Imports Ixtelix.Data
Imports Ixtelix.Core
Imports Gallanix.Dal
Imports System.ComponentModel
Imports System.ComponentModel.DataAnnotations
Imports Ixtelix.Core.Logging


''' <summary>
''' The metadata sets SortOrder as the default sort, and the constructors below pass "SortOrder"
''' explicitly whenever the caller gives no sort.
''' </summary>
<Description("Tabelle: tblTourToAdr. Tour asignement to adresses")>
<DisplayName("Adresse in Tour")>
<GridEditable(True)>
<EntityClassMetadata(TableName:="tblTourToAdr", DataTableName:="TourToAdr", ConflictOption:=ConflictOption.OverwriteChanges, FilteringOnServer:=True, DefaultSort:="SortOrder")>
Public Class ToursAdrs
    Inherits Table(Of ToursAdr, ContainersCleaningManager)

#Region "Constructors"

    Friend Sub New(ByVal manager As ContainersCleaningManager)
        MyBase.New(manager)
    End Sub

    Friend Sub New(ByVal manager As ContainersCleaningManager, ByVal noLoadData As Boolean)
        MyBase.New(manager, noLoadData)
    End Sub

    Friend Sub New(ByVal manager As ContainersCleaningManager, ByVal filterExpression As String, ByVal sort As String)
        MyBase.New(manager, Nothing, filterExpression, sort)
    End Sub

    ''' <summary>
    ''' Same as the filter-and-sort constructor but fixes the sort to SortOrder, so rows come in
    ''' tour order.
    ''' </summary>
    Friend Sub New(ByVal manager As ContainersCleaningManager, ByVal filterExpression As String)
        MyBase.New(manager, Nothing, filterExpression, "SortOrder")
    End Sub

    Friend Sub New(ByVal manager As ContainersCleaningManager, ByVal getList As Func(Of IEnumerable(Of ToursAdr)), ByVal sort As String, ByVal sourceList As ToursAdrs)
        MyBase.New(manager, getList, sort, sourceList)
    End Sub

    Friend Sub New(ByVal manager As ContainersCleaningManager, ByVal getList As Func(Of IEnumerable(Of ToursAdr)), ByVal sourceList As ToursAdrs)
        MyBase.New(manager, getList, "SortOrder", sourceList)
    End Sub
    Friend Sub New(ByVal manager As ContainersCleaningManager, ByVal tour As Tour)
        ' Loads only rows whose TourKey equals the tour's key, for example "([TourKey] = '<tour
        ' key>')", and registers the tour under "Tour" so the Tour property and InsertItemCore can
        ' use it; a Nothing tour fails on tour.Key.
        MyBase.New(manager, Nothing, $"([TourKey] = '{tour.Key.ToString()}')", "SortOrder")
        Me.SetParentObj("Tour", tour)
    End Sub

    Friend Sub New(ByVal manager As ContainersCleaningManager, ByVal toursAdr As ToursAdr)
        ' Loads the child rows whose CollectionSiteKey points at the given row and registers that
        ' row as "CollectionSite", which Place, Street, InsertItem and MoveCore read.
        MyBase.New(manager, Nothing, $"([CollectionSiteKey] = '{toursAdr.Key.ToString()}')", "SortOrder")
        Me.SetParentObj("CollectionSite", toursAdr)
    End Sub

#End Region ' Constructors

#Region "Parent objects"

    ''' <summary>
    ''' Only the constructors that call SetParentObj("Tour", ...) register this parent;
    ''' InsertItemCore and MoveCore check it for Nothing before use.
    ''' </summary>
    Friend ReadOnly Property Tour() As Tour
        Get
            Return Me.GetParentObj(Of Tour)("Tour")
        End Get
    End Property

    Friend ReadOnly Property CollectionSite() As ToursAdr
        Get
            Return Me.GetParentObj(Of ToursAdr)("CollectionSite")
        End Get
    End Property

#End Region ' Parent objects

    <Browsable(False)>
    <System.ComponentModel.ReadOnly(True)>
    <Obsolete("Bitte verwenden Sie ab sofort das Property ""Manager""!" & vbNewLine &
              "Please use the ""Manager"" property from now on!")>
    Public ReadOnly Property ContainersCleaningManager() As ContainersCleaningManager
        Get
            Return MyBase.Manager
        End Get
    End Property

    Public Function ItemByPk(ByVal key As Guid) As ToursAdr
        ' The Count guard returns Nothing for an empty list; otherwise the result is the first row
        ' whose Key equals key, or Nothing when no row matches.
        Return If(Me.Count <= 0, Nothing, Me.Where(Function(itm) Equals(itm.Key, key)).FirstOrDefault())
    End Function

    ''' <summary>
    ''' Stamps the parent keys on each inserted row so a row added to a tour-scoped or site-scoped
    ''' list belongs to that parent when saved; if both parents are set, both keys are written, and
    ''' a Nothing item reaches the base unchanged.
    ''' </summary>
    Protected Overrides Sub InsertItemCore(ByVal index As Integer, ByVal item As ToursAdr)
        If item IsNot Nothing Then
            If Me.Tour IsNot Nothing Then
                item.TourKey = Me.Tour.Key
            End If
            If Me.CollectionSite IsNot Nothing Then
                item.CollectionSiteKey = Me.CollectionSite.Key
            End If
        End If

        MyBase.InsertItemCore(index, item)
    End Sub

#Region "Refresh methods"

    Friend Sub New(ByVal parent As ContainersCleaningManager, ByVal list As IEnumerable(Of ToursAdr), ByVal source As ToursAdrs)
        MyBase.New(parent, list, "SortOrder", source)
    End Sub

    ''' <summary>
    ''' A view of the tour's own stops (its ToursAdrs are the source).
    ''' </summary>
    Friend Sub New(ByVal parent As ContainersCleaningManager, ByVal tour As Tour, ByVal getList As Func(Of IEnumerable(Of ToursAdr)))
        Me.New(parent, tour, getList, tour.ToursAdrs)
    End Sub

    Friend Sub New(ByVal parent As ContainersCleaningManager, ByVal tour As Tour, ByVal getList As Func(Of IEnumerable(Of ToursAdr)), ByVal source As ToursAdrs)
        MyBase.New(parent, getList, "SortOrder", source)
        Me.SetParentObj("Tour", tour)
    End Sub

    ''' <summary>
    ''' Besides filtering by the getList delegate, this pass links every loaded row to the parent
    ''' site through SetToursAdr; InsertItem does the same for rows added later.
    ''' </summary>
    Friend Sub New(ByVal parent As ContainersCleaningManager, ByVal toursAdr As ToursAdr, ByVal getList As Func(Of IEnumerable(Of ToursAdr)), ByVal source As ToursAdrs)
        MyBase.New(parent, getList, "SortOrder", source)
        Me.SetParentObj("CollectionSite", toursAdr)

        If Me.Count > 0 Then
            For Each itm As ToursAdr In Me
                itm.SetToursAdr(toursAdr)
            Next
        End If
    End Sub

#End Region ' Refresh methods

    Friend Sub New(ByVal parent As ContainersCleaningManager, ByVal adrKey As Guid)
        ' Filters by AdrKey and registers no parent object, so Tour and CollectionSite stay unset
        ' and inserts into this list get no keys stamped.
        MyBase.New(parent, Nothing, CreateFilterStringByAddress(adrKey), "SortOrder")
    End Sub

    Private Shared Function CreateFilterStringByAddress(adrKey As Guid) As String
        ' Builds a filter of the same shape as the key filters above, "([AdrKey] = '<adrKey>')",
        ' with the column name wrapped in square brackets through AddBrackets.
        Dim sb As New StringBuilder()
        sb.Append("(")
        sb.Append(Ixtelix.Core.TypeExtensions.AddBrackets("AdrKey", "["c, "]"c))
        sb.Append(" = '")
        sb.Append(adrKey.ToString())
        sb.Append("')")

        Return sb.ToString()
    End Function

    Public ReadOnly Property Place() As String
        Get
            ' Place and Street give an empty string when the list has no collection-site parent.
            Return If(CollectionSite Is Nothing, String.Empty, CollectionSite.Place)
        End Get
    End Property

    Public ReadOnly Property Street() As String
        Get
            Return If(CollectionSite Is Nothing, String.Empty, CollectionSite.Street)
        End Get
    End Property

    Protected Overrides Sub InsertItem(ByVal index As Integer, ByVal item As ToursAdr)
        ' Links a new row to the parent site before the base insert runs; nothing is linked when
        ' there is no site parent or the item is Nothing.
        If CollectionSite IsNot Nothing AndAlso item IsNot Nothing Then
            item.SetToursAdr(CollectionSite)
        End If
        MyBase.InsertItem(index, item)
    End Sub

    ''' <summary>
    ''' True when the list holds the row of the same key (028 AddressToursViewModel asks whether
    ''' an assignment is one of a tour's locations).
    ''' </summary>
    Public Function Exists(item As ToursAdr) As Boolean
        If item Is Nothing Then Return False
        ' Compares keys only, so a different instance carrying the same key counts as present.
        Return Me.Any(Function(itm) itm.Key = item.Key)
    End Function

    ''' <summary>
    ''' True when an active row exists for the same tour and address other than the row with
    ''' toursAdrKey; any empty key or an empty list gives False. Example: rows R1 (tour T, address
    ''' A, active) and R2 (T, A); asking for T, A, R2 finds R1 and returns True, but if R1 is
    ''' inactive it returns False.
    ''' </summary>
    Public Overloads Function ExistsActive(ByVal tourKey As Guid, ByVal adrKey As Guid, ByVal toursAdrKey As Guid) As Boolean
        If adrKey = Guid.Empty Then
            Return False
        ElseIf tourKey = Guid.Empty Then
            Return False
        ElseIf toursAdrKey = Guid.Empty Then
            Return False
        ElseIf Me.Count = 0 Then
            Return False
        ElseIf Me.Where(Function(itm As ToursAdr) itm.TourKey = tourKey AndAlso
                                                   itm.AdrKey = adrKey AndAlso
                                                   itm.IsActive AndAlso
                                                   itm.Key <> toursAdrKey).Count() > 0 Then
            Return True
        Else
            Return False
        End If
    End Function

    ''' <summary>
    ''' Copies the values of a container to its master and mirrors as the other assignments of
    ''' this list hold them (keys, link and own flags excepted, as the container's own copy does).
    ''' </summary>
    Friend Sub UpdateItemsWithMirror(ByVal item As ContToAdrTour)
        ' Rows without a key are skipped, because an empty key could falsely match empty mirror
        ' keys below.
        If item Is Nothing OrElse item.Key = Guid.Empty Then Return
        ' The master is the container itself unless it is a mirror, in which case it is its
        ' MirrorKey; a mirror with no MirrorKey yields Guid.Empty.
        Dim masterKey As Guid = If(item.IsMirror, item.MirrorKey.GetValueOrDefault, item.Key)
        ' The assignment that holds the edited container itself is skipped.
        For Each toursAdr In Me.Where(Function(itm) itm.Key <> item.TourAdrKey)
            ' Picks the master and every mirror of it in the other assignments, excluding the
            ' edited container itself.
            For Each ct In toursAdr.ContToAdrTours.Where(Function(itm) itm.Key <> item.Key AndAlso (itm.Key = masterKey OrElse itm.MirrorKey.GetValueOrDefault = masterKey))
                Dim raiseChangeEvents = ct.RaiseChangeEvents
                ' Change events are muted while values are copied and the earlier flag is restored
                ' afterwards, so the bulk copy does not raise a notification per property.
                ct.RaiseChangeEvents = False
                ' The excluded properties keep each copy's own identity, owning assignment, mirror
                ' link and its TempLocated and IsDeleted flags.
                item.CopyPropertyValues(ct, NameOf(ContToAdrTour.Key), NameOf(ContToAdrTour.TourAdrKey), NameOf(ContToAdrTour.MirrorKey), NameOf(ContToAdrTour.TempLocated), NameOf(ContToAdrTour.IsDeleted))
                ct.RaiseChangeEvents = raiseChangeEvents
            Next
        Next
    End Sub

    ''' <summary>
    ''' A container left its assignment: the other assignments of this list that still show one of
    ''' its mirrors load their containers again, so the mirrors removed with it go as well.
    ''' </summary>
    Friend Sub RemoveItemsWithMirror(ByVal item As ContToAdrTour)
        If item Is Nothing OrElse item.Key = Guid.Empty Then Return
        For Each toursAdr In Me.Where(Function(itm) itm.Key <> item.TourAdrKey)
            ' Only assignments holding a mirror of the removed container reload it: Requery
            ' fetches the rows again, and ResetContToAdrTours then drops the cached relation so
            ' the removed mirrors disappear.
            If toursAdr.ContToAdrTours.Any(Function(itm) itm.MirrorKey.GetValueOrDefault = item.Key) Then
                toursAdr.ContToAdrTours.Requery()
                toursAdr.ResetContToAdrTours()
            End If
        Next
    End Sub

    Public Function GetAllByTour(ByVal tourKey As Guid) As IEnumerable(Of ToursAdr)
        ' Highest SortOrder first, the reverse of the list's default ascending sort.
        Return Me.Where(Function(itm) itm.TourKey = tourKey).OrderByDescending(Function(itm) itm.SortOrder)
    End Function

    ''' <summary>
    ''' Verschiebe Standorte untereinander
    ''' </summary>
    ''' <param name="sourceItem">Zu verschiebender Standort</param>
    ''' <param name="targetItem">Ziel Standort</param>
    Friend Sub Move(ByVal sourceItem As ToursAdr, ByVal targetItem As ToursAdr)
        If Me.Count = 0 Then Return
        ' Null source or target items are not checked and would fail here.
        If sourceItem.TourKey <> targetItem.TourKey Then Return   ' nur Standorte der gleichen Tour sind untereinander austauschbar

        ' The target's type chooses the numbering range: load locations (type 3) and other
        ' locations each keep their own SortOrder sequence.
        If targetItem.LocationType = 3 Then
            MoveLoadLocation(sourceItem, targetItem)
        Else
            MoveLocation(sourceItem, targetItem)
        End If
    End Sub

    ''' <summary>
    ''' Verscheibe Ladestandorten untereinander
    ''' </summary>
    ''' <param name="sourceItem">Zu verschiebender Ladestandort</param>
    ''' <param name="targetItem">Ziel Ladestandort</param>
    Private Sub MoveLoadLocation(ByVal sourceItem As ToursAdr, ByVal targetItem As ToursAdr)
        If targetItem.LocationType = 3 AndAlso sourceItem.LocationType <> 3 Then Return   ' auf Ladestandorte nur Ladestandorte verschieben
        ' The view holds all load locations of the target's tour, with this list as its source.
        Dim loadLocationList = New ToursAdrs(Me.Manager, Me.Where(Function(itm) itm.LocationType = 3 _
                                                                                AndAlso itm.TourKey = targetItem.TourKey), Me)

        If loadLocationList.Count = 0 Then              ' erster Ladestandort für trägt Fahrt
            ' Nothing is saved on this path; the new order lives only in memory until something
            ' else saves the item.
            sourceItem.SortOrder = 1
            Return
        End If

        Me.MoveCore(loadLocationList, sourceItem, targetItem)
    End Sub

    ''' <summary>
    ''' Verschiebe Standorten untereinander
    ''' </summary>
    ''' <param name="sourceItem">Zu verschiebender Standort</param>
    ''' <param name="targetItem">Ziel Standort</param>
    Private Sub MoveLocation(ByVal sourceItem As ToursAdr, ByVal targetItem As ToursAdr)
        If targetItem.LocationType <> 3 AndAlso sourceItem.LocationType = 3 Then Return   ' Ladestandorte können nicht auf Standorte verschoben werden
        ' The view holds the target tour's non-load locations, with this list as its source.
        Dim locationList = New ToursAdrs(Me.Manager, Me.Where(Function(itm) itm.LocationType <> 3 _
                                                                            AndAlso itm.TourKey = targetItem.TourKey), Me)
        If locationList.Count = 0 Then                  ' erster  Standort einer Tour
            sourceItem.SortOrder = 1
            Return
        End If

        Me.MoveCore(locationList, sourceItem, targetItem)
    End Sub

    Private Sub MoveCore(ByVal locationList As ToursAdrs,
                         ByVal sourceItem As ToursAdr,
                         ByVal targetItem As ToursAdr)
        ' An empty list returns without saving or refreshing anything.
        If locationList Is Nothing Then Throw New ArgumentNullException("locationList")
        If locationList.Count = 0 Then Return

        Try
            Dim raiseChangeEventsSource = sourceItem.RaiseChangeEvents
            Dim raiseChangeEventsTarget = targetItem.RaiseChangeEvents
            ' Events stay off on both items while SortOrder values shift and are restored before
            ' saving.
            sourceItem.RaiseChangeEvents = False
            targetItem.RaiseChangeEvents = False

            ' The target's SortOrder is captured first because the target itself may be in the
            ' shifted set and change.
            Dim sortOrder = targetItem.SortOrder
            ' New item, SortOrder 0: every row at or after the target moves up one and the item
            ' takes the target's old slot. Example: target 3 in rows 1 to 5 gives 3, 4, 5 becoming
            ' 4, 5, 6 and the item 3. If no row qualifies, the item goes after the current
            ' maximum.
            If sourceItem.SortOrder = 0 Then                        ' source Item ist neu
                Dim updateList = locationList.Where(Function(itm) itm.SortOrder >= targetItem.SortOrder).OrderBy(Function(itm) itm.SortOrder).ToList()
                If updateList.Count > 0 Then
                    For Each itm In updateList
                        Dim raiseChangeEventsItem = itm.RaiseChangeEvents
                        itm.RaiseChangeEvents = False
                        itm.SortOrder += 1
                        itm.RaiseChangeEvents = raiseChangeEventsItem
                    Next
                    sourceItem.SortOrder = sortOrder
                Else
                    sourceItem.SortOrder = locationList.Max(Function(itm) itm.SortOrder) + 1
                End If

            ElseIf sourceItem.SortOrder > targetItem.SortOrder Then ' Source Item ist höher als das Target Item
                Dim updateList = locationList.Where(Function(itm) itm.SortOrder > 0 _
                                                    AndAlso (itm.SortOrder > targetItem.SortOrder _
                                                    And itm.SortOrder < sourceItem.SortOrder)).OrderBy(Function(itm) itm.SortOrder).ToList()
                If updateList.Count > 0 Then
                    For Each itm In updateList
                        Dim raiseChangeEventsItem = itm.RaiseChangeEvents
                        itm.RaiseChangeEvents = False
                        itm.SortOrder += 1
                        itm.RaiseChangeEvents = raiseChangeEventsItem
                    Next
                    sourceItem.SortOrder = sortOrder + 1
                End If
            Else                                                    ' Source Item ist kleiner als das Target Item
                Dim updateList = locationList.Where(Function(itm) itm.SortOrder > 0 _
                                                    AndAlso (itm.SortOrder > sourceItem.SortOrder _
                                                    And itm.SortOrder <= targetItem.SortOrder)).OrderBy(Function(itm) itm.SortOrder).ToList()
                If updateList.Count > 0 Then
                    For Each itm In updateList
                        Dim raiseChangeEventsItem = itm.RaiseChangeEvents
                        itm.RaiseChangeEvents = False
                        itm.SortOrder -= 1
                        itm.RaiseChangeEvents = raiseChangeEventsItem
                    Next
                    sourceItem.SortOrder = sortOrder
                End If
            End If

            sourceItem.RaiseChangeEvents = raiseChangeEventsSource
            targetItem.RaiseChangeEvents = raiseChangeEventsTarget

            ' The shifted rows are saved before CheckAndRepairSortOrder runs. Report numbering is
            ' then rebuilt on the whole tour when the list is site-scoped, otherwise on this list.
            locationList.Save(False)
            TourExtensions.CheckAndRepairSortOrder(locationList)
            If CollectionSite IsNot Nothing Then
                CollectionSite.Tour.AllLocations.SetSortOrderRpt()
                CollectionSite.Tour.AllLocations.Save(False)
            Else
                Me.SetSortOrderRpt()
            End If

            targetItem.Save(False)
            sourceItem.Save(False)
            Me.Save(False)

            ' The parent tour's cached relations and location lists are reset so they reload with
            ' the new order.
            If Me.Tour IsNot Nothing Then
                ' Das Parent-Objekt muss auch aktualisiert werden.
                Me.Tour.ResetRelObjects(True)
                Me.Tour.ResetAllLocations()
                Me.Tour.ResetCollectionLocations()
                Me.Tour.ResetLocations()
            End If
            Me.Refresh()

        Catch ex As Exception
            ' Any failure is rethrown as InvalidOperationException with the original as inner
            ' exception.
            Throw New InvalidOperationException("MoveCore - Fehler beim verschieben eines Standorts.", ex)
        End Try

        Me.Refresh()
    End Sub

    ''' <summary>
    ''' Setze ToursAdrs.SortOrder für alle Standorte und Ladestandorte in allen Tour neu auf.
    ''' </summary>
    Friend Sub SetCorrectlySort()
        If Me.Count = 0 Then Return

        ' Ordinary locations and load locations are numbered independently, each from 1.
        SetCorrectlySortLocations()
        SetCorrectlySortLoadLocations()
    End Sub

    ''' <summary>
    ''' Setze ToursAdrs.SortOrder für alle Standorte in allen Tour neu auf.
    ''' </summary>
    Private Sub SetCorrectlySortLocations()
        If Me.Count = 0 Then Return

        ' Only active non-load rows are renumbered, per tour in their current order; inactive rows
        ' keep their values. Example: tour A with 2, 5, 9 becomes 1, 2, 3, and tour B starts again
        ' at 1.
        Dim locList = Me.Where(Function(itm) itm.IsActive _
                                             AndAlso itm.LocationType <> 3) _
                        .OrderBy(Function(itm) itm.TourKey).ThenBy(Function(itm) itm.SortOrder).ToList()
        If locList.Count = 0 Then Return

        Dim currentTourKey As Guid = Guid.Empty
        Dim sortOrderCounter As Integer = 1

        For Each itm In locList
            Dim raiseChangeEvents = itm.RaiseChangeEvents
            itm.RaiseChangeEvents = False

            If currentTourKey <> itm.TourKey Then
                currentTourKey = itm.TourKey
                sortOrderCounter = 1
            End If
            itm.SortOrder = sortOrderCounter
            sortOrderCounter += 1

            itm.RaiseChangeEvents = raiseChangeEvents
        Next
    End Sub

    ''' <summary>
    ''' Setze ToursAdrs.SortOrder für alle Ladestandorte in allen Tour neu auf.
    ''' </summary>
    Private Sub SetCorrectlySortLoadLocations()
        If Me.Count = 0 Then Return

        ' Load locations, inactive ones included, restart at 1 for each tour and, inside it, for
        ' each collection site. Example: site X rows 4 and 7 become 1 and 2, and site Y starts at
        ' 1.
        Dim locList = Me.Where(Function(itm) itm.LocationType = 3) _
                        .OrderBy(Function(itm) itm.TourKey).ThenBy(Function(itm) itm.CollectionSiteKey).ThenBy(Function(itm) itm.SortOrder).ToList()
        If locList.Count = 0 Then Return

        Dim currentTourKey As Guid = Guid.Empty
        Dim currentCollectionKey As Guid = Guid.Empty
        Dim sortOrderCounter As Integer = 1

        For Each itm In locList
            Dim raiseChangeEvents = itm.RaiseChangeEvents
            itm.RaiseChangeEvents = False

            If currentTourKey <> itm.TourKey Then
                currentTourKey = itm.TourKey
                ' Clearing the site key on a tour change makes the site check below compare
                ' against the new tour's first site.
                currentCollectionKey = Guid.Empty
                sortOrderCounter = 1
            End If
            If currentCollectionKey <> itm.CollectionSiteKey Then
                currentCollectionKey = itm.CollectionSiteKey
                sortOrderCounter = 1
            End If
            itm.SortOrder = sortOrderCounter
            sortOrderCounter += 1

            itm.RaiseChangeEvents = raiseChangeEvents
        Next
    End Sub

    Friend Sub SetSortOrderRpt()
        If Me.Count = 0 Then Return

        ' Report numbering counts non-load rows per tour in SortOrder order from 1. The children
        ' of a type 2 row take the numbers right after it, and the counter continues past them.
        ' Example: S1 of type 2 with children C1 and C2, then S2, gives 1, 2, 3, 4.
        Dim locationList = Me.Where(Function(itm) itm.LocationType <> 3).
                                OrderBy(Function(itm) itm.TourKey).
                                ThenBy(Function(itm) itm.SortOrder).
                                ToList()
        If locationList.Count = 0 Then Return

        Dim tourKey = Guid.Empty
        Dim num As Integer = 0
        For Each adr In locationList
            Dim raiseChangeEvents = adr.RaiseChangeEvents
            adr.RaiseChangeEvents = False

            If tourKey <> adr.TourKey Then
                tourKey = adr.TourKey
                num = 0
            End If
            num += 1
            adr.SortOrderRpt = num

            If adr.LocationType = 2 Then
                ' The children are refreshed first so the numbering uses their current rows and
                ' order.
                adr.ToursAdrs.Refresh()
                For Each itm In adr.ToursAdrs
                    itm.RaiseChangeEvents = False
                    num += 1
                    itm.SortOrderRpt = num
                    itm.RaiseChangeEvents = True
                Next
            End If

            adr.RaiseChangeEvents = raiseChangeEvents
        Next
    End Sub

End Class
