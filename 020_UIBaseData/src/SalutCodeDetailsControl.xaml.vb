Partial Public Class SalutCodeDetailsControl

End Class
