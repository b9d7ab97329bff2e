' Exposes one row of the document parameter table as typed properties: each column is read through
' GetRowValue and written through SetRowValue, with a default passed where an empty column should
' read as a fixed value. Five foreign-key columns each pair with a read-only property that looks
' the key up in a manager list on first read and caches the result under a relation name, and each
' key setter passes that same name to SetRowValue. The document and invoice numbering blocks share
' one layout: a use flag, manual and central flags, a link to a numbering record, and start, end
' and current numbers. The accounting block has only a use flag, a central flag and a link. The
' class also serves the IVatConvertion interface by mapping Tax3 and Tax4 onto the additions and
' deductions VAT settings and saving through SaveVat, and it builds the child document and
' document history collections on demand.
Imports Api.Common
Imports Api.Financial
Imports Api.Address
Imports Api.Parts
Imports Api.Balance

Imports System.ComponentModel
Imports System.ComponentModel.DataAnnotations
Imports Ixtelix.Data
Imports Ixtelix.Windows.Tools

''' <summary> 
''' <para>
''' caption=Fakturen / Dokumente Parameter
''' </para>
''' <para>
''' Table: tblDocParams. Used as parameter set for different docs mainly also for invoicing docs with different parameter sets 
''' </para>
''' </summary>
Partial Public Class DocParam : Inherits DataRowObject(Of InvoiceManager) : Implements IVatConvertion
    ''' <summary>
    ''' <para> 
    '''Field: Key. <caption=Key> <fielduse=hidden> <prompt=> <sort=1>
    ''' </para>
    ''' </summary>   
    <DisplayName("Key"), Description("Feld: Key. <caption=Key> <fielduse=hidden> <prompt=> <sort=1>"),
   Display(Name:="Key", ShortName:="Key", Order:=1, AutoGenerateField:=False, AutoGenerateFilter:=False),
   EntityMemberMetadata(FieldName:="Key", Usage:=Usage.Hidden, IsPrimaryKey:=True, NoSearch:=True, NoFilter:=True),
   System.ComponentModel.DataAnnotations.Editable(True),
   Browsable(False)>
    Public ReadOnly Property [Key] As Guid
        Get
            ' Primary key of the row. This class offers no setter, so the value is whatever the
            ' row holds, and the attributes keep it out of generated fields, filters and search.
            Return GetRowValue(Of Guid)("Key")
        End Get
    End Property
    ''' <summary>
    ''' Field: ParamName. <caption=Parametername> <fielduse=edit> <prompt=Name des Parametersatzes> <sort=2>
    ''' </summary>  
    <DisplayName("Parametername"), Description("Feld: ParamName. <caption=Parametername> <fielduse=edit> <prompt=Name des Parametersatzes> <sort=2>"),
   Display(Name:="Parametername", ShortName:="Parametername", Prompt:="Name des Parametersatzes", Order:=2, AutoGenerateField:=True, AutoGenerateFilter:=True),
   EntityMemberMetadata(FieldName:="ParamName", Usage:=Usage.Edit, MaxLength:=35),
   System.ComponentModel.DataAnnotations.Editable(True), Browsable(True)>
    Public Property ParamName As String
        Get
            ' A missing name reads as "", so callers need no null check.
            Return GetRowValue(Of String)("ParamName", "")
        End Get
        Set(value As String)
            ' Stored as given; the 35-character limit is declared only in the metadata attribute,
            ' and this setter neither trims nor checks the length.
            SetRowValue(Of String)("ParamName", value)
        End Set
    End Property

    ''' <summary>
    ''' Field: PayTermKey. Link to paymentterms to be shwon in teh screen <caption=Zahlungskonditionen> <fielduse=edit> <prompt=Name des Parametersatzes> <sort=3>
    ''' </summary>  
    <DisplayName("Zahlungskonditionen"), Description("Feld: PayTermKey. Link to paymentterms to be shwon in teh screen <caption=Zahlungskonditionen> <fielduse=edit> <prompt=Name des Parametersatzes> <sort=3>"),
   Display(Name:="Zahlungskonditionen", ShortName:="Zahlungskonditionen", Description:="Link to paymentterms to be shwon in teh screen", Prompt:="Name des Parametersatzes", AutoGenerateField:=False, AutoGenerateFilter:=False),
   EntityMemberMetadata(FieldName:="PayTermKey", Usage:=Usage.Edit, NoSearch:=True, NoFilter:=True, IsForeignKey:=True, PkTableName:="tblPaymentTerms", PkFieldName:="Key"),
   System.ComponentModel.DataAnnotations.Editable(False), Browsable(False)>
    Public Property PayTermKey As Guid?
        Get
            ' Raw key into the payment terms table. It is hidden from generated fields, while the
            ' PayTerm property below is declared with the same field name and Order 3 and is the
            ' one that gets shown.
            Return GetRowValue(Of Guid?)("PayTermKey")
        End Get
        Set(value As Guid?)
            ' The third argument is the relation name under which the PayTerm getter caches the
            ' resolved object, so the key and its cached object are tied by this string; renaming
            ' one side alone breaks that link.
            SetRowValue(Of Guid?)("PayTermKey", value, "PayTerm")
        End Set
    End Property

    ''' <summary>
    '''Field: PayTermKey. Link to paymentterms to be shwon in teh screen <caption=Zahlungskonditionen> <fielduse=edit> <prompt=Name des Parametersatzes> <sort=3>
    ''' </summary>
    <DisplayName("Zahlungskonditionen"), Description("Feld: PayTermKey. Link to paymentterms to be shwon in teh screen <caption=Zahlungskonditionen> <fielduse=edit> <prompt=Name des Parametersatzes> <sort=3>"),
    Display(Name:="Zahlungskonditionen", ShortName:="Zahlungskonditionen", Description:="Link to paymentterms to be shwon in teh screen", Prompt:="Name des Parametersatzes", Order:=3, AutoGenerateField:=True, AutoGenerateFilter:=True),
    EntityMemberMetadata(FieldName:="PayTermKey", Usage:=Usage.Edit, NoSearch:=True, IsForeignKey:=True, PkTableName:="tblPaymentTerms", PkFieldName:="Key"),
    System.ComponentModel.DataAnnotations.Editable(True), Browsable(True)>
    Public ReadOnly Property PayTerm As DataRowObject
        Get
            ' Resolves lazily: a read with an empty cache looks the key up in the payment terms
            ' list and stores the result under "PayTerm", and later reads return the cached object
            ' without searching again.
            If GetRelObject(Of DataRowObject)("PayTerm") Is Nothing Then
                ' Each missing link of Manager, Application or FinancialManager ends the read with
                ' Nothing before anything is cached, so a later read, once the chain is in place,
                ' tries the lookup again.
                If Manager Is Nothing Then Return Nothing
                If Manager.Application Is Nothing Then Return Nothing
                If Manager.Application.FinancialManager Is Nothing Then Return Nothing
                ' FindItem matches the Key field against PayTermKey. When the lookup yields
                ' Nothing, the check above sees an empty cache again and repeats the search on the
                ' next read.
                SetRelObject("PayTerm", Manager.Application.FinancialManager.PaymentTerms.FindItem("Key", PayTermKey))
            End If
            ' Returns the cache entry rather than the lookup result, so the first read and every
            ' later read go through the same stored value.
            Return GetRelObject(Of DataRowObject)("PayTerm")
        End Get
    End Property

    ''' <summary> 
    ''' Field: OurRef. <caption=Unsere Referenz> <fielduse=edit> <prompt=Unsere Referenz> <sort=4>
    ''' </summary> 
    <DisplayName("Unsere Referenz"), Description("Feld: OurRef. <caption=Unsere Referenz> <fielduse=edit> <prompt=Unsere Referenz> <sort=4>"),
    Display(Name:="Unsere Referenz", ShortName:="Unsere Referenz", Prompt:="Unsere Referenz", Order:=4, AutoGenerateField:=True, AutoGenerateFilter:=True),
    EntityMemberMetadata(FieldName:="OurRef", Usage:=Usage.Edit, MaxLength:=35),
    System.ComponentModel.DataAnnotations.Editable(True), Browsable(True)>
    Public Property OurRef As String
        Get
            ' Unlike ParamName, no fallback value is passed here, so whatever GetRowValue yields
            ' for an empty column reaches the caller unchanged.
            Return GetRowValue(Of String)("OurRef")

        End Get
        Set(value As String)
            SetRowValue(Of String)("OurRef", value)
        End Set
    End Property
    ''' <summary>
    ''' Field: DocTypeKey. <caption=Dokumenttyp> <fielduse=edit> <prompt=Dokumenttyp für Fakturalauf> <sort=5>
    ''' </summary>  
    <DisplayName("Dokumenttyp"), Description("Feld: DocTypeKey. <caption=Dokumenttyp> <fielduse=edit> <prompt=Dokumenttyp für Fakturalauf> <sort=5>"),
   Display(Name:="Dokumenttyp", ShortName:="Dokumenttyp", Prompt:="Dokumenttyp für Fakturalauf", AutoGenerateField:=False, AutoGenerateFilter:=False),
   EntityMemberMetadata(FieldName:="DocTypeKey", Usage:=Usage.Edit, NoSearch:=True, NoFilter:=True, IsForeignKey:=True, PkTableName:="tblDocType", PkFieldName:="Key"),
   System.ComponentModel.DataAnnotations.Editable(False), Browsable(False)>
    Public Property DocTypeKey As Guid?
        Get
            ' Raw key into the document type table. It is hidden in favour of the DocType
            ' property, which carries Order 5 and the same field name.
            Return GetRowValue(Of Guid?)("DocTypeKey")
        End Get
        Set(value As Guid?)
            ' Passes "DocType", the cache name read by the DocType getter, as the relation name.
            SetRowValue(Of Guid?)("DocTypeKey", value, "DocType")
        End Set
    End Property

    ''' <summary>
    ''' Field: DocTypeKey. <caption=Dokumenttyp> <fielduse=edit> <prompt=Dokumenttyp für Fakturalauf> <sort=5>
    ''' </summary>
    <DisplayName("Dokumenttyp"), Description("Feld: DocTypeKey. <caption=Dokumenttyp> <fielduse=edit> <prompt=Dokumenttyp für Fakturalauf> <sort=5>"),
    Display(Name:="Dokumenttyp", ShortName:="Dokumenttyp", Prompt:="Dokumenttyp für Fakturalauf", Order:=5, AutoGenerateField:=True, AutoGenerateFilter:=True),
    EntityMemberMetadata(FieldName:="DocTypeKey", Usage:=Usage.Edit, NoSearch:=True, IsForeignKey:=True, PkTableName:="tblDocType", PkFieldName:="Key"),
    System.ComponentModel.DataAnnotations.Editable(True), Browsable(True)>
    Public ReadOnly Property DocType As DocType
        Get
            ' Same lazy pattern as PayTerm, but the document type list sits directly on the
            ' manager, so only Manager needs a null check.
            If GetRelObject(Of DocType)("DocType") Is Nothing Then
                ' Without a manager nothing is cached and Nothing is returned, so a later read
                ' retries the lookup.
                If Manager Is Nothing Then Return Nothing
                ' DocTypeKey is passed to FindItem as it is, including when it holds no value.
                SetRelObject("DocType", Manager.DocTypes.FindItem("Key", DocTypeKey))
            End If
            Return GetRelObject(Of DocType)("DocType")
        End Get
    End Property

    ''' <summary>
    ''' Field: UseDocNbr. <caption=Dokumentennummer J/N> <fielduse=edit> <prompt=Dokumentennummner verwenden Ja/Nein> <sort=6>
    ''' </summary>
    <DisplayName("Dokumentennummer J/N"), Description("Feld: UseDocNbr. <caption=Dokumentennummer J/N> <fielduse=edit> <prompt=Dokumentennummner verwenden Ja/Nein> <sort=6>"),
    Display(Name:="Dokumentennummer J/N", ShortName:="Dokumentennummer J/N", Prompt:="Dokumentennummner verwenden Ja/Nein", Order:=6, AutoGenerateField:=True, AutoGenerateFilter:=True),
    EntityMemberMetadata(FieldName:="UseDocNbr", Usage:=Usage.Edit),
    System.ComponentModel.DataAnnotations.Editable(True), Browsable(True)>
    Public Property UseDocNbr As Boolean
        Get
            ' Use flag of the document number block; an empty column reads as False.
            Return GetRowValue(Of Boolean)("UseDocNbr", False)
        End Get
        Set(value As Boolean)
            SetRowValue(Of Boolean)("UseDocNbr", value)
        End Set
    End Property
    ''' <summary>
    ''' Field: DocNbrManual. l <caption=Documentennummer Manuel> <fielduse=edit> <prompt=Documentennummner manuell verwenden> <sort=7>
    ''' </summary>
    <DisplayName("Documentennummer Manuel"), Description("Feld: DocNbrManual. l <caption=Documentennummer Manuel> <fielduse=edit> <prompt=Documentennummner manuell verwenden> <sort=7>"),
    Display(Name:="Documentennummer Manuel", Description:="l", ShortName:="Documentennummer Manuel", Prompt:="Documentennummner manuell verwenden", Order:=7, AutoGenerateField:=True, AutoGenerateFilter:=True),
    EntityMemberMetadata(FieldName:="DocNbrManual", Usage:=Usage.Edit),
    System.ComponentModel.DataAnnotations.Editable(True), Browsable(True)>
    Public Property DocNbrManual As Boolean
        Get
            ' Defaults to True, as do InvNbrManual and UseAccNbr, while the central flags and the
            ' other use flags default to False. Example: on a row where DocNbrManual and
            ' DocNbrCentral are both empty, the two getters return True and False.
            Return GetRowValue(Of Boolean)("DocNbrManual", True)
        End Get
        Set(value As Boolean)
            SetRowValue(Of Boolean)("DocNbrManual", value)
        End Set
    End Property

    ''' <summary>
    ''' Field: DocNbrCentral. l <caption=Documentennummer Zentral> <fielduse=edit> <prompt=Zentrale Documentennummner verwenden> <sort=8>
    ''' </summary>
    <DisplayName("Documentennummer Zentral"), Description("Feld: DocNbrCentral. l <caption=Documentennummer Zentral> <fielduse=edit> <prompt=Zentrale Documentennummner verwenden> <sort=8>"),
    Display(Name:="Documentennummer Zentral", Description:="l", ShortName:="Documentennummer Zentral", Prompt:="Zentrale Documentennummner verwenden", Order:=8, AutoGenerateField:=True, AutoGenerateFilter:=True),
    EntityMemberMetadata(FieldName:="DocNbrCentral", Usage:=Usage.Edit),
    System.ComponentModel.DataAnnotations.Editable(True), Browsable(True)>
    Public Property DocNbrCentral As Boolean
        Get
            ' The manual and central flags are separate columns and this class stores each one
            ' independently; any rule between them belongs to the code that reads them.
            Return GetRowValue(Of Boolean)("DocNbrCentral", False)
        End Get
        Set(value As Boolean)
            SetRowValue(Of Boolean)("DocNbrCentral", value)
        End Set
    End Property
    ''' <summary> 
    ''' Field: DocNbrKey. <sort=9>
    ''' </summary>
    <DisplayName("DocNbrKey"), Description("Feld: DocNbrKey. <sort=9>"),
    Display(AutoGenerateField:=False, AutoGenerateFilter:=False),
    EntityMemberMetadata(FieldName:="DocNbrKey", Usage:=Usage.Edit, NoSearch:=True, NoFilter:=True, IsForeignKey:=True, PkTableName:="tblDocInvNumbering", PkFieldName:="Key"),
    System.ComponentModel.DataAnnotations.Editable(False), Browsable(False)>
    Public Property DocNbrKey As Guid?
        Get
            ' Key of the numbering record for documents. It points into the same table as
            ' InvNbrKey and AccNbrKey, so the three keys can reference one shared record or
            ' different ones.
            Return GetRowValue(Of Guid?)("DocNbrKey")
        End Get
        Set(value As Guid?)
            ' Relation name "Doc" matches the cache name read by the Doc property.
            SetRowValue(Of Guid?)("DocNbrKey", value, "Doc")
        End Set
    End Property
    ''' <summary>
    ''' Field: DocNbrKey. <sort=9>
    ''' </summary>
    <DisplayName("DocNbrKey"), Description("Feld: DocNbrKey. <sort=9>"),
   Display(Order:=9, AutoGenerateField:=True, AutoGenerateFilter:=True),
   EntityMemberMetadata(FieldName:="DocNbrKey", Usage:=Usage.Edit, NoSearch:=True, IsForeignKey:=True, PkTableName:="tblDocInvNumbering", PkFieldName:="Key"),
   System.ComponentModel.DataAnnotations.Editable(True), Browsable(True)>
    Public ReadOnly Property Doc As DocInvNumbering
        Get
            ' Resolves DocNbrKey through the manager's numbering list on first read and caches the
            ' record under "Doc"; without a manager it returns Nothing and caches nothing.
            If GetRelObject(Of DocInvNumbering)("Doc") Is Nothing Then
                If Manager Is Nothing Then Return Nothing
                SetRelObject("Doc", Manager.DocInvNumberings.FindItem("Key", DocNbrKey))
            End If
            Return GetRelObject(Of DocInvNumbering)("Doc")
        End Get
    End Property

    ''' <summary>
    ''' Field: DocNbrStart. <caption=Erste Dok-Nummer> <fielduse=edit> <prompt=Erste zu verwendende Dok.-Nummer> <sort=10>
    ''' </summary>
    <DisplayName("Erste Dok-Nummer"), Description("Feld: DocNbrStart. <caption=Erste Dok-Nummer> <fielduse=edit> <prompt=Erste zu verwendende Dok.-Nummer> <sort=10>"),
    Display(Name:="Erste Dok-Nummer", ShortName:="Erste Dok-Nummer", Prompt:="Erste zu verwendende Dok.-Nummer", Order:=10, AutoGenerateField:=True, AutoGenerateFilter:=True),
    EntityMemberMetadata(FieldName:="DocNbrStart", Usage:=Usage.Edit),
    System.ComponentModel.DataAnnotations.Editable(True), Browsable(True)>
    Public Property DocNbrStart As Integer?
        Get
            ' Start, end and current document numbers are plain nullable integers: an empty column
            ' stays Nothing, and this class stores each value without comparing it to the others.
            Return GetRowValue(Of Integer?)("DocNbrStart")
        End Get
        Set(value As Integer?)
            SetRowValue(Of Integer?)("DocNbrStart", value)
        End Set
    End Property

    ''' <summary>
    ''' Field: DocNbrEnd. <caption=Letzte Dok-Nummer> <fielduse=edit> <prompt=Letzte zu verwendende Dok.-Nummer> <sort=11>
    ''' </summary> 
    <DisplayName("Letzte Dok-Nummer"), Description("Feld: DocNbrEnd. <caption=Letzte Dok-Nummer> <fielduse=edit> <prompt=Letzte zu verwendende Dok.-Nummer> <sort=11>"),
    Display(Name:="Letzte Dok-Nummer", ShortName:="Letzte Dok-Nummer", Prompt:="Letzte zu verwendende Dok.-Nummer", Order:=11, AutoGenerateField:=True, AutoGenerateFilter:=True),
    EntityMemberMetadata(FieldName:="DocNbrEnd", Usage:=Usage.Edit),
    System.ComponentModel.DataAnnotations.Editable(True), Browsable(True)>
    Public Property DocNbrEnd As Integer?
        Get
            Return GetRowValue(Of Integer?)("DocNbrEnd")
        End Get
        Set(value As Integer?)
            SetRowValue(Of Integer?)("DocNbrEnd", value)
        End Set
    End Property
    ''' <summary>
    ''' Field: DocNbrActual. <caption=Aktuelle Dok.-Nummer> <fielduse=View> <prompt=Zuletzt verwendet Dokumentennummer> <sort=12>
    ''' </summary>
    <DisplayName("Aktuelle Dok.-Nummer"), Description("Feld: DocNbrActual. <caption=Aktuelle Dok.-Nummer> <fielduse=View> <prompt=Zuletzt verwendet Dokumentennummer> <sort=12>"),
    Display(Name:="Aktuelle Dok.-Nummer", ShortName:="Aktuelle Dok.-Nummer", Prompt:="Zuletzt verwendet Dokumentennummer", Order:=12, AutoGenerateField:=True, AutoGenerateFilter:=True),
    EntityMemberMetadata(FieldName:="DocNbrActual", Usage:=Usage.View),
    System.ComponentModel.DataAnnotations.Editable(False), Browsable(True)>
    Public Property DocNbrActual As Integer?
        Get
            ' Declared view-only and not editable for generated screens, yet the setter below is
            ' public, so code can still write the current number; the attributes restrict only
            ' what generated UI offers.
            Return GetRowValue(Of Integer?)("DocNbrActual")
        End Get
        Set(value As Integer?)
            SetRowValue(Of Integer?)("DocNbrActual", value)
        End Set
    End Property

    ''' <summary>
    ''' Field: UseInvNbr. <caption=Rechnungsnummer J/N> <fielduse=edit> <prompt=Automat. Rechnungsnummer> <sort=13>
    ''' </summary>
    <DisplayName("Rechnungsnummer J/N"), Description("Feld: UseInvNbr. <caption=Rechnungsnummer J/N> <fielduse=edit> <prompt=Automat. Rechnungsnummer> <sort=13>"),
    Display(Name:="Rechnungsnummer J/N", ShortName:="Rechnungsnummer J/N", Prompt:="Automat. Rechnungsnummer", Order:=13, AutoGenerateField:=True, AutoGenerateFilter:=True),
    EntityMemberMetadata(FieldName:="UseInvNbr", Usage:=Usage.Edit),
    System.ComponentModel.DataAnnotations.Editable(True), Browsable(True)>
    Public Property UseInvNbr As Boolean
        Get
            ' The invoice number block follows the document block: use flag defaults to False,
            ' manual flag to True, central flag to False.
            Return GetRowValue(Of Boolean)("UseInvNbr", False)
        End Get
        Set(value As Boolean)
            SetRowValue(Of Boolean)("UseInvNbr", value)
        End Set
    End Property
    ''' <summary>
    ''' Field: InvNbrManual. l <caption=Rechnungsnummer Manuell> <fielduse=edit> <prompt=Rechnungsnummner manuell verwenden> <sort=14>
    ''' </summary>
    <DisplayName("Rechnungsnummer Manuell"), Description("Feld: InvNbrManual. l <caption=Rechnungsnummer Manuell> <fielduse=edit> <prompt=Rechnungsnummner manuell verwenden> <sort=14>"),
    Display(Name:="Rechnungsnummer Manuell", Description:="l", ShortName:="Rechnungsnummer Manuell", Prompt:="Rechnungsnummner manuell verwenden", Order:=14, AutoGenerateField:=True, AutoGenerateFilter:=True),
    EntityMemberMetadata(FieldName:="InvNbrManual", Usage:=Usage.Edit),
    System.ComponentModel.DataAnnotations.Editable(True), Browsable(True)>
    Public Property InvNbrManual As Boolean
        Get
            Return GetRowValue(Of Boolean)("InvNbrManual", True)
        End Get
        Set(value As Boolean)
            SetRowValue(Of Boolean)("InvNbrManual", value)
        End Set
    End Property

    ''' <summary>
    ''' Field: InvNbrCentral. l <caption=Rechnungsnummer Zentral> <fielduse=edit> <prompt=Zentrale Rechnungsnummner verwenden> <sort=15>
    ''' </summary>
    <DisplayName("Rechnungsnummer Zentral"), Description("Feld: InvNbrCentral. l <caption=Rechnungsnummer Zentral> <fielduse=edit> <prompt=Zentrale Rechnungsnummner verwenden> <sort=15>"),
    Display(Name:="Rechnungsnummer Zentral", Description:="l", ShortName:="Rechnungsnummer Zentral", Prompt:="Zentrale Rechnungsnummner verwenden", Order:=15, AutoGenerateField:=True, AutoGenerateFilter:=True),
    EntityMemberMetadata(FieldName:="InvNbrCentral", Usage:=Usage.Edit),
    System.ComponentModel.DataAnnotations.Editable(True), Browsable(True)>
    Public Property InvNbrCentral As Boolean
        Get
            Return GetRowValue(Of Boolean)("InvNbrCentral", False)
        End Get
        Set(value As Boolean)
            SetRowValue(Of Boolean)("InvNbrCentral", value)
        End Set
    End Property

    ''' <summary>
    ''' Field: InvNbrKey. <sort=16>
    ''' </summary>
    <DisplayName("InvNbrKey"), Description("Feld: InvNbrKey. <sort=16>"),
   Display(AutoGenerateField:=False, AutoGenerateFilter:=False),
   EntityMemberMetadata(FieldName:="InvNbrKey", Usage:=Usage.Edit, NoSearch:=True, NoFilter:=True, IsForeignKey:=True, PkTableName:="tblDocInvNumbering", PkFieldName:="Key"),
   System.ComponentModel.DataAnnotations.Editable(False), Browsable(False)>
    Public Property InvNbrKey As Guid?
        Get
            ' Second key into the same numbering table as DocNbrKey; the Inv property resolves it.
            Return GetRowValue(Of Guid?)("InvNbrKey")
        End Get
        Set(value As Guid?)
            ' Relation name "Inv" must stay equal to the cache name used by the Inv getter.
            SetRowValue(Of Guid?)("InvNbrKey", value, "Inv")
        End Set
    End Property

    ''' <summary>
    ''' Field: InvNbrKey. <sort=16>
    ''' </summary>
    <DisplayName("InvNbrKey"), Description("Feld: InvNbrKey. <sort=16>"),
   Display(Order:=16, AutoGenerateField:=True, AutoGenerateFilter:=True),
   EntityMemberMetadata(FieldName:="InvNbrKey", Usage:=Usage.Edit, NoSearch:=True, IsForeignKey:=True, PkTableName:="tblDocInvNumbering", PkFieldName:="Key"),
   System.ComponentModel.DataAnnotations.Editable(True), Browsable(True)>
    Public ReadOnly Property Inv As DocInvNumbering
        Get
            ' Same lookup as Doc, keyed by InvNbrKey; nothing is cached while Manager is Nothing.
            If GetRelObject(Of DocInvNumbering)("Inv") Is Nothing Then
                If Manager Is Nothing Then Return Nothing
                SetRelObject("Inv", Manager.DocInvNumberings.FindItem("Key", InvNbrKey))
            End If
            Return GetRelObject(Of DocInvNumbering)("Inv")
        End Get
    End Property

    ''' <summary>
    ''' Field: InvNbrStart. <caption=RNG-Start> <fielduse=edit> <prompt=Start der Rechnungsnummer> <sort=17>
    ''' </summary>
    <DisplayName("RNG-Start"), Description("Feld: InvNbrStart. <caption=RNG-Start> <fielduse=edit> <prompt=Start der Rechnungsnummer> <sort=17>"),
    Display(Name:="RNG-Start", ShortName:="RNG-Start", Prompt:="Start der Rechnungsnummer", Order:=17, AutoGenerateField:=True, AutoGenerateFilter:=True),
    EntityMemberMetadata(FieldName:="InvNbrStart", Usage:=Usage.Edit),
    System.ComponentModel.DataAnnotations.Editable(True), Browsable(True)>
    Public Property InvNbrStart As Integer?
        Get
            Return GetRowValue(Of Integer?)("InvNbrStart")
        End Get
        Set(value As Integer?)
            SetRowValue(Of Integer?)("InvNbrStart", value)
        End Set
    End Property

    ''' <summary>
    ''' Field: InvNbrEnd. <caption=RNG-End> <fielduse=edit> <prompt=Letzte der Rechnungsnummer> <sort=18>
    ''' </summary>
    <DisplayName("RNG-End"), Description("Feld: InvNbrEnd. <caption=RNG-End> <fielduse=edit> <prompt=Letzte der Rechnungsnummer> <sort=18>"),
    Display(Name:="RNG-End", ShortName:="RNG-End", Prompt:="Letzte der Rechnungsnummer", Order:=18, AutoGenerateField:=True, AutoGenerateFilter:=True),
    EntityMemberMetadata(FieldName:="InvNbrEnd", Usage:=Usage.Edit),
    System.ComponentModel.DataAnnotations.Editable(True), Browsable(True)>
    Public Property InvNbrEnd As Integer?
        Get
            Return GetRowValue(Of Integer?)("InvNbrEnd")
        End Get
        Set(value As Integer?)
            SetRowValue(Of Integer?)("InvNbrEnd", value)
        End Set
    End Property
    ''' <summary>
    ''' Field: InvNbrActual. <caption=Aktuelle Rechnungsnummer> <fielduse=View> <prompt=Zuletzt verwendet Rechnungsnummer> <sort=19>
    ''' </summary>
    <DisplayName("Aktuelle Rechnungsnummer"), Description("Feld: InvNbrActual. <caption=Aktuelle Rechnungsnummer> <fielduse=View> <prompt=Zuletzt verwendet Rechnungsnummer> <sort=19>"),
    Display(Name:="Aktuelle Rechnungsnummer", ShortName:="Aktuelle Rechnungsnummer", Prompt:="Zuletzt verwendet Rechnungsnummer", Order:=19, AutoGenerateField:=True, AutoGenerateFilter:=True),
    EntityMemberMetadata(FieldName:="InvNbrActual", Usage:=Usage.View),
    System.ComponentModel.DataAnnotations.Editable(False), Browsable(True)>
    Public Property InvNbrActual As Integer?
        Get
            ' Like DocNbrActual, view-only for generated UI but writable through the public
            ' setter.
            Return GetRowValue(Of Integer?)("InvNbrActual")
        End Get
        Set(value As Integer?)
            SetRowValue(Of Integer?)("InvNbrActual", value)
        End Set
    End Property
    ''' <summary>
    ''' Field: UseAccNbr. <caption=Belegnnummer J/N> <fielduse=edit> <prompt=Belegnnummner verwenden Ja/Nein> <sort=20>
    ''' </summary>
    <DisplayName("Belegnnummer J/N"), Description("Feld: UseAccNbr. <caption=Belegnnummer J/N> <fielduse=edit> <prompt=Belegnnummner verwenden Ja/Nein> <sort=20>"),
    Display(Name:="Belegnnummer J/N", ShortName:="Belegnnummer J/N", Prompt:="Belegnnummner verwenden Ja/Nein", Order:=20, AutoGenerateField:=True, AutoGenerateFilter:=True),
    EntityMemberMetadata(FieldName:="UseAccNbr", Usage:=Usage.Edit),
    System.ComponentModel.DataAnnotations.Editable(True), Browsable(True)>
    Public Property UseAccNbr As Boolean
        Get
            ' The accounting block has only this use flag, a central flag and a key, with no
            ' manual flag or range fields. Its use flag defaults to True, so an empty column reads
            ' as True.
            Return GetRowValue(Of Boolean)("UseAccNbr", True)
        End Get
        Set(value As Boolean)
            SetRowValue(Of Boolean)("UseAccNbr", value)
        End Set
    End Property


    ''' <summary>
    ''' Field: AccNbrCentral. l <caption=Belegnnummer Zentral> <fielduse=edit> <prompt=Zentrale belegnnummner verwenden> <sort=21>
    ''' </summary>
    <DisplayName("Belegnnummer Zentral"), Description("Feld: AccNbrCentral. l <caption=Belegnnummer Zentral> <fielduse=edit> <prompt=Zentrale belegnnummner verwenden> <sort=21>"),
    Display(Name:="Belegnnummer Zentral", Description:="l", ShortName:="Belegnnummer Zentral", Prompt:="Zentrale belegnnummner verwenden", Order:=21, AutoGenerateField:=True, AutoGenerateFilter:=True),
    EntityMemberMetadata(FieldName:="AccNbrCentral", Usage:=Usage.Edit),
    System.ComponentModel.DataAnnotations.Editable(True), Browsable(True)>
    Public Property AccNbrCentral As Boolean
        Get
            Return GetRowValue(Of Boolean)("AccNbrCentral", False)
        End Get
        Set(value As Boolean)
            SetRowValue(Of Boolean)("AccNbrCentral", value)
        End Set
    End Property
    ''' <summary>
    ''' Field: AccNbrKey. <sort=22>
    ''' </summary>
    <DisplayName("AccNbrKey"), Description("Feld: AccNbrKey. <sort=22>"),
    Display(AutoGenerateField:=False, AutoGenerateFilter:=False),
    EntityMemberMetadata(FieldName:="AccNbrKey", Usage:=Usage.Edit, NoSearch:=True, NoFilter:=True, IsForeignKey:=True, PkTableName:="tblDocInvNumbering", PkFieldName:="Key"),
    System.ComponentModel.DataAnnotations.Editable(False), Browsable(False)>
    Public Property AccNbrKey As Guid?
        Get
            ' Third key into the numbering table, resolved by the Acc property under the cache
            ' name "Acc".
            Return GetRowValue(Of Guid?)("AccNbrKey")
        End Get
        Set(value As Guid?)
            SetRowValue(Of Guid?)("AccNbrKey", value, "Acc")
        End Set
    End Property

    ''' <summary>
    ''' Field: AccNbrKey. <sort=22>
    ''' </summary>
    <DisplayName("AccNbrKey"), Description("Feld: AccNbrKey. <sort=22>"),
    Display(Order:=22, AutoGenerateField:=True, AutoGenerateFilter:=True),
    EntityMemberMetadata(FieldName:="AccNbrKey", Usage:=Usage.Edit, NoSearch:=True, IsForeignKey:=True, PkTableName:="tblDocInvNumbering", PkFieldName:="Key"),
    System.ComponentModel.DataAnnotations.Editable(True), Browsable(True)>
    Public ReadOnly Property Acc As DocInvNumbering
        Get
            ' Same lookup as Doc and Inv, keyed by AccNbrKey; without a manager it returns Nothing
            ' and caches nothing.
            If GetRelObject(Of DocInvNumbering)("Acc") Is Nothing Then
                If Manager Is Nothing Then Return Nothing
                SetRelObject("Acc", Manager.DocInvNumberings.FindItem("Key", AccNbrKey))
            End If
            Return GetRelObject(Of DocInvNumbering)("Acc")
        End Get
    End Property
    ''' <summary>
    ''' Selection flag for the VAT conversion interface. It is held in a field rather than in the
    ''' row, so it is not written through SetRowValue.
    ''' </summary>
    Public Property IsSelectedForConvertion As Boolean Implements IVatConvertion.IsSelectedForConvertion
        Get
            Return _IsSelectedForConvertion
        End Get
        Set(Value As Boolean)
            ' Raises PropertyChanged only on a real change. Example: going from False to True
            ' notifies once, and assigning True again does nothing.
            If Not Object.Equals(_IsSelectedForConvertion, Value) Then
                _IsSelectedForConvertion = Value
                OnPropertyChanged("IsSelectedForConvertion")
            End If
        End Set
    End Property

    ''' <summary>
    ''' Exposes the additions VAT as Object for the interface: the getter returns the related
    ''' AdditionsVat object, while the setter stores only a key.
    ''' </summary>
    Public Property Tax3 As Object Implements IVatConvertion.Tax3
        Get
            Return AdditionsVat
        End Get
        Set(value As Object)
            ' TryCast turns anything that is not a Tax, including Nothing, into Nothing instead of
            ' throwing.
            Dim selectedTax As Tax = TryCast(value, Tax)
            ' A non-Tax value stores Guid.Empty, never a null key.
            AdditionsVatKey = If(selectedTax Is Nothing, Guid.Empty, selectedTax.Key)


        End Set
    End Property
    ''' <summary>
    ''' Same mapping as Tax3, applied to the deductions VAT.
    ''' </summary>
    Public Property Tax4 As Object Implements IVatConvertion.Tax4
        Get
            Return DeductionsVat
        End Get
        Set(value As Object)
            Dim selectedTax As Tax = TryCast(value, Tax)
            ' Example: assigning a Tax whose key is K stores K in DeductionsVatKey; assigning a
            ' string or Nothing stores Guid.Empty.
            DeductionsVatKey = If(selectedTax Is Nothing, Guid.Empty, selectedTax.Key)
        End Set
    End Property

    ''' <summary>
    ''' The Tax3 and Tax4 setters only change row values; this method is the interface's way to
    ''' write them, by calling the row's Save with False.
    ''' </summary>
    Public Sub SaveVat() Implements IVatConvertion.SaveVat
        Save(False)
    End Sub

    ''' <summary>
    ''' Child document collection, built on first read with this parameter set as its owner and
    ''' cached under "DocHdrs", so later reads reuse the same instance.
    ''' </summary>
    <DisplayName("Dokumente"), Browsable(False)>
    Public ReadOnly Property DocHdrs As DocHdrs
        Get
            If GetRelObject(Of DocHdrs)("DocHdrs") Is Nothing Then
                ' Unlike the key lookups above, there is no Manager null check here, so the
                ' collection is created even when Manager is Nothing.
                SetRelObject("DocHdrs", New DocHdrs(Manager, Me))
            End If
            Return GetRelObject(Of DocHdrs)("DocHdrs")
        End Get
    End Property

    ''' <summary>
    ''' History counterpart of DocHdrs, built once with this parameter set as owner and cached the
    ''' same way under "DocHdrHists".
    ''' </summary>
    <DisplayName("Dokumentenhistorie"), Browsable(False)>
    Public ReadOnly Property DocHdrHists As DocHdrHists
        Get
            If GetRelObject(Of DocHdrHists)("DocHdrHists") Is Nothing Then
                SetRelObject("DocHdrHists", New DocHdrHists(Manager, Me))
            End If
            Return GetRelObject(Of DocHdrHists)("DocHdrHists")
        End Get
    End Property

End Class
