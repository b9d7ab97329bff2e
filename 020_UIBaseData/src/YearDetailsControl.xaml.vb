Partial Public Class YearDetailsControl

End Class
