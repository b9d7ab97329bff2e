Option Strict On
Option Explicit On

Imports System


'''<summary>
'''  Eine stark typisierte Ressourcenklasse zum Suchen von lokalisierten Zeichenfolgen usw.
'''</summary>
<Global.System.CodeDom.Compiler.GeneratedCodeAttribute("System.Resources.Tools.StronglyTypedResourceBuilder", "15.0.0.0"),  _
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
                Dim temp As Global.System.Resources.ResourceManager = New Global.System.Resources.ResourceManager("UI.AppSettings.AppSettingsStrings", GetType(AppSettingsStrings).Assembly)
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
    '''  Sucht eine lokalisierte Zeichenfolge, die  bearbeiten ähnelt.
    '''</summary>
    Public Shared ReadOnly Property EditModuleWindowTitile() As String
        Get
            Return ResourceManager.GetString("EditModuleWindowTitile", resourceCulture)
        End Get
    End Property
    
    '''<summary>
    '''  Sucht eine lokalisierte Zeichenfolge, die Es kann lediglich ein Unter- oder Wurzelmodul hinzugefügt werden. ähnelt.
    '''</summary>
    Public Shared ReadOnly Property MsgQuestionAddASubmoduleOrRootModule() As String
        Get
            Return ResourceManager.GetString("MsgQuestionAddASubmoduleOrRootModule", resourceCulture)
        End Get
    End Property
    
    '''<summary>
    '''  Sucht eine lokalisierte Zeichenfolge, die Dieser Parameter wird bereits verwendet. Eine doppelte Verwendung könnte zu unerwarteten Fehlern führen. Dennoch verwenden? ähnelt.
    '''</summary>
    Public Shared ReadOnly Property MsgQuestionParameterIsUsed() As String
        Get
            Return ResourceManager.GetString("MsgQuestionParameterIsUsed", resourceCulture)
        End Get
    End Property
    
    '''<summary>
    '''  Sucht eine lokalisierte Zeichenfolge, die Das hinzugefügte Modul wurde noch nicht gespeichert. Sie können es später über die Bearbeitung dieses Moduls speichern. Dennoch verlassen? ähnelt.
    '''</summary>
    Public Shared ReadOnly Property MsgQuestionSaveNewModule() As String
        Get
            Return ResourceManager.GetString("MsgQuestionSaveNewModule", resourceCulture)
        End Get
    End Property
    
    '''<summary>
    '''  Sucht eine lokalisierte Zeichenfolge, die Möchten Sie den Standartwert laden? Kann nicht rückgängig gemacht werden! ähnelt.
    '''</summary>
    Public Shared ReadOnly Property MsgQuestionSureWhatToRestoreItCannotBeCanceled() As String
        Get
            Return ResourceManager.GetString("MsgQuestionSureWhatToRestoreItCannotBeCanceled", resourceCulture)
        End Get
    End Property
    
    '''<summary>
    '''  Sucht eine lokalisierte Zeichenfolge, die Solange Parameter diesem Modul zugeordnet sind, kann das Modul nicht gelöscht werden. Daten zu den Parametern müssen zuvor entfernt und die Einstellungen gespeichert werden. ähnelt.
    '''</summary>
    Public Shared ReadOnly Property MsgTextModuleCanNotBeDeleted() As String
        Get
            Return ResourceManager.GetString("MsgTextModuleCanNotBeDeleted", resourceCulture)
        End Get
    End Property
    
    '''<summary>
    '''  Sucht eine lokalisierte Zeichenfolge, die Die Gruppen- und Modulzuordnung kann nicht geändert werden, solange für eine Gruppe keine Gruppenberechtigung, sondern nur Modulberechtigungen, vorliegen. Es müssen zuvor sowohl für die alte als auch für die neue Gruppe Gruppenberechtigungen existieren. ähnelt.
    '''</summary>
    Public Shared ReadOnly Property MsgTextParameterHasGroupChangeModuleForAll() As String
        Get
            Return ResourceManager.GetString("MsgTextParameterHasGroupChangeModuleForAll", resourceCulture)
        End Get
    End Property
    
    '''<summary>
    '''  Sucht eine lokalisierte Zeichenfolge, die Systemmodul ähnelt.
    '''</summary>
    Public Shared ReadOnly Property MsgTitleSystemModule() As String
        Get
            Return ResourceManager.GetString("MsgTitleSystemModule", resourceCulture)
        End Get
    End Property
    
    '''<summary>
    '''  Sucht eine lokalisierte Zeichenfolge, die Systemparameter ähnelt.
    '''</summary>
    Public Shared ReadOnly Property MsgTitleSystemParameter() As String
        Get
            Return ResourceManager.GetString("MsgTitleSystemParameter", resourceCulture)
        End Get
    End Property
    
    '''<summary>
    '''  Sucht eine lokalisierte Zeichenfolge, die  Eigenschaften ähnelt.
    '''</summary>
    Public Shared ReadOnly Property PropertyWindowTitle() As String
        Get
            Return ResourceManager.GetString("PropertyWindowTitle", resourceCulture)
        End Get
    End Property
End Class
