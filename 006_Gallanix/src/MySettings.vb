' Holds three user-scoped integer settings that are stored through ApplicationSettingsBase and
' reached through one shared synchronized instance. Each property reads or writes the base indexer
' under a string key. The attribute on each property gives the default used when nothing is saved:
' 1, 0 and 0.
<Global.System.CodeDom.Compiler.GeneratedCodeAttribute("Microsoft.VisualStudio.Editors.SettingsDesigner.SettingsSingleFileGenerator", "17.3.0.0"), _
 Global.System.ComponentModel.EditorBrowsableAttribute(Global.System.ComponentModel.EditorBrowsableState.Advanced)> _
Partial Friend NotInheritable Class MySettings
    Inherits Global.System.Configuration.ApplicationSettingsBase

    ''' <summary>
    ''' Synchronized wraps the instance so the indexer can be used from several threads, and it is
    ''' created once, when the class is first used.
    ''' </summary>
    Private Shared defaultInstance As MySettings = CType(Global.System.Configuration.ApplicationSettingsBase.Synchronized(New MySettings()), MySettings)

    Public Shared ReadOnly Property [Default]() As MySettings
        Get
            Return defaultInstance
        End Get
    End Property

    <Global.System.Configuration.UserScopedSettingAttribute(), _
     Global.System.Diagnostics.DebuggerNonUserCodeAttribute(), _
     Global.System.Configuration.DefaultSettingValueAttribute("1")> _
    Public Property LastCompanyNr() As Integer
        Get
            ' The key must match the property name exactly, or the indexer fails. CType unboxes
            ' the stored object, giving 1 when no value was saved.
            Return CType(Me("LastCompanyNr"), Integer)
        End Get
        Set(ByVal value As Integer)
            ' Assigning through the indexer raises the base class's change events. The value stays
            ' in memory until Save is called on the instance.
            Me("LastCompanyNr") = value
        End Set
    End Property

    <Global.System.Configuration.UserScopedSettingAttribute(), _
     Global.System.Diagnostics.DebuggerNonUserCodeAttribute(), _
     Global.System.Configuration.DefaultSettingValueAttribute("0")> _
    Public Property LastFinYearNr() As Integer
        Get
            ' The default of 0 is returned until a value is saved.
            Return CType(Me("LastFinYearNr"), Integer)
        End Get
        Set(ByVal value As Integer)
            Me("LastFinYearNr") = value
        End Set
    End Property

    <Global.System.Configuration.UserScopedSettingAttribute(), _
     Global.System.Diagnostics.DebuggerNonUserCodeAttribute(), _
     Global.System.Configuration.DefaultSettingValueAttribute("0")> _
    Public Property LastTabIndex() As Integer
        Get
            ' This also returns 0 until a value is saved.
            Return CType(Me("LastTabIndex"), Integer)
        End Get
        Set(ByVal value As Integer)
            Me("LastTabIndex") = value
        End Set
    End Property
End Class
