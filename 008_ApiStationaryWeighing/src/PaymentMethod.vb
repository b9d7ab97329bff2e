''' <summary>
''' None is the default value at 0, and it is distinct from NotSelected.
''' </summary>
Public Enum PaymentMethod
    None = 0
    NotSelected
    Cash
    Invoice
    Ignore
End Enum
