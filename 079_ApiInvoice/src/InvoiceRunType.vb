''' <summary>
''' Rechnungsläufe.
''' </summary>
Public Enum InvoiceRunType

    ''' <summary>
    ''' Unbekannt.
    ''' </summary>
    <ComponentModel.Description("Unbekannt")>
    None = 0

    ''' <summary>
    ''' Wertstoffe/Reinigung.
    ''' </summary>
    <ComponentModel.Description("Wertstoff/Reinigung")>
    Recyclable = 1

    ''' <summary>
    ''' Kehricht.
    ''' </summary>
    <ComponentModel.Description("Kehricht")>
    Trash = 2

    ''' <summary>
    ''' Miete.
    ''' </summary>
    <ComponentModel.Description("Miete")>
    Rent = 3

    ''' <summary>
    ''' Kontorechnung: the generator (048) loads no source data for it, so the run stops with the
    ''' no-data warning; it never copies text.
    ''' </summary>
    <ComponentModel.Description("Kontorechnung")>
    AccountInvoice = 4

    ''' <summary>
    ''' Sammelfakturalauf: the run window (083) does not start it.
    ''' </summary>
    <ComponentModel.Description("Sammelfakturalauf")>
    CombinedInvoiceRun = 5

    ''' <summary>
    ''' Einzelfakturalauf: the run window (083) starts it only for a chosen area, address, object
    ''' item or waste type; the generator (048) loads no source data for it.
    ''' </summary>
    <ComponentModel.Description("Einzelfakturalauf")>
    SingleInvoiceRun = 6

End Enum
