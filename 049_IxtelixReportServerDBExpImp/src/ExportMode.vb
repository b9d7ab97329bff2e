''' <summary>
''' Logische Exportmodi, die sich aus der ReportServerManager-Auswahl ergeben.
''' </summary>
Public Enum ExportMode
    ''' <summary>Alle Reports einschließlich Systemreporte.</summary>
    AllReports = 1

    ''' <summary>Report-Gruppe ohne Systemreporte.</summary>
    ReportGroup = 2

    ''' <summary>Einzelner Report ohne Systemreport.</summary>
    SingleReport = 3

    ''' <summary>Standardreporte inklusive Variablen und Sonderreporte.</summary>
    StandardReports = 4

    ''' <summary>Nicht-Standard-Reports.</summary>
    UserReports = 5

    ''' <summary>Nur Variablen.</summary>
    Variables = 6

    ''' <summary>Die Benutzerreports eines Gallanix-Mandantendumps.</summary>
    Gallanix = UserReports
End Enum
