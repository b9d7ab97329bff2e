<Global.System.Runtime.CompilerServices.CompilerGeneratedAttribute(), _
 Global.System.CodeDom.Compiler.GeneratedCodeAttribute("Microsoft.VisualStudio.Editors.SettingsDesigner.SettingsSingleFileGenerator", "18.7.0.0"), _
 Global.System.ComponentModel.EditorBrowsableAttribute(Global.System.ComponentModel.EditorBrowsableState.Advanced)> _
Partial Friend NotInheritable Class ControlSettings
  Inherits Global.System.Configuration.ApplicationSettingsBase

  Private Shared defaultInstance As ControlSettings = CType(Global.System.Configuration.ApplicationSettingsBase.Synchronized(New ControlSettings), ControlSettings)

  Public Shared ReadOnly Property [Default]() As ControlSettings
    Get
      Return defaultInstance
    End Get
  End Property

  <Global.System.Configuration.UserScopedSettingAttribute(), _
   Global.System.Diagnostics.DebuggerNonUserCodeAttribute(), _
   Global.System.Configuration.DefaultSettingValueAttribute("")> _
  Public Property LastSelectedExportPath() As String
    Get
      Return CType(Me("LastSelectedExportPath"), String)
    End Get
    Set(ByVal value As String)
      Me("LastSelectedExportPath") = CStr(value)
    End Set
  End Property

  <Global.System.Configuration.UserScopedSettingAttribute(), _
   Global.System.Diagnostics.DebuggerNonUserCodeAttribute(), _
   Global.System.Configuration.DefaultSettingValueAttribute("")> _
  Public Property LastSelectedReportPath() As String
    Get
      Return CType(Me("LastSelectedReportPath"), String)
    End Get
    Set(ByVal value As String)
      Me("LastSelectedReportPath") = CStr(value)
    End Set
  End Property

  <Global.System.Configuration.UserScopedSettingAttribute(), _
   Global.System.Diagnostics.DebuggerNonUserCodeAttribute(), _
   Global.System.Configuration.DefaultSettingValueAttribute("")> _
  Public Property LastSelectedOutputPath() As String
    Get
      Return CType(Me("LastSelectedOutputPath"), String)
    End Get
    Set(ByVal value As String)
      Me("LastSelectedOutputPath") = CStr(value)
    End Set
  End Property

  <Global.System.Configuration.UserScopedSettingAttribute(), _
   Global.System.Diagnostics.DebuggerNonUserCodeAttribute(), _
   Global.System.Configuration.DefaultSettingValueAttribute("")> _
  Public Property LastExportPath() As String
    Get
      Return CType(Me("LastExportPath"), String)
    End Get
    Set(ByVal value As String)
      Me("LastExportPath") = CStr(value)
    End Set
  End Property

  <Global.System.Configuration.UserScopedSettingAttribute(), _
   Global.System.Diagnostics.DebuggerNonUserCodeAttribute(), _
   Global.System.Configuration.DefaultSettingValueAttribute("")> _
  Public Property LastImportPath() As String
    Get
      Return CType(Me("LastImportPath"), String)
    End Get
    Set(ByVal value As String)
      Me("LastImportPath") = CStr(value)
    End Set
  End Property

  <Global.System.Configuration.UserScopedSettingAttribute(), _
   Global.System.Diagnostics.DebuggerNonUserCodeAttribute(), _
   Global.System.Configuration.DefaultSettingValueAttribute("")> _
  Public Property LastSrcCodePath() As String
    Get
      Return CType(Me("LastSrcCodePath"), String)
    End Get
    Set(ByVal value As String)
      Me("LastSrcCodePath") = CStr(value)
    End Set
  End Property

  <Global.System.Configuration.UserScopedSettingAttribute(), _
   Global.System.Diagnostics.DebuggerNonUserCodeAttribute(), _
   Global.System.Configuration.DefaultSettingValueAttribute("")> _
  Public Property LastExportOpenWith() As String
    Get
      Return CType(Me("LastExportOpenWith"), String)
    End Get
    Set(ByVal value As String)
      Me("LastExportOpenWith") = CStr(value)
    End Set
  End Property

  <Global.System.Configuration.UserScopedSettingAttribute(), _
   Global.System.Diagnostics.DebuggerNonUserCodeAttribute(), _
   Global.System.Configuration.DefaultSettingValueAttribute("0")> _
  Public Property LastTabIndex() As Integer
    Get
      Return CType(Me("LastTabIndex"), Integer)
    End Get
    Set(ByVal value As Integer)
      Me("LastTabIndex") = CInt(value)
    End Set
  End Property
End Class
