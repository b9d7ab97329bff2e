' Exposes the project's default Settings instance as My.Settings, usable without the module name
' and skipped by the debugger as non-user code.
Namespace My
    <Global.Microsoft.VisualBasic.HideModuleName(), Global.System.Diagnostics.DebuggerNonUserCode()>
    Friend Module MySettingsProperty
        <Global.System.ComponentModel.Design.HelpKeyword("My.Settings")>
        Friend ReadOnly Property Settings() As Global.UI.CashDesk.Settings
            Get
                Return Global.UI.CashDesk.Settings.Default
            End Get
        End Property
    End Module
End Namespace
