''' <summary>
''' Declares accepting and rejecting pending changes with one event per outcome, plus a handler
''' delegate whose argument must be ChangesCommittedEventArgs or derived.
''' </summary>
Public Interface INotifyChangesCommitted


    Sub AcceptChanges()
    Sub RejectChanges()

    Event AcceptChangesCommitted As ChangesCommittedEventHandler(Of ChangesCommittedEventArgs)
    Event RejectChangesCommitted As ChangesCommittedEventHandler(Of ChangesCommittedEventArgs)
End Interface


Public Delegate Sub ChangesCommittedEventHandler(Of T As ChangesCommittedEventArgs)(sender As Object, e As T)

Public Enum CommittedAction
    Accept
    Reject
End Enum
