'''<summary>
'''  A strongly-typed resource class, for looking up localized strings, etc.
'''</summary>
<Global.System.CodeDom.Compiler.GeneratedCodeAttribute("System.Resources.Tools.StronglyTypedResourceBuilder", "15.0.0.0"),  _
 Global.System.Diagnostics.DebuggerNonUserCodeAttribute()>  _
Public Class CashDeskStrings

    Private Shared resourceMan As Global.System.Resources.ResourceManager

    Private Shared resourceCulture As Global.System.Globalization.CultureInfo

    Friend Sub New()
        MyBase.New()
    End Sub

    '''<summary>
    '''  Returns the cached ResourceManager instance used by this class.
    '''</summary>
    <Global.System.ComponentModel.EditorBrowsableAttribute(Global.System.ComponentModel.EditorBrowsableState.Advanced)>  _
    Public Shared ReadOnly Property ResourceManager() As Global.System.Resources.ResourceManager
        Get
            If Object.ReferenceEquals(resourceMan, Nothing) Then
                Dim temp As Global.System.Resources.ResourceManager = New Global.System.Resources.ResourceManager("Api.CashDesk.CashDeskStrings", GetType(CashDeskStrings).Assembly)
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

    Public Shared ReadOnly Property ErrorMustSelectPart() As String
        Get
            Return ResourceManager.GetString("ErrorMustSelectPart", resourceCulture)
        End Get
    End Property

    Public Shared ReadOnly Property ErrorMustStateBarCodeCleanId() As String
        Get
            Return ResourceManager.GetString("ErrorMustStateBarCodeCleanId", resourceCulture)
        End Get
    End Property

    Public Shared ReadOnly Property MsgQstReallyResetReceipNbr() As String
        Get
            Return ResourceManager.GetString("MsgQstReallyResetReceipNbr", resourceCulture)
        End Get
    End Property

    Public Shared ReadOnly Property s() As String
        Get
            Return ResourceManager.GetString("s", resourceCulture)
        End Get
    End Property
End Class
