''' <summary>
''' Art der Nummer: Dokumenten-, Rechnungs- oder Kontonummer.
''' </summary>
Public Enum DocOrInvNbr

    ''' <summary>
    ''' Dokumentennummer.
    ''' </summary>
    DocNbr = 1

    ''' <summary>
    ''' Rechnungsnummer.
    ''' </summary>
    InvNbr = 2

    ''' <summary>
    ''' Kontonummer.
    ''' </summary>
    AccNbr = 3

End Enum
