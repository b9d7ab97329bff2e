Partial Public Class InvoiceParametersControl

End Class
