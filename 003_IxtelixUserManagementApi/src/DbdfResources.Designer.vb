'''<summary>
'''  A strongly-typed resource class, for looking up localized strings, etc.
'''  Holds the schema definition file of the user-management database (DBDef\UserMngmtDBShema.dbdf).
'''</summary>
<Global.System.CodeDom.Compiler.GeneratedCodeAttribute("System.Resources.Tools.StronglyTypedResourceBuilder", "17.0.0.0"),  _
 Global.System.Diagnostics.DebuggerNonUserCodeAttribute(),  _
 Global.System.Runtime.CompilerServices.CompilerGeneratedAttribute()>  _
Friend Class DbdfResources

    Private Shared resourceMan As Global.System.Resources.ResourceManager

    Private Shared resourceCulture As Global.System.Globalization.CultureInfo

    Friend Sub New()
        MyBase.New
    End Sub

    '''<summary>
    '''  Returns the cached ResourceManager instance used by this class.
    '''</summary>
    Friend Shared ReadOnly Property ResourceManager() As Global.System.Resources.ResourceManager
        Get
            If Object.ReferenceEquals(resourceMan, Nothing) Then
                resourceMan = New Global.System.Resources.ResourceManager("Ixtelix.UserManagement.Api.DbdfResources", GetType(DbdfResources).Assembly)
            End If
            Return resourceMan
        End Get
    End Property

    Friend Shared Property Culture() As Global.System.Globalization.CultureInfo
        Get
            Return resourceCulture
        End Get
        Set
            resourceCulture = value
        End Set
    End Property

    '''<summary>
    '''  Looks up a localized resource of type System.Byte[].
    '''</summary>
    Friend Shared ReadOnly Property UserMngmtDBShema() As Byte()
        Get
            Return CType(ResourceManager.GetObject("UserMngmtDBShema", resourceCulture), Byte())
        End Get
    End Property
End Class
