Partial Public Class OtherSettingsControl

End Class
