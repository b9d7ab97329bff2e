' Exposes the project's default settings instance as My.Settings, so callers need not name the
' Settings class.
Namespace My
    <HideModuleName(), DebuggerNonUserCode()>
    Friend Module MySettingsProperty
        <Global.System.ComponentModel.Design.HelpKeyword("My.Settings")>
        Friend ReadOnly Property Settings() As Global.UI.Address.Settings
            Get
                Return Global.UI.Address.Settings.Default
            End Get
        End Property
    End Module
End Namespace
