Option Strict On
Option Explicit On

Imports System


'''<summary>
'''  Eine stark typisierte Ressourcenklasse zum Suchen von lokalisierten Zeichenfolgen usw.
'''</summary>
<Global.System.CodeDom.Compiler.GeneratedCodeAttribute("System.Resources.Tools.StronglyTypedResourceBuilder", "17.0.0.0"),  _
 Global.System.Diagnostics.DebuggerNonUserCodeAttribute(),  _
 Global.System.Runtime.CompilerServices.CompilerGeneratedAttribute()>  _
Public Class RptSrvApiStrings
    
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
                Dim temp As Global.System.Resources.ResourceManager = New Global.System.Resources.ResourceManager("Ixtelix.ReportServer.Api.RptSrvApiStrings", GetType(RptSrvApiStrings).Assembly)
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
    '''  Sucht eine lokalisierte Zeichenfolge, die Das Verzeichnis %1 kann nicht gefunden werden. ähnelt.
    '''</summary>
    Public Shared ReadOnly Property ErrDirectoryNotFound() As String
        Get
            Return ResourceManager.GetString("ErrDirectoryNotFound", resourceCulture)
        End Get
    End Property
    
    '''<summary>
    '''  Sucht eine lokalisierte Zeichenfolge, die Kein Dateiname mit Anfang angegeben. ähnelt.
    '''</summary>
    Public Shared ReadOnly Property ErrFileNameStartsWithNotSet() As String
        Get
            Return ResourceManager.GetString("ErrFileNameStartsWithNotSet", resourceCulture)
        End Get
    End Property
    
    '''<summary>
    '''  Sucht eine lokalisierte Zeichenfolge, die Die Buttonanzahl muss größer als 1 sein! ähnelt.
    '''</summary>
    Public Shared ReadOnly Property ErrorBtnNrMustBeHigher1() As String
        Get
            Return ResourceManager.GetString("ErrorBtnNrMustBeHigher1", resourceCulture)
        End Get
    End Property
    
    '''<summary>
    '''  Sucht eine lokalisierte Zeichenfolge, die Der DefaultWert konnte nicht in den Datentyp des Feldes konvertiert werden:%1! ähnelt.
    '''</summary>
    Public Shared ReadOnly Property ErrorCannotConvertDefaultValue() As String
        Get
            Return ResourceManager.GetString("ErrorCannotConvertDefaultValue", resourceCulture)
        End Get
    End Property
    
    '''<summary>
    '''  Sucht eine lokalisierte Zeichenfolge, die Der Rückgabewert konnt nicht in den Datentyp der Datenbank konvertiert werden! ähnelt.
    '''</summary>
    Public Shared ReadOnly Property ErrorCannotConvertReturnValue() As String
        Get
            Return ResourceManager.GetString("ErrorCannotConvertReturnValue", resourceCulture)
        End Get
    End Property
    
    '''<summary>
    '''  Sucht eine lokalisierte Zeichenfolge, die Dateipfad ist leer oder Datei ist nicht vorhanden ähnelt.
    '''</summary>
    Public Shared ReadOnly Property ErrorFileNotFound() As String
        Get
            Return ResourceManager.GetString("ErrorFileNotFound", resourceCulture)
        End Get
    End Property
    
    '''<summary>
    '''  Sucht eine lokalisierte Zeichenfolge, die Ungültiger Wert vom Typ %1! ähnelt.
    '''</summary>
    Public Shared ReadOnly Property ErrorInvalidValue() As String
        Get
            Return ResourceManager.GetString("ErrorInvalidValue", resourceCulture)
        End Get
    End Property
    
    '''<summary>
    '''  Sucht eine lokalisierte Zeichenfolge, die Sie müssen einen Namen für die neue Konstante vergeben! ähnelt.
    '''</summary>
    Public Shared ReadOnly Property ErrorMustEnterName() As String
        Get
            Return ResourceManager.GetString("ErrorMustEnterName", resourceCulture)
        End Get
    End Property
    
    '''<summary>
    '''  Sucht eine lokalisierte Zeichenfolge, die Bitte vergeben Sie einen Berichtsnamen! ähnelt.
    '''</summary>
    Public Shared ReadOnly Property ErrorMustEnterReportName() As String
        Get
            Return ResourceManager.GetString("ErrorMustEnterReportName", resourceCulture)
        End Get
    End Property
    
    '''<summary>
    '''  Sucht eine lokalisierte Zeichenfolge, die Sie müssen einen Wert für den Parameter eintragen! ähnelt.
    '''</summary>
    Public Shared ReadOnly Property ErrorMustEnterValue() As String
        Get
            Return ResourceManager.GetString("ErrorMustEnterValue", resourceCulture)
        End Get
    End Property
    
    '''<summary>
    '''  Sucht eine lokalisierte Zeichenfolge, die Sie müssen einen Namen für die neue Variable vergeben! ähnelt.
    '''</summary>
    Public Shared ReadOnly Property ErrorMustEnterVariableName() As String
        Get
            Return ResourceManager.GetString("ErrorMustEnterVariableName", resourceCulture)
        End Get
    End Property
    
    '''<summary>
    '''  Sucht eine lokalisierte Zeichenfolge, die Sie müssen einen Vergleichsoperator wählen! ähnelt.
    '''</summary>
    Public Shared ReadOnly Property ErrorMustSelectOperator() As String
        Get
            Return ResourceManager.GetString("ErrorMustSelectOperator", resourceCulture)
        End Get
    End Property
    
    '''<summary>
    '''  Sucht eine lokalisierte Zeichenfolge, die Bitte wählen Sie eine Tabellen aus! ähnelt.
    '''</summary>
    Public Shared ReadOnly Property ErrorMustSelectTable() As String
        Get
            Return ResourceManager.GetString("ErrorMustSelectTable", resourceCulture)
        End Get
    End Property
    
    '''<summary>
    '''  Sucht eine lokalisierte Zeichenfolge, die Bitte wählen Sie ein Feld aus! ähnelt.
    '''</summary>
    Public Shared ReadOnly Property ErrorMustSelectTableField() As String
        Get
            Return ResourceManager.GetString("ErrorMustSelectTableField", resourceCulture)
        End Get
    End Property
    
    '''<summary>
    '''  Sucht eine lokalisierte Zeichenfolge, die Bitte wählen Sie zumindest ein Feld für die Anzeige im DropdownFeld aus! ähnelt.
    '''</summary>
    Public Shared ReadOnly Property ErrorMustSelectTableFieldForDisplay() As String
        Get
            Return ResourceManager.GetString("ErrorMustSelectTableFieldForDisplay", resourceCulture)
        End Get
    End Property
    
    '''<summary>
    '''  Sucht eine lokalisierte Zeichenfolge, die Bitte wählen Sie zumindest ein Feld für den Rückgabewert aus! ähnelt.
    '''</summary>
    Public Shared ReadOnly Property ErrorMustSelectTableFieldForRetValue() As String
        Get
            Return ResourceManager.GetString("ErrorMustSelectTableFieldForRetValue", resourceCulture)
        End Get
    End Property
    
    '''<summary>
    '''  Sucht eine lokalisierte Zeichenfolge, die Für den Dropdownkatalog exsistieren keine Eintragungen! ähnelt.
    '''</summary>
    Public Shared ReadOnly Property ErrorNoEntriesFotCbo() As String
        Get
            Return ResourceManager.GetString("ErrorNoEntriesFotCbo", resourceCulture)
        End Get
    End Property
    
    '''<summary>
    '''  Sucht eine lokalisierte Zeichenfolge, die Für den zu berechtigenden Report exsistieren keine Tabellen! ähnelt.
    '''</summary>
    Public Shared ReadOnly Property ErrorNoTableInfosExists() As String
        Get
            Return ResourceManager.GetString("ErrorNoTableInfosExists", resourceCulture)
        End Get
    End Property
    
    '''<summary>
    '''  Sucht eine lokalisierte Zeichenfolge, die Es ist ein Fehler aufgetreten, bitte überprüfen sie die Daten! ähnelt.
    '''</summary>
    Public Shared ReadOnly Property ErrorSQLTestFailed() As String
        Get
            Return ResourceManager.GetString("ErrorSQLTestFailed", resourceCulture)
        End Get
    End Property
    
    '''<summary>
    '''  Sucht eine lokalisierte Zeichenfolge, die Es wurde kein länderspezifischer Pfad angegeben. ähnelt.
    '''</summary>
    Public Shared ReadOnly Property ErrReportPathNotSet() As String
        Get
            Return ResourceManager.GetString("ErrReportPathNotSet", resourceCulture)
        End Get
    End Property
    
    '''<summary>
    '''  Sucht eine lokalisierte Zeichenfolge, die Bitte geben Sie ein Verzeichnis an, in dem nach den Berichtsdateien gesucht werden soll. ähnelt.
    '''</summary>
    Public Shared ReadOnly Property ErrSearchDirectoryNotSet() As String
        Get
            Return ResourceManager.GetString("ErrSearchDirectoryNotSet", resourceCulture)
        End Get
    End Property
    
    '''<summary>
    '''  Sucht eine lokalisierte Zeichenfolge, die Übernehmen ähnelt.
    '''</summary>
    Public Shared ReadOnly Property MsgTitleImport() As String
        Get
            Return ResourceManager.GetString("MsgTitleImport", resourceCulture)
        End Get
    End Property
    
    '''<summary>
    '''  Sucht eine lokalisierte Zeichenfolge, die Übernehmen der Daten in die Benutzereingabezeilen? ähnelt.
    '''</summary>
    Public Shared ReadOnly Property MsgTxtImport() As String
        Get
            Return ResourceManager.GetString("MsgTxtImport", resourceCulture)
        End Get
    End Property
    
    '''<summary>
    '''  Sucht eine lokalisierte Zeichenfolge, die Beim importieren ist etwas schief gegangen, bitte überprüfen Sie die importierte Datei! ähnelt.
    '''</summary>
    Public Shared ReadOnly Property MsgTxtNotCorrectlyImportFile() As String
        Get
            Return ResourceManager.GetString("MsgTxtNotCorrectlyImportFile", resourceCulture)
        End Get
    End Property
End Class
