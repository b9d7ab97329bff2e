Option Strict On
Option Explicit On


<Global.System.Configuration.SettingsGroupNameAttribute("Ixtelix.UserManagement.UI.My.MySettings")> _
Friend NotInheritable Class UserManagementSettings
    Inherits Global.System.Configuration.ApplicationSettingsBase

    Private Shared ReadOnly defaultInstance As UserManagementSettings = CType(Global.System.Configuration.ApplicationSettingsBase.Synchronized(New UserManagementSettings()), UserManagementSettings)

    Public Shared ReadOnly Property [Default]() As UserManagementSettings
        Get
            Return defaultInstance
        End Get
    End Property

    <Global.System.Configuration.UserScopedSettingAttribute(), _
     Global.System.Configuration.DefaultSettingValueAttribute("")> _
    Public Property ImpExpPath() As String
        Get
            Return CType(Me("ImpExpPath"), String)
        End Get
        Set
            Me("ImpExpPath") = value
        End Set
    End Property
End Class
