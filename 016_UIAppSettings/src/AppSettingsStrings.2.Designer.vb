Option Strict On
Option Explicit On

Imports System


'''<summary>
'''  Eine stark typisierte Ressourcenklasse zum Suchen von lokalisierten Zeichenfolgen usw.
'''</summary>
<Global.System.CodeDom.Compiler.GeneratedCodeAttribute("System.Resources.Tools.StronglyTypedResourceBuilder", "4.0.0.0"),  _
 Global.System.Diagnostics.DebuggerNonUserCodeAttribute(),  _
 Global.System.Runtime.CompilerServices.CompilerGeneratedAttribute(),  _
 Global.Microsoft.VisualBasic.HideModuleNameAttribute()>  _
Public Module AppSettingsStrings
    
    Private resourceMan As Global.System.Resources.ResourceManager
    
    Private resourceCulture As Global.System.Globalization.CultureInfo
    
    '''<summary>
    '''  Gibt die zwischengespeicherte ResourceManager-Instanz zurück, die von dieser Klasse verwendet wird.
    '''</summary>
    <Global.System.ComponentModel.EditorBrowsableAttribute(Global.System.ComponentModel.EditorBrowsableState.Advanced)>  _
    Public ReadOnly Property ResourceManager() As Global.System.Resources.ResourceManager
        Get
            If Object.ReferenceEquals(resourceMan, Nothing) Then
                Dim temp As Global.System.Resources.ResourceManager = New Global.System.Resources.ResourceManager("AppSettingsStrings", GetType(AppSettingsStrings).Assembly)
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
    Public Property Culture() As Global.System.Globalization.CultureInfo
        Get
            Return resourceCulture
        End Get
        Set
            resourceCulture = value
        End Set
    End Property
    
    '''<summary>
    '''  Sucht eine lokalisierte Zeichenfolge, die des Befehl &quot;Export&quot; ähnelt.
    '''</summary>
    Public ReadOnly Property CommandTitleExport() As String
        Get
            Return ResourceManager.GetString("CommandTitleExport", resourceCulture)
        End Get
    End Property
    
    '''<summary>
    '''  Sucht eine lokalisierte Zeichenfolge, die des Befehl &quot;Import&quot; ähnelt.
    '''</summary>
    Public ReadOnly Property CommandTitleImport() As String
        Get
            Return ResourceManager.GetString("CommandTitleImport", resourceCulture)
        End Get
    End Property
    
    '''<summary>
    '''  Sucht eine lokalisierte Zeichenfolge, die des Befehl &quot;Modulbaum bearbeiten&quot; ähnelt.
    '''</summary>
    Public ReadOnly Property CommandTitleModuleTree() As String
        Get
            Return ResourceManager.GetString("CommandTitleModuleTree", resourceCulture)
        End Get
    End Property
    
    '''<summary>
    '''  Sucht eine lokalisierte Zeichenfolge, die des Befehl &quot;Neuer Parameter&quot; ähnelt.
    '''</summary>
    Public ReadOnly Property CommandTitleNewParam() As String
        Get
            Return ResourceManager.GetString("CommandTitleNewParam", resourceCulture)
        End Get
    End Property
    
    '''<summary>
    '''  Sucht eine lokalisierte Zeichenfolge, die des Befehl &quot;Parameter-Datentypen&quot; ähnelt.
    '''</summary>
    Public ReadOnly Property CommandTitleParamDataTypes() As String
        Get
            Return ResourceManager.GetString("CommandTitleParamDataTypes", resourceCulture)
        End Get
    End Property
    
    '''<summary>
    '''  Sucht eine lokalisierte Zeichenfolge, die des Befehl &quot;Markdowndatei&quot; ähnelt.
    '''</summary>
    Public ReadOnly Property CommandTitleRecreMarkdown() As String
        Get
            Return ResourceManager.GetString("CommandTitleRecreMarkdown", resourceCulture)
        End Get
    End Property
    
    '''<summary>
    '''  Sucht eine lokalisierte Zeichenfolge, die des Befehl &quot;Quellcodedatei&quot; ähnelt.
    '''</summary>
    Public ReadOnly Property CommandTitleRecreSourceCode() As String
        Get
            Return ResourceManager.GetString("CommandTitleRecreSourceCode", resourceCulture)
        End Get
    End Property
    
    '''<summary>
    '''  Sucht eine lokalisierte Zeichenfolge, die des Befehl &quot;Parameterwerte anpassen&quot; ähnelt.
    '''</summary>
    Public ReadOnly Property CommandTitleSetValues() As String
        Get
            Return ResourceManager.GetString("CommandTitleSetValues", resourceCulture)
        End Get
    End Property
    
    '''<summary>
    '''  Sucht eine lokalisierte Zeichenfolge, die des Befehl &quot;Standard-Parameterwerte laden&quot; ähnelt.
    '''</summary>
    Public ReadOnly Property CommandTitleSetValuesDefault() As String
        Get
            Return ResourceManager.GetString("CommandTitleSetValuesDefault", resourceCulture)
        End Get
    End Property
    
    '''<summary>
    '''  Sucht eine lokalisierte Zeichenfolge, die des Befehl &quot;Systemparameter&quot; ähnelt.
    '''</summary>
    Public ReadOnly Property CommandTitleSystemParameter() As String
        Get
            Return ResourceManager.GetString("CommandTitleSystemParameter", resourceCulture)
        End Get
    End Property
    
    '''<summary>
    '''  Sucht eine lokalisierte Zeichenfolge, die des Befehl &quot;Aktuellen Parameterwert speichern&quot; ähnelt.
    '''</summary>
    Public ReadOnly Property CommandTitleSystParamValueSave() As String
        Get
            Return ResourceManager.GetString("CommandTitleSystParamValueSave", resourceCulture)
        End Get
    End Property
    
    '''<summary>
    '''  Sucht eine lokalisierte Zeichenfolge, die des Befehl &quot;Wertehistorien&quot; ähnelt.
    '''</summary>
    Public ReadOnly Property CommandTitleValueHistContrs() As String
        Get
            Return ResourceManager.GetString("CommandTitleValueHistContrs", resourceCulture)
        End Get
    End Property
    
    '''<summary>
    '''  Sucht eine lokalisierte Zeichenfolge, die des Tooltip &quot;Modulbaum auswählen und bearbeiten&quot; ähnelt.
    '''</summary>
    Public ReadOnly Property HintSelectAndChangeModuleTree() As String
        Get
            Return ResourceManager.GetString("HintSelectAndChangeModuleTree", resourceCulture)
        End Get
    End Property
    
    '''<summary>
    '''  Sucht eine lokalisierte Zeichenfolge, die des Tooltip &quot;Systemparameterwerte anpassen&quot; ähnelt.
    '''</summary>
    Public ReadOnly Property HintSetParamValues() As String
        Get
            Return ResourceManager.GetString("HintSetParamValues", resourceCulture)
        End Get
    End Property
    
    '''<summary>
    '''  Sucht eine lokalisierte Zeichenfolge, die des Tooltip &quot;Standard-Systemparameterwerte laden&quot; ähnelt.
    '''</summary>
    Public ReadOnly Property HintSetParamValuesDefault() As String
        Get
            Return ResourceManager.GetString("HintSetParamValuesDefault", resourceCulture)
        End Get
    End Property
    
    '''<summary>
    '''  Sucht eine lokalisierte Zeichenfolge, die des Tooltip &quot;Aktuellen Systemparameterwert speichern&quot; ähnelt.
    '''</summary>
    Public ReadOnly Property HintSystParamValueSave() As String
        Get
            Return ResourceManager.GetString("HintSystParamValueSave", resourceCulture)
        End Get
    End Property
    
    '''<summary>
    '''  Sucht eine lokalisierte Zeichenfolge, die des Tooltip &quot;Historien der aktuell ausgewählten Systemparameterwerte anzeigen&quot; ähnelt.
    '''</summary>
    Public ReadOnly Property HintValueHistContrs() As String
        Get
            Return ResourceManager.GetString("HintValueHistContrs", resourceCulture)
        End Get
    End Property
    
    '''<summary>
    '''  Sucht eine lokalisierte Zeichenfolge, die des Tooltip &quot;Ausgewählten Parameter exportieren&quot; ähnelt.
    '''</summary>
    Public ReadOnly Property HintSystemParamExport() As String
        Get
            Return ResourceManager.GetString("HintSystemParamExport", resourceCulture)
        End Get
    End Property
    
    '''<summary>
    '''  Sucht eine lokalisierte Zeichenfolge, die des Tooltip &quot;Ausgewählten Parameter importieren&quot; ähnelt.
    '''</summary>
    Public ReadOnly Property HintSystemParamImport() As String
        Get
            Return ResourceManager.GetString("HintSystemParamImport", resourceCulture)
        End Get
    End Property
    
    '''<summary>
    '''  Sucht eine lokalisierte Zeichenfolge, die des Tooltip &quot;ausgewählten Parameter im Markdown-Format speichern&quot; ähnelt.
    '''</summary>
    Public ReadOnly Property HintSystemParamRecreMarkdown() As String
        Get
            Return ResourceManager.GetString("HintSystemParamRecreMarkdown", resourceCulture)
        End Get
    End Property
    
    '''<summary>
    '''  Sucht eine lokalisierte Zeichenfolge, die des Tooltip &quot;Quellcodedatei erstellen&quot; ähnelt.
    '''</summary>
    Public ReadOnly Property HintSystemParamRecreSource() As String
        Get
            Return ResourceManager.GetString("HintSystemParamRecreSource", resourceCulture)
        End Get
    End Property
    
    '''<summary>
    '''  Sucht eine lokalisierte Zeichenfolge, die des Tooltip &quot;Eigenschaften des ausgewählten Systemparameters verändern&quot; ähnelt.
    '''</summary>
    Public ReadOnly Property HintSystParam() As String
        Get
            Return ResourceManager.GetString("HintSystParam", resourceCulture)
        End Get
    End Property
    
    '''<summary>
    '''  Sucht eine lokalisierte Zeichenfolge, die des Tooltip &quot;Parameter-Datentypen anzeigen und ändern&quot; ähnelt.
    '''</summary>
    Public ReadOnly Property HintSystParamDataTypes() As String
        Get
            Return ResourceManager.GetString("HintSystParamDataTypes", resourceCulture)
        End Get
    End Property
    
    '''<summary>
    '''  Sucht eine lokalisierte Zeichenfolge, die des Tooltip &quot;Neuen Systemparameter hinzufügen&quot; ähnelt.
    '''</summary>
    Public ReadOnly Property HintSystParamNew() As String
        Get
            Return ResourceManager.GetString("HintSystParamNew", resourceCulture)
        End Get
    End Property
    
    '''<summary>
    '''  Sucht eine lokalisierte Zeichenfolge, die Systemparameter ähnelt.
    '''</summary>
    Public ReadOnly Property MenuItmSystemParameter() As String
        Get
            Return ResourceManager.GetString("MenuItmSystemParameter", resourceCulture)
        End Get
    End Property
    
    '''<summary>
    '''  Sucht eine lokalisierte Zeichenfolge, die Festgelegten Wert als Standard festlegen und alle anderen Werte wieder löschen? ähnelt.
    '''</summary>
    Public ReadOnly Property MsgQuestionSetValueAsDefault() As String
        Get
            Return ResourceManager.GetString("MsgQuestionSetValueAsDefault", resourceCulture)
        End Get
    End Property
    
    '''<summary>
    '''  Sucht eine lokalisierte Zeichenfolge, die Sind Sie sicher, dass der Wert festgelegt werden soll? ähnelt.
    '''</summary>
    Public ReadOnly Property MsgQuestionSetValueForCategory() As String
        Get
            Return ResourceManager.GetString("MsgQuestionSetValueForCategory", resourceCulture)
        End Get
    End Property
    
    '''<summary>
    '''  Sucht eine lokalisierte Zeichenfolge, die Der Parameter &apos;{0}&apos; ist aktuell in Verwendung. Dennoch löschen? ähnelt.
    '''</summary>
    Public ReadOnly Property MsgQuestionParameterIsUsed() As String
        Get
            Return ResourceManager.GetString("MsgQuestionParameterIsUsed", resourceCulture)
        End Get
    End Property
    
    '''<summary>
    '''  Sucht eine lokalisierte Zeichenfolge, die Für Parameter, welche Gruppen enthalten, muss der ßModul für alle Gruppenmitglieder wechseln. Dennoch ß fortfahren? ähnelt.
    '''</summary>
    Public ReadOnly Property MsgTextParameterHasGroupChangeModuleForAll() As String
        Get
            Return ResourceManager.GetString("MsgTextParameterHasGroupChangeModuleForAll", resourceCulture)
        End Get
    End Property
    
    '''<summary>
    '''  Sucht eine lokalisierte Zeichenfolge, die Das Modul kann nicht gelöscht werden, da darunter Module und/oder Parameter hinzugefügt sind. ähnelt.
    '''</summary>
    Public ReadOnly Property MsgTextModuleCanNotBeDeleted() As String
        Get
            Return ResourceManager.GetString("MsgTextModuleCanNotBeDeleted", resourceCulture)
        End Get
    End Property
    
    '''<summary>
    '''  Sucht eine lokalisierte Zeichenfolge, die Sind Sie sicher, dass der Wert diesem Modul festgelegt werden soll? ähnelt.
    '''</summary>
    Public ReadOnly Property MsgTextSetValueForModule() As String
        Get
            Return ResourceManager.GetString("MsgTextSetValueForModule", resourceCulture)
        End Get
    End Property
    
    '''<summary>
    '''  Sucht eine lokalisierte Zeichenfolge, die Systemmodul ähnelt.
    '''</summary>
    Public ReadOnly Property MsgTitleSystemModule() As String
        Get
            Return ResourceManager.GetString("MsgTitleSystemModule", resourceCulture)
        End Get
    End Property
    
    '''<summary>
    '''  Sucht eine lokalisierte Zeichenfolge, die Systemparameter ähnelt.
    '''</summary>
    Public ReadOnly Property MsgTitleSystemParameter() As String
        Get
            Return ResourceManager.GetString("MsgTitleSystemParameter", resourceCulture)
        End Get
    End Property
    
    '''<summary>
    '''  Sucht eine lokalisierte Zeichenfolge, die Globale Systemparameter ähnelt.
    '''</summary>
    Public ReadOnly Property PropertyPageTitle() As String
        Get
            Return ResourceManager.GetString("PropertyPageTitle", resourceCulture)
        End Get
    End Property
    
    '''<summary>
    '''  Sucht eine lokalisierte Zeichenfolge, die Systemparameter ähnelt.
    '''</summary>
    Public ReadOnly Property PropertyWindowTitle() As String
        Get
            Return ResourceManager.GetString("PropertyWindowTitle", resourceCulture)
        End Get
    End Property
    
    '''<summary>
    '''  Sucht eine lokalisierte Zeichenfolge, die Der Parameter hat bereits eine Historie. Die Datentypstruktur kann nicht mehr verändert werden! ähnelt.
    '''</summary>
    Public ReadOnly Property ToolTipDataTypeStructureIsInUse() As String
        Get
            Return ResourceManager.GetString("ToolTipDataTypeStructureIsInUse", resourceCulture)
        End Get
    End Property
    
    '''<summary>
    '''  Sucht eine lokalisierte Zeichenfolge, die Für Parameter, welche Gruppen enthalten, muss der ßModul für alle Gruppenmitglieder wechseln. Dennoch ß weiterfahren? ähnelt.
    '''</summary>
    Public ReadOnly Property MsgNotifParameterHasGroupChangeModuleForAll() As String
        Get
            Return ResourceManager.GetString("MsgNotifParameterHasGroupChangeModuleForAll", resourceCulture)
        End Get
    End Property
End Module
