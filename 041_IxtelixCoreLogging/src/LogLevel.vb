''' <summary>
''' Log-Level als Flags: WriteLogLevel und die Zusammenfassung können mehrere Level kombinieren.
''' </summary>
<Flags()>
Public Enum LogLevel
    TRACE = 1
    INFO = 2
    WARNING = 4
    [ERROR] = 8
    FATAL = 16
    DEBUG = 32
    ''' <summary>
    ''' Erfolgsmeldungen (nur in der Zusammenfassung des DBLogger unterschieden).
    ''' </summary>
    SUCCESS = 64
    ''' <summary>
    ''' Prognosefehler (nur in der Zusammenfassung des DBLogger unterschieden).
    ''' </summary>
    PROGNOSEFEHLER = 128
    ''' <summary>
    ''' Standard: Informationen, Warnungen und Fehler.
    ''' </summary>
    SUMMARY = INFO Or WARNING Or [ERROR] Or FATAL
    ''' <summary>
    ''' Alle Level.
    ''' </summary>
    ALL = TRACE Or INFO Or WARNING Or [ERROR] Or FATAL Or DEBUG Or SUCCESS Or PROGNOSEFEHLER
End Enum
