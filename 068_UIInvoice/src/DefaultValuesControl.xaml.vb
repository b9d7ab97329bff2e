''' <summary>
''' Tab of the parameter set editor with the default accounts, units and VAT codes.
''' </summary>
Public Class DefaultValuesControl
End Class
