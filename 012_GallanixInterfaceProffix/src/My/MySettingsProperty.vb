Namespace My

    ''' <summary>
    ''' My.Settings: the accessor that goes with MySettings.Designer.vb.
    ''' </summary>
    <Global.Microsoft.VisualBasic.HideModuleNameAttribute(),
     Global.System.Diagnostics.DebuggerNonUserCodeAttribute(),
     Global.System.Runtime.CompilerServices.CompilerGeneratedAttribute()>
    Friend Module MySettingsProperty

        ''' <summary>
        ''' Every read returns MySettings.Default, the one shared settings instance, so a value set
        ''' through My.Settings is seen by every other caller.
        ''' </summary>
        <Global.System.ComponentModel.Design.HelpKeywordAttribute("My.Settings")>
        Friend ReadOnly Property Settings() As Global.Gallanix.Interface.Proffix.My.MySettings
            Get
                ' Nothing new is built here; the accessor only hands back the instance MySettings
                ' itself keeps.
                Return Global.Gallanix.Interface.Proffix.My.MySettings.Default
            End Get
        End Property
    End Module
End Namespace
