Option Strict On
Option Explicit On

Imports System


'''<summary>
'''  A strongly-typed resource class, for looking up localized strings, etc.
'''</summary>
<Global.System.CodeDom.Compiler.GeneratedCodeAttribute("System.Resources.Tools.StronglyTypedResourceBuilder", "17.0.0.0"),  _
 Global.System.Diagnostics.DebuggerNonUserCodeAttribute(),  _
 Global.System.Runtime.CompilerServices.CompilerGeneratedAttribute()>  _
Public Class InvoiceStrings
    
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
                Dim temp As Global.System.Resources.ResourceManager = New Global.System.Resources.ResourceManager("Api.Invoice.InvoiceStrings", GetType(InvoiceStrings).Assembly)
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
    '''  Looks up a localized string similar to Erstellen der Rechnung ist fehlgeschlagen..
    '''</summary>
    Public Shared ReadOnly Property ErrorCreateInvoice() As String
        Get
            Return ResourceManager.GetString("ErrorCreateInvoice", resourceCulture)
        End Get
    End Property
    
    '''<summary>
    '''  Looks up a localized string similar to Dokumentennummer schon vorhanden (% ).
    '''</summary>
    Public Shared ReadOnly Property ErrorDocNrAlreadyExists() As String
        Get
            Return ResourceManager.GetString("ErrorDocNrAlreadyExists", resourceCulture)
        End Get
    End Property
    
    '''<summary>
    '''  Looks up a localized string similar to IBAN für AT ist nicht korrekt, Eingabe ist zu kurz/lang bzw. Fehlen ILBZ oder Kontonummer..
    '''</summary>
    Public Shared ReadOnly Property ErrorIncorrectATIban() As String
        Get
            Return ResourceManager.GetString("ErrorIncorrectATIban", resourceCulture)
        End Get
    End Property
    
    '''<summary>
    '''  Looks up a localized string similar to IBAN-Nummer beginnend mit CH muss 21 Stellen haben (ILBZ: 5.Stelle).
    '''</summary>
    Public Shared ReadOnly Property ErrorIncorrectCHIBAN() As String
        Get
            Return ResourceManager.GetString("ErrorIncorrectCHIBAN", resourceCulture)
        End Get
    End Property
    
    '''<summary>
    '''  Looks up a localized string similar to IBAN-Nummer beginnend mit DE muss 22 Stellen haben.
    '''</summary>
    Public Shared ReadOnly Property ErrorIncorrectDEIBan() As String
        Get
            Return ResourceManager.GetString("ErrorIncorrectDEIBan", resourceCulture)
        End Get
    End Property
    
    '''<summary>
    '''  Looks up a localized string similar to Es muss eine Rechnungs-/Dokumentennummer angegeben werden..
    '''</summary>
    Public Shared ReadOnly Property ErrorMustStateDocNr() As String
        Get
            Return ResourceManager.GetString("ErrorMustStateDocNr", resourceCulture)
        End Get
    End Property
    
    '''<summary>
    '''  Looks up a localized string similar to Es muss eine Dokumentenart angegeben werden..
    '''</summary>
    Public Shared ReadOnly Property ErrorMustStateDocType() As String
        Get
            Return ResourceManager.GetString("ErrorMustStateDocType", resourceCulture)
        End Get
    End Property
    
    '''<summary>
    '''  Looks up a localized string similar to Die Länge der Referenznummer muss kleiner oder gleich 26 Stellen sein. Keine Buchstaben erlaubt..
    '''</summary>
    Public Shared ReadOnly Property ErrorReferenceNumberLengthOverTheLimit() As String
        Get
            Return ResourceManager.GetString("ErrorReferenceNumberLengthOverTheLimit", resourceCulture)
        End Get
    End Property
    
    '''<summary>
    '''  Looks up a localized string similar to Kundennummer%1$s ist mit {0}Stellen zu lange, darf aber max. {1}Stellen lang sein..
    '''</summary>
    Public Shared ReadOnly Property ExceptionTextCustNrReweLengthOverTheLimit() As String
        Get
            Return ResourceManager.GetString("ExceptionTextCustNrReweLengthOverTheLimit", resourceCulture)
        End Get
    End Property
    
    '''<summary>
    '''  Looks up a localized string similar to Rechnungsnummer%1$s ist mit {0}Stellen zu lange, darf aber max. {1}Stellen lang sein..
    '''</summary>
    Public Shared ReadOnly Property ExceptionTextInvNbrLengthOverTheLimit() As String
        Get
            Return ResourceManager.GetString("ExceptionTextInvNbrLengthOverTheLimit", resourceCulture)
        End Get
    End Property
    
    '''<summary>
    '''  Looks up a localized string similar to Die Kontonummer ist schon vorhanden. Wollen Sie diese manuell ändern?.
    '''</summary>
    Public Shared ReadOnly Property MsgAccNumberExists() As String
        Get
            Return ResourceManager.GetString("MsgAccNumberExists", resourceCulture)
        End Get
    End Property
    
    '''<summary>
    '''  Looks up a localized string similar to Bei der Kontonummer handelt es sich um eine sehr alte oder sehr hohe Dokumentennummer. Wollen Sie diese manuell ändern?.
    '''</summary>
    Public Shared ReadOnly Property MsgAccNumberOutOfRange() As String
        Get
            Return ResourceManager.GetString("MsgAccNumberOutOfRange", resourceCulture)
        End Get
    End Property
    
    '''<summary>
    '''  Looks up a localized string similar to Bei der Dokumentennummer handelt es sich um eine sehr alte oder sehr hohe Dokumentennummer. Wollen Sie diese manuell ändern?.
    '''</summary>
    Public Shared ReadOnly Property MsgDocumentNbrOutOfRange() As String
        Get
            Return ResourceManager.GetString("MsgDocumentNbrOutOfRange", resourceCulture)
        End Get
    End Property
    
    '''<summary>
    '''  Looks up a localized string similar to Die Dokumentennummer ist schon vorhanden. Wollen Sie diese manuell ändern?.
    '''</summary>
    Public Shared ReadOnly Property MsgDocumentNumberExists() As String
        Get
            Return ResourceManager.GetString("MsgDocumentNumberExists", resourceCulture)
        End Get
    End Property
    
    '''<summary>
    '''  Looks up a localized string similar to Bei der Rechnungsnummer handelt es sich um eine sehr alte oder sehr hohe Rechnungsnummer. Wollen Sie diese manuell ändern?.
    '''</summary>
    Public Shared ReadOnly Property MsgInvoiceNbrOutOfRange() As String
        Get
            Return ResourceManager.GetString("MsgInvoiceNbrOutOfRange", resourceCulture)
        End Get
    End Property
    
    '''<summary>
    '''  Looks up a localized string similar to Die Rechnungsnummer ist schon vorhanden. Wollen Sie diese manuell ändern?.
    '''</summary>
    Public Shared ReadOnly Property MsgInvoiceNumberExists() As String
        Get
            Return ResourceManager.GetString("MsgInvoiceNumberExists", resourceCulture)
        End Get
    End Property
    
    '''<summary>
    '''  Looks up a localized string similar to Es scheint, dass die Eingabe nicht vollständig ist. Wollen Sie die Eingabe trotzdem übernehmen?.
    '''</summary>
    Public Shared ReadOnly Property MsgMissingNumberEntry() As String
        Get
            Return ResourceManager.GetString("MsgMissingNumberEntry", resourceCulture)
        End Get
    End Property
    
    '''<summary>
    '''  Looks up a localized string similar to Kontonummer schon vorhanden.
    '''</summary>
    Public Shared ReadOnly Property TitleAccNumberExists() As String
        Get
            Return ResourceManager.GetString("TitleAccNumberExists", resourceCulture)
        End Get
    End Property
    
    '''<summary>
    '''  Looks up a localized string similar to Dokumentennummer schon vorhanden.
    '''</summary>
    Public Shared ReadOnly Property TitleDocumentNumberExists() As String
        Get
            Return ResourceManager.GetString("TitleDocumentNumberExists", resourceCulture)
        End Get
    End Property
    
    '''<summary>
    '''  Looks up a localized string similar to Rechnungsnummer schon vorhanden.
    '''</summary>
    Public Shared ReadOnly Property TitleInvoiceNumberExists() As String
        Get
            Return ResourceManager.GetString("TitleInvoiceNumberExists", resourceCulture)
        End Get
    End Property
    
    '''<summary>
    '''  Looks up a localized string similar to Nummer fehlt.
    '''</summary>
    Public Shared ReadOnly Property TitleMissingNumberEntry() As String
        Get
            Return ResourceManager.GetString("TitleMissingNumberEntry", resourceCulture)
        End Get
    End Property
    
    '''<summary>
    '''  Looks up a localized string similar to Nummer ist auserhalb des festgelegtem wertebereiches.
    '''</summary>
    Public Shared ReadOnly Property TitleNbrOutOfRange() As String
        Get
            Return ResourceManager.GetString("TitleNbrOutOfRange", resourceCulture)
        End Get
    End Property
End Class
