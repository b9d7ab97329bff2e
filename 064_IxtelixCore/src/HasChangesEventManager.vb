' Subscribers register through AddHandler and RemoveHandler here instead of on HasChangesChanged
' directly, so the source never holds instance subscribers strongly. Each source maps to one
' SourceEntry, which subscribes to the real event once and fans each notification out to its
' WeakHandler list. Instance handlers keep only a weak reference to their target and are invoked
' by reflection, while shared handlers are kept strongly. An entry unsubscribes and leaves the
' table when its last handler is removed, or when none survives a notification. Once detached it
' refuses Add, so AddHandler retries with a fresh entry.
Imports System.Reflection
Imports System.Runtime.CompilerServices
Imports System.Runtime.ExceptionServices

''' <summary>
'''   Provides an efficient weak event implementation to avoid potential memory leaks that can otherwise occur when
'''   registering for events on potentially shorter-lived objects.
''' </summary>
Public NotInheritable Class HasChangesEventManager

    ''' <summary>
    '''   This class cannot be constructed.
    ''' </summary>
    Private Sub New()
    End Sub


#Region "Weak event handling aside"

    ''' <summary>
    ''' ConditionalWeakTable holds its keys weakly, so the table does not keep a source alive and
    ''' its entry goes away with it.
    ''' </summary>
    Private Shared ReadOnly Sources As New ConditionalWeakTable(Of INotifyHasChanges, SourceEntry)()


    Public Shared Sub [AddHandler](ByVal source As INotifyHasChanges, ByVal handler As EventHandler(Of HasChangesEventArgs))
        If source Is Nothing Then
            Throw New ArgumentNullException("source")
        End If
        If handler Is Nothing Then
            Throw New ArgumentNullException("handler")
        End If
        ' GetValue creates and subscribes an entry on first use. Add returns False only if that
        ' entry detached between lookup and add; detaching also removed it from the table, so the
        ' next pass builds a new one.
        Do
        Loop Until Sources.GetValue(source, Function(currentSource) New SourceEntry(currentSource)).Add(handler)
    End Sub


    Public Shared Sub [RemoveHandler](ByVal source As INotifyHasChanges, ByVal handler As EventHandler(Of HasChangesEventArgs))
        If source Is Nothing Then
            Throw New ArgumentNullException("source")
        End If
        If handler Is Nothing Then
            Throw New ArgumentNullException("handler")
        End If

        Dim entry As SourceEntry = Nothing
        If Sources.TryGetValue(source, entry) Then
            ' The emptied entry drops itself, so a later AddHandler creates a new one that subscribes
            ' again.
            entry.Remove(source, handler)
        End If
    End Sub

#End Region

#Region "Inner Classes"

    ''' <summary>
    ''' Tracks all registered event handlers for the particular event source object.
    ''' </summary>
    Private NotInheritable Class SourceEntry

        ''' <summary>
        ''' Subscribing here makes creation through the table factory the single point where the
        ''' entry attaches to the source.
        ''' </summary>
        Public Sub New(ByVal source As INotifyHasChanges)
            AddHandler source.HasChangesChanged, AddressOf OnHasChangesChanged
        End Sub

        Private ReadOnly _handlers As New List(Of WeakHandler)()
        Private ReadOnly _syncRoot As Object = New Object()
        ''' <summary>
        ''' Once True it stays True; Add and Remove then return False without touching the list.
        ''' </summary>
        Private _detached As Boolean


        Public Function Add(ByVal handler As EventHandler(Of HasChangesEventArgs)) As Boolean
            SyncLock _syncRoot
                If _detached Then
                    Return False
                End If
                _handlers.Add(New WeakHandler(handler))
            End SyncLock
            Return True
        End Function


        Public Function Remove(ByVal source As INotifyHasChanges, ByVal handler As EventHandler(Of HasChangesEventArgs)) _
            As Boolean
            SyncLock _syncRoot
                If _detached Then
                    Return False
                End If
                ' Scanning backwards lets RemoveAt run without shifting indices not yet visited,
                ' and dead handlers are pruned along the way.
                For index As Integer = _handlers.Count - 1 To 0 Step -1
                    If Not _handlers(index).IsAlive Then
                        _handlers.RemoveAt(index)
                        Continue For
                    End If
                    ' A VB local declared in a loop without an initializer keeps its value across
                    ' iterations, so after the first match no further one is removed. Each call
                    ' removes at most one registration, the most recently added; a handler added
                    ' twice needs two calls.
                    Dim shouldRemove As Boolean
                    If Not shouldRemove AndAlso _handlers(index).Matches(handler) Then
                        _handlers.RemoveAt(index)
                        shouldRemove = True
                    End If
                Next index
                ' An empty entry unsubscribes, drops itself from the table and returns True.
                If _handlers.Count = 0 Then
                    RemoveHandler source.HasChangesChanged, AddressOf OnHasChangesChanged
                    _detached = True
                    Sources.Remove(source)
                    Return True
                End If
            End SyncLock
            Return False
        End Function

        Private Sub OnHasChangesChanged(ByVal sender As Object, ByVal e As HasChangesEventArgs)
            Dim handlers As WeakHandler()
            SyncLock _syncRoot
                ' Copying under the lock lets handlers run without holding it, and a handler that
                ' adds or removes registrations does not change the list being enumerated.
                handlers = _handlers.ToArray()

            End SyncLock

            For Each handler As WeakHandler In handlers
                handler.Invoke(sender, e)
            Next handler

            SyncLock _syncRoot
                _handlers.RemoveAll(Function(ByVal handler As WeakHandler) Not handler.IsAlive)

                ' Detaching needs the source itself, so it happens only when the sender is the
                ' INotifyHasChanges that raised the event.
                If _handlers.Count = 0 AndAlso Not _detached AndAlso TypeOf sender Is INotifyHasChanges Then
                    Dim src As INotifyHasChanges = DirectCast(sender, INotifyHasChanges)
                    RemoveHandler src.HasChangesChanged, AddressOf OnHasChangesChanged
                    _detached = True
                    Sources.Remove(src)
                End If

            End SyncLock
        End Sub

    End Class


    ''' <summary>
    '''   Encapsulates the logic for storing and invoking a single weak event handler.
    ''' </summary>
    Private NotInheritable Class WeakHandler

        ''' <summary>
        ''' The method is stored for both kinds of handler; exactly one of the next two fields is
        ''' set, chosen by whether the delegate has a target.
        ''' </summary>
        Private ReadOnly _method As MethodInfo
        Private ReadOnly _sharedHandler As EventHandler(Of HasChangesEventArgs)
        Private ReadOnly _target As WeakReference


        Public Sub New(ByVal handler As EventHandler(Of HasChangesEventArgs))
            _method = handler.Method

            ' A delegate without a target refers to a shared method, so no instance can be kept
            ' alive and the delegate is stored as is.
            If handler.Target Is Nothing Then
                _sharedHandler = handler
            Else
                _target = New WeakReference(handler.Target)
            End If
        End Sub


        Public ReadOnly Property IsAlive() As Boolean

            Get
                ' Shared handlers always count as alive; instance handlers count as alive only
                ' while their target has not been collected.
                Return _sharedHandler IsNot Nothing OrElse (_target IsNot Nothing AndAlso _target.IsAlive)
            End Get

        End Property


        Public Sub Invoke(ByVal sender As Object, ByVal e As HasChangesEventArgs)
            If _sharedHandler IsNot Nothing Then
                _sharedHandler(sender, e)
                Return
            End If

            Dim targetObject As Object = _target?.Target

            If targetObject Is Nothing Then
                ' A collected target is skipped silently; the handler is pruned after the current
                ' notification or during a later Remove.
                Return
            End If

            Try
                _method.Invoke(targetObject, New Object() {sender, e})
            Catch ex As TargetInvocationException When ex.InnerException IsNot Nothing
                ' Rethrowing the inner exception through ExceptionDispatchInfo keeps its original
                ' stack trace instead of surfacing the reflection wrapper.
                ExceptionDispatchInfo.Capture(ex.InnerException).Throw()
            End Try
        End Sub


        Public Function Matches(ByVal handler As EventHandler(Of HasChangesEventArgs)) As Boolean
            If Not _method.Equals(handler.Method) Then
                Return False
            End If

            If _sharedHandler IsNot Nothing Then
                ' A shared registration matches only a delegate that also has no target.
                Return (handler.Target Is Nothing)
            End If
            ' Targets are compared by identity, not Equals, so two equal but distinct subscriber
            ' objects stay separate registrations.
            Return ReferenceEquals(_target?.Target, handler.Target)
        End Function

    End Class

#End Region

End Class
