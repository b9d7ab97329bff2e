''' <summary>
''' Korrigiert fehlende ReportServer-Wurzelgruppen nach Import und Konsistenzprüfung.
''' </summary>
Public Interface IRootGroupFixer
    ''' <summary>
    ''' Prüft und korrigiert den Standardgruppen-Wurzelknoten.
    ''' </summary>
    Function FixRootGroupKeys() As Boolean
End Interface
