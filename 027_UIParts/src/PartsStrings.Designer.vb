
'''<summary>
'''  A strongly-typed resource class, for looking up localized strings, etc.
'''</summary>
<Global.System.CodeDom.Compiler.GeneratedCodeAttribute("System.Resources.Tools.StronglyTypedResourceBuilder", "17.0.0.0"),  _
 Global.System.Diagnostics.DebuggerNonUserCodeAttribute()>  _
Public Class PartsStrings
    
    Private Shared resourceMan As Global.System.Resources.ResourceManager
    
    Private Shared resourceCulture As Global.System.Globalization.CultureInfo
    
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
                Dim temp As Global.System.Resources.ResourceManager = New Global.System.Resources.ResourceManager("UI.Parts.PartsStrings", GetType(PartsStrings).Assembly)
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
    '''  Looks up a localized string similar to New Containers are generated successfully!
    '''Check this in the Containers tab page..
    '''</summary>
    Public Shared ReadOnly Property MsgTextNewContainersGenerated() As String
        Get
            Return ResourceManager.GetString("MsgTextNewContainersGenerated", resourceCulture)
        End Get
    End Property
    
    '''<summary>
    '''  Looks up a localized string similar to There is no single price or more than one prices with the same leadtime defined.
    '''Complete the prices and containers data first.
    '''
    '''Saving part is not possible..
    '''</summary>
    Public Shared ReadOnly Property MsgTextPartNoPriceDefined() As String
        Get
            Return ResourceManager.GetString("MsgTextPartNoPriceDefined", resourceCulture)
        End Get
    End Property
    
    '''<summary>
    '''  Looks up a localized string similar to Some required fields are blank.
    '''Containers cannot be generated without them..
    '''</summary>
    Public Shared ReadOnly Property MsgTextRequiredFieldsAreBlankCannotGenerate() As String
        Get
            Return ResourceManager.GetString("MsgTextRequiredFieldsAreBlankCannotGenerate", resourceCulture)
        End Get
    End Property
    
    '''<summary>
    '''  Looks up a localized string similar to If the Container type is empty, no other container data will be saved..
    '''</summary>
    Public Shared ReadOnly Property MsgTextSaveWithoutContainerType() As String
        Get
            Return ResourceManager.GetString("MsgTextSaveWithoutContainerType", resourceCulture)
        End Get
    End Property
    
    '''<summary>
    '''  Looks up a localized string similar to A container data list has already been generated.
    '''Do you want to generate a new one?
    '''Existing container data will be deleted..
    '''</summary>
    Public Shared ReadOnly Property MsgTxtContinueGenerating() As String
        Get
            Return ResourceManager.GetString("MsgTxtContinueGenerating", resourceCulture)
        End Get
    End Property
    
    '''<summary>
    '''  Looks up a localized string similar to ID is not an integer..
    '''</summary>
    Public Shared ReadOnly Property MsgTxtIncorrectId() As String
        Get
            Return ResourceManager.GetString("MsgTxtIncorrectId", resourceCulture)
        End Get
    End Property
    
    '''<summary>
    '''  Looks up a localized string similar to Object Items.
    '''</summary>
    Public Shared ReadOnly Property ObjectItemsWindowTitle() As String
        Get
            Return ResourceManager.GetString("ObjectItemsWindowTitle", resourceCulture)
        End Get
    End Property
    
    '''<summary>
    '''  Looks up a localized string similar to Parts.
    '''</summary>
    Public Shared ReadOnly Property PartsWindowTitle() As String
        Get
            Return ResourceManager.GetString("PartsWindowTitle", resourceCulture)
        End Get
    End Property
End Class
