Partial Public Class TodoCreationControl
End Class
