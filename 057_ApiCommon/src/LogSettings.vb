Imports Ixtelix.Core.Logging

''' <summary>
''' Protokollstufe, mit der die Importe und Läufe der Anwendung ihre Protokolle schreiben.
''' </summary>
Public Module LogSettings

    Public Property CurrentLogLevel As LogLevel = LogLevel.SUMMARY

End Module
