''' <summary>
''' Ein Log-Eintrag, wie ihn die Log-Anzeige liest.
''' </summary>
Public Interface ILogEntry
    ReadOnly Property Number As Integer
    ReadOnly Property LogDate As Date
    ReadOnly Property LogLevel As LogLevel
    ReadOnly Property Text As String
    ReadOnly Property Exception As Exception
    Function GetFormattedText(forSummary As Boolean) As String
End Interface
