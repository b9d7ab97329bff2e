''' <summary>
''' Immutable event data that pairs a CommittedAction with a flag saying whether changes existed;
''' both values are set once by the constructor and only read afterwards.
''' </summary>
Public Class ChangesCommittedEventArgs
    Inherits EventArgs

    Private _action As CommittedAction
    Private _hasChanges As Boolean

    Public Sub New(ByVal action As CommittedAction, ByVal hasChanges As Boolean)

        _action = action
        _hasChanges = hasChanges
    End Sub

    Public ReadOnly Property Action() As CommittedAction
        Get
            Return _action
        End Get
    End Property

    Public ReadOnly Property HasChanges() As Boolean
        Get
            Return _hasChanges
        End Get
    End Property

End Class
