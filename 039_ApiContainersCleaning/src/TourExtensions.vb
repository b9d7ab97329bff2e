' Keeps the sort order of address-tour entries a consecutive 1..n run among active items, and
' moves entries within that run. Public extensions resolve a Tour to its AllLocations collection,
' or a ToursAdr to its ToursAdrs collection, then delegate to private overloads. Module-level
' flags guard the repair and the moves against re-entry, so a nested call returns at once without
' acting. Actual renumbering is left to the collection's SetCorrectlySort and SetSortOrderRpt.
Imports Api.Parts
Module TourExtensions
    ''' <summary>
    ''' Re-entry guard for CheckAndRepairSortOrder; it is set only while its Try block runs and is
    ''' cleared in Finally, even on the early Return True paths.
    ''' </summary>
    Private checkAndRepairSortInProgress As Boolean
    ''' <summary>
    ''' Shared by both public MoveToursAdr overloads, so a move started through either one blocks a
    ''' nested move through the other.
    ''' </summary>
    Friend movingInProgress As Boolean

    <System.Runtime.CompilerServices.Extension>
    Friend Sub UpdateTourList(tour As Tour)
        If tour Is Nothing Then Return

        ' Pending unsaved edits make the whole update a no-op, including the repair and the save.
        If tour.ToursAdrs.HasChanges Then
            Return
        End If

        CheckAndRepairSortOrder(tour.ToursAdrs)
        tour.ToursAdrs.Save(False)
        tour.ResetAllLocations()
        tour.ResetCollectionLocations()
        tour.ResetLocations()
    End Sub

    <System.Runtime.CompilerServices.Extension>
    Friend Function GetNextToursAdrSortOrder(tour As Tour) As Integer
        If tour Is Nothing Then Throw New ArgumentNullException("tour")

        Return GetNextToursAdrSortOrder(tour.AllLocations)
    End Function

    <System.Runtime.CompilerServices.Extension>
    Friend Function GetNextToursAdrSortOrder(toursAdr As ToursAdr) As Integer
        If toursAdr Is Nothing Then Throw New ArgumentNullException("toursAdr")
        Return GetNextToursAdrSortOrder(toursAdr.ToursAdrs)
    End Function

    Private Function GetNextToursAdrSortOrder(toursAdrs As ToursAdrs) As Integer
        If toursAdrs Is Nothing Then Throw New ArgumentNullException("toursAdrs")

        ' An empty list starts numbering at 1.
        If toursAdrs.Count = 0 Then
            Return 1
        End If

        ' Repairs first so the maximum comes from a consecutive run; e.g. active orders 1,2,3 give
        ' 4. Max here also covers inactive items.
        CheckAndRepairSortOrder(toursAdrs)
        Return toursAdrs.Max(Function(itm) itm.SortOrder) + 1
    End Function

    Friend Function CheckAndRepairSortOrder(toursAdrs As ToursAdrs) As Boolean
        If toursAdrs Is Nothing Then Throw New ArgumentNullException("toursAdrs")

        If toursAdrs.Count = 0 Then
            Return False
        End If
        ' A nested call reports False, as if nothing needed repair.
        If checkAndRepairSortInProgress Then
            Return False
        End If
        checkAndRepairSortInProgress = True

        Try
            ' Only active items count here; with none active (0) there is nothing to repair.
            Dim maxSortOrder As Integer = toursAdrs.Where(Function(itm) itm.IsActive).Select(Function(itm) itm.SortOrder).DefaultIfEmpty().Max()

            ' First check: the active count must equal the highest active order. E.g. three active
            ' items at 1,2,5 give 3 versus 5, so the list is renumbered and True is returned.
            If toursAdrs.Where(Function(itm) itm.IsActive).Count <> maxSortOrder Then
                toursAdrs.SetCorrectlySort()
                toursAdrs.SetSortOrderRpt()
                Return True
            End If

            Dim l As List(Of ToursAdr) = toursAdrs.OrderBy(Function(itm) itm.SortOrder).Where(Function(itm) itm.IsActive).
                                                   ToList()
            Dim foundInvalidSortOrder As Boolean = False

            ' The second check catches what the first misses. Orders 1,1,3 pass the count check (3
            ' equals 3), but index 1 expects 2 and finds 1.
            For i As Integer = 0 To l.Count - 1
                If i + 1 <> l(i).SortOrder Then
                    foundInvalidSortOrder = True
                    Exit For
                End If
            Next i
            If foundInvalidSortOrder Then
                toursAdrs.SetCorrectlySort()
                toursAdrs.SetSortOrderRpt()
                Return True
            End If

        Finally
            checkAndRepairSortInProgress = False
        End Try

        Return False
    End Function

    <System.Runtime.CompilerServices.Extension>
    Friend Sub MoveToursAdr(tour As Tour, sourceItem As ToursAdr, oldSortOrder As Integer)
        ' New, unsaved items are never moved.
        If tour Is Nothing OrElse sourceItem Is Nothing OrElse sourceItem.IsNew Then Return
        If movingInProgress Then
            Return
        End If
        movingInProgress = True
        Try
            MoveToursAdr(tour.AllLocations, sourceItem, oldSortOrder)
        Finally
            movingInProgress = False
        End Try
    End Sub

    <System.Runtime.CompilerServices.Extension>
    Friend Sub MoveToursAdr(toursAdr As ToursAdr, sourceItem As ToursAdr, oldSortOrder As Integer)
        If toursAdr Is Nothing OrElse sourceItem Is Nothing OrElse sourceItem.IsNew Then Return
        If movingInProgress Then
            Return
        End If
        movingInProgress = True
        Try
            MoveToursAdr(toursAdr.ToursAdrs, sourceItem, oldSortOrder)
            toursAdr.ResetLoadLocations()
        Finally
            movingInProgress = False
        End Try
    End Sub

    ''' <summary>
    ''' sourceItem may be a different instance from the one held in the list, so the held item is
    ''' looked up by Key. Its SortOrder is first set to the requested target, then read back and
    ''' reset to oldSortOrder, so Move sees it at its original position.
    ''' </summary>
    Private Sub MoveToursAdr(toursAdrs As ToursAdrs, sourceItem As ToursAdr, oldSortOrder As Integer)
        If toursAdrs Is Nothing OrElse sourceItem Is Nothing OrElse sourceItem.IsNew Then Return
        Dim raiseChangeEvents As Boolean = sourceItem.RaiseChangeEvents
        sourceItem.RaiseChangeEvents = False
        Dim oldItem As ToursAdr = toursAdrs.Where(Function(itm) itm.Key = sourceItem.Key).FirstOrDefault()
        If oldItem IsNot Nothing Then
            oldItem.RaiseChangeEvents = False
            oldItem.SortOrder = sourceItem.SortOrder
        End If
        Try
            If oldItem Is Nothing Then Return
            Dim sortOrder As Integer = oldItem.SortOrder
            oldItem.SortOrder = oldSortOrder
            ' The target is clamped to 1..Count, and if no other item holds it the search walks
            ' upward. E.g. with Count 5 a target of 7 becomes 5; if nothing else sits at 5, the
            ' loop passes Count and no move happens.
            If sortOrder < 1 Then
                sortOrder = 1
            End If
            If sortOrder > toursAdrs.Count Then
                sortOrder = toursAdrs.Count
            End If
            Dim newItem As ToursAdr = FindToursAdrBySortOrder(toursAdrs, sortOrder, oldItem.Key)
            While newItem Is Nothing
                sortOrder += 1
                If sortOrder > toursAdrs.Count Then Exit While
                newItem = FindToursAdrBySortOrder(toursAdrs, sortOrder, oldItem.Key)
            End While
            If newItem IsNot Nothing Then
                toursAdrs.Move(oldItem, newItem)
            End If
        Finally
            ' Both items receive the flag sourceItem had on entry, not oldItem's own earlier
            ' value.
            sourceItem.RaiseChangeEvents = raiseChangeEvents
            If oldItem IsNot Nothing Then
                oldItem.RaiseChangeEvents = raiseChangeEvents
            End If
        End Try
    End Sub

    ''' <summary>
    ''' Returns the first item at the given order whose key differs from excludeKey, or Nothing when
    ''' none matches.
    ''' </summary>
    Private Function FindToursAdrBySortOrder(toursAdrs As ToursAdrs, sortOrder As Integer,
                                             excludeKey As Guid) As ToursAdr
        If toursAdrs Is Nothing Then Throw New ArgumentNullException("toursAdrs")

        If toursAdrs.Count = 0 Then
            Return Nothing
        End If

        Return toursAdrs.Where(Function(itm) itm.SortOrder = sortOrder AndAlso itm.Key <> excludeKey).
            FirstOrDefault()
    End Function


End Module
