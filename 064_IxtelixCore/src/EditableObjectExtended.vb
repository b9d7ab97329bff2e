''' <summary>
''' Basisklasse für Objekte, die ihre Änderungen melden und sie übernehmen oder verwerfen können.
''' </summary>
''' <remarks>Abgeleitete Klassen rufen SetHasChanges, wenn sich ein Wert ändert, und überschreiben
''' AcceptChanges und RejectChanges, um ihre Werte zu übernehmen oder wiederherzustellen.</remarks>
<Serializable()> Public MustInherit Class EditableObjectExtended
    Implements INotifyHasChanges, INotifyChangesCommitted

    Private _hasChanges As Boolean = False

    ''' <summary>
    ''' Unterdrückt AcceptChangesCommitted und RejectChangesCommitted für alle Objekte und Sammlungen,
    ''' z.B. während eine Kopie erstellt wird.
    ''' </summary>
    Public Shared Property NoRaiseAcceptChangesCommitted As Boolean

    Protected Sub New()
        MyBase.New()
    End Sub

    Public ReadOnly Property HasChanges As Boolean
        Get
            Return _hasChanges
        End Get
    End Property

    ''' <summary>
    ''' Does nothing when HasChanges is False. As in EditableObjectsExtended, the flag is cleared
    ''' after the commit event, so handlers still see HasChanges as True.
    ''' </summary>
    Public Overridable Sub AcceptChanges() Implements INotifyChangesCommitted.AcceptChanges
        If HasChanges Then
            If Not NoRaiseAcceptChangesCommitted Then OnAcceptChangesCommitted(True)
            SetNoHasChanges()
        End If
    End Sub

    Public Overridable Sub RejectChanges() Implements INotifyChangesCommitted.RejectChanges
        If HasChanges Then
            If Not NoRaiseAcceptChangesCommitted Then OnRejectChangesCommitted(True)
            SetNoHasChanges()
        End If
    End Sub

    ''' <summary>
    ''' Raises HasChangesChanged only on the transition from False to True.
    ''' </summary>
    Public Sub SetHasChanges() Implements INotifyHasChanges.SetHasChanges
        If Not _hasChanges Then
            _hasChanges = True
            OnHasChangesChanged(_hasChanges)
        End If
    End Sub

    Public Sub SetNoHasChanges() Implements INotifyHasChanges.SetNoHasChanges
        If _hasChanges Then
            _hasChanges = False
            OnHasChangesChanged(_hasChanges)
        End If
    End Sub

    Protected Overridable Sub OnHasChangesChanged(ByVal hasChanges As Boolean)
        RaiseEvent HasChangesChanged(Me, New HasChangesEventArgs(hasChanges))
    End Sub

    Protected Overridable Sub OnAcceptChangesCommitted(ByVal hasChanges As Boolean)
        RaiseEvent AcceptChangesCommitted(Me, New ChangesCommittedEventArgs(CommittedAction.Accept, hasChanges))
    End Sub

    Protected Overridable Sub OnRejectChangesCommitted(ByVal hasChanges As Boolean)
        RaiseEvent RejectChangesCommitted(Me, New ChangesCommittedEventArgs(CommittedAction.Reject, hasChanges))
    End Sub

    <NonSerialized()> Public Event HasChangesChanged As HasChangesEventHandler _
        Implements INotifyHasChanges.HasChangesChanged

    <NonSerialized()> Public Event AcceptChangesCommitted As ChangesCommittedEventHandler(Of ChangesCommittedEventArgs) _
        Implements INotifyChangesCommitted.AcceptChangesCommitted

    <NonSerialized()> Public Event RejectChangesCommitted As ChangesCommittedEventHandler(Of ChangesCommittedEventArgs) _
        Implements INotifyChangesCommitted.RejectChangesCommitted

End Class
