Option Strict On
Option Explicit On


'''<summary>
'''  A strongly-typed resource class, for looking up localized strings, etc.
'''</summary>
<Global.System.CodeDom.Compiler.GeneratedCodeAttribute("System.Resources.Tools.StronglyTypedResourceBuilder", "15.0.0.0"),  _
 Global.System.Diagnostics.DebuggerNonUserCodeAttribute()>  _
Public Class AddressStrings
    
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
                Dim temp As Global.System.Resources.ResourceManager = New Global.System.Resources.ResourceManager("Api.Address.AddressStrings", GetType(AddressStrings).Assembly)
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
    '''  Looks up a localized string similar to Bitte den Code angeben..
    '''</summary>
    Public Shared ReadOnly Property ErrorCodeCanNotBeEmpty() As String
        Get
            Return ResourceManager.GetString("ErrorCodeCanNotBeEmpty", resourceCulture)
        End Get
    End Property
    
    '''<summary>
    '''  Looks up a localized string similar to Bitte eine Preisliste angeben, diese wird für die Berechnung der Produkte benötigt..
    '''</summary>
    Public Shared ReadOnly Property ErrorMustSelectPriceLlist() As String
        Get
            Return ResourceManager.GetString("ErrorMustSelectPriceLlist", resourceCulture)
        End Get
    End Property
    
    '''<summary>
    '''  Looks up a localized string similar to Der Code ist schon vorhanden..
    '''</summary>
    Public Shared ReadOnly Property ErrorTheCodeAlreadyExists() As String
        Get
            Return ResourceManager.GetString("ErrorTheCodeAlreadyExists", resourceCulture)
        End Get
    End Property
End Class

Public Enum InvCollective As Integer
    
    <System.ComponentModel.Description("None")>  _
    None = 0
    
    <System.ComponentModel.Description("Einzelrechnung")>  _
    SingleInvoice = 1
    
    <System.ComponentModel.Description("Sammelrechnung")>  _
    CollectiveBill = 2
    
    <System.ComponentModel.Description("Rechnungsadresse mit Standorten")>  _
    InvoicePerBillingAddress = 3
End Enum
