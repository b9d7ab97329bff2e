Imports UI.Common

<CodeDom.Compiler.GeneratedCodeAttribute("System.Resources.Tools.StronglyTypedResourceBuilder", "17.0.0.0"), _
 Global.System.Diagnostics.DebuggerNonUserCodeAttribute(), _
 Global.System.Runtime.CompilerServices.CompilerGeneratedAttribute()> _
Public Class BaseDataStrings
    
    Private Shared resourceMan As Global.System.Resources.ResourceManager
    
    Private Shared resourceCulture As Global.System.Globalization.CultureInfo
    
    <Global.System.Diagnostics.CodeAnalysis.SuppressMessageAttribute("Microsoft.Performance", "CA1811:AvoidUncalledPrivateCode")> _
    Friend Sub New()
        MyBase.New
    End Sub
    
    '''<summary>
    '''Devuelve la instancia de ResourceManager almacenada en caché utilizada por esta clase.
    '''</summary>
    <Global.System.ComponentModel.EditorBrowsableAttribute(Global.System.ComponentModel.EditorBrowsableState.Advanced)> _
    Public Shared ReadOnly Property ResourceManager() As Global.System.Resources.ResourceManager
        Get
            If Object.ReferenceEquals(resourceMan, Nothing) Then
                Dim temp As Global.System.Resources.ResourceManager = New Global.System.Resources.ResourceManager("UI.BaseData.BaseDataStrings", GetType(BaseDataStrings).Assembly)
                resourceMan = temp
            End If
            Return resourceMan
        End Get
    End Property
    
    '''<summary>
    '''Reemplaza la propiedad CurrentUICulture del subproceso actual para todas las
    '''búsquedas de recursos mediante esta clase de recursos fuertemente tipados.
    '''</summary>
    <Global.System.ComponentModel.EditorBrowsableAttribute(Global.System.ComponentModel.EditorBrowsableState.Advanced)> _
    Public Shared Property Culture() As Global.System.Globalization.CultureInfo
        Get
            Return resourceCulture
        End Get
        Set
            resourceCulture = value
        End Set
    End Property
    
    '''<summary>
    '''Busca una cadena traducida similar a Conexión a base de datos FIREBIRD correctamente OK.
    '''</summary>
    Public Shared ReadOnly Property MsgSglConnOk() As String
        Get
            Return ResourceManager.GetString("MsgSglConnOk", resourceCulture)
        End Get
    End Property
    
    '''<summary>
    '''Busca una cadena traducida similar a Configure la Conexion a la base Firebird entre 
    '''Configuración->Base de datos.
    '''</summary>
    Public Shared ReadOnly Property MsgSqlConnWrong() As String
        Get
            Return ResourceManager.GetString("MsgSqlConnWrong", resourceCulture)
        End Get
    End Property
    
    '''<summary>
    '''Busca una cadena traducida similar a Debe seleccionar una empresa.
    '''</summary>
    Public Shared ReadOnly Property MsgTextSelectCompany() As String
        Get
            Return ResourceManager.GetString("MsgTextSelectCompany", resourceCulture)
        End Get
    End Property
    
    '''<summary>
    '''Busca una cadena traducida similar a Dirección de email incorrecta.
    '''</summary>
    Public Shared ReadOnly Property MsgTextWrongEmail() As String
        Get
            Return ResourceManager.GetString("MsgTextWrongEmail", resourceCulture)
        End Get
    End Property
    
    '''<summary>
    '''Busca una cadena traducida similar a Atención.
    '''</summary>
    Public Shared ReadOnly Property MsgTiltleCompany() As String
        Get
            Return ResourceManager.GetString("MsgTiltleCompany", resourceCulture)
        End Get
    End Property
    
    '''<summary>
    '''Busca una cadena traducida similar a Guardar / Borrar Empresas.
    '''</summary>
    Public Shared ReadOnly Property MsgTitleSaveRemoveCompany() As String
        Get
            Return ResourceManager.GetString("MsgTitleSaveRemoveCompany", resourceCulture)
        End Get
    End Property
    
    '''<summary>
    '''Busca una cadena traducida similar a Guardar / Borrar Ejercicios.
    '''</summary>
    Public Shared ReadOnly Property MsgTitleSaveRemoveYear() As String
        Get
            Return ResourceManager.GetString("MsgTitleSaveRemoveYear", resourceCulture)
        End Get
    End Property
    
    '''<summary>
    '''Busca una cadena traducida similar a Empresa no eliminada porque tiene ejercicios asociados.
    '''</summary>
    Public Shared ReadOnly Property MsgTxtCannotDeleteCompany() As String
        Get
            Return ResourceManager.GetString("MsgTxtCannotDeleteCompany", resourceCulture)
        End Get
    End Property
    
    '''<summary>
    '''Busca una cadena traducida similar a Conexión a SQL.
    '''</summary>
    Public Shared ReadOnly Property TitleSQLConnection() As String
        Get
            Return ResourceManager.GetString("TitleSQLConnection", resourceCulture)
        End Get
    End Property
End Class
