Option Strict On
Option Explicit On

Imports System


'''<summary>
'''  A strongly-typed resource class, for looking up localized strings, etc.
'''</summary>
<Global.System.CodeDom.Compiler.GeneratedCodeAttribute("System.Resources.Tools.StronglyTypedResourceBuilder", "17.0.0.0"),  _
 Global.System.Diagnostics.DebuggerNonUserCodeAttribute(),  _
 Global.System.Runtime.CompilerServices.CompilerGeneratedAttribute()>  _
Public Class DispositionStrings
    
    Private Shared resourceMan As Global.System.Resources.ResourceManager
    
    Private Shared resourceCulture As Global.System.Globalization.CultureInfo
    
    <Global.System.Diagnostics.CodeAnalysis.SuppressMessageAttribute("Microsoft.Performance", "CA1811:AvoidUncalledPrivateCode")>  _
    Friend Sub New()
        MyBase.New
    End Sub
    
    '''<summary>
    '''  Returns the cached ResourceManager instance used by this class.
    '''</summary>
    <Global.System.ComponentModel.EditorBrowsableAttribute(Global.System.ComponentModel.EditorBrowsableState.Advanced)>  _
    Public Shared ReadOnly Property ResourceManager() As Global.System.Resources.ResourceManager
        Get
            If Object.ReferenceEquals(resourceMan, Nothing) Then
                Dim temp As Global.System.Resources.ResourceManager = New Global.System.Resources.ResourceManager("UI.Disposition.DispositionStrings", GetType(DispositionStrings).Assembly)
                resourceMan = temp
            End If
            Return resourceMan
        End Get
    End Property
    
    '''<summary>
    '''  Overrides the current thread's CurrentUICulture property for all
    '''  resource lookups using this strongly typed resource class.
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
    '''  Looks up a localized string similar to Schließen.
    '''</summary>
    Public Shared ReadOnly Property BtnClose() As String
        Get
            Return ResourceManager.GetString("BtnClose", resourceCulture)
        End Get
    End Property
    
    '''<summary>
    '''  Looks up a localized string similar to In die Disposition.
    '''</summary>
    Public Shared ReadOnly Property BtnInDispo() As String
        Get
            Return ResourceManager.GetString("BtnInDispo", resourceCulture)
        End Get
    End Property
    
    '''<summary>
    '''  Looks up a localized string similar to Karte.
    '''</summary>
    Public Shared ReadOnly Property BtnMap() As String
        Get
            Return ResourceManager.GetString("BtnMap", resourceCulture)
        End Get
    End Property
    
    '''<summary>
    '''  Looks up a localized string similar to Tag.
    '''</summary>
    Public Shared ReadOnly Property BtnShowDay() As String
        Get
            Return ResourceManager.GetString("BtnShowDay", resourceCulture)
        End Get
    End Property
    
    '''<summary>
    '''  Looks up a localized string similar to Monat.
    '''</summary>
    Public Shared ReadOnly Property BtnShowMonth() As String
        Get
            Return ResourceManager.GetString("BtnShowMonth", resourceCulture)
        End Get
    End Property
    
    '''<summary>
    '''  Looks up a localized string similar to Woche.
    '''</summary>
    Public Shared ReadOnly Property BtnShowWeek() As String
        Get
            Return ResourceManager.GetString("BtnShowWeek", resourceCulture)
        End Get
    End Property
    
    '''<summary>
    '''  Looks up a localized string similar to Heute.
    '''</summary>
    Public Shared ReadOnly Property BtnToday() As String
        Get
            Return ResourceManager.GetString("BtnToday", resourceCulture)
        End Get
    End Property
    
    '''<summary>
    '''  Looks up a localized string similar to Freitag.
    '''</summary>
    Public Shared ReadOnly Property CbxItemFriday() As String
        Get
            Return ResourceManager.GetString("CbxItemFriday", resourceCulture)
        End Get
    End Property
    
    '''<summary>
    '''  Looks up a localized string similar to Halbe Bar.
    '''</summary>
    Public Shared ReadOnly Property CbxItemHalf() As String
        Get
            Return ResourceManager.GetString("CbxItemHalf", resourceCulture)
        End Get
    End Property
    
    '''<summary>
    '''  Looks up a localized string similar to Montag.
    '''</summary>
    Public Shared ReadOnly Property CbxItemMonday() As String
        Get
            Return ResourceManager.GetString("CbxItemMonday", resourceCulture)
        End Get
    End Property
    
    '''<summary>
    '''  Looks up a localized string similar to Keine.
    '''</summary>
    Public Shared ReadOnly Property CbxItemNone() As String
        Get
            Return ResourceManager.GetString("CbxItemNone", resourceCulture)
        End Get
    End Property
    
    '''<summary>
    '''  Looks up a localized string similar to Viertel Bar.
    '''</summary>
    Public Shared ReadOnly Property CbxItemQuarter() As String
        Get
            Return ResourceManager.GetString("CbxItemQuarter", resourceCulture)
        End Get
    End Property
    
    '''<summary>
    '''  Looks up a localized string similar to Samstag.
    '''</summary>
    Public Shared ReadOnly Property CbxItemSaturday() As String
        Get
            Return ResourceManager.GetString("CbxItemSaturday", resourceCulture)
        End Get
    End Property
    
    '''<summary>
    '''  Looks up a localized string similar to Sonntag.
    '''</summary>
    Public Shared ReadOnly Property CbxItemSunday() As String
        Get
            Return ResourceManager.GetString("CbxItemSunday", resourceCulture)
        End Get
    End Property
    
    '''<summary>
    '''  Looks up a localized string similar to Donnerstag.
    '''</summary>
    Public Shared ReadOnly Property CbxItemThursday() As String
        Get
            Return ResourceManager.GetString("CbxItemThursday", resourceCulture)
        End Get
    End Property
    
    '''<summary>
    '''  Looks up a localized string similar to Dienstag.
    '''</summary>
    Public Shared ReadOnly Property CbxItemTuesday() As String
        Get
            Return ResourceManager.GetString("CbxItemTuesday", resourceCulture)
        End Get
    End Property
    
    '''<summary>
    '''  Looks up a localized string similar to Mittwoch.
    '''</summary>
    Public Shared ReadOnly Property CbxItemWednesday() As String
        Get
            Return ResourceManager.GetString("CbxItemWednesday", resourceCulture)
        End Get
    End Property
    
    '''<summary>
    '''  Looks up a localized string similar to Uhrzeitbegrenzung.
    '''</summary>
    Public Shared ReadOnly Property CbxRestrictedRange() As String
        Get
            Return ResourceManager.GetString("CbxRestrictedRange", resourceCulture)
        End Get
    End Property
    
    '''<summary>
    '''  Looks up a localized string similar to Artikel.
    '''</summary>
    Public Shared ReadOnly Property ColHdrArticle() As String
        Get
            Return ResourceManager.GetString("ColHdrArticle", resourceCulture)
        End Get
    End Property
    
    '''<summary>
    '''  Looks up a localized string similar to Behälterart.
    '''</summary>
    Public Shared ReadOnly Property ColHdrContainer() As String
        Get
            Return ResourceManager.GetString("ColHdrContainer", resourceCulture)
        End Get
    End Property
    
    '''<summary>
    '''  Looks up a localized string similar to Inhalte.
    '''</summary>
    Public Shared ReadOnly Property ColHdrContents() As String
        Get
            Return ResourceManager.GetString("ColHdrContents", resourceCulture)
        End Get
    End Property
    
    '''<summary>
    '''  Looks up a localized string similar to Objekt.
    '''</summary>
    Public Shared ReadOnly Property ColHdrObject() As String
        Get
            Return ResourceManager.GetString("ColHdrObject", resourceCulture)
        End Get
    End Property
    
    '''<summary>
    '''  Looks up a localized string similar to Anzahl.
    '''</summary>
    Public Shared ReadOnly Property ColHdrQuantity() As String
        Get
            Return ResourceManager.GetString("ColHdrQuantity", resourceCulture)
        End Get
    End Property
    
    '''<summary>
    '''  Looks up a localized string similar to Einzeln.
    '''</summary>
    Public Shared ReadOnly Property ColHdrSingle() As String
        Get
            Return ResourceManager.GetString("ColHdrSingle", resourceCulture)
        End Get
    End Property
    
    '''<summary>
    '''  Looks up a localized string similar to Aktion.
    '''</summary>
    Public Shared ReadOnly Property GrpAction() As String
        Get
            Return ResourceManager.GetString("GrpAction", resourceCulture)
        End Get
    End Property
    
    '''<summary>
    '''  Looks up a localized string similar to Rechnungsanschrift.
    '''</summary>
    Public Shared ReadOnly Property GrpBillingAddress() As String
        Get
            Return ResourceManager.GetString("GrpBillingAddress", resourceCulture)
        End Get
    End Property
    
    '''<summary>
    '''  Looks up a localized string similar to Objektanschrift.
    '''</summary>
    Public Shared ReadOnly Property GrpLocationAddress() As String
        Get
            Return ResourceManager.GetString("GrpLocationAddress", resourceCulture)
        End Get
    End Property
    
    '''<summary>
    '''  Looks up a localized string similar to Artikel.
    '''</summary>
    Public Shared ReadOnly Property LblArticle() As String
        Get
            Return ResourceManager.GetString("LblArticle", resourceCulture)
        End Get
    End Property
    
    '''<summary>
    '''  Looks up a localized string similar to KW.
    '''</summary>
    Public Shared ReadOnly Property LblChanging() As String
        Get
            Return ResourceManager.GetString("LblChanging", resourceCulture)
        End Get
    End Property
    
    '''<summary>
    '''  Looks up a localized string similar to Spaltenbreite.
    '''</summary>
    Public Shared ReadOnly Property LblColumnWidth() As String
        Get
            Return ResourceManager.GetString("LblColumnWidth", resourceCulture)
        End Get
    End Property
    
    '''<summary>
    '''  Looks up a localized string similar to Firma.
    '''</summary>
    Public Shared ReadOnly Property LblCompanyName() As String
        Get
            Return ResourceManager.GetString("LblCompanyName", resourceCulture)
        End Get
    End Property
    
    '''<summary>
    '''  Looks up a localized string similar to Datum von.
    '''</summary>
    Public Shared ReadOnly Property LblDateFrom() As String
        Get
            Return ResourceManager.GetString("LblDateFrom", resourceCulture)
        End Get
    End Property
    
    '''<summary>
    '''  Looks up a localized string similar to Datum bis.
    '''</summary>
    Public Shared ReadOnly Property LblDateTo() As String
        Get
            Return ResourceManager.GetString("LblDateTo", resourceCulture)
        End Get
    End Property
    
    '''<summary>
    '''  Looks up a localized string similar to Leerung.
    '''</summary>
    Public Shared ReadOnly Property LblEmptying() As String
        Get
            Return ResourceManager.GetString("LblEmptying", resourceCulture)
        End Get
    End Property
    
    '''<summary>
    '''  Looks up a localized string similar to Zurückholung.
    '''</summary>
    Public Shared ReadOnly Property LblGetBack() As String
        Get
            Return ResourceManager.GetString("LblGetBack", resourceCulture)
        End Get
    End Property
    
    '''<summary>
    '''  Looks up a localized string similar to Notizen.
    '''</summary>
    Public Shared ReadOnly Property LblNotes() As String
        Get
            Return ResourceManager.GetString("LblNotes", resourceCulture)
        End Get
    End Property
    
    '''<summary>
    '''  Looks up a localized string similar to Objekt.
    '''</summary>
    Public Shared ReadOnly Property LblObject() As String
        Get
            Return ResourceManager.GetString("LblObject", resourceCulture)
        End Get
    End Property
    
    '''<summary>
    '''  Looks up a localized string similar to Entladedatum.
    '''</summary>
    Public Shared ReadOnly Property LblPickupDate() As String
        Get
            Return ResourceManager.GetString("LblPickupDate", resourceCulture)
        End Get
    End Property
    
    '''<summary>
    '''  Looks up a localized string similar to Abholzeit.
    '''</summary>
    Public Shared ReadOnly Property LblPickupTime() As String
        Get
            Return ResourceManager.GetString("LblPickupTime", resourceCulture)
        End Get
    End Property
    
    '''<summary>
    '''  Looks up a localized string similar to Ort.
    '''</summary>
    Public Shared ReadOnly Property LblPlace() As String
        Get
            Return ResourceManager.GetString("LblPlace", resourceCulture)
        End Get
    End Property
    
    '''<summary>
    '''  Looks up a localized string similar to Aufstelldatum.
    '''</summary>
    Public Shared ReadOnly Property LblPlaceDate() As String
        Get
            Return ResourceManager.GetString("LblPlaceDate", resourceCulture)
        End Get
    End Property
    
    '''<summary>
    '''  Looks up a localized string similar to Aufstellung.
    '''</summary>
    Public Shared ReadOnly Property LblPlaceIt() As String
        Get
            Return ResourceManager.GetString("LblPlaceIt", resourceCulture)
        End Get
    End Property
    
    '''<summary>
    '''  Looks up a localized string similar to Vorauszahlung.
    '''</summary>
    Public Shared ReadOnly Property LblPrePayment() As String
        Get
            Return ResourceManager.GetString("LblPrePayment", resourceCulture)
        End Get
    End Property
    
    '''<summary>
    '''  Looks up a localized string similar to Vorauszahlungsbetrag.
    '''</summary>
    Public Shared ReadOnly Property LblPrePaymentAmount() As String
        Get
            Return ResourceManager.GetString("LblPrePaymentAmount", resourceCulture)
        End Get
    End Property
    
    '''<summary>
    '''  Looks up a localized string similar to Auftragsnummer.
    '''</summary>
    Public Shared ReadOnly Property LblProjectNumber() As String
        Get
            Return ResourceManager.GetString("LblProjectNumber", resourceCulture)
        End Get
    End Property
    
    '''<summary>
    '''  Looks up a localized string similar to Anzahl.
    '''</summary>
    Public Shared ReadOnly Property LblQuantity() As String
        Get
            Return ResourceManager.GetString("LblQuantity", resourceCulture)
        End Get
    End Property
    
    '''<summary>
    '''  Looks up a localized string similar to Nur Arbeitsdaten anzeigen.
    '''</summary>
    Public Shared ReadOnly Property LblShowOnlyWorkingDays() As String
        Get
            Return ResourceManager.GetString("LblShowOnlyWorkingDays", resourceCulture)
        End Get
    End Property
    
    '''<summary>
    '''  Looks up a localized string similar to Straße.
    '''</summary>
    Public Shared ReadOnly Property LblStreet() As String
        Get
            Return ResourceManager.GetString("LblStreet", resourceCulture)
        End Get
    End Property
    
    '''<summary>
    '''  Looks up a localized string similar to von → bis.
    '''</summary>
    Public Shared ReadOnly Property LblTimeFormTo() As String
        Get
            Return ResourceManager.GetString("LblTimeFormTo", resourceCulture)
        End Get
    End Property
    
    '''<summary>
    '''  Looks up a localized string similar to Art.
    '''</summary>
    Public Shared ReadOnly Property LblType() As String
        Get
            Return ResourceManager.GetString("LblType", resourceCulture)
        End Get
    End Property
    
    '''<summary>
    '''  Looks up a localized string similar to Woche beginnt mit.
    '''</summary>
    Public Shared ReadOnly Property LblWeekStartsAt() As String
        Get
            Return ResourceManager.GetString("LblWeekStartsAt", resourceCulture)
        End Get
    End Property
    
    '''<summary>
    '''  Looks up a localized string similar to Postleitzahl.
    '''</summary>
    Public Shared ReadOnly Property LblZIPCode() As String
        Get
            Return ResourceManager.GetString("LblZIPCode", resourceCulture)
        End Get
    End Property
    
    '''<summary>
    '''  Looks up a localized string similar to Drag &amp; Drop wurde nicht vollständig abgeschlossen.
    '''Die Kunde/Rechnung, Objekt/Standort Anschrift, sowie Standort/Platzierung wurden nicht gewechselt.
    '''.
    '''</summary>
    Public Shared ReadOnly Property MsgDragDropUnsuccessful() As String
        Get
            Return ResourceManager.GetString("MsgDragDropUnsuccessful", resourceCulture)
        End Get
    End Property
    
    '''<summary>
    '''  Looks up a localized string similar to Der API-Schlüssel ist ungültig. Überprüfen Sie den Schlüssel und versuchen Sie es erneut..
    '''</summary>
    Public Shared ReadOnly Property MsgInvalidAPIKey() As String
        Get
            Return ResourceManager.GetString("MsgInvalidAPIKey", resourceCulture)
        End Get
    End Property
    
    '''<summary>
    '''  Looks up a localized string similar to Ihr Google API-Schlüssel ist nicht gesetzt. Bitte wenden Sie sich an Ihr Vorgesetzter..
    '''</summary>
    Public Shared ReadOnly Property MsgTextGoogleKeyNotFound() As String
        Get
            Return ResourceManager.GetString("MsgTextGoogleKeyNotFound", resourceCulture)
        End Get
    End Property
    
    '''<summary>
    '''  Looks up a localized string similar to Ungültiger API-Schlüssel.
    '''</summary>
    Public Shared ReadOnly Property MsgTitleInvalidAPIKey() As String
        Get
            Return ResourceManager.GetString("MsgTitleInvalidAPIKey", resourceCulture)
        End Get
    End Property
    
    '''<summary>
    '''  Looks up a localized string similar to Kurzdisposition löschen.
    '''</summary>
    Public Shared ReadOnly Property TitleDeleteShortDisposition() As String
        Get
            Return ResourceManager.GetString("TitleDeleteShortDisposition", resourceCulture)
        End Get
    End Property
    
    '''<summary>
    '''  Looks up a localized string similar to Dispositionsübersicht.
    '''</summary>
    Public Shared ReadOnly Property TitleDispositionOverview() As String
        Get
            Return ResourceManager.GetString("TitleDispositionOverview", resourceCulture)
        End Get
    End Property
    
    '''<summary>
    '''  Looks up a localized string similar to Drag &amp; Drop wurde nicht erfolgreich abgeschlossen!.
    '''</summary>
    Public Shared ReadOnly Property TitleDragDropUnsuccessful() As String
        Get
            Return ResourceManager.GetString("TitleDragDropUnsuccessful", resourceCulture)
        End Get
    End Property
    
    '''<summary>
    '''  Looks up a localized string similar to Kurzdisposition speichern.
    '''</summary>
    Public Shared ReadOnly Property TitleSaveShortDisposition() As String
        Get
            Return ResourceManager.GetString("TitleSaveShortDisposition", resourceCulture)
        End Get
    End Property
    
    '''<summary>
    '''  Looks up a localized string similar to Kurzdisposition erstellen.
    '''</summary>
    Public Shared ReadOnly Property TitleShortDispositionCreation() As String
        Get
            Return ResourceManager.GetString("TitleShortDispositionCreation", resourceCulture)
        End Get
    End Property
End Class
