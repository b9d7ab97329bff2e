
'''<summary>
'''  A strongly-typed resource class, for looking up localized strings, etc.
'''</summary>
<Global.System.CodeDom.Compiler.GeneratedCodeAttribute("System.Resources.Tools.StronglyTypedResourceBuilder", "17.0.0.0"),  _
 Global.System.Diagnostics.DebuggerNonUserCodeAttribute()>  _
Public Class InvoiceGeneratorStrings
    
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
                Dim temp As Global.System.Resources.ResourceManager = New Global.System.Resources.ResourceManager("UI.Invoice.Generator.InvoiceGeneratorStrings", GetType(InvoiceGeneratorStrings).Assembly)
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
    
    '''<summary>
    '''  Looks up a localized string similar to Host is not set in email settings..
    '''</summary>
    Public Shared ReadOnly Property HostIsNotSet() As String
        Get
            Return ResourceManager.GetString("HostIsNotSet", resourceCulture)
        End Get
    End Property
    
    '''<summary>
    '''  Looks up a localized string similar to Incorrect email format..
    '''</summary>
    Public Shared ReadOnly Property IncorrectEmailFormat() As String
        Get
            Return ResourceManager.GetString("IncorrectEmailFormat", resourceCulture)
        End Get
    End Property
    
    '''<summary>
    '''  Looks up a localized string similar to Invoice E-Mailing.
    '''</summary>
    Public Shared ReadOnly Property InvEMailingWindowTitle() As String
        Get
            Return ResourceManager.GetString("InvEMailingWindowTitle", resourceCulture)
        End Get
    End Property
    
    '''<summary>
    '''  Looks up a localized string similar to Create Invoice Runs.
    '''</summary>
    Public Shared ReadOnly Property InvoiceRunStartWindowTitle() As String
        Get
            Return ResourceManager.GetString("InvoiceRunStartWindowTitle", resourceCulture)
        End Get
    End Property
    
    '''<summary>
    '''  Looks up a localized string similar to Login is not set in email settings..
    '''</summary>
    Public Shared ReadOnly Property LoginIsNotSet() As String
        Get
            Return ResourceManager.GetString("LoginIsNotSet", resourceCulture)
        End Get
    End Property
    
    '''<summary>
    '''  Looks up a localized string similar to Are you sure you want to cancel the Invoice Run Creation Process?.
    '''</summary>
    Public Shared ReadOnly Property MsgQstnTextCancelInvRunProcess() As String
        Get
            Return ResourceManager.GetString("MsgQstnTextCancelInvRunProcess", resourceCulture)
        End Get
    End Property
    
    '''<summary>
    '''  Looks up a localized string similar to Result Log.
    '''</summary>
    Public Shared ReadOnly Property MsgResultLogText() As String
        Get
            Return ResourceManager.GetString("MsgResultLogText", resourceCulture)
        End Get
    End Property
    
    '''<summary>
    '''  Looks up a localized string similar to Invoice Nbr Generation Disabled.
    '''</summary>
    Public Shared ReadOnly Property MsgTitInvNrGenerationDisabled() As String
        Get
            Return ResourceManager.GetString("MsgTitInvNrGenerationDisabled", resourceCulture)
        End Get
    End Property
    
    '''<summary>
    '''  Looks up a localized string similar to Number Range Generation Disabled.
    '''</summary>
    Public Shared ReadOnly Property MsgTitNbrGenerationDisabled() As String
        Get
            Return ResourceManager.GetString("MsgTitNbrGenerationDisabled", resourceCulture)
        End Get
    End Property
    
    '''<summary>
    '''  Looks up a localized string similar to Invoice Nbr Generation Disabled.
    '''</summary>
    Public Shared ReadOnly Property MsgTxtInvNbrGenerationDisabled() As String
        Get
            Return ResourceManager.GetString("MsgTxtInvNbrGenerationDisabled", resourceCulture)
        End Get
    End Property
    
    '''<summary>
    '''  Looks up a localized string similar to Number Range Generation Disabled.
    '''</summary>
    Public Shared ReadOnly Property MsgTxtNbrGenerationDisabled() As String
        Get
            Return ResourceManager.GetString("MsgTxtNbrGenerationDisabled", resourceCulture)
        End Get
    End Property
    
    '''<summary>
    '''  Looks up a localized string similar to Do you want to close this invoice run? .
    '''</summary>
    Public Shared ReadOnly Property MsgYouWantCloseInvoiceRun() As String
        Get
            Return ResourceManager.GetString("MsgYouWantCloseInvoiceRun", resourceCulture)
        End Get
    End Property
    
    '''<summary>
    '''  Looks up a localized string similar to Do you want to delete this invoice run? .
    '''</summary>
    Public Shared ReadOnly Property MsgYouWantDeleteInvoiceRun() As String
        Get
            Return ResourceManager.GetString("MsgYouWantDeleteInvoiceRun", resourceCulture)
        End Get
    End Property
    
    '''<summary>
    '''  Looks up a localized string similar to Do you want to reopen this previously closed invoice run? .
    '''</summary>
    Public Shared ReadOnly Property MsgYouWantReOpenInvoiceRun() As String
        Get
            Return ResourceManager.GetString("MsgYouWantReOpenInvoiceRun", resourceCulture)
        End Get
    End Property
    
    '''<summary>
    '''  Looks up a localized string similar to Password is not set in email settings..
    '''</summary>
    Public Shared ReadOnly Property PasswordIsNotSet() As String
        Get
            Return ResourceManager.GetString("PasswordIsNotSet", resourceCulture)
        End Get
    End Property
    
    '''<summary>
    '''  Looks up a localized string similar to Port is not set in email settings..
    '''</summary>
    Public Shared ReadOnly Property PortIsNotSet() As String
        Get
            Return ResourceManager.GetString("PortIsNotSet", resourceCulture)
        End Get
    End Property
    
    '''<summary>
    '''  Looks up a localized string similar to Sender Address is not set in Branch..
    '''</summary>
    Public Shared ReadOnly Property SenderAddressIsNotSet() As String
        Get
            Return ResourceManager.GetString("SenderAddressIsNotSet", resourceCulture)
        End Get
    End Property
End Class
