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
                Dim temp As Global.System.Resources.ResourceManager = New Global.System.Resources.ResourceManager("UI.Invoice.InvoiceStrings", GetType(InvoiceStrings).Assembly)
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
    '''  Looks up a localized string similar to All closed documents.
    '''</summary>
    Public Shared ReadOnly Property AllClosedDocs() As String
        Get
            Return ResourceManager.GetString("AllClosedDocs", resourceCulture)
        End Get
    End Property
    
    '''<summary>
    '''  Looks up a localized string similar to All documents.
    '''</summary>
    Public Shared ReadOnly Property AllDocs() As String
        Get
            Return ResourceManager.GetString("AllDocs", resourceCulture)
        End Get
    End Property
    
    '''<summary>
    '''  Looks up a localized string similar to All open documents.
    '''</summary>
    Public Shared ReadOnly Property AllOpenDocs() As String
        Get
            Return ResourceManager.GetString("AllOpenDocs", resourceCulture)
        End Get
    End Property
    
    '''<summary>
    '''  Looks up a localized string similar to Close.
    '''</summary>
    Public Shared ReadOnly Property BtnClose() As String
        Get
            Return ResourceManager.GetString("BtnClose", resourceCulture)
        End Get
    End Property
    
    '''<summary>
    '''  Looks up a localized string similar to Close detail search.
    '''</summary>
    Public Shared ReadOnly Property BtnCloseDetailSearch() As String
        Get
            Return ResourceManager.GetString("BtnCloseDetailSearch", resourceCulture)
        End Get
    End Property
    
    '''<summary>
    '''  Looks up a localized string similar to Detail search....
    '''</summary>
    Public Shared ReadOnly Property BtnDetailSearch() As String
        Get
            Return ResourceManager.GetString("BtnDetailSearch", resourceCulture)
        End Get
    End Property
    
    '''<summary>
    '''  Looks up a localized string similar to Search.
    '''</summary>
    Public Shared ReadOnly Property BtnSearch() As String
        Get
            Return ResourceManager.GetString("BtnSearch", resourceCulture)
        End Get
    End Property
    
    '''<summary>
    '''  Looks up a localized string similar to Show line.
    '''</summary>
    Public Shared ReadOnly Property BtnSelectDocDetail() As String
        Get
            Return ResourceManager.GetString("BtnSelectDocDetail", resourceCulture)
        End Get
    End Property
    
    '''<summary>
    '''  Looks up a localized string similar to Enter document parameters.
    '''</summary>
    Public Shared ReadOnly Property DocParamWindowTitle() As String
        Get
            Return ResourceManager.GetString("DocParamWindowTitle", resourceCulture)
        End Get
    End Property
    
    '''<summary>
    '''  Looks up a localized string similar to Document types.
    '''</summary>
    Public Shared ReadOnly Property DocTypeWindowTitle() As String
        Get
            Return ResourceManager.GetString("DocTypeWindowTitle", resourceCulture)
        End Get
    End Property
    
    '''<summary>
    '''  Looks up a localized string similar to Plain document history.
    '''</summary>
    Public Shared ReadOnly Property HistoryDocumentWinTitle() As String
        Get
            Return ResourceManager.GetString("HistoryDocumentWinTitle", resourceCulture)
        End Get
    End Property
    
    '''<summary>
    '''  Looks up a localized string similar to Invoice document browsing.
    '''</summary>
    Public Shared ReadOnly Property InvoiceBrowserWindowTitle() As String
        Get
            Return ResourceManager.GetString("InvoiceBrowserWindowTitle", resourceCulture)
        End Get
    End Property
    
    '''<summary>
    '''  Looks up a localized string similar to Invoice document.
    '''</summary>
    Public Shared ReadOnly Property InvoiceWindowTitle() As String
        Get
            Return ResourceManager.GetString("InvoiceWindowTitle", resourceCulture)
        End Get
    End Property
    
    '''<summary>
    '''  Looks up a localized string similar to Quantity.
    '''</summary>
    Public Shared ReadOnly Property LblQuantity() As String
        Get
            Return ResourceManager.GetString("LblQuantity", resourceCulture)
        End Get
    End Property
    
    '''<summary>
    '''  Looks up a localized string similar to Please specify searching field.
    '''</summary>
    Public Shared ReadOnly Property LblSpecifySearchField() As String
        Get
            Return ResourceManager.GetString("LblSpecifySearchField", resourceCulture)
        End Get
    End Property
    
    '''<summary>
    '''  Looks up a localized string similar to Given value has incorrect format.
    '''</summary>
    Public Shared ReadOnly Property MsgGivenSearchValueHasIncorrectFormat() As String
        Get
            Return ResourceManager.GetString("MsgGivenSearchValueHasIncorrectFormat", resourceCulture)
        End Get
    End Property
    
    '''<summary>
    '''  Looks up a localized string similar to Please insert valid data to search!
    '''</summary>
    Public Shared ReadOnly Property MsgInvalidInvParamCustTypNbr() As String
        Get
            Return ResourceManager.GetString("MsgInvalidInvParamCustTypNbr", resourceCulture)
        End Get
    End Property
    
    '''<summary>
    '''  Looks up a localized string similar to Please enter number.
    '''</summary>
    Public Shared ReadOnly Property MsgMissingNumberEntry() As String
        Get
            Return ResourceManager.GetString("MsgMissingNumberEntry", resourceCulture)
        End Get
    End Property
    
    '''<summary>
    '''  Looks up a localized string similar to No elements were found for given filter.
    '''</summary>
    Public Shared ReadOnly Property MsgNoElementsWereFoundForFilter() As String
        Get
            Return ResourceManager.GetString("MsgNoElementsWereFoundForFilter", resourceCulture)
        End Get
    End Property
    
    '''<summary>
    '''  Looks up a localized string similar to Do you want to save the new document?.
    '''</summary>
    Public Shared ReadOnly Property MsgQuestionDoYouWantToSaveNewDoc() As String
        Get
            Return ResourceManager.GetString("MsgQuestionDoYouWantToSaveNewDoc", resourceCulture)
        End Get
    End Property
    
    '''<summary>
    '''  Looks up a localized string similar to Do you really want to remove selected row?.
    '''</summary>
    Public Shared ReadOnly Property MsgQuestionReallyWantToDeleteSelectedLine() As String
        Get
            Return ResourceManager.GetString("MsgQuestionReallyWantToDeleteSelectedLine", resourceCulture)
        End Get
    End Property
    
    '''<summary>
    '''  Looks up a localized string similar to Report xml document is already exists. Do you want to rewrite the file?.
    '''</summary>
    Public Shared ReadOnly Property MsgQuestionReportExistsDoYouWantToRewriteFile() As String
        Get
            Return ResourceManager.GetString("MsgQuestionReportExistsDoYouWantToRewriteFile", resourceCulture)
        End Get
    End Property
    
    '''<summary>
    '''  Looks up a localized string similar to Search field should contain value.
    '''</summary>
    Public Shared ReadOnly Property MsgSearchFieldCanNotBeEmpty() As String
        Get
            Return ResourceManager.GetString("MsgSearchFieldCanNotBeEmpty", resourceCulture)
        End Get
    End Property
    
    '''<summary>
    '''  Looks up a localized string similar to Cannot add a new item in History-document!.
    '''</summary>
    Public Shared ReadOnly Property MsgTextCanNotAddNewInstanceInHistory() As String
        Get
            Return ResourceManager.GetString("MsgTextCanNotAddNewInstanceInHistory", resourceCulture)
        End Get
    End Property
    
    '''<summary>
    '''  Looks up a localized string similar to No e-mail was sent with Invoice because no e-mail provided for the customer number {0}.
    '''</summary>
    Public Shared ReadOnly Property MsgTextInvoiceDispatchEMail() As String
        Get
            Return ResourceManager.GetString("MsgTextInvoiceDispatchEMail", resourceCulture)
        End Get
    End Property
    
    '''<summary>
    '''  Looks up a localized string similar to No document was selected for print-preview run.
    '''</summary>
    Public Shared ReadOnly Property MsgTextReportDocNotChosen() As String
        Get
            Return ResourceManager.GetString("MsgTextReportDocNotChosen", resourceCulture)
        End Get
    End Property
    
    '''<summary>
    '''  Looks up a localized string similar to No standard reports master-template found. Probably path incorrectly set!.
    '''</summary>
    Public Shared ReadOnly Property MsgTextStandardReportsPathDoesNotExist() As String
        Get
            Return ResourceManager.GetString("MsgTextStandardReportsPathDoesNotExist", resourceCulture)
        End Get
    End Property
    
    '''<summary>
    '''  Looks up a localized string similar to Delete line.
    '''</summary>
    Public Shared ReadOnly Property MsgTitleDeleteLine() As String
        Get
            Return ResourceManager.GetString("MsgTitleDeleteLine", resourceCulture)
        End Get
    End Property
    
    '''<summary>
    '''  Looks up a localized string similar to Mail dispatch!.
    '''</summary>
    Public Shared ReadOnly Property MsgTitleInvoiceDispatchEMail() As String
        Get
            Return ResourceManager.GetString("MsgTitleInvoiceDispatchEMail", resourceCulture)
        End Get
    End Property
    
    '''<summary>
    '''  Looks up a localized string similar to Document preview.
    '''</summary>
    Public Shared ReadOnly Property MsgTitlePreview() As String
        Get
            Return ResourceManager.GetString("MsgTitlePreview", resourceCulture)
        End Get
    End Property
    
    '''<summary>
    '''  Looks up a localized string similar to Printer preview.
    '''</summary>
    Public Shared ReadOnly Property MsgTitlePrint() As String
        Get
            Return ResourceManager.GetString("MsgTitlePrint", resourceCulture)
        End Get
    End Property
    
    '''<summary>
    '''  Looks up a localized string similar to Printer settings is not set.
    '''</summary>
    Public Shared ReadOnly Property PrinterSettingsIsNotSet() As String
        Get
            Return ResourceManager.GetString("PrinterSettingsIsNotSet", resourceCulture)
        End Get
    End Property
    
    '''<summary>
    '''  Looks up a localized string similar to Missing search data.
    '''</summary>
    Public Shared ReadOnly Property TitleInvalidInvParamCustTypNbr() As String
        Get
            Return ResourceManager.GetString("TitleInvalidInvParamCustTypNbr", resourceCulture)
        End Get
    End Property
    
    '''<summary>
    '''  Looks up a localized string similar to Missing number entry.
    '''</summary>
    Public Shared ReadOnly Property TitleMissingNumberEntry() As String
        Get
            Return ResourceManager.GetString("TitleMissingNumberEntry", resourceCulture)
        End Get
    End Property
    
    '''<summary>
    '''  Looks up a localized string similar to Vollbild.
    '''</summary>
    Public Shared ReadOnly Property FullScreen() As String
        Get
            Return ResourceManager.GetString("FullScreen", resourceCulture)
        End Get
    End Property
    
    '''<summary>
    '''  Looks up a localized string similar to Tabulator-Modus.
    '''</summary>
    Public Shared ReadOnly Property TabMode() As String
        Get
            Return ResourceManager.GetString("TabMode", resourceCulture)
        End Get
    End Property
    
    '''<summary>
    '''  Looks up a localized string similar to Schrift für diese Zeile.
    '''</summary>
    Public Shared ReadOnly Property SetFontX1() As String
        Get
            Return ResourceManager.GetString("SetFontX1", resourceCulture)
        End Get
    End Property
    
    '''<summary>
    '''  Looks up a localized string similar to Schrift für alle Zeilen.
    '''</summary>
    Public Shared ReadOnly Property SetFontXList() As String
        Get
            Return ResourceManager.GetString("SetFontXList", resourceCulture)
        End Get
    End Property
    
    '''<summary>
    '''  Looks up a localized string similar to Informationen.
    '''</summary>
    Public Shared ReadOnly Property InvoiceFooterInformationsTabText() As String
        Get
            Return ResourceManager.GetString("InvoiceFooterInformationsTabText", resourceCulture)
        End Get
    End Property
    
    '''<summary>
    '''  Looks up a localized string similar to Notizen zum Dokument.
    '''</summary>
    Public Shared ReadOnly Property documentNotes_Header() As String
        Get
            Return ResourceManager.GetString("documentNotes_Header", resourceCulture)
        End Get
    End Property
End Class
