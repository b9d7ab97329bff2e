Partial Public Class AppSettingsStrings

    '''<summary>
    '''  Sucht eine lokalisierte Zeichenfolge, die Alle Module ähnelt.
    '''</summary>
    Public Shared ReadOnly Property MsgAllModules() As String
        Get
            Return ResourceManager.GetString("MsgAllModules", resourceCulture)
        End Get
    End Property

End Class
