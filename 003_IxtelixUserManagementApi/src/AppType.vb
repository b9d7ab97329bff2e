''' <summary>
''' Identifies the application by fixed numeric codes, which are sparse rather than consecutive.
''' </summary>
Public Enum AppType

    Overall = 0

    Gallanix = 1
    LicManager = 2

    Obolus = 21

    Columna = 25

    DBInterface = 31

    ReportServer = 99

End Enum
