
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

    '''<summary>
    '''  Looks up a localized string similar to Artikelnummer.
    '''</summary>
    Public Shared ReadOnly Property LblText_Number() As String
        Get
            Return ResourceManager.GetString("LblText_Number", resourceCulture)
        End Get
    End Property
    
    '''<summary>
    '''  Looks up a localized string similar to Aktiv.
    '''</summary>
    Public Shared ReadOnly Property LblText_Active() As String
        Get
            Return ResourceManager.GetString("LblText_Active", resourceCulture)
        End Get
    End Property
    
    '''<summary>
    '''  Looks up a localized string similar to Artikelbeschreibung 1.
    '''</summary>
    Public Shared ReadOnly Property LblText_Part_Description1D() As String
        Get
            Return ResourceManager.GetString("LblText_Part_Description1D", resourceCulture)
        End Get
    End Property
    
    '''<summary>
    '''  Looks up a localized string similar to Artikelbeschreibung 2.
    '''</summary>
    Public Shared ReadOnly Property LblText_Part_Description2D() As String
        Get
            Return ResourceManager.GetString("LblText_Part_Description2D", resourceCulture)
        End Get
    End Property
    
    '''<summary>
    '''  Looks up a localized string similar to Artikelbeschreibung 3.
    '''</summary>
    Public Shared ReadOnly Property LblText_Part_Description3D() As String
        Get
            Return ResourceManager.GetString("LblText_Part_Description3D", resourceCulture)
        End Get
    End Property
    
    '''<summary>
    '''  Looks up a localized string similar to Artikelgruppe.
    '''</summary>
    Public Shared ReadOnly Property LblText_Part_Product_group() As String
        Get
            Return ResourceManager.GetString("LblText_Part_Product_group", resourceCulture)
        End Get
    End Property
    
    '''<summary>
    '''  Looks up a localized string similar to Volumen.
    '''</summary>
    Public Shared ReadOnly Property LblText_Part_Vol_Unit() As String
        Get
            Return ResourceManager.GetString("LblText_Part_Vol_Unit", resourceCulture)
        End Get
    End Property
    
    '''<summary>
    '''  Looks up a localized string similar to EAN Code.
    '''</summary>
    Public Shared ReadOnly Property LblText_Part_EAN_code() As String
        Get
            Return ResourceManager.GetString("LblText_Part_EAN_code", resourceCulture)
        End Get
    End Property
    
    '''<summary>
    '''  Looks up a localized string similar to Barcode.
    '''</summary>
    Public Shared ReadOnly Property LblText_Part_BAR_code() As String
        Get
            Return ResourceManager.GetString("LblText_Part_BAR_code", resourceCulture)
        End Get
    End Property
    
    '''<summary>
    '''  Looks up a localized string similar to Artikel seit.
    '''</summary>
    Public Shared ReadOnly Property LblText_part_valid_from() As String
        Get
            Return ResourceManager.GetString("LblText_part_valid_from", resourceCulture)
        End Get
    End Property
    
    '''<summary>
    '''  Looks up a localized string similar to Artikel aktiv bis.
    '''</summary>
    Public Shared ReadOnly Property LblText_part_valid_till() As String
        Get
            Return ResourceManager.GetString("LblText_part_valid_till", resourceCulture)
        End Get
    End Property
    
    '''<summary>
    '''  Looks up a localized string similar to Ist Vorlage.
    '''</summary>
    Public Shared ReadOnly Property LblText_IsTemplate() As String
        Get
            Return ResourceManager.GetString("LblText_IsTemplate", resourceCulture)
        End Get
    End Property
    
    '''<summary>
    '''  Looks up a localized string similar to Kassenartikel.
    '''</summary>
    Public Shared ReadOnly Property LblText_cash_register_valid() As String
        Get
            Return ResourceManager.GetString("LblText_cash_register_valid", resourceCulture)
        End Get
    End Property
    
    '''<summary>
    '''  Looks up a localized string similar to Runden auf Einheit.
    '''</summary>
    Public Shared ReadOnly Property LblText_unit_rounding() As String
        Get
            Return ResourceManager.GetString("LblText_unit_rounding", resourceCulture)
        End Get
    End Property
    
    '''<summary>
    '''  Looks up a localized string similar to Waagartikel.
    '''</summary>
    Public Shared ReadOnly Property LblText_weighingdevice_valid() As String
        Get
            Return ResourceManager.GetString("LblText_weighingdevice_valid", resourceCulture)
        End Get
    End Property
    
    '''<summary>
    '''  Looks up a localized string similar to Runden auf Einheit (Waage).
    '''</summary>
    Public Shared ReadOnly Property LblText_unitrounding_wd() As String
        Get
            Return ResourceManager.GetString("LblText_unitrounding_wd", resourceCulture)
        End Get
    End Property
End Class
