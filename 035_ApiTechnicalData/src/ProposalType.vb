''' <summary>
''' None is 0, the value of an unset field. Cleaning is 1 and Address is 2.
''' </summary>
Public Enum ProposalType
    None

    ''' <summary>
    ''' Vorschläge für Reinigung.
    ''' </summary>
    Cleaning

    ''' <summary>
    ''' Vorschläge für Adressprüfung
    ''' </summary>
    Address

End Enum
