Imports System


'''<summary>
'''  A strongly-typed resource class, for looking up localized strings, etc.
'''</summary>
<Global.System.CodeDom.Compiler.GeneratedCodeAttribute("System.Resources.Tools.StronglyTypedResourceBuilder", "17.0.0.0"),  _
 Global.System.Diagnostics.DebuggerNonUserCodeAttribute(),  _
 Global.System.Runtime.CompilerServices.CompilerGeneratedAttribute()>  _
Public Class UserManagementStrings
    
    Private Shared resourceMan As Global.System.Resources.ResourceManager
    
    Private Shared resourceCulture As Global.System.Globalization.CultureInfo
    
    <Global.System.Diagnostics.CodeAnalysis.SuppressMessageAttribute("Microsoft.Performance", "CA1811:AvoidUncalledPrivateCode")>  _
    Friend Sub New()
        MyBase.New
    End Sub
    
    '''<summary>
    '''  Returns the cached ResourceManager instance used by this class.
    '''</summary>
    <Global.System.ComponentModel.EditorBrowsableAttribute(Global.System.ComponentModel.EditorBrowsableState.Advanced)>  _
    Public Shared ReadOnly Property ResourceManager() As Global.System.Resources.ResourceManager
        Get
            If Object.ReferenceEquals(resourceMan, Nothing) Then
                Dim temp As Global.System.Resources.ResourceManager = New Global.System.Resources.ResourceManager("Ixtelix.UserManagement.UI.UserManagementStrings", GetType(UserManagementStrings).Assembly)
                resourceMan = temp
            End If
            Return resourceMan
        End Get
    End Property
    
    '''<summary>
    '''  Overrides the current thread's CurrentUICulture property for all
    '''  resource lookups using this strongly typed resource class.
    '''</summary>
    <Global.System.ComponentModel.EditorBrowsableAttribute(Global.System.ComponentModel.EditorBrowsableState.Advanced)>  _
    Public Shared Property Culture() As Global.System.Globalization.CultureInfo
        Get
            Return resourceCulture
        End Get
        Set
            resourceCulture = value
        End Set
    End Property
    
    Public Shared ReadOnly Property BtnDeleteGroup() As String
        Get
            Return ResourceManager.GetString("BtnDeleteGroup", resourceCulture)
        End Get
    End Property
    
    Public Shared ReadOnly Property BtnGroupManagement() As String
        Get
            Return ResourceManager.GetString("BtnGroupManagement", resourceCulture)
        End Get
    End Property
    
    Public Shared ReadOnly Property BtnNewGroup() As String
        Get
            Return ResourceManager.GetString("BtnNewGroup", resourceCulture)
        End Get
    End Property
    
    Public Shared ReadOnly Property BtnSearchCommands() As String
        Get
            Return ResourceManager.GetString("BtnSearchCommands", resourceCulture)
        End Get
    End Property
    
    Public Shared ReadOnly Property DefinitionCmdToGrpTitle() As String
        Get
            Return ResourceManager.GetString("DefinitionCmdToGrpTitle", resourceCulture)
        End Get
    End Property
    
    Public Shared ReadOnly Property dgHeaderAccess() As String
        Get
            Return ResourceManager.GetString("dgHeaderAccess", resourceCulture)
        End Get
    End Property
    
    Public Shared ReadOnly Property dgHeaderChangeDate() As String
        Get
            Return ResourceManager.GetString("dgHeaderChangeDate", resourceCulture)
        End Get
    End Property
    
    Public Shared ReadOnly Property dgHeaderClient() As String
        Get
            Return ResourceManager.GetString("dgHeaderClient", resourceCulture)
        End Get
    End Property
    
    Public Shared ReadOnly Property dgHeaderCommandName() As String
        Get
            Return ResourceManager.GetString("dgHeaderCommandName", resourceCulture)
        End Get
    End Property
    
    Public Shared ReadOnly Property dgHeaderControls() As String
        Get
            Return ResourceManager.GetString("dgHeaderControls", resourceCulture)
        End Get
    End Property
    
    Public Shared ReadOnly Property dgHeaderCreatedBy() As String
        Get
            Return ResourceManager.GetString("dgHeaderCreatedBy", resourceCulture)
        End Get
    End Property
    
    Public Shared ReadOnly Property dgHeaderDevice() As String
        Get
            Return ResourceManager.GetString("dgHeaderDevice", resourceCulture)
        End Get
    End Property
    
    Public Shared ReadOnly Property dgHeaderLicAppCode() As String
        Get
            Return ResourceManager.GetString("dgHeaderLicAppCode", resourceCulture)
        End Get
    End Property
    
    Public Shared ReadOnly Property dgHeaderLogin() As String
        Get
            Return ResourceManager.GetString("dgHeaderLogin", resourceCulture)
        End Get
    End Property
    
    Public Shared ReadOnly Property dgHeaderLoginName() As String
        Get
            Return ResourceManager.GetString("dgHeaderLoginName", resourceCulture)
        End Get
    End Property
    
    Public Shared ReadOnly Property dgHeaderStatus() As String
        Get
            Return ResourceManager.GetString("dgHeaderStatus", resourceCulture)
        End Get
    End Property
    
    Public Shared ReadOnly Property dgHeaderWindowName() As String
        Get
            Return ResourceManager.GetString("dgHeaderWindowName", resourceCulture)
        End Get
    End Property
    
    Public Shared ReadOnly Property GroupControlTitle() As String
        Get
            Return ResourceManager.GetString("GroupControlTitle", resourceCulture)
        End Get
    End Property
    
    Public Shared ReadOnly Property GroupModulDefTitle() As String
        Get
            Return ResourceManager.GetString("GroupModulDefTitle", resourceCulture)
        End Get
    End Property
    
    Public Shared ReadOnly Property GroupModuleDefinitionTitle() As String
        Get
            Return ResourceManager.GetString("GroupModuleDefinitionTitle", resourceCulture)
        End Get
    End Property
    
    Public Shared ReadOnly Property GroupWindowTitle() As String
        Get
            Return ResourceManager.GetString("GroupWindowTitle", resourceCulture)
        End Get
    End Property
    
    Public Shared ReadOnly Property HistoryWindowTitle() As String
        Get
            Return ResourceManager.GetString("HistoryWindowTitle", resourceCulture)
        End Get
    End Property
    
    Public Shared ReadOnly Property lbSelectGroup() As String
        Get
            Return ResourceManager.GetString("lbSelectGroup", resourceCulture)
        End Get
    End Property
    
    Public Shared ReadOnly Property MsgCommandSearching() As String
        Get
            Return ResourceManager.GetString("MsgCommandSearching", resourceCulture)
        End Get
    End Property
    
    Public Shared ReadOnly Property MsgCopySuccess() As String
        Get
            Return ResourceManager.GetString("MsgCopySuccess", resourceCulture)
        End Get
    End Property
    
    Public Shared ReadOnly Property MsgDelGroupWarning() As String
        Get
            Return ResourceManager.GetString("MsgDelGroupWarning", resourceCulture)
        End Get
    End Property
    
    Public Shared ReadOnly Property MsgDuplicateGroupName() As String
        Get
            Return ResourceManager.GetString("MsgDuplicateGroupName", resourceCulture)
        End Get
    End Property
    
    Public Shared ReadOnly Property MsgInactiveUser() As String
        Get
            Return ResourceManager.GetString("MsgInactiveUser", resourceCulture)
        End Get
    End Property
    
    Public Shared ReadOnly Property MsgInvalidLogin() As String
        Get
            Return ResourceManager.GetString("MsgInvalidLogin", resourceCulture)
        End Get
    End Property
    
    Public Shared ReadOnly Property MsgMismatchedPass() As String
        Get
            Return ResourceManager.GetString("MsgMismatchedPass", resourceCulture)
        End Get
    End Property
    
    Public Shared ReadOnly Property MsgNoFoundUser() As String
        Get
            Return ResourceManager.GetString("MsgNoFoundUser", resourceCulture)
        End Get
    End Property
    
    Public Shared ReadOnly Property MsgProceedProcess() As String
        Get
            Return ResourceManager.GetString("MsgProceedProcess", resourceCulture)
        End Get
    End Property
    
    Public Shared ReadOnly Property MsgSpecifiedFileNotExist() As String
        Get
            Return ResourceManager.GetString("MsgSpecifiedFileNotExist", resourceCulture)
        End Get
    End Property
    
    Public Shared ReadOnly Property TitleCommandSearching() As String
        Get
            Return ResourceManager.GetString("TitleCommandSearching", resourceCulture)
        End Get
    End Property
    
    Public Shared ReadOnly Property TitleCopySuccess() As String
        Get
            Return ResourceManager.GetString("TitleCopySuccess", resourceCulture)
        End Get
    End Property
    
    Public Shared ReadOnly Property TitleDelGroupWarning() As String
        Get
            Return ResourceManager.GetString("TitleDelGroupWarning", resourceCulture)
        End Get
    End Property
    
    Public Shared ReadOnly Property TitleDuplicateGroupName() As String
        Get
            Return ResourceManager.GetString("TitleDuplicateGroupName", resourceCulture)
        End Get
    End Property
    
    Public Shared ReadOnly Property TitleInactiveUser() As String
        Get
            Return ResourceManager.GetString("TitleInactiveUser", resourceCulture)
        End Get
    End Property
    
    Public Shared ReadOnly Property TitleInvalidLogin() As String
        Get
            Return ResourceManager.GetString("TitleInvalidLogin", resourceCulture)
        End Get
    End Property
    
    Public Shared ReadOnly Property TitleMismatchedPass() As String
        Get
            Return ResourceManager.GetString("TitleMismatchedPass", resourceCulture)
        End Get
    End Property
    
    Public Shared ReadOnly Property TitleProceedProcess() As String
        Get
            Return ResourceManager.GetString("TitleProceedProcess", resourceCulture)
        End Get
    End Property
    
    Public Shared ReadOnly Property TitleWarning() As String
        Get
            Return ResourceManager.GetString("TitleWarning", resourceCulture)
        End Get
    End Property
    
    Public Shared ReadOnly Property UserControlTitle() As String
        Get
            Return ResourceManager.GetString("UserControlTitle", resourceCulture)
        End Get
    End Property
    
    Public Shared ReadOnly Property UserWindowTitle() As String
        Get
            Return ResourceManager.GetString("UserWindowTitle", resourceCulture)
        End Get
    End Property
    
    Public Shared ReadOnly Property WarningDeletingAdminGrp() As String
        Get
            Return ResourceManager.GetString("WarningDeletingAdminGrp", resourceCulture)
        End Get
    End Property
    
    Public Shared ReadOnly Property WarningDeletingLicenseGrp() As String
        Get
            Return ResourceManager.GetString("WarningDeletingLicenseGrp", resourceCulture)
        End Get
    End Property
    
    Public Shared ReadOnly Property WindowToModuleTitle() As String
        Get
            Return ResourceManager.GetString("WindowToModuleTitle", resourceCulture)
        End Get
    End Property
End Class
