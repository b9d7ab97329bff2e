Option Strict On
Option Explicit On


'''<summary>
'''  Eine stark typisierte Ressourcenklasse zum Suchen von lokalisierten Zeichenfolgen usw.
'''</summary>
<Global.System.CodeDom.Compiler.GeneratedCodeAttribute("System.Resources.Tools.StronglyTypedResourceBuilder", "17.0.0.0"),  _
 Global.System.Diagnostics.DebuggerNonUserCodeAttribute(),  _
 Global.System.Runtime.CompilerServices.CompilerGeneratedAttribute()>  _
Public Class MobileSyncStrings
    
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
                Dim temp As Global.System.Resources.ResourceManager = New Global.System.Resources.ResourceManager("UI.MobileSync.MobileSyncStrings", GetType(MobileSyncStrings).Assembly)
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
    '''  Sucht eine lokalisierte Zeichenfolge, die Fehlerkorrektur - Fehlende Kreiszeichen enthält.
    '''</summary>
    Public Shared ReadOnly Property ErrorCorrTasksWindowTitle() As String
        Get
            Return ResourceManager.GetString("ErrorCorrTasksWindowTitle", resourceCulture)
        End Get
    End Property
    
    '''<summary>
    '''  Sucht eine lokalisierte Zeichenfolge, die WF-Monitor enthält.
    '''</summary>
    Public Shared ReadOnly Property MobileMonitorWindowTitle() As String
        Get
            Return ResourceManager.GetString("MobileMonitorWindowTitle", resourceCulture)
        End Get
    End Property
    
    '''<summary>
    '''  Sucht eine lokalisierte Zeichenfolge, die Da die Importdatei nicht Importiert wurde,
    '''können Sie diese nicht archivieren. enthält.
    '''</summary>
    Public Shared ReadOnly Property MsgCannotArchiveNotImportedFile() As String
        Get
            Return ResourceManager.GetString("MsgCannotArchiveNotImportedFile", resourceCulture)
        End Get
    End Property
    
    '''<summary>
    '''  Sucht eine lokalisierte Zeichenfolge, die Bitte schliessen Sie alle Fenster und Dateien einer
    '''anderen Applikation die auf das Tablet zugreifen könnte. Anschliessend klicken
    '''Sie auf Wiederholen. enthält.
    '''</summary>
    Public Shared ReadOnly Property MsgCloseAppReconnectRetry() As String
        Get
            Return ResourceManager.GetString("MsgCloseAppReconnectRetry", resourceCulture)
        End Get
    End Property
    
    '''<summary>
    '''  Sucht eine lokalisierte Zeichenfolge, die Möchten Sie die Datei {0} ersatzlos löschen? enthält.
    '''</summary>
    Public Shared ReadOnly Property MsgConfirmDeletingFile() As String
        Get
            Return ResourceManager.GetString("MsgConfirmDeletingFile", resourceCulture)
        End Get
    End Property
    
    '''<summary>
    '''  Sucht eine lokalisierte Zeichenfolge, die Kein verbundenes Gerät gefunden. enthält.
    '''</summary>
    Public Shared ReadOnly Property MsgConnectedDeviceNotFound() As String
        Get
            Return ResourceManager.GetString("MsgConnectedDeviceNotFound", resourceCulture)
        End Get
    End Property
    
    '''<summary>
    '''  Sucht eine lokalisierte Zeichenfolge, die Die Exportdatei wurde erstellt. enthält.
    '''</summary>
    Public Shared ReadOnly Property MsgCreatedExportFile() As String
        Get
            Return ResourceManager.GetString("MsgCreatedExportFile", resourceCulture)
        End Get
    End Property
    
    '''<summary>
    '''  Sucht eine lokalisierte Zeichenfolge, die Mobilegerät nicht in der Datenbank gefunden. enthält.
    '''</summary>
    Public Shared ReadOnly Property MsgDeviceNotFoundInDb() As String
        Get
            Return ResourceManager.GetString("MsgDeviceNotFoundInDb", resourceCulture)
        End Get
    End Property
    
    '''<summary>
    '''  Sucht eine lokalisierte Zeichenfolge, die Kein Mobilegerät für die Erstellung der Exportdatei verbunden oder gewählt. enthält.
    '''</summary>
    Public Shared ReadOnly Property MsgNoConnDevToExport() As String
        Get
            Return ResourceManager.GetString("MsgNoConnDevToExport", resourceCulture)
        End Get
    End Property
    
    '''<summary>
    '''  Sucht eine lokalisierte Zeichenfolge, die Kein Mobilegerät für den Import verbunden. enthält.
    '''</summary>
    Public Shared ReadOnly Property MsgNoConnDevToImport() As String
        Get
            Return ResourceManager.GetString("MsgNoConnDevToImport", resourceCulture)
        End Get
    End Property
    
    '''<summary>
    '''  Sucht eine lokalisierte Zeichenfolge, die Bitte wählen Sie zuerst die Importdatei aus, auf die Sie dieses Archivieren ausführen möchten. enthält.
    '''</summary>
    Public Shared ReadOnly Property MsgNoFileSelected() As String
        Get
            Return ResourceManager.GetString("MsgNoFileSelected", resourceCulture)
        End Get
    End Property
    
    '''<summary>
    '''  Sucht eine lokalisierte Zeichenfolge, die Der mit dem Parameter {0} definierte Pfad stimmt nicht. enthält.
    '''</summary>
    Public Shared ReadOnly Property MsgParamPathIncorrect() As String
        Get
            Return ResourceManager.GetString("MsgParamPathIncorrect", resourceCulture)
        End Get
    End Property
    
    '''<summary>
    '''  Sucht eine lokalisierte Zeichenfolge, die Kommando konnte nicht ausgeführt werden.
    '''Kontaktieren Sie den Administrator. enthält.
    '''</summary>
    Public Shared ReadOnly Property MsgProcessFailed() As String
        Get
            Return ResourceManager.GetString("MsgProcessFailed", resourceCulture)
        End Get
    End Property
    
    '''<summary>
    '''  Sucht eine lokalisierte Zeichenfolge, die Die bestehende Datei {0} muss ersetzt werden.
    '''Möchten Sie die Datei ersatzlos löschen? enthält.
    '''</summary>
    Public Shared ReadOnly Property MsgQstDeleteAllExistingFiles() As String
        Get
            Return ResourceManager.GetString("MsgQstDeleteAllExistingFiles", resourceCulture)
        End Get
    End Property
    
    '''<summary>
    '''  Sucht eine lokalisierte Zeichenfolge, die Die bestehende Datei {0} muss ersetzt werden.
    '''Möchten Sie die bestehende Datei ersatzlos löschen? enthält.
    '''</summary>
    Public Shared ReadOnly Property MsgQstDeleteExistingFile() As String
        Get
            Return ResourceManager.GetString("MsgQstDeleteExistingFile", resourceCulture)
        End Get
    End Property
    
    '''<summary>
    '''  Sucht eine lokalisierte Zeichenfolge, die Die bestehende Datei {0} muss ersetzt
    '''werden. Möchten Sie die bestehende Datei überschreiben? enthält.
    '''</summary>
    Public Shared ReadOnly Property MsgQstOverrideExistingFile() As String
        Get
            Return ResourceManager.GetString("MsgQstOverrideExistingFile", resourceCulture)
        End Get
    End Property
    
    '''<summary>
    '''  Sucht eine lokalisierte Zeichenfolge, die Wollen Sie die Datei zurück in den Input-
    '''oder Output-Ordner kopieren? enthält.
    '''</summary>
    Public Shared ReadOnly Property MsgQstRestoreToInputOrOutput() As String
        Get
            Return ResourceManager.GetString("MsgQstRestoreToInputOrOutput", resourceCulture)
        End Get
    End Property
    
    '''<summary>
    '''  Sucht eine lokalisierte Zeichenfolge, die Möchten Sie diese Datei archivieren? enthält.
    '''</summary>
    Public Shared ReadOnly Property MsgQstSureArchive() As String
        Get
            Return ResourceManager.GetString("MsgQstSureArchive", resourceCulture)
        End Get
    End Property
    
    '''<summary>
    '''  Sucht eine lokalisierte Zeichenfolge, die Möchten Sie alle ausgewählten Dateien & Fehlermeldungen ersatzlos löschen? enthält.
    '''</summary>
    Public Shared ReadOnly Property MsgQstSureDeleteAllSelected() As String
        Get
            Return ResourceManager.GetString("MsgQstSureDeleteAllSelected", resourceCulture)
        End Get
    End Property
    
    '''<summary>
    '''  Sucht eine lokalisierte Zeichenfolge, die Möchten Sie das Dokument samt Fehlermeldungen ersatzlos löschen? enthält.
    '''</summary>
    Public Shared ReadOnly Property MsgQstSureDeleteFile() As String
        Get
            Return ResourceManager.GetString("MsgQstSureDeleteFile", resourceCulture)
        End Get
    End Property
    
    '''<summary>
    '''  Sucht eine lokalisierte Zeichenfolge, die Möchten Sie die Datei ersatzlos löschen? enthält.
    '''</summary>
    Public Shared ReadOnly Property MsgQstSureDeleteNotImportedFile() As String
        Get
            Return ResourceManager.GetString("MsgQstSureDeleteNotImportedFile", resourceCulture)
        End Get
    End Property
    
    '''<summary>
    '''  Sucht eine lokalisierte Zeichenfolge, die Systemparameter nicht gefunden. {0} enthält.
    '''</summary>
    Public Shared ReadOnly Property MsgSysParamNotFound() As String
        Get
            Return ResourceManager.GetString("MsgSysParamNotFound", resourceCulture)
        End Get
    End Property
    
    '''<summary>
    '''  Sucht eine lokalisierte Zeichenfolge, die WF-Monitor enthält.
    '''</summary>
    Public Shared ReadOnly Property MsgTitleMobileMonitor() As String
        Get
            Return ResourceManager.GetString("MsgTitleMobileMonitor", resourceCulture)
        End Get
    End Property
End Class
