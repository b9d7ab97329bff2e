Namespace My

    ''' <summary>
    ''' My.Settings: the part's user settings (Settings.Designer.vb).
    ''' </summary>
    <Global.Microsoft.VisualBasic.HideModuleName()>
    Friend Module MySettingsProperty

        Friend ReadOnly Property Settings() As Global.UI.MobileSync.Settings
            Get
                Return Global.UI.MobileSync.Settings.Default
            End Get
        End Property

    End Module

End Namespace
