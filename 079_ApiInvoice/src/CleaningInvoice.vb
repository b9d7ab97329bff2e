''' <summary>
''' Reinigungsrechnungsarten.
''' </summary>
Public Enum CleaningInvoice

    ''' <summary>
    ''' Unbekannt.
    ''' </summary>
    <ComponentModel.Description("Unbekannt")>
    None = 0

    ''' <summary>
    ''' Rechnungsart: Nur Austausch der Porduktverbände.
    ''' </summary>
    <ComponentModel.Description("nur Wertstoffe/Austausch")>
    OnlyReplacementCleaning = 1 << 0 ' 001

    ''' <summary>
    ''' The run's (048) name for it: no cleaning-only records ([CleanedOnly] = 0).
    ''' </summary>
    <ComponentModel.Description("nur Wertstoffe/Austausch")>
    OnlyNoCleaning = OnlyReplacementCleaning

    ''' <summary>
    ''' Rechnungsart: Nur Reinigung der Produktverbände.
    ''' </summary>
    <ComponentModel.Description("nur Reinigung")>
    OnlyCleaning = 1 << 1 ' 010

    ''' <summary>
    ''' Rechnungsart Beides.
    ''' </summary>
    <ComponentModel.Description("beide")>
    Both = 3 ' 011

End Enum
