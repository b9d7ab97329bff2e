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

End Enum
