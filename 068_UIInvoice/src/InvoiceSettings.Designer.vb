Option Strict On
Option Explicit On


<Global.System.Runtime.CompilerServices.CompilerGeneratedAttribute(),  _
 Global.System.CodeDom.Compiler.GeneratedCodeAttribute("Microsoft.VisualStudio.Editors.SettingsDesigner.SettingsSingleFileGenerator", "15.9.0.0"),  _
 Global.System.ComponentModel.EditorBrowsableAttribute(Global.System.ComponentModel.EditorBrowsableState.Advanced)>  _
Partial Friend NotInheritable Class InvoiceSettings
    Inherits Global.System.Configuration.ApplicationSettingsBase
    
    Private Shared defaultInstance As InvoiceSettings = CType(Global.System.Configuration.ApplicationSettingsBase.Synchronized(New InvoiceSettings()),InvoiceSettings)
    
    Public Shared ReadOnly Property [Default]() As InvoiceSettings
        Get
            Return defaultInstance
        End Get
    End Property
    
    <Global.System.Configuration.UserScopedSettingAttribute(),  _
     Global.System.Diagnostics.DebuggerNonUserCodeAttribute(),  _
     Global.System.Configuration.DefaultSettingValueAttribute("718f0ba9-19f7-48bf-ac58-253c880866ad")>  _
    Public Property LastDocTypeKey() As Global.System.Guid
        Get
            Return CType(Me("LastDocTypeKey"),Global.System.Guid)
        End Get
        Set
            Me("LastDocTypeKey") = value
        End Set
    End Property
End Class
