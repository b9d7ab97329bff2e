Option Strict On
Option Explicit On

Imports System


'''<summary>
'''  Eine stark typisierte Ressourcenklasse zum Suchen von lokalisierten Zeichenfolgen usw.
'''</summary>
<Global.System.CodeDom.Compiler.GeneratedCodeAttribute("System.Resources.Tools.StronglyTypedResourceBuilder", "17.0.0.0"),  _
 Global.System.Diagnostics.DebuggerNonUserCodeAttribute()>  _
Public Class ExportImportStrings
    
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
                Dim temp As Global.System.Resources.ResourceManager = New Global.System.Resources.ResourceManager("UI.ExportImport.ExportImportStrings", GetType(ExportImportStrings).Assembly)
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
    
    Public Shared ReadOnly Property BtnClose() As String
        Get
            Return ResourceManager.GetString("BtnClose", resourceCulture)
        End Get
    End Property
    
    Public Shared ReadOnly Property BtnStart() As String
        Get
            Return ResourceManager.GetString("BtnStart", resourceCulture)
        End Get
    End Property
    
    Public Shared ReadOnly Property ChkBoxEncryptData() As String
        Get
            Return ResourceManager.GetString("ChkBoxEncryptData", resourceCulture)
        End Get
    End Property
    
    Public Shared ReadOnly Property ChkBoxExportWholeDatabase() As String
        Get
            Return ResourceManager.GetString("ChkBoxExportWholeDatabase", resourceCulture)
        End Get
    End Property
    
    Public Shared ReadOnly Property LblFilePath() As String
        Get
            Return ResourceManager.GetString("LblFilePath", resourceCulture)
        End Get
    End Property
    
    Public Shared ReadOnly Property LblWholeDBWillBeOverwritten() As String
        Get
            Return ResourceManager.GetString("LblWholeDBWillBeOverwritten", resourceCulture)
        End Get
    End Property
    
    Public Shared ReadOnly Property MsgDangerWholeDatabaseWillBeOverwritten() As String
        Get
            Return ResourceManager.GetString("MsgDangerWholeDatabaseWillBeOverwritten", resourceCulture)
        End Get
    End Property
    
    Public Shared ReadOnly Property MsgPleaseCompleteFilepathField() As String
        Get
            Return ResourceManager.GetString("MsgPleaseCompleteFilepathField", resourceCulture)
        End Get
    End Property
    
    Public Shared ReadOnly Property MsgPleaseSelectAClient() As String
        Get
            Return ResourceManager.GetString("MsgPleaseSelectAClient", resourceCulture)
        End Get
    End Property
    
    Public Shared ReadOnly Property RBtnCreateNewClient() As String
        Get
            Return ResourceManager.GetString("RBtnCreateNewClient", resourceCulture)
        End Get
    End Property
    
    Public Shared ReadOnly Property RBtnExport() As String
        Get
            Return ResourceManager.GetString("RBtnExport", resourceCulture)
        End Get
    End Property
    
    Public Shared ReadOnly Property RBtnImport() As String
        Get
            Return ResourceManager.GetString("RBtnImport", resourceCulture)
        End Get
    End Property
    
    Public Shared ReadOnly Property RBtnOverwriteClient() As String
        Get
            Return ResourceManager.GetString("RBtnOverwriteClient", resourceCulture)
        End Get
    End Property
    
    Public Shared ReadOnly Property TitleClientMissing() As String
        Get
            Return ResourceManager.GetString("TitleClientMissing", resourceCulture)
        End Get
    End Property
    
    Public Shared ReadOnly Property TitleFilepathMissing() As String
        Get
            Return ResourceManager.GetString("TitleFilepathMissing", resourceCulture)
        End Get
    End Property
    
    Public Shared ReadOnly Property TitleFullDBImportWarning() As String
        Get
            Return ResourceManager.GetString("TitleFullDBImportWarning", resourceCulture)
        End Get
    End Property
    
    Public Shared ReadOnly Property TitleImportExportOfGallanixDB() As String
        Get
            Return ResourceManager.GetString("TitleImportExportOfGallanixDB", resourceCulture)
        End Get
    End Property
    
    Public Shared ReadOnly Property TitleSelectFile() As String
        Get
            Return ResourceManager.GetString("TitleSelectFile", resourceCulture)
        End Get
    End Property
End Class
