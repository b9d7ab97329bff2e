Option Strict On
Option Explicit On

Imports System


'''<summary>
'''  Eine stark typisierte Ressourcenklasse zum Suchen von lokalisierten Zeichenfolgen usw.
'''</summary>
<Global.System.CodeDom.Compiler.GeneratedCodeAttribute("System.Resources.Tools.StronglyTypedResourceBuilder", "16.0.0.0"),  _
 Global.System.Diagnostics.DebuggerNonUserCodeAttribute(),  _
 Global.System.Runtime.CompilerServices.CompilerGeneratedAttribute()>  _
Public Class GlobalStrings
    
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
                Dim temp As Global.System.Resources.ResourceManager = New Global.System.Resources.ResourceManager("UI.Common.GlobalStrings", GetType(GlobalStrings).Assembly)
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
    '''  Sucht eine lokalisierte Zeichenfolge, die Möchten Sie den ausgewählten Eintrag wirklich löschen? ähnelt.
    '''</summary>
    Public Shared ReadOnly Property MsgQuestionAreYouDelete() As String
        Get
            Return ResourceManager.GetString("MsgQuestionAreYouDelete", resourceCulture)
        End Get
    End Property
    
    '''<summary>
    '''  Sucht eine lokalisierte Zeichenfolge, die Möchten Sie das Fenster wirklich verlassen? ähnelt.
    '''</summary>
    Public Shared ReadOnly Property MsgQuestionClose() As String
        Get
            Return ResourceManager.GetString("MsgQuestionClose", resourceCulture)
        End Get
    End Property
    
    '''<summary>
    '''  Sucht eine lokalisierte Zeichenfolge, die Möchten Sie die Änderungen speichern? ähnelt.
    '''</summary>
    Public Shared ReadOnly Property MsgQuestionSaveChanges() As String
        Get
            Return ResourceManager.GetString("MsgQuestionSaveChanges", resourceCulture)
        End Get
    End Property
    
    '''<summary>
    '''  Sucht eine lokalisierte Zeichenfolge, die Kann die Berichtsdatei nicht finden! ähnelt.
    '''</summary>
    Public Shared ReadOnly Property MsgTextReportFileNotFound() As String
        Get
            Return ResourceManager.GetString("MsgTextReportFileNotFound", resourceCulture)
        End Get
    End Property
    
    '''<summary>
    '''  Sucht eine lokalisierte Zeichenfolge, die Fehler ähnelt.
    '''</summary>
    Public Shared ReadOnly Property MsgTitleError() As String
        Get
            Return ResourceManager.GetString("MsgTitleError", resourceCulture)
        End Get
    End Property
    
    '''<summary>
    '''  Sucht eine lokalisierte Zeichenfolge, die Verlassen ähnelt.
    '''</summary>
    Public Shared ReadOnly Property MsgTitleExit() As String
        Get
            Return ResourceManager.GetString("MsgTitleExit", resourceCulture)
        End Get
    End Property
    
    '''<summary>
    '''  Sucht eine lokalisierte Zeichenfolge, die Information ähnelt.
    '''</summary>
    Public Shared ReadOnly Property MsgTitleInformation() As String
        Get
            Return ResourceManager.GetString("MsgTitleInformation", resourceCulture)
        End Get
    End Property
    
    '''<summary>
    '''  Sucht eine lokalisierte Zeichenfolge, die Speichern ähnelt.
    '''</summary>
    Public Shared ReadOnly Property MsgTitleSaveChanges() As String
        Get
            Return ResourceManager.GetString("MsgTitleSaveChanges", resourceCulture)
        End Get
    End Property
    
    '''<summary>
    '''  Sucht eine lokalisierte Zeichenfolge, die Sie müssen einen Eintrag auswählen, um auf diesen zuzugreifen ähnelt.
    '''</summary>
    Public Shared ReadOnly Property MsgTxtSelectObj() As String
        Get
            Return ResourceManager.GetString("MsgTxtSelectObj", resourceCulture)
        End Get
    End Property
End Class
