Imports System


'''<summary>
'''  Eine stark typisierte Ressourcenklasse zum Suchen von lokalisierten Zeichenfolgen usw.
'''</summary>
<Global.System.CodeDom.Compiler.GeneratedCodeAttribute("System.Resources.Tools.StronglyTypedResourceBuilder", "17.0.0.0"),  _
 Global.System.Diagnostics.DebuggerNonUserCodeAttribute(),  _
 Global.System.Runtime.CompilerServices.CompilerGeneratedAttribute()>  _
Public Class AppSettingsStrings
    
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
                Dim temp As Global.System.Resources.ResourceManager = New Global.System.Resources.ResourceManager("Api.AppSettings.AppSettingsStrings", GetType(AppSettingsStrings).Assembly)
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
    '''  Sucht eine lokalisierte Zeichenfolge, die Das Verzeichnis wurde nicht auf dem Server gefunden! ähnelt.
    '''</summary>
    Public Shared ReadOnly Property ErrDirectoryNotFound() As String
        Get
            Return ResourceManager.GetString("ErrDirectoryNotFound", resourceCulture)
        End Get
    End Property
    
    '''<summary>
    '''  Sucht eine lokalisierte Zeichenfolge, die Der Parametertyp muss den Anfang der Dateinamen angeben! ähnelt.
    '''</summary>
    Public Shared ReadOnly Property ErrFileNameStartsWithNotSet() As String
        Get
            Return ResourceManager.GetString("ErrFileNameStartsWithNotSet", resourceCulture)
        End Get
    End Property
    
    '''<summary>
    '''  Sucht eine lokalisierte Zeichenfolge, die Modulname &apos;{0}&apos; darf nicht leer sein! ähnelt.
    '''</summary>
    Public Shared ReadOnly Property ErrorModuleNameCanNotBeEmpty() As String
        Get
            Return ResourceManager.GetString("ErrorModuleNameCanNotBeEmpty", resourceCulture)
        End Get
    End Property
    
    '''<summary>
    '''  Sucht eine lokalisierte Zeichenfolge, die Modulnummer &apos;{0}&apos; ist bereits vergeben! ähnelt.
    '''</summary>
    Public Shared ReadOnly Property ErrorModuleNumberAlreadyExists() As String
        Get
            Return ResourceManager.GetString("ErrorModuleNumberAlreadyExists", resourceCulture)
        End Get
    End Property
    
    '''<summary>
    '''  Sucht eine lokalisierte Zeichenfolge, die Modulnummer &apos;{0}&apos; darf nicht 0 sein! ähnelt.
    '''</summary>
    Public Shared ReadOnly Property ErrorModuleNumberCanNotBeZero() As String
        Get
            Return ResourceManager.GetString("ErrorModuleNumberCanNotBeZero", resourceCulture)
        End Get
    End Property
    
    '''<summary>
    '''  Sucht eine lokalisierte Zeichenfolge, die Bitte wählen sie einen Werttypen aus. ähnelt.
    '''</summary>
    Public Shared ReadOnly Property ErrorMustSelectValueType() As String
        Get
            Return ResourceManager.GetString("ErrorMustSelectValueType", resourceCulture)
        End Get
    End Property
    
    '''<summary>
    '''  Sucht eine lokalisierte Zeichenfolge, die Der Funktionsname &quot;{0}&quot; ist bereits vergeben! ähnelt.
    '''</summary>
    Public Shared ReadOnly Property ErrorNotUniqueFuncName() As String
        Get
            Return ResourceManager.GetString("ErrorNotUniqueFuncName", resourceCulture)
        End Get
    End Property
    
    '''<summary>
    '''  Sucht eine lokalisierte Zeichenfolge, die Der Bezeichner &quot;{0}&quot; ist bereits vergeben! ähnelt.
    '''</summary>
    Public Shared ReadOnly Property ErrorNotUniqueInternalCode() As String
        Get
            Return ResourceManager.GetString("ErrorNotUniqueInternalCode", resourceCulture)
        End Get
    End Property
    
    '''<summary>
    '''  Sucht eine lokalisierte Zeichenfolge, die Es existert kein Hauptmodul mit der Nummer &quot;{0}&quot;! ähnelt.
    '''</summary>
    Public Shared ReadOnly Property ErrorRootModuleWithThisNumberDoesNotExist() As String
        Get
            Return ResourceManager.GetString("ErrorRootModuleWithThisNumberDoesNotExist", resourceCulture)
        End Get
    End Property
    
    '''<summary>
    '''  Sucht eine lokalisierte Zeichenfolge, die Für Gruppeneinträge ist kein Werttyp definierbar! ähnelt.
    '''</summary>
    Public Shared ReadOnly Property ErrorValueTypeForGroups() As String
        Get
            Return ResourceManager.GetString("ErrorValueTypeForGroups", resourceCulture)
        End Get
    End Property
    
    '''<summary>
    '''  Sucht eine lokalisierte Zeichenfolge, die Das Suchverzeichnis wurde nicht gesetzt! ähnelt.
    '''</summary>
    Public Shared ReadOnly Property ErrSearchDirectoryNotSet() As String
        Get
            Return ResourceManager.GetString("ErrSearchDirectoryNotSet", resourceCulture)
        End Get
    End Property
    
    '''<summary>
    '''  Sucht eine lokalisierte Zeichenfolge, die # Parameter ähnelt.
    '''</summary>
    Public Shared ReadOnly Property ExpMdHeader() As String
        Get
            Return ResourceManager.GetString("ExpMdHeader", resourceCulture)
        End Get
    End Property
    
    '''<summary>
    '''  Sucht eine lokalisierte Zeichenfolge, die ## Parametermodul: {0}. ähnelt.
    '''</summary>
    Public Shared ReadOnly Property ExpMdModulInfoMain() As String
        Get
            Return ResourceManager.GetString("ExpMdModulInfoMain", resourceCulture)
        End Get
    End Property
    
    '''<summary>
    '''  Sucht eine lokalisierte Zeichenfolge, die ModulNr: {0} ???(Unterebene). ähnelt.
    '''</summary>
    Public Shared ReadOnly Property ExpMdModulInfoSub() As String
        Get
            Return ResourceManager.GetString("ExpMdModulInfoSub", resourceCulture)
        End Get
    End Property
    
    '''<summary>
    '''  Sucht eine lokalisierte Zeichenfolge, die ||Modulnummer|Parameternummer|Aktivierbarer Parameter|Bezeichner|Parametername|Parameterbeschreibung|Werttyp|verwendeter Programmschnitt|Bemerkung|
    '''|---|---|---|---|---|---|---|---|---|. ähnelt.
    '''</summary>
    Public Shared ReadOnly Property ExpMdTableHeader() As String
        Get
            Return ResourceManager.GetString("ExpMdTableHeader", resourceCulture)
        End Get
    End Property
    
    '''<summary>
    '''  Sucht eine lokalisierte Zeichenfolge, die ||Parameternummer|Bezeichner|Parametername|Parameterbeschreibung|Verfügbare Parameterwerte|Parameterwert|verwendeter Programmschnitt|Bemerkung|
    '''|---|---|---|---|---|---|---|---|. ähnelt.
    '''</summary>
    Public Shared ReadOnly Property ExpMdTableHeaderIsUsed() As String
        Get
            Return ResourceManager.GetString("ExpMdTableHeaderIsUsed", resourceCulture)
        End Get
    End Property
    
    '''<summary>
    '''  Sucht eine lokalisierte Zeichenfolge, die |{0}|{1}|{2}|`{3}`|{4}|{5}|{6}|{7}|{8}|
    '''|{9}|{10}|{11}|{12}|{13}|{14}|{15}|{16}|{17}|{18}|. ähnelt.
    '''</summary>
    Public Shared ReadOnly Property ExpMdTableRow() As String
        Get
            Return ResourceManager.GetString("ExpMdTableRow", resourceCulture)
        End Get
    End Property
    
    '''<summary>
    '''  Sucht eine lokalisierte Zeichenfolge, die Der Wert &apos;{0}&apos; für den Systemparameter &apos;{1}&apos; konnten nicht gefunden werden! ähnelt.
    '''</summary>
    Public Shared ReadOnly Property MsgSysParamNotFound() As String
        Get
            Return ResourceManager.GetString("MsgSysParamNotFound", resourceCulture)
        End Get
    End Property
    
    '''<summary>
    '''  Sucht eine lokalisierte Zeichenfolge, die Der Systemparameter &apos;001&apos; konnte nicht gefunden werden! ähnelt.
    '''</summary>
    Public Shared ReadOnly Property SysParam001NotFound() As String
        Get
            Return ResourceManager.GetString("SysParam001NotFound", resourceCulture)
        End Get
    End Property
    
    '''<summary>
    '''  Sucht eine lokalisierte Zeichenfolge, die Der Systemparameter &apos;002&apos; konnte nicht gefunden werden! ähnelt.
    '''</summary>
    Public Shared ReadOnly Property SysParam002NotFound() As String
        Get
            Return ResourceManager.GetString("SysParam002NotFound", resourceCulture)
        End Get
    End Property
    
    '''<summary>
    '''  Sucht eine lokalisierte Zeichenfolge, die Der Systemparameter &apos;014&apos; konnte nicht gefunden werden! ähnelt.
    '''</summary>
    Public Shared ReadOnly Property SysParam014NotFound() As String
        Get
            Return ResourceManager.GetString("SysParam014NotFound", resourceCulture)
        End Get
    End Property
    
    '''<summary>
    '''  Sucht eine lokalisierte Zeichenfolge, die Der Systemparameter &apos;015&apos; konnte nicht gefunden werden! ähnelt.
    '''</summary>
    Public Shared ReadOnly Property SysParam015NotFound() As String
        Get
            Return ResourceManager.GetString("SysParam015NotFound", resourceCulture)
        End Get
    End Property
    
    '''<summary>
    '''  Sucht eine lokalisierte Zeichenfolge, die Der Systemparameter &apos;016&apos; konnte nicht gefunden werden! ähnelt.
    '''</summary>
    Public Shared ReadOnly Property SysParam016NotFound() As String
        Get
            Return ResourceManager.GetString("SysParam016NotFound", resourceCulture)
        End Get
    End Property
    
    '''<summary>
    '''  Sucht eine lokalisierte Zeichenfolge, die Der Systemparameter &apos;017&apos; konnte nicht gefunden werden! ähnelt.
    '''</summary>
    Public Shared ReadOnly Property SysParam017NotFound() As String
        Get
            Return ResourceManager.GetString("SysParam017NotFound", resourceCulture)
        End Get
    End Property
    
    '''<summary>
    '''  Sucht eine lokalisierte Zeichenfolge, die Der Systemparameter &apos;020&apos; konnte nicht gefunden werden! ähnelt.
    '''</summary>
    Public Shared ReadOnly Property SysParam020NotFound() As String
        Get
            Return ResourceManager.GetString("SysParam020NotFound", resourceCulture)
        End Get
    End Property
    
    '''<summary>
    '''  Sucht eine lokalisierte Zeichenfolge, die Der Systemparameter &apos;021&apos; konnte nicht gefunden werden! ähnelt.
    '''</summary>
    Public Shared ReadOnly Property SysParam021NotFound() As String
        Get
            Return ResourceManager.GetString("SysParam021NotFound", resourceCulture)
        End Get
    End Property
    
    '''<summary>
    '''  Sucht eine lokalisierte Zeichenfolge, die Der Systemparameter &apos;024&apos; konnte nicht gefunden werden! ähnelt.
    '''</summary>
    Public Shared ReadOnly Property SysParam024NotFound() As String
        Get
            Return ResourceManager.GetString("SysParam024NotFound", resourceCulture)
        End Get
    End Property
    
    '''<summary>
    '''  Sucht eine lokalisierte Zeichenfolge, die Der Systemparameter &apos;025&apos; konnte nicht gefunden werden! ähnelt.
    '''</summary>
    Public Shared ReadOnly Property SysParam025NotFound() As String
        Get
            Return ResourceManager.GetString("SysParam025NotFound", resourceCulture)
        End Get
    End Property
    
    '''<summary>
    '''  Sucht eine lokalisierte Zeichenfolge, die Der Systemparameter &apos;028&apos; konnte nicht gefunden werden! ähnelt.
    '''</summary>
    Public Shared ReadOnly Property SysParam028NotFound() As String
        Get
            Return ResourceManager.GetString("SysParam028NotFound", resourceCulture)
        End Get
    End Property
    
    '''<summary>
    '''  Sucht eine lokalisierte Zeichenfolge, die Der Systemparameter &apos;029&apos; konnte nicht gefunden werden! ähnelt.
    '''</summary>
    Public Shared ReadOnly Property SysParam029NotFound() As String
        Get
            Return ResourceManager.GetString("SysParam029NotFound", resourceCulture)
        End Get
    End Property
    
    '''<summary>
    '''  Sucht eine lokalisierte Zeichenfolge, die Der Systemparameter &apos;030&apos; konnte nicht gefunden werden! ähnelt.
    '''</summary>
    Public Shared ReadOnly Property SysParam030NotFound() As String
        Get
            Return ResourceManager.GetString("SysParam030NotFound", resourceCulture)
        End Get
    End Property
    
    '''<summary>
    '''  Sucht eine lokalisierte Zeichenfolge, die Der Systemparameter &apos;034&apos; konnte nicht gefunden werden! ähnelt.
    '''</summary>
    Public Shared ReadOnly Property SysParam034NotFound() As String
        Get
            Return ResourceManager.GetString("SysParam034NotFound", resourceCulture)
        End Get
    End Property
    
    '''<summary>
    '''  Sucht eine lokalisierte Zeichenfolge, die Der Systemparameter &apos;076&apos; konnte nicht gefunden werden! ähnelt.
    '''</summary>
    Public Shared ReadOnly Property SysParam076NotFound() As String
        Get
            Return ResourceManager.GetString("SysParam076NotFound", resourceCulture)
        End Get
    End Property
    
    '''<summary>
    '''  Sucht eine lokalisierte Zeichenfolge, die Der Systemparameter &apos;077&apos; konnte nicht gefunden werden! ähnelt.
    '''</summary>
    Public Shared ReadOnly Property SysParam077NotFound() As String
        Get
            Return ResourceManager.GetString("SysParam077NotFound", resourceCulture)
        End Get
    End Property
    
    '''<summary>
    '''  Sucht eine lokalisierte Zeichenfolge, die Der Systemparameter &apos;089&apos; konnte nicht gefunden werden! ähnelt.
    '''</summary>
    Public Shared ReadOnly Property SysParam089NotFound() As String
        Get
            Return ResourceManager.GetString("SysParam089NotFound", resourceCulture)
        End Get
    End Property
    
    '''<summary>
    '''  Sucht eine lokalisierte Zeichenfolge, die Der Systemparameter &apos;091&apos; konnte nicht gefunden werden! ähnelt.
    '''</summary>
    Public Shared ReadOnly Property SysParam091NotFound() As String
        Get
            Return ResourceManager.GetString("SysParam091NotFound", resourceCulture)
        End Get
    End Property
    
    '''<summary>
    '''  Sucht eine lokalisierte Zeichenfolge, die Der Systemparameter &apos;093&apos; konnte nicht gefunden werden! ähnelt.
    '''</summary>
    Public Shared ReadOnly Property SysParam093NotFound() As String
        Get
            Return ResourceManager.GetString("SysParam093NotFound", resourceCulture)
        End Get
    End Property
    
    '''<summary>
    '''  Sucht eine lokalisierte Zeichenfolge, die Der Systemparameter &apos;094&apos; konnte nicht gefunden werden! ähnelt.
    '''</summary>
    Public Shared ReadOnly Property SysParam094NotFound() As String
        Get
            Return ResourceManager.GetString("SysParam094NotFound", resourceCulture)
        End Get
    End Property
    
    '''<summary>
    '''  Sucht eine lokalisierte Zeichenfolge, die Der Systemparameter &apos;103&apos; konnte nicht gefunden werden! ähnelt.
    '''</summary>
    Public Shared ReadOnly Property SysParam103NotFound() As String
        Get
            Return ResourceManager.GetString("SysParam103NotFound", resourceCulture)
        End Get
    End Property
    
    '''<summary>
    '''  Sucht eine lokalisierte Zeichenfolge, die Der Systemparameter &apos;128&apos; konnte nicht gefunden werden! ähnelt.
    '''</summary>
    Public Shared ReadOnly Property SysParam128NotFound() As String
        Get
            Return ResourceManager.GetString("SysParam128NotFound", resourceCulture)
        End Get
    End Property
    
    '''<summary>
    '''  Sucht eine lokalisierte Zeichenfolge, die Der Systemparameter &apos;137&apos; konnte nicht gefunden werden! ähnelt.
    '''</summary>
    Public Shared ReadOnly Property SysParam137NotFound() As String
        Get
            Return ResourceManager.GetString("SysParam137NotFound", resourceCulture)
        End Get
    End Property
    
    '''<summary>
    '''  Sucht eine lokalisierte Zeichenfolge, die Der Systemparameter &apos;138&apos; konnte nicht gefunden werden! ähnelt.
    '''</summary>
    Public Shared ReadOnly Property SysParam138NotFound() As String
        Get
            Return ResourceManager.GetString("SysParam138NotFound", resourceCulture)
        End Get
    End Property
    
    '''<summary>
    '''  Sucht eine lokalisierte Zeichenfolge, die Der Systemparameter &apos;141&apos; konnte nicht gefunden werden! ähnelt.
    '''</summary>
    Public Shared ReadOnly Property SysParam141NotFound() As String
        Get
            Return ResourceManager.GetString("SysParam141NotFound", resourceCulture)
        End Get
    End Property
    
    '''<summary>
    '''  Sucht eine lokalisierte Zeichenfolge, die Der Systemparameter &apos;142&apos; konnte nicht gefunden werden! ähnelt.
    '''</summary>
    Public Shared ReadOnly Property SysParam142NotFound() As String
        Get
            Return ResourceManager.GetString("SysParam142NotFound", resourceCulture)
        End Get
    End Property
    
    '''<summary>
    '''  Sucht eine lokalisierte Zeichenfolge, die Der Systemparameter &apos;147&apos; konnte nicht gefunden werden! ähnelt.
    '''</summary>
    Public Shared ReadOnly Property SysParam147NotFound() As String
        Get
            Return ResourceManager.GetString("SysParam147NotFound", resourceCulture)
        End Get
    End Property
    
    '''<summary>
    '''  Sucht eine lokalisierte Zeichenfolge, die Der Systemparameter &apos;148&apos; konnte nicht gefunden werden! ähnelt.
    '''</summary>
    Public Shared ReadOnly Property SysParam148NotFound() As String
        Get
            Return ResourceManager.GetString("SysParam148NotFound", resourceCulture)
        End Get
    End Property
    
    '''<summary>
    '''  Sucht eine lokalisierte Zeichenfolge, die Der Systemparameter &apos;149&apos; konnte nicht gefunden werden! ähnelt.
    '''</summary>
    Public Shared ReadOnly Property SysParam149NotFound() As String
        Get
            Return ResourceManager.GetString("SysParam149NotFound", resourceCulture)
        End Get
    End Property
    
    '''<summary>
    '''  Sucht eine lokalisierte Zeichenfolge, die Der Systemparameter &apos;150&apos; konnte nicht gefunden werden! ähnelt.
    '''</summary>
    Public Shared ReadOnly Property SysParam150NotFound() As String
        Get
            Return ResourceManager.GetString("SysParam150NotFound", resourceCulture)
        End Get
    End Property
    
    '''<summary>
    '''  Sucht eine lokalisierte Zeichenfolge, die Der Systemparameter &apos;151&apos; konnte nicht gefunden werden! ähnelt.
    '''</summary>
    Public Shared ReadOnly Property SysParam151NotFound() As String
        Get
            Return ResourceManager.GetString("SysParam151NotFound", resourceCulture)
        End Get
    End Property
    
    '''<summary>
    '''  Sucht eine lokalisierte Zeichenfolge, die Der Systemparameter &apos;152&apos; konnte nicht gefunden werden! ähnelt.
    '''</summary>
    Public Shared ReadOnly Property SysParam152NotFound() As String
        Get
            Return ResourceManager.GetString("SysParam152NotFound", resourceCulture)
        End Get
    End Property
    
    '''<summary>
    '''  Sucht eine lokalisierte Zeichenfolge, die Der Systemparameter &apos;153&apos; konnte nicht gefunden werden! ähnelt.
    '''</summary>
    Public Shared ReadOnly Property SysParam153NotFound() As String
        Get
            Return ResourceManager.GetString("SysParam153NotFound", resourceCulture)
        End Get
    End Property
    
    '''<summary>
    '''  Sucht eine lokalisierte Zeichenfolge, die Der Systemparameter &apos;154&apos; konnte nicht gefunden werden! ähnelt.
    '''</summary>
    Public Shared ReadOnly Property SysParam154NotFound() As String
        Get
            Return ResourceManager.GetString("SysParam154NotFound", resourceCulture)
        End Get
    End Property
    
    '''<summary>
    '''  Sucht eine lokalisierte Zeichenfolge, die Der Systemparameter &apos;155&apos; konnte nicht gefunden werden! ähnelt.
    '''</summary>
    Public Shared ReadOnly Property SysParam155NotFound() As String
        Get
            Return ResourceManager.GetString("SysParam155NotFound", resourceCulture)
        End Get
    End Property
    
    '''<summary>
    '''  Sucht eine lokalisierte Zeichenfolge, die Der Systemparameter &apos;156&apos; konnte nicht gefunden werden! ähnelt.
    '''</summary>
    Public Shared ReadOnly Property SysParam156NotFound() As String
        Get
            Return ResourceManager.GetString("SysParam156NotFound", resourceCulture)
        End Get
    End Property
    
    '''<summary>
    '''  Sucht eine lokalisierte Zeichenfolge, die Der Systemparameter &apos;157&apos; konnte nicht gefunden werden! ähnelt.
    '''</summary>
    Public Shared ReadOnly Property SysParam157NotFound() As String
        Get
            Return ResourceManager.GetString("SysParam157NotFound", resourceCulture)
        End Get
    End Property
    
    '''<summary>
    '''  Sucht eine lokalisierte Zeichenfolge, die Der Systemparameter &apos;158&apos; konnte nicht gefunden werden! ähnelt.
    '''</summary>
    Public Shared ReadOnly Property SysParam158NotFound() As String
        Get
            Return ResourceManager.GetString("SysParam158NotFound", resourceCulture)
        End Get
    End Property
    
    '''<summary>
    '''  Sucht eine lokalisierte Zeichenfolge, die Der Systemparameter &apos;159&apos; konnte nicht gefunden werden! ähnelt.
    '''</summary>
    Public Shared ReadOnly Property SysParam159NotFound() As String
        Get
            Return ResourceManager.GetString("SysParam159NotFound", resourceCulture)
        End Get
    End Property
    
    '''<summary>
    '''  Sucht eine lokalisierte Zeichenfolge, die Der Systemparameter &apos;160&apos; konnte nicht gefunden werden! ähnelt.
    '''</summary>
    Public Shared ReadOnly Property SysParam160NotFound() As String
        Get
            Return ResourceManager.GetString("SysParam160NotFound", resourceCulture)
        End Get
    End Property
    
    '''<summary>
    '''  Sucht eine lokalisierte Zeichenfolge, die Der Systemparameter &apos;{0}&apos; ist nicht für den Pfadeintrag konfiguriert! ähnelt.
    '''</summary>
    Public Shared ReadOnly Property SysParamNotConfiguredForPath() As String
        Get
            Return ResourceManager.GetString("SysParamNotConfiguredForPath", resourceCulture)
        End Get
    End Property
    
    '''<summary>
    '''  Sucht eine lokalisierte Zeichenfolge, die Der gewünschte Systemparameter &apos;{0}&apos; konnte nicht gefunden werden! ähnelt.
    '''</summary>
    Public Shared ReadOnly Property SysParamNotFoundBase() As String
        Get
            Return ResourceManager.GetString("SysParamNotFoundBase", resourceCulture)
        End Get
    End Property
    
    '''<summary>
    '''  Sucht eine lokalisierte Zeichenfolge, die Die Konfiguration für den Systemparameter &apos;{0}&apos; ist fehlerhaft. Es muss ein Pfad angegeben werden! ähnelt.
    '''</summary>
    Public Shared ReadOnly Property SysParamPathIsEmpty() As String
        Get
            Return ResourceManager.GetString("SysParamPathIsEmpty", resourceCulture)
        End Get
    End Property
    
    '''<summary>
    '''  Sucht eine lokalisierte Zeichenfolge, die Der Pfad der angegeben wurde für den Systemparameter &apos;{0}&apos; kann nicht gefunden werden! ähnelt.
    '''</summary>
    Public Shared ReadOnly Property SysParamPathNotFound() As String
        Get
            Return ResourceManager.GetString("SysParamPathNotFound", resourceCulture)
        End Get
    End Property
    
    '''<summary>
    '''  Sucht eine lokalisierte Zeichenfolge, die Einstellung ähnelt.
    '''</summary>
    Public Shared ReadOnly Property SysParamSetting() As String
        Get
            Return ResourceManager.GetString("SysParamSetting", resourceCulture)
        End Get
    End Property
End Class
