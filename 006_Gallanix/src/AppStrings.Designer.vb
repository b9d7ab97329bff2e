Imports System


'''<summary>
'''  A strongly-typed resource class, for looking up localized strings, etc.
'''</summary>
<Global.System.CodeDom.Compiler.GeneratedCodeAttribute("System.Resources.Tools.StronglyTypedResourceBuilder", "17.0.0.0"),  _
 Global.System.Diagnostics.DebuggerNonUserCodeAttribute(),  _
 Global.System.Runtime.CompilerServices.CompilerGeneratedAttribute()>  _
Public Class AppStrings
    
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
                Dim temp As Global.System.Resources.ResourceManager = New Global.System.Resources.ResourceManager("Gallanix.AppStrings", GetType(AppStrings).Assembly)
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
    
    Public Shared ReadOnly Property AppTitle() As String
        Get
            Return ResourceManager.GetString("AppTitle", resourceCulture)
        End Get
    End Property
    
    Public Shared ReadOnly Property CommandLineHelp() As String
        Get
            Return ResourceManager.GetString("CommandLineHelp", resourceCulture)
        End Get
    End Property
    
    Public Shared ReadOnly Property MsgConnectionError() As String
        Get
            Return ResourceManager.GetString("MsgConnectionError", resourceCulture)
        End Get
    End Property
    
    Public Shared ReadOnly Property MsgQuestionSureWantToDeleteDGManagerSetting() As String
        Get
            Return ResourceManager.GetString("MsgQuestionSureWantToDeleteDGManagerSetting", resourceCulture)
        End Get
    End Property
    
    Public Shared ReadOnly Property MsgQuestionSureWantToDeleteWinSettings() As String
        Get
            Return ResourceManager.GetString("MsgQuestionSureWantToDeleteWinSettings", resourceCulture)
        End Get
    End Property
    
    Public Shared ReadOnly Property MsgQuestionSureWantToQuitApp() As String
        Get
            Return ResourceManager.GetString("MsgQuestionSureWantToQuitApp", resourceCulture)
        End Get
    End Property
    
    Public Shared ReadOnly Property MsgQuestionSureWantToRecreateCleanedsHashCodes() As String
        Get
            Return ResourceManager.GetString("MsgQuestionSureWantToRecreateCleanedsHashCodes", resourceCulture)
        End Get
    End Property
    
    Public Shared ReadOnly Property MsgTextCleanedsHashCodesUpdatedSuccessfully() As String
        Get
            Return ResourceManager.GetString("MsgTextCleanedsHashCodesUpdatedSuccessfully", resourceCulture)
        End Get
    End Property
    
    Public Shared ReadOnly Property MsgTextDataMigrationError() As String
        Get
            Return ResourceManager.GetString("MsgTextDataMigrationError", resourceCulture)
        End Get
    End Property
    
    Public Shared ReadOnly Property MsgTextMobileDataImportedSuccessfully() As String
        Get
            Return ResourceManager.GetString("MsgTextMobileDataImportedSuccessfully", resourceCulture)
        End Get
    End Property
    
    Public Shared ReadOnly Property MsgTextMobileDbCreatedSuccessfully() As String
        Get
            Return ResourceManager.GetString("MsgTextMobileDbCreatedSuccessfully", resourceCulture)
        End Get
    End Property
    
    Public Shared ReadOnly Property MsgTitleConnectionError() As String
        Get
            Return ResourceManager.GetString("MsgTitleConnectionError", resourceCulture)
        End Get
    End Property
    
    Public Shared ReadOnly Property MsgTitleDataMigration() As String
        Get
            Return ResourceManager.GetString("MsgTitleDataMigration", resourceCulture)
        End Get
    End Property
End Class
