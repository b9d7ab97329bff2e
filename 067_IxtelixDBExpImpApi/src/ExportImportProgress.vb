''' <summary>
''' Immutable progress snapshot passed through IProgress: a phase, an optional message, and two
''' ProgressValue readings, one for overall progress and one for detail. ExportService and
''' ExportImportProgressReporter create a new instance for every report, so a consumer can keep one
''' without it changing later.
''' </summary>
Public NotInheritable Class ExportImportProgress

    Private _Phase As ExportImportPhase
    Private _Message As String
    Private _Overall As ProgressValue
    Private _Detail As ProgressValue

    Public Sub New(ByVal phase As ExportImportPhase, ByVal message As String, ByVal overall As ProgressValue, ByVal detail As ProgressValue)
        _Phase = phase
        _Message = message
        _Overall = overall
        _Detail = detail
    End Sub

    Public ReadOnly Property Phase As ExportImportPhase
        Get
            Return _Phase
        End Get
    End Property

    Public ReadOnly Property Message As String
        Get
            Return _Message
        End Get
    End Property

    Public ReadOnly Property Overall As ProgressValue
        Get
            Return _Overall
        End Get
    End Property

    Public ReadOnly Property Detail As ProgressValue
        Get
            Return _Detail
        End Get
    End Property

End Class
