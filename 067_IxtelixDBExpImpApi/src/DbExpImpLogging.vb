' Holds the one shared DbExpImpLogger, created lazily under a lock by InitLog. The Log property
' and BeginRun both call InitLog first, and BeginRun tags each run with a new 32-digit GUID.
Imports Ixtelix.Core.Logging

Friend NotInheritable Class DbExpImpLogging

    Private Shared _Log As DbExpImpLogger
    Private Shared ReadOnly _LogLock As New Object()

    Private Sub New()

    End Sub

    Friend Shared ReadOnly Property Log As SimpleLoggerBase
        Get
            InitLog()
            Return _Log
        End Get
    End Property

    Friend Shared Function BeginRun() As IDisposable
        InitLog()
        Return _Log.BeginRun(Guid.NewGuid().ToString("N"))
    End Function

    Friend Shared Sub InitLog()
        SyncLock _LogLock
            If _Log Is Nothing Then
                _Log = New DbExpImpLogger()
            End If
        End SyncLock
    End Sub

End Class
