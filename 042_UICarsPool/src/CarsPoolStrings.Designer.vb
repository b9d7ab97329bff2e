Option Strict On
Option Explicit On

Imports System


'''<summary>
'''  Eine stark typisierte Ressourcenklasse zum Suchen von lokalisierten Zeichenfolgen usw.
'''</summary>
<Global.System.CodeDom.Compiler.GeneratedCodeAttribute("System.Resources.Tools.StronglyTypedResourceBuilder", "15.0.0.0"),  _
 Global.System.Diagnostics.DebuggerNonUserCodeAttribute()>  _
Public Class CarsPoolStrings
    
    Private Shared resourceMan As Global.System.Resources.ResourceManager
    
    Private Shared resourceCulture As Global.System.Globalization.CultureInfo
    
    <Global.System.Diagnostics.CodeAnalysis.SuppressMessageAttribute("Microsoft.Performance", "CA1811:AvoidUncalledPrivateCode")>  _
    Friend Sub New()
        MyBase.New
    End Sub
    
    '''<summary>
    '''  Gibt die zwischengespeicherte ResourceManager-Instanz zurück, die von dieser Klasse verwendet wird.
    '''</summary>
    <Global.System.ComponentModel.EditorBrowsableAttribute(Global.System.ComponentModel.EditorBrowsableState.Advanced)>  _
    Public Shared ReadOnly Property ResourceManager() As Global.System.Resources.ResourceManager
        Get
            If Object.ReferenceEquals(resourceMan, Nothing) Then
                Dim temp As Global.System.Resources.ResourceManager = New Global.System.Resources.ResourceManager("UI.CarsPool.CarsPoolStrings", GetType(CarsPoolStrings).Assembly)
                resourceMan = temp
            End If
            Return resourceMan
        End Get
    End Property
    
    '''<summary>
    '''  Überschreibt die CurrentUICulture-Eigenschaft des aktuellen Threads für alle
    '''  Ressourcenzuordnungen, die diese stark typisierte Ressourcenklasse verwenden.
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
    
    Public Shared ReadOnly Property DriversWindowTitle() As String
        Get
            Return ResourceManager.GetString("DriversWindowTitle", resourceCulture)
        End Get
    End Property
    
    Public Shared ReadOnly Property MsgTextDataContextOfWithGridIs() As String
        Get
            Return ResourceManager.GetString("MsgTextDataContextOfWithGridIs", resourceCulture)
        End Get
    End Property
    
    Public Shared ReadOnly Property MsgTitleDEBUG() As String
        Get
            Return ResourceManager.GetString("MsgTitleDEBUG", resourceCulture)
        End Get
    End Property
    
    Public Shared ReadOnly Property VehiclesWindowTitle() As String
        Get
            Return ResourceManager.GetString("VehiclesWindowTitle", resourceCulture)
        End Get
    End Property
    
    Public Shared ReadOnly Property LblTextVehicleRegNr() As String
        Get
            Return ResourceManager.GetString("LblTextVehicleRegNr", resourceCulture)
        End Get
    End Property
    
    Public Shared ReadOnly Property LblTextVehicleNrRadio() As String
        Get
            Return ResourceManager.GetString("LblTextVehicleNrRadio", resourceCulture)
        End Get
    End Property
    
    Public Shared ReadOnly Property LblTextVehicleNrIntern() As String
        Get
            Return ResourceManager.GetString("LblTextVehicleNrIntern", resourceCulture)
        End Get
    End Property
    
    Public Shared ReadOnly Property LblTextVehiclePayDate() As String
        Get
            Return ResourceManager.GetString("LblTextVehiclePayDate", resourceCulture)
        End Get
    End Property
    
    Public Shared ReadOnly Property LblTextVehicleRegisterDate() As String
        Get
            Return ResourceManager.GetString("LblTextVehicleRegisterDate", resourceCulture)
        End Get
    End Property
    
    Public Shared ReadOnly Property LblTextVehicleAccKey() As String
        Get
            Return ResourceManager.GetString("LblTextVehicleAccKey", resourceCulture)
        End Get
    End Property
    
    Public Shared ReadOnly Property LblTextVehicleCostCenterKey() As String
        Get
            Return ResourceManager.GetString("LblTextVehicleCostCenterKey", resourceCulture)
        End Get
    End Property
    
    Public Shared ReadOnly Property LblTextVehicleProfitCenterKey() As String
        Get
            Return ResourceManager.GetString("LblTextVehicleProfitCenterKey", resourceCulture)
        End Get
    End Property
    
    Public Shared ReadOnly Property LblTextVehicleInsuranceNr() As String
        Get
            Return ResourceManager.GetString("LblTextVehicleInsuranceNr", resourceCulture)
        End Get
    End Property
    
    Public Shared ReadOnly Property LblTextVehicleNextCheck() As String
        Get
            Return ResourceManager.GetString("LblTextVehicleNextCheck", resourceCulture)
        End Get
    End Property
    
    Public Shared ReadOnly Property LblTextVehicleLastCheck() As String
        Get
            Return ResourceManager.GetString("LblTextVehicleLastCheck", resourceCulture)
        End Get
    End Property
    
    Public Shared ReadOnly Property LblTextVehicleDriverKey() As String
        Get
            Return ResourceManager.GetString("LblTextVehicleDriverKey", resourceCulture)
        End Get
    End Property
    
    Public Shared ReadOnly Property LblTextVehicleTopConst() As String
        Get
            Return ResourceManager.GetString("LblTextVehicleTopConst", resourceCulture)
        End Get
    End Property
    
    Public Shared ReadOnly Property LblTextVehiclePS() As String
        Get
            Return ResourceManager.GetString("LblTextVehiclePS", resourceCulture)
        End Get
    End Property
    
    Public Shared ReadOnly Property LblTextVehicleMaxPas() As String
        Get
            Return ResourceManager.GetString("LblTextVehicleMaxPas", resourceCulture)
        End Get
    End Property
    
    Public Shared ReadOnly Property LblTextVehicleFzTypeCode() As String
        Get
            Return ResourceManager.GetString("LblTextVehicleFzTypeCode", resourceCulture)
        End Get
    End Property
    
    Public Shared ReadOnly Property LblTextVehicleFzStatusCode() As String
        Get
            Return ResourceManager.GetString("LblTextVehicleFzStatusCode", resourceCulture)
        End Get
    End Property
    
    Public Shared ReadOnly Property LblTextVehicleChasisNr() As String
        Get
            Return ResourceManager.GetString("LblTextVehicleChasisNr", resourceCulture)
        End Get
    End Property
    
    Public Shared ReadOnly Property LblTextVehicleTare() As String
        Get
            Return ResourceManager.GetString("LblTextVehicleTare", resourceCulture)
        End Get
    End Property
    
    Public Shared ReadOnly Property LblTextVehicleTotalWeight() As String
        Get
            Return ResourceManager.GetString("LblTextVehicleTotalWeight", resourceCulture)
        End Get
    End Property
    
    Public Shared ReadOnly Property LblTextVehicleTotalTrainWeight() As String
        Get
            Return ResourceManager.GetString("LblTextVehicleTotalTrainWeight", resourceCulture)
        End Get
    End Property
    
    Public Shared ReadOnly Property LblTextVehiclePayloadWeight() As String
        Get
            Return ResourceManager.GetString("LblTextVehiclePayloadWeight", resourceCulture)
        End Get
    End Property
    
    Public Shared ReadOnly Property LblTextVehicleLastInspDate() As String
        Get
            Return ResourceManager.GetString("LblTextVehicleLastInspDate", resourceCulture)
        End Get
    End Property
    
    Public Shared ReadOnly Property LblTextVehicleLastInspReport() As String
        Get
            Return ResourceManager.GetString("LblTextVehicleLastInspReport", resourceCulture)
        End Get
    End Property
    
    Public Shared ReadOnly Property LblTextVehicleFormDesc() As String
        Get
            Return ResourceManager.GetString("LblTextVehicleFormDesc", resourceCulture)
        End Get
    End Property
End Class
