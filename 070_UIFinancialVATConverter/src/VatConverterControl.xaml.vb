''' <summary>
''' Display only: the labels bind to Item, Packaging, Rent and DocumentParameter on the DataContext.
''' </summary>
Public Class VatConverterControl

End Class
