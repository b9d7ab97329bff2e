Imports System.Text

''' <summary>
''' Ein Eintrag im Log: Text, Zeitpunkt, Level, Nummer und ggf. eine Exception.
''' </summary>
''' <remarks>Level und Nummer setzt der Logger beim Schreiben.</remarks>
Public Class LogEntry
    Implements ILogEntry

    ''' <summary>
    ''' Stays 0 until SetNumber is called.
    ''' </summary>
    Private _number As Integer
    ''' <summary>
    ''' Fixed when the entry is constructed, not when it is written.
    ''' </summary>
    Private ReadOnly _logDate As Date = Date.Now
    ''' <summary>
    ''' INFO unless the three-argument constructor or SetLogLevel sets another level.
    ''' </summary>
    Private _logLevel As LogLevel = LogLevel.INFO
    Private ReadOnly _text As String
    Private _exception As Exception

    Public Sub New(text As String)
        Me.New(text, Nothing)
    End Sub

    Public Sub New(text As String, exception As Exception)
        _text = text
        _exception = exception
    End Sub

    Public Sub New(level As LogLevel, text As String, exception As Exception)
        Me.New(text, exception)
        _logLevel = level
    End Sub

    Public ReadOnly Property Number As Integer Implements ILogEntry.Number
        Get
            Return _number
        End Get
    End Property

    Public ReadOnly Property LogDate As Date Implements ILogEntry.LogDate
        Get
            Return _logDate
        End Get
    End Property

    Public ReadOnly Property LogLevel As LogLevel Implements ILogEntry.LogLevel
        Get
            Return _logLevel
        End Get
    End Property

    Public ReadOnly Property Text As String Implements ILogEntry.Text
        Get
            Return _text
        End Get
    End Property

    Public ReadOnly Property Exception As Exception Implements ILogEntry.Exception
        Get
            Return _exception
        End Get
    End Property

    Public Sub SetNumber(number As Integer)
        _number = number
    End Sub

    Public Sub SetLogLevel(level As LogLevel)
        _logLevel = level
    End Sub

    Public Sub SetException(exception As Exception)
        _exception = exception
    End Sub

    ''' <summary>
    ''' Log-Zeile "Nummer Datum Level: Text", in der Zusammenfassung ohne Datum; eine Exception folgt
    ''' auf den nächsten Zeilen.
    ''' </summary>
    Public Function GetFormattedText(forSummary As Boolean) As String Implements ILogEntry.GetFormattedText
        Dim sb As New StringBuilder()
        ' The number is padded to five digits, so 42 becomes "00042"; numbers above 99999 print in
        ' full.
        sb.Append(_number.ToString("00000"))
        sb.Append(" ")
        ' The summary form leaves out the date, giving "00042 level: text" instead of "00042 date
        ' level: text".
        If Not forSummary Then
            sb.Append(_logDate.ToString("yyyy-MM-dd HH:mm:ss.fff"))
            sb.Append(" ")
        End If
        sb.Append(SimpleLoggerBase.GetLogLevelName(_logLevel))
        sb.Append(": ")
        sb.Append(_text)
        If _exception IsNot Nothing Then
            ' The exception text starts on its own line and is produced by CreateLogString.
            sb.AppendLine()
            sb.Append(_exception.CreateLogString())
        End If
        Return sb.ToString()
    End Function

    Public Overrides Function ToString() As String
        ' ToString always gives the full form, with the date.
        Return GetFormattedText(False)
    End Function

End Class
