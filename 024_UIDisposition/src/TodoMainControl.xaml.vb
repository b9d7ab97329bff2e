Partial Public Class TodoMainControl
End Class
