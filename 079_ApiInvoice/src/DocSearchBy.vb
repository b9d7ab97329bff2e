''' <summary>
''' Suchkriterium für Dokumente.
''' </summary>
Public Enum DocSearchBy

    ''' <summary>
    ''' Suche nach Dokumentennummer.
    ''' </summary>
    DocNbr = 0

    ''' <summary>
    ''' Suche nach Rechnungsnummer.
    ''' </summary>
    InvNbr = 1

    ''' <summary>
    ''' Suche nach Kontonummer.
    ''' </summary>
    AccNbr = 2

End Enum
