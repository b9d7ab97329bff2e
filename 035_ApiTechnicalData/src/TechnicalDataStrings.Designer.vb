Option Strict On
Option Explicit On

Imports System


'''<summary>
'''  Eine stark typisierte Ressourcenklasse zum Suchen von lokalisierten Zeichenfolgen usw.
'''</summary>
<Global.System.CodeDom.Compiler.GeneratedCodeAttribute("System.Resources.Tools.StronglyTypedResourceBuilder", "16.0.0.0"),  _
 Global.System.Diagnostics.DebuggerNonUserCodeAttribute()>  _
Friend Class TechnicalDataStrings
    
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
    Friend Shared ReadOnly Property ResourceManager() As Global.System.Resources.ResourceManager
        Get
            If Object.ReferenceEquals(resourceMan, Nothing) Then
                Dim temp As Global.System.Resources.ResourceManager = New Global.System.Resources.ResourceManager("Api.TechnicalData.TechnicalDataStrings", GetType(TechnicalDataStrings).Assembly)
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
    Friend Shared Property Culture() As Global.System.Globalization.CultureInfo
        Get
            Return resourceCulture
        End Get
        Set
            resourceCulture = value
        End Set
    End Property
    
    '''<summary>
    '''  Sucht eine lokalisierte Zeichenfolge, die Der Error Code darf nicht 0 sein. ähnelt.
    '''</summary>
    Friend Shared ReadOnly Property ErrCodeCanNotZero() As String
        Get
            Return ResourceManager.GetString("ErrCodeCanNotZero", resourceCulture)
        End Get
    End Property
    
    '''<summary>
    '''  Sucht eine lokalisierte Zeichenfolge, die Fehlender Protokoll-Typ-Code. ähnelt.
    '''</summary>
    Friend Shared ReadOnly Property ErrMissingProtTypeCode() As String
        Get
            Return ResourceManager.GetString("ErrMissingProtTypeCode", resourceCulture)
        End Get
    End Property
    
    '''<summary>
    '''  Sucht eine lokalisierte Zeichenfolge, die Das Prtotkoll wurde nicht initalisiert. ähnelt.
    '''</summary>
    Friend Shared ReadOnly Property ErrProtocolNotInitialized() As String
        Get
            Return ResourceManager.GetString("ErrProtocolNotInitialized", resourceCulture)
        End Get
    End Property
    
    '''<summary>
    '''  Sucht eine lokalisierte Zeichenfolge, die Saldo-Import ähnelt.
    '''</summary>
    Friend Shared ReadOnly Property ProtTypeBalanceImport() As String
        Get
            Return ResourceManager.GetString("ProtTypeBalanceImport", resourceCulture)
        End Get
    End Property
    
    '''<summary>
    '''  Sucht eine lokalisierte Zeichenfolge, die Rechnungs-E-Mail ähnelt.
    '''</summary>
    Friend Shared ReadOnly Property ProtTypeInvoiceEMailing() As String
        Get
            Return ResourceManager.GetString("ProtTypeInvoiceEMailing", resourceCulture)
        End Get
    End Property
    
    '''<summary>
    '''  Sucht eine lokalisierte Zeichenfolge, die Rechnungslauf ähnelt.
    '''</summary>
    Friend Shared ReadOnly Property ProtTypeInvoiceRun() As String
        Get
            Return ResourceManager.GetString("ProtTypeInvoiceRun", resourceCulture)
        End Get
    End Property
    
    '''<summary>
    '''  Sucht eine lokalisierte Zeichenfolge, die Zusammenfassung Rechnungslauf ähnelt.
    '''</summary>
    Friend Shared ReadOnly Property ProtTypeInvoiceRunSummary() As String
        Get
            Return ResourceManager.GetString("ProtTypeInvoiceRunSummary", resourceCulture)
        End Get
    End Property
    
    '''<summary>
    '''  Sucht eine lokalisierte Zeichenfolge, die Mobile Übernahme ähnelt.
    '''</summary>
    Friend Shared ReadOnly Property ProtTypeMobileImport() As String
        Get
            Return ResourceManager.GetString("ProtTypeMobileImport", resourceCulture)
        End Get
    End Property
    
    '''<summary>
    '''  Sucht eine lokalisierte Zeichenfolge, die Mobile Protokollierung ähnelt.
    '''</summary>
    Friend Shared ReadOnly Property ProtTypeMobileLog() As String
        Get
            Return ResourceManager.GetString("ProtTypeMobileLog", resourceCulture)
        End Get
    End Property
    
    '''<summary>
    '''  Sucht eine lokalisierte Zeichenfolge, die Mobile Übertragung ähnelt.
    '''</summary>
    Friend Shared ReadOnly Property ProtTypeMobileTransfer() As String
        Get
            Return ResourceManager.GetString("ProtTypeMobileTransfer", resourceCulture)
        End Get
    End Property
End Class
