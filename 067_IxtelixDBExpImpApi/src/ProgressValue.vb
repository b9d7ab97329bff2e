''' <summary>
''' Immutable reading of one progress bar: current and maximum as Long, an optional display text and
''' an indeterminate flag, all fixed by the constructor. Callers pass -1, or 0 of 0 with the flag
''' set, when a count is unknown; the class itself does not check the values.
''' </summary>
Public NotInheritable Class ProgressValue

    Private _Current As Long
    Private _Maximum As Long
    Private _Text As String
    Private _IsIndeterminate As Boolean

    Public Sub New(ByVal current As Long, ByVal maximum As Long, Optional ByVal text As String = Nothing, Optional ByVal isIndeterminate As Boolean = False)
        _Current = current
        _Maximum = maximum
        _Text = text
        _IsIndeterminate = isIndeterminate
    End Sub

    Public ReadOnly Property Current As Long
        Get
            Return _Current
        End Get
    End Property

    Public ReadOnly Property Maximum As Long
        Get
            Return _Maximum
        End Get
    End Property

    Public ReadOnly Property Text As String
        Get
            Return _Text
        End Get
    End Property

    Public ReadOnly Property IsIndeterminate As Boolean
        Get
            Return _IsIndeterminate
        End Get
    End Property

End Class
