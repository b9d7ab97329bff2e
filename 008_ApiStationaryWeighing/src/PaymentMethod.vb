''' <summary>
''' None is the default value at 0, and it is distinct from NotSelected.
''' </summary>
Public Enum PaymentMethod
    None = 0
    NotSelected
    Cash
    Invoice
    Ignore
    StationaryWeighingData
    NoPayment
    Prepayment_Only
    Address_Only
    Wiegen_Und_F_hrschein
    F_hrschein_Verwenden
    ''' <summary>
    ''' Nothing picked yet.
    ''' </summary>
    Undefined = NotSelected
    ''' <summary>
    ''' Any payment (-FloorScaleOnly without -Cash or -Invoice): the command line sets none, the
    ''' scale decides.
    ''' </summary>
    All = None
End Enum
