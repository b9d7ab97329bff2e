''' <summary>
''' Carries the new HasChanges flag passed to HasChangesChanged subscribers and relayed through
''' HasChangesEventManager.
''' </summary>
Public Class HasChangesEventArgs
    Inherits EventArgs

    Private ReadOnly _hasChanges As Boolean

    Public Sub New(ByVal hasChanges As Boolean)
        _hasChanges = hasChanges
    End Sub

    Public ReadOnly Property HasChanges() As Boolean
        Get
            Return _hasChanges
        End Get
    End Property

End Class
