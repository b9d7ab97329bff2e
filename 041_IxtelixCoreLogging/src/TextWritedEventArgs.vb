Public Delegate Sub TextWritedEventHandler(sender As Object, e As TextWritedEventArgs)

''' <summary>
''' Daten des Ereignisses TextWrited: der geschriebene Log-Eintrag.
''' </summary>
Public Class TextWritedEventArgs
    Inherits EventArgs

    Private ReadOnly _logEntry As LogEntry

    Public Sub New(logEntry As LogEntry)
        _logEntry = logEntry
    End Sub

    Public ReadOnly Property LogEntry As LogEntry
        Get
            Return _logEntry
        End Get
    End Property

    ''' <summary>
    ''' Der Text des Eintrags, ohne Nummer, Datum und Level.
    ''' </summary>
    Public ReadOnly Property Text As String
        Get
            Return _logEntry.Text
        End Get
    End Property

End Class
