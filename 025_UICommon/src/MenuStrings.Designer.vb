Option Strict On
Option Explicit On



'''<summary>
'''  Eine stark typisierte Ressourcenklasse zum Suchen von lokalisierten Zeichenfolgen usw.
'''</summary>
<Global.System.CodeDom.Compiler.GeneratedCodeAttribute("System.Resources.Tools.StronglyTypedResourceBuilder", "17.0.0.0"),  _
 Global.System.Diagnostics.DebuggerNonUserCodeAttribute(),  _
 Global.System.Runtime.CompilerServices.CompilerGeneratedAttribute()>  _
Public Class MenuStrings
    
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
                Dim temp As Global.System.Resources.ResourceManager = New Global.System.Resources.ResourceManager("UI.Common.MenuStrings", GetType(MenuStrings).Assembly)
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
    
    '''<summary>
    '''  Sucht eine lokalisierte Zeichenfolge, die Saldo ähnelt.
    '''</summary>
    Public Shared ReadOnly Property MenuGrpBalance() As String
        Get
            Return ResourceManager.GetString("MenuGrpBalance", resourceCulture)
        End Get
    End Property
    
    '''<summary>
    '''  Sucht eine lokalisierte Zeichenfolge, die Basisdaten ähnelt.
    '''</summary>
    Public Shared ReadOnly Property MenuGrpBaseData() As String
        Get
            Return ResourceManager.GetString("MenuGrpBaseData", resourceCulture)
        End Get
    End Property
    
    '''<summary>
    '''  Sucht eine lokalisierte Zeichenfolge, die Grunddaten ähnelt.
    '''</summary>
    Public Shared ReadOnly Property MenuGrpBasisData() As String
        Get
            Return ResourceManager.GetString("MenuGrpBasisData", resourceCulture)
        End Get
    End Property
    
    '''<summary>
    '''  Sucht eine lokalisierte Zeichenfolge, die Kasse | Waage ähnelt.
    '''</summary>
    Public Shared ReadOnly Property MenuGrpCashAndWeighing() As String
        Get
            Return ResourceManager.GetString("MenuGrpCashAndWeighing", resourceCulture)
        End Get
    End Property
    
    '''<summary>
    '''  Sucht eine lokalisierte Zeichenfolge, die Reinigungsdaten ähnelt.
    '''</summary>
    Public Shared ReadOnly Property MenuGrpContainerCleaning() As String
        Get
            Return ResourceManager.GetString("MenuGrpContainerCleaning", resourceCulture)
        End Get
    End Property
    
    '''<summary>
    '''  Sucht eine lokalisierte Zeichenfolge, die Miete ähnelt.
    '''</summary>
    Public Shared ReadOnly Property MenuGrpRent() As String
        Get
            Return ResourceManager.GetString("MenuGrpRent", resourceCulture)
        End Get
    End Property
    
    '''<summary>
    '''  Sucht eine lokalisierte Zeichenfolge, die Adressen ähnelt.
    '''</summary>
    Public Shared ReadOnly Property MenuItmAddresses() As String
        Get
            Return ResourceManager.GetString("MenuItmAddresses", resourceCulture)
        End Get
    End Property
    
    '''<summary>
    '''  Sucht eine lokalisierte Zeichenfolge, die Artikel (erbringen) ähnelt.
    '''</summary>
    Public Shared ReadOnly Property MenuItmBasArtikel() As String
        Get
            Return ResourceManager.GetString("MenuItmBasArtikel", resourceCulture)
        End Get
    End Property
    
    '''<summary>
    '''  Sucht eine lokalisierte Zeichenfolge, die Fahrzeugpool ähnelt.
    '''</summary>
    Public Shared ReadOnly Property MenuItmCarPool() As String
        Get
            Return ResourceManager.GetString("MenuItmCarPool", resourceCulture)
        End Get
    End Property
    
    '''<summary>
    '''  Sucht eine lokalisierte Zeichenfolge, die Kasse ähnelt.
    '''</summary>
    Public Shared ReadOnly Property MenuItmCashDesk() As String
        Get
            Return ResourceManager.GetString("MenuItmCashDesk", resourceCulture)
        End Get
    End Property
    
    '''<summary>
    '''  Sucht eine lokalisierte Zeichenfolge, die Kassendepot ähnelt.
    '''</summary>
    Public Shared ReadOnly Property MenuItmCashDeskSmall() As String
        Get
            Return ResourceManager.GetString("MenuItmCashDeskSmall", resourceCulture)
        End Get
    End Property
    
    '''<summary>
    '''  Sucht eine lokalisierte Zeichenfolge, die Kassenabwurf ähnelt.
    '''</summary>
    Public Shared ReadOnly Property MenuItmCashDrop() As String
        Get
            Return ResourceManager.GetString("MenuItmCashDrop", resourceCulture)
        End Get
    End Property
    
    '''<summary>
    '''  Sucht eine lokalisierte Zeichenfolge, die Reinigungsdaten ähnelt.
    '''</summary>
    Public Shared ReadOnly Property MenuItmCleanedData() As String
        Get
            Return ResourceManager.GetString("MenuItmCleanedData", resourceCulture)
        End Get
    End Property
    
    '''<summary>
    '''  Sucht eine lokalisierte Zeichenfolge, die Befehlskonfiguration ähnelt.
    '''</summary>
    Public Shared ReadOnly Property MenuItmCmdDefWin() As String
        Get
            Return ResourceManager.GetString("MenuItmCmdDefWin", resourceCulture)
        End Get
    End Property
    
    '''<summary>
    '''  Sucht eine lokalisierte Zeichenfolge, die Kontaktdaten ähnelt.
    '''</summary>
    Public Shared ReadOnly Property MenuItmContact() As String
        Get
            Return ResourceManager.GetString("MenuItmContact", resourceCulture)
        End Get
    End Property
    
    '''<summary>
    '''  Sucht eine lokalisierte Zeichenfolge, die Behältnisart ähnelt.
    '''</summary>
    Public Shared ReadOnly Property MenuItmContainerType() As String
        Get
            Return ResourceManager.GetString("MenuItmContainerType", resourceCulture)
        End Get
    End Property
    
    '''<summary>
    '''  Sucht eine lokalisierte Zeichenfolge, die CRM ähnelt.
    '''</summary>
    Public Shared ReadOnly Property MenuItmCrm() As String
        Get
            Return ResourceManager.GetString("MenuItmCrm", resourceCulture)
        End Get
    End Property
    
    '''<summary>
    '''  Sucht eine lokalisierte Zeichenfolge, die Belegart definieren ähnelt.
    '''</summary>
    Public Shared ReadOnly Property MenuItmDefineDocType() As String
        Get
            Return ResourceManager.GetString("MenuItmDefineDocType", resourceCulture)
        End Get
    End Property
    
    '''<summary>
    '''  Sucht eine lokalisierte Zeichenfolge, die Disposition ähnelt.
    '''</summary>
    Public Shared ReadOnly Property MenuItmDipositionGrp() As String
        Get
            Return ResourceManager.GetString("MenuItmDipositionGrp", resourceCulture)
        End Get
    End Property
    
    '''<summary>
    '''  Sucht eine lokalisierte Zeichenfolge, die Verschiedenes ähnelt.
    '''</summary>
    Public Shared ReadOnly Property MenuItmDiverse() As String
        Get
            Return ResourceManager.GetString("MenuItmDiverse", resourceCulture)
        End Get
    End Property
    
    '''<summary>
    '''  Sucht eine lokalisierte Zeichenfolge, die Fahrer ähnelt.
    '''</summary>
    Public Shared ReadOnly Property MenuItmDrivers() As String
        Get
            Return ResourceManager.GetString("MenuItmDrivers", resourceCulture)
        End Get
    End Property
    
    '''<summary>
    '''  Sucht eine lokalisierte Zeichenfolge, die Mitarbeiter ähnelt.
    '''</summary>
    Public Shared ReadOnly Property MenuItmEmployee() As String
        Get
            Return ResourceManager.GetString("MenuItmEmployee", resourceCulture)
        End Get
    End Property
    
    '''<summary>
    '''  Sucht eine lokalisierte Zeichenfolge, die Korrekturaufgaben ähnelt.
    '''</summary>
    Public Shared ReadOnly Property MenuItmErrorCorrectionTasks() As String
        Get
            Return ResourceManager.GetString("MenuItmErrorCorrectionTasks", resourceCulture)
        End Get
    End Property
    
    '''<summary>
    '''  Sucht eine lokalisierte Zeichenfolge, die Finanzen ähnelt.
    '''</summary>
    Public Shared ReadOnly Property MenuItmFinances() As String
        Get
            Return ResourceManager.GetString("MenuItmFinances", resourceCulture)
        End Get
    End Property
    
    '''<summary>
    '''  Sucht eine lokalisierte Zeichenfolge, die Standwaage ähnelt.
    '''</summary>
    Public Shared ReadOnly Property MenuItmFloorScale() As String
        Get
            Return ResourceManager.GetString("MenuItmFloorScale", resourceCulture)
        End Get
    End Property
    
    '''<summary>
    '''  Sucht eine lokalisierte Zeichenfolge, die Behaltnis-Number generieren ähnelt.
    '''</summary>
    Public Shared ReadOnly Property MenuItmGenContainerNr() As String
        Get
            Return ResourceManager.GetString("MenuItmGenContainerNr", resourceCulture)
        End Get
    End Property
    
    '''<summary>
    '''  Sucht eine lokalisierte Zeichenfolge, die Daten importieren ähnelt.
    '''</summary>
    Public Shared ReadOnly Property MenuItmImportData() As String
        Get
            Return ResourceManager.GetString("MenuItmImportData", resourceCulture)
        End Get
    End Property
    
    '''<summary>
    '''  Sucht eine lokalisierte Zeichenfolge, die Rechnungen ähnelt.
    '''</summary>
    Public Shared ReadOnly Property MenuItmInvoice() As String
        Get
            Return ResourceManager.GetString("MenuItmInvoice", resourceCulture)
        End Get
    End Property
    
    '''<summary>
    '''  Sucht eine lokalisierte Zeichenfolge, die Rechnung Basis ähnelt.
    '''</summary>
    Public Shared ReadOnly Property MenuItmInvoiceBase() As String
        Get
            Return ResourceManager.GetString("MenuItmInvoiceBase", resourceCulture)
        End Get
    End Property
    
    '''<summary>
    '''  Sucht eine lokalisierte Zeichenfolge, die Rechnungsverwaltung ähnelt.
    '''</summary>
    Public Shared ReadOnly Property MenuItmInvoiceBrowser() As String
        Get
            Return ResourceManager.GetString("MenuItmInvoiceBrowser", resourceCulture)
        End Get
    End Property
    
    '''<summary>
    '''  Sucht eine lokalisierte Zeichenfolge, die Rechnung ähnelt.
    '''</summary>
    Public Shared ReadOnly Property MenuItmInvoiceGrp() As String
        Get
            Return ResourceManager.GetString("MenuItmInvoiceGrp", resourceCulture)
        End Get
    End Property
    
    '''<summary>
    '''  Sucht eine lokalisierte Zeichenfolge, die Rechnungsparameter ähnelt.
    '''</summary>
    Public Shared ReadOnly Property MenuItmInvoiceParam() As String
        Get
            Return ResourceManager.GetString("MenuItmInvoiceParam", resourceCulture)
        End Get
    End Property
    
    '''<summary>
    '''  Sucht eine lokalisierte Zeichenfolge, die InvRun ähnelt.
    '''</summary>
    Public Shared ReadOnly Property MenuItmInvRun() As String
        Get
            Return ResourceManager.GetString("MenuItmInvRun", resourceCulture)
        End Get
    End Property
    
    '''<summary>
    '''  Sucht eine lokalisierte Zeichenfolge, die Lizenzierung ähnelt.
    '''</summary>
    Public Shared ReadOnly Property MenuItmLicensing() As String
        Get
            Return ResourceManager.GetString("MenuItmLicensing", resourceCulture)
        End Get
    End Property
    
    '''<summary>
    '''  Sucht eine lokalisierte Zeichenfolge, die Mobil Monitor ähnelt.
    '''</summary>
    Public Shared ReadOnly Property MenuItmMobileMonitor() As String
        Get
            Return ResourceManager.GetString("MenuItmMobileMonitor", resourceCulture)
        End Get
    End Property
    
    '''<summary>
    '''  Sucht eine lokalisierte Zeichenfolge, die Anmerkungen ähnelt.
    '''</summary>
    Public Shared ReadOnly Property MenuItmNotes() As String
        Get
            Return ResourceManager.GetString("MenuItmNotes", resourceCulture)
        End Get
    End Property
    
    '''<summary>
    '''  Sucht eine lokalisierte Zeichenfolge, die Objekte ähnelt.
    '''</summary>
    Public Shared ReadOnly Property MenuItmObjects() As String
        Get
            Return ResourceManager.GetString("MenuItmObjects", resourceCulture)
        End Get
    End Property
    
    '''<summary>
    '''  Sucht eine lokalisierte Zeichenfolge, die Artikel (management) ähnelt.
    '''</summary>
    Public Shared ReadOnly Property MenuItmParts() As String
        Get
            Return ResourceManager.GetString("MenuItmParts", resourceCulture)
        End Get
    End Property
    
    '''<summary>
    '''  Sucht eine lokalisierte Zeichenfolge, die Preise ähnelt.
    '''</summary>
    Public Shared ReadOnly Property MenuItmPrices() As String
        Get
            Return ResourceManager.GetString("MenuItmPrices", resourceCulture)
        End Get
    End Property
    
    '''<summary>
    '''  Sucht eine lokalisierte Zeichenfolge, die Protokoll ähnelt.
    '''</summary>
    Public Shared ReadOnly Property MenuItmProtocol() As String
        Get
            Return ResourceManager.GetString("MenuItmProtocol", resourceCulture)
        End Get
    End Property
    
    '''<summary>
    '''  Sucht eine lokalisierte Zeichenfolge, die Rekorde-Statistik ähnelt.
    '''</summary>
    Public Shared ReadOnly Property MenuItmRecStatistics() As String
        Get
            Return ResourceManager.GetString("MenuItmRecStatistics", resourceCulture)
        End Get
    End Property
    
    '''<summary>
    '''  Sucht eine lokalisierte Zeichenfolge, die Einstellungen ähnelt.
    '''</summary>
    Public Shared ReadOnly Property MenuItmSettings() As String
        Get
            Return ResourceManager.GetString("MenuItmSettings", resourceCulture)
        End Get
    End Property
    
    '''<summary>
    '''  Sucht eine lokalisierte Zeichenfolge, die Schnelldisposition ähnelt.
    '''</summary>
    Public Shared ReadOnly Property MenuItmShortDispositionCreation() As String
        Get
            Return ResourceManager.GetString("MenuItmShortDispositionCreation", resourceCulture)
        End Get
    End Property
    
    '''<summary>
    '''  Sucht eine lokalisierte Zeichenfolge, die Systempflege ähnelt.
    '''</summary>
    Public Shared ReadOnly Property MenuItmSystem() As String
        Get
            Return ResourceManager.GetString("MenuItmSystem", resourceCulture)
        End Get
    End Property
    
    '''<summary>
    '''  Sucht eine lokalisierte Zeichenfolge, die Tourenplan | Reinigungsregister ähnelt.
    '''</summary>
    Public Shared ReadOnly Property MenuItmTourPlanCleanRegis() As String
        Get
            Return ResourceManager.GetString("MenuItmTourPlanCleanRegis", resourceCulture)
        End Get
    End Property
    
    '''<summary>
    '''  Sucht eine lokalisierte Zeichenfolge, die BVP ähnelt.
    '''</summary>
    Public Shared ReadOnly Property MenuItmUM() As String
        Get
            Return ResourceManager.GetString("MenuItmUM", resourceCulture)
        End Get
    End Property
    
    '''<summary>
    '''  Sucht eine lokalisierte Zeichenfolge, die Fahrzeuge ähnelt.
    '''</summary>
    Public Shared ReadOnly Property MenuItmVehicles() As String
        Get
            Return ResourceManager.GetString("MenuItmVehicles", resourceCulture)
        End Get
    End Property
    
    '''<summary>
    '''  Sucht eine lokalisierte Zeichenfolge, die Wiegedaten ähnelt.
    '''</summary>
    Public Shared ReadOnly Property MenuItmWeighingData() As String
        Get
            Return ResourceManager.GetString("MenuItmWeighingData", resourceCulture)
        End Get
    End Property
End Class
