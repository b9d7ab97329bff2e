''' <summary>
''' Declares one convertible VAT entry: four Object-typed tax values, a selection flag and SaveVat.
''' </summary>
Public Interface IVatConvertion

    ReadOnly Property Name As String
    Property Tax1 As Object
    Property Tax2 As Object
    Property Tax3 As Object
    Property Tax4 As Object
    Property IsSelectedForConvertion As Boolean

    Sub SaveVat()

End Interface
