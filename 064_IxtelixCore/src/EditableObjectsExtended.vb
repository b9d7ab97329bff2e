Imports System.ComponentModel

''' <summary>
''' Basisklasse zur Verwaltung von Sammlungen von Objekten vom Typ <see cref="EditableObjectExtended"/>.
''' </summary>
''' <remarks>Unterstützt das bearbeitbare Objektmodell um davon abgeleitete Klassen auf Änderungen zu überwachen.</remarks>
<Serializable()> Public MustInherit Class EditableObjectsExtended(Of T As EditableObjectExtended)
    Inherits EditableObjects(Of T)
    Implements INotifyHasChanges, INotifyChangesCommitted

#Region "Internal Fields"
    ''' <summary>
    ''' Set on the first structural change or when an item reports changes; cleared by
    ''' AcceptChanges, by RejectChanges, or when no item reports changes any more and no item
    ''' was added or removed.
    ''' </summary>
    Private _hasChanges As Boolean = False

    ''' <summary>
    ''' Liste zum Speichern des letzten Zustandes der Objekte.
    ''' </summary>
    ''' <remarks>Ist HasChanges False, ist der Zustand aller Objekte unverändert. Wird von daher nicht mitserialisiert.</remarks>
    <NonSerialized()> Private unchangedList As List(Of T)
#End Region

#Region "Constructors"
    Protected Sub New()
        MyBase.New()
    End Sub

    Protected Sub New(collection As System.Collections.Generic.IEnumerable(Of T))
        MyBase.New(collection)
    End Sub

#End Region

#Region "Public Methods"
    Public ReadOnly Property HasChanges As Boolean
        Get
            Return _hasChanges
        End Get
    End Property

    ''' <summary>
    ''' Does nothing when HasChanges is False, so a collection without changes raises no events.
    ''' </summary>
    Public Overridable Sub AcceptChanges() Implements INotifyChangesCommitted.AcceptChanges
        Dim bHadChanges As Boolean = HasChanges
        If (HasChanges) Then
            For Each obj As T In Me
                obj.AcceptChanges()
            Next

            BackupList()
            OnAcceptChangesCommittedCore(bHadChanges)
            ' The flag is cleared only after the commit event, so handlers still see HasChanges as
            ' True.
            SetNoHasChanges()
        End If
    End Sub

    Public Overridable Sub RejectChanges() Implements INotifyChangesCommitted.RejectChanges
        Dim bHadChanges As Boolean = HasChanges
        If HasChanges Then
            ' Sort key and direction are saved here and set again after the list is rebuilt and
            ' the items have rejected their changes.
            Dim strKey As String = Sort
            Dim dir As ListSortDirection = Direction
            ' Runs while _hasChanges is still True, so the Clear inside RestoreList does not take
            ' a new backup over the snapshot being restored.
            RestoreList()
            For Each obj As T In Me
                obj.RejectChanges()
            Next

            Sort = strKey
            Direction = dir
            OnRejectChangesCommittedCore(bHadChanges)
            SetNoHasChanges()
        End If
    End Sub

    ''' <summary>
    ''' Nothing items are allowed; they get no handlers but still mark the collection as changed.
    ''' </summary>
    Protected Overrides Sub InsertItem(ByVal index As Integer, ByVal item As T)
        If (Not item Is Nothing) Then
            AddHandlerInternal(item)
        End If

        ' The backup is taken only on the first change since the last accept or reject; later
        ' changes do not overwrite it.
        If Not _hasChanges Then
            BackupList()
            SetHasChanges()
        End If
        MyBase.InsertItem(index, item)
    End Sub

    Protected Overrides Sub RemoveItem(ByVal index As Integer)
        Dim item As T
        ' The item is read before the base removal, because afterwards the index no longer points
        ' to it.
        item = Me(index)
        If (Not item Is Nothing) Then
            RemoveHandlerInternal(item)
        End If

        If Not _hasChanges Then
            BackupList()
            SetHasChanges()
        End If
        MyBase.RemoveItem(index)
    End Sub

    Protected Overrides Sub ClearItems()
        If Not _hasChanges Then
            BackupList()
            SetHasChanges()
        End If
        MyBase.ClearItems()
    End Sub

#End Region

#Region "Private Methods"

    ''' <summary>
    ''' Sichert den letzten unveränderten Zustend der Liste
    ''' </summary>
    Private Sub BackupList()
        ' Created on demand because the field is not serialized and is Nothing after
        ' deserialization. The snapshot is rebuilt only when its count differs from
        ' OriginalListCount.
        If unchangedList Is Nothing Then unchangedList = New List(Of T)

        'Restore List and remove Handlers (but only if Collection was changed)
        If (Not (unchangedList.Count = OriginalListCount)) Then
            ' Handlers come off the old snapshot items first, so items in both lists are not
            ' subscribed twice.
            For Each itm As T In unchangedList
                RemoveHandlerInternal(itm)
            Next
            unchangedList.Clear()
            unchangedList.AddRange(OriginalList)
            For Each itm As T In unchangedList
                AddHandlerInternal(itm)
            Next
        End If
    End Sub

    Private Sub RestoreList()
        ' Skipped when no backup exists or the snapshot count equals OriginalListCount; then the
        ' items stay and only reject their own changes.
        If unchangedList IsNot Nothing AndAlso (Not unchangedList.Count = OriginalListCount) Then
            'Remove current Handlers
            For Each itm As T In Me
                RemoveHandlerInternal(itm)
            Next

            'Restore List and add Handlers
            '    Changes in der Collection und der einzelnen Elemente überschreiben
            Clear()
            AddRange(unchangedList)
            For Each itm As T In Me
                AddHandlerInternal(itm)
            Next

            ' Reset with index -1 makes bound lists reload everything, since positions before and
            ' after the restore do not correspond.
            If RaiseListChangedEvents Then
                'The Data has changed completely, so we raise the Reset event
                OnListChanged(New ListChangedEventArgs(ListChangedType.Reset, -1))
                OnCollectionReset()
            End If
        End If

    End Sub

    Private Sub AddHandlerInternal(ByVal item As T)
        If (Not item Is Nothing) Then
            ' An item already subscribed, e.g. through InsertItem, keeps one subscription.
            RemoveHandlerInternal(item)
            AddHandler item.HasChangesChanged, AddressOf OnHasChangesChanged
            AddHandler item.AcceptChangesCommitted, AddressOf OnAcceptChangesCommitted
            AddHandler item.RejectChangesCommitted, AddressOf OnRejectChangesCommitted
        End If
    End Sub

    Private Sub RemoveHandlerInternal(ByVal item As T)
        If (Not item Is Nothing) Then
            RemoveHandler item.HasChangesChanged, AddressOf OnHasChangesChanged
            RemoveHandler item.AcceptChangesCommitted, AddressOf OnAcceptChangesCommitted
            RemoveHandler item.RejectChangesCommitted, AddressOf OnRejectChangesCommitted
        End If
    End Sub

    ''' <summary>
    ''' Raises HasChangesChanged only on the transition from False to True; repeated calls are
    ''' silent.
    ''' </summary>
    Protected Sub SetHasChanges()
        If (Not _hasChanges) Then
            _hasChanges = True
            OnHasChangesChanged(_hasChanges)
        End If
    End Sub

    Private Sub INotifyHasChanges_SetHasChanges() Implements INotifyHasChanges.SetHasChanges
        Me.SetHasChanges()
    End Sub

    Protected Sub SetNoHasChanges()
        If (_hasChanges) Then
            _hasChanges = False
            OnHasChangesChanged(_hasChanges)
        End If
    End Sub

    Private Sub INotifyHasChanges_SetNoHasChanges() Implements INotifyHasChanges.SetNoHasChanges
        Me.SetNoHasChanges()
    End Sub

    ''' <summary>
    ''' Added or removed items keep the flag; otherwise an empty collection counts as unchanged,
    ''' and the flag is cleared only when no item reports changes.
    ''' </summary>
    Private Sub TrySetNoHaschanges()
        If unchangedList IsNot Nothing AndAlso (Not unchangedList.Count = OriginalListCount) Then Exit Sub

        If (Me.Count = 0) Then
            SetNoHasChanges()
            Exit Sub
        End If

        If (Me.Where(Function(itm As T) itm.HasChanges).Count = 0) Then
            SetNoHasChanges()
        End If
    End Sub
#End Region

#Region "Event-Handlers"

    ''' <summary>
    ''' One item with changes marks the collection; an item without changes triggers a recheck of
    ''' all items, since others may still have changes.
    ''' </summary>
    Private Overloads Sub OnHasChangesChanged(sender As Object, e As HasChangesEventArgs)
        If e.HasChanges Then
            SetHasChanges()
        Else
            TrySetNoHaschanges()
        End If
    End Sub

    ''' <summary>
    ''' Forwards an item's commit with the item's HasChanges value, so collection listeners also see
    ''' item-level accepts.
    ''' </summary>
    Private Overloads Sub OnAcceptChangesCommitted(sender As Object, e As ChangesCommittedEventArgs)
        OnAcceptChangesCommittedCore(e.HasChanges)
    End Sub

    Private Overloads Sub OnRejectChangesCommitted(sender As Object, e As ChangesCommittedEventArgs)
        OnRejectChangesCommittedCore(e.HasChanges)
    End Sub

#End Region

#Region "HasChangesChanged event"
    Protected Overridable Overloads Sub OnHasChangesChanged(ByVal hasChanges As Boolean)
        RaiseEvent HasChangesChanged(Me, New HasChangesEventArgs(hasChanges))
    End Sub

    ''' <summary>
    ''' Not serialized, so subscribers are not carried into a deserialized copy and must subscribe
    ''' again.
    ''' </summary>
    <NonSerialized()> Public Event HasChangesChanged As HasChangesEventHandler _
        Implements INotifyHasChanges.HasChangesChanged

#End Region

#Region "AcceptChangesCommitted event"

    Private Overloads Sub OnAcceptChangesCommittedCore(ByVal hasChanges As Boolean)
        ' The shared flag on EditableObjectExtended suppresses these events for all collections at
        ' once.
        If Not EditableObjectExtended.NoRaiseAcceptChangesCommitted Then
            OnAcceptChangesCommitted(hasChanges)
        End If
    End Sub

    Protected Overridable Overloads Sub OnAcceptChangesCommitted(ByVal hasChanges As Boolean)
        RaiseEvent AcceptChangesCommitted(Me, New ChangesCommittedEventArgs(CommittedAction.Accept, hasChanges))
    End Sub

    <NonSerialized()> Public Event AcceptChangesCommitted As ChangesCommittedEventHandler(Of ChangesCommittedEventArgs) _
        Implements INotifyChangesCommitted.AcceptChangesCommitted

#End Region

#Region "RejectChangesCommitted event"

    Private Overloads Sub OnRejectChangesCommittedCore(ByVal hasChanges As Boolean)
        ' Checks the same shared flag as the accept path, so one switch suppresses both
        ' notifications.
        If Not EditableObjectExtended.NoRaiseAcceptChangesCommitted Then
            OnRejectChangesCommitted(hasChanges)
        End If
    End Sub

    Protected Overridable Overloads Sub OnRejectChangesCommitted(ByVal hasChanges As Boolean)
        RaiseEvent RejectChangesCommitted(Me, New ChangesCommittedEventArgs(CommittedAction.Reject, hasChanges))
    End Sub

    <NonSerialized()> Public Event RejectChangesCommitted As ChangesCommittedEventHandler(Of ChangesCommittedEventArgs) _
        Implements INotifyChangesCommitted.RejectChangesCommitted

#End Region

End Class
