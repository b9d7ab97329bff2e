Imports System.Xml.Serialization

''' <summary>
''' Setters for a has-changes state, paired with its change notification.
''' </summary>
Public Interface INotifyHasChanges
    Sub SetHasChanges()
    Sub SetNoHasChanges()
    Event HasChangesChanged As HasChangesEventHandler
End Interface


Public Delegate Sub HasChangesEventHandler(sender As Object, e As HasChangesEventArgs)
