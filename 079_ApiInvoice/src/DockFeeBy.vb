''' <summary>
''' Enumeration für die Auswahl pro was die Abgabegebühr.
''' </summary>
Public Enum DockFeeBy

    ''' <summary>
    ''' Unbekannt.
    ''' </summary>
    None = 0

    ''' <summary>
    ''' Pro Gewicht.
    ''' </summary>
    Weight = 1

    ''' <summary>
    ''' Pro Objekt.
    ''' </summary>
    [Object] = 2

End Enum
