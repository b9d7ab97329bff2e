''' <summary>
''' The tabs of the VAT converter, one per kind of item (VatConverterViewModel.SelectedTabIndex),
''' each showing ConverterDetailsControl.
''' </summary>
Public Class VatConverterControl

End Class
