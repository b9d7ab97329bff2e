' Partial DocParam class exposing invoice parameter columns as typed properties over the
' underlying data row, read through GetRowValue and written through SetRowValue. Most foreign keys
' come in pairs: a hidden, non-editable Guid key property holding the raw column value, and a
' visible read-only property that resolves the referenced row on first read. That row is found
' with FindItem("Key", ...) in a collection on the manager or application, then cached with
' SetRelObject. The key setter names its paired relation property when writing, tying each column
' to the relation built from it. A few plain flags, two view-only system columns and two
' convenience accessors complete the class.
Imports Ixtelix.Data
Imports Api.Common
Imports System.ComponentModel
Imports System.ComponentModel.DataAnnotations

Partial Public Class DocParam
  Inherits DataRowObject(Of InvoiceManager)
  Implements IVatConvertion

#Region "Props"
  ''' <summary>
  ''' Raw Guid of the default cost centre for deductions and additions. Editable(False),
  ''' Browsable(False) and AutoGenerateField False hide it from generated UIs. Its Display attribute
  ''' carries no Order, so layout ordering comes only from the paired DefAddDeducCostC property.
  ''' </summary>
  <DisplayName("Kostenstelle"),
   Description("Feld: DefAddDeducCostCKey. Key to accounts table for invocie deductions & addition costcentre <caption=Kostenstelle> <fielduse=edit> <prompt=Vorschlag Abzüge/Zuschläge Kostenstelle> <sort=109>"),
   Display(Name:="Kostenstelle", Description:="Key to accounts table for invocie deductions & addition costcentre", ShortName:="Kostenstelle", Prompt:="Vorschlag Abzüge/Zuschläge Kostenstelle", AutoGenerateField:=False, AutoGenerateFilter:=False),
   EntityMemberMetadata(FieldName:="DefAddDeducCostCKey", Usage:=Usage.Edit, NoSearch:=True, NoFilter:=True, IsForeignKey:=True, PkTableName:="tblAccounts", PkFieldName:="Key"),
   Editable(False), Browsable(False)>
  Public Property DefAddDeducCostCKey() As Nullable(Of Guid)
    Get
      ' The value is Nullable(Of Guid), so an empty column surfaces as Nothing rather than
      ' Guid.Empty. Callers and the lookup below must handle that case.
      Return Me.GetRowValue(Of Nullable(Of Guid))("DefAddDeducCostCKey")
    End Get
    Set(ByVal Value As Nullable(Of Guid))
      ' The third argument names the relation property whose cached object is built from this key,
      ' so the key column and DefAddDeducCostC are tied together in the base class.
      Me.SetRowValue(Of Nullable(Of Guid))("DefAddDeducCostCKey", Value, "DefAddDeducCostC")
    End Set
  End Property

  ''' <summary>
  ''' Visible, ordered counterpart of DefAddDeducCostCKey. It has the same field metadata but omits
  ''' NoFilter, so generated UIs may filter on it while the raw key stays hidden.
  ''' </summary>
  <DisplayName("Kostenstelle"),
   Description("Feld: DefAddDeducCostCKey. Key to accounts table for invocie deductions & addition costcentre <caption=Kostenstelle> <fielduse=edit> <prompt=Vorschlag Abzüge/Zuschläge Kostenstelle> <sort=109>"),
   Display(Name:="Kostenstelle", Description:="Key to accounts table for invocie deductions & addition costcentre", ShortName:="Kostenstelle", Prompt:="Vorschlag Abzüge/Zuschläge Kostenstelle", Order:=109, AutoGenerateField:=True, AutoGenerateFilter:=True),
   EntityMemberMetadata(FieldName:="DefAddDeducCostCKey", Usage:=Usage.Edit, NoSearch:=True, IsForeignKey:=True, PkTableName:="tblAccounts", PkFieldName:="Key"),
   Editable(True), Browsable(True)>
  Public ReadOnly Property DefAddDeducCostC() As DataRowObject
    Get
      ' Lazy resolution: a lookup only happens when nothing is cached under this relation name.
      ' Later reads return the cached object without touching the accounts collection.
      If GetRelObject(Of DataRowObject)("DefAddDeducCostC") Is Nothing Then
        ' The null-conditional chain returns Nothing when the manager, its Application or the
        ' FinancialManager is missing. Nothing is cached in that case, so a later read after the
        ' object is attached will try again.
        If Me.Manager?.Application?.FinancialManager Is Nothing Then Return Nothing
        ' Looks up the account whose Key column equals the current key value and caches it. When
        ' the key is Nothing or no account matches, the cached value stays Nothing, and the check
        ' above repeats the lookup on the next read.
        SetRelObject("DefAddDeducCostC", Me.Manager.Application.FinancialManager.Accounts.FindItem("Key", Me.DefAddDeducCostCKey))
      End If
      ' Reads back through the cache rather than returning the FindItem result directly, so both
      ' the first and later reads go through the same path.
      Return GetRelObject(Of DataRowObject)("DefAddDeducCostC")
    End Get
  End Property

  ''' <summary>
  ''' Raw Guid of the default profit centre for deductions and additions. It also points into
  ''' tblAccounts and is hidden the same way as the cost centre key.
  ''' </summary>
  <DisplayName("Kostenträger"),
   Description("Feld: DefAddDeducProfCKey. Key to accounts table for invocie deductions & addition Profitcenter <caption=Kostenträger> <fielduse=edit> <prompt=Vorschlag Abzüge/Zuschläge Kostenträger> <sort=110>"),
   Display(Name:="Kostenträger", Description:="Key to accounts table for invocie deductions & addition Profitcenter", ShortName:="Kostenträger", Prompt:="Vorschlag Abzüge/Zuschläge Kostenträger", AutoGenerateField:=False, AutoGenerateFilter:=False),
   EntityMemberMetadata(FieldName:="DefAddDeducProfCKey", Usage:=Usage.Edit, NoSearch:=True, NoFilter:=True, IsForeignKey:=True, PkTableName:="tblAccounts", PkFieldName:="Key"),
   Editable(False), Browsable(False)>
  Public Property DefAddDeducProfCKey() As Nullable(Of Guid)
    Get
      Return Me.GetRowValue(Of Nullable(Of Guid))("DefAddDeducProfCKey")
    End Get
    Set(ByVal Value As Nullable(Of Guid))
      ' Tied to DefAddDeducProfC through the third argument, mirroring the cost centre pair.
      Me.SetRowValue(Of Nullable(Of Guid))("DefAddDeducProfCKey", Value, "DefAddDeducProfC")
    End Set
  End Property

  <DisplayName("Kostenträger"),
   Description("Feld: DefAddDeducProfCKey. Key to accounts table for invocie deductions & addition Profitcenter <caption=Kostenträger> <fielduse=edit> <prompt=Vorschlag Abzüge/Zuschläge Kostenträger> <sort=110>"),
   Display(Name:="Kostenträger", Description:="Key to accounts table for invocie deductions & addition Profitcenter", ShortName:="Kostenträger", Prompt:="Vorschlag Abzüge/Zuschläge Kostenträger", Order:=110, AutoGenerateField:=True, AutoGenerateFilter:=True),
   EntityMemberMetadata(FieldName:="DefAddDeducProfCKey", Usage:=Usage.Edit, NoSearch:=True, IsForeignKey:=True, PkTableName:="tblAccounts", PkFieldName:="Key"),
   Editable(True), Browsable(True)>
  Public ReadOnly Property DefAddDeducProfC() As DataRowObject
    Get
      ' Same lazy pattern as DefAddDeducCostC. It resolves against the FinancialManager's Accounts
      ' collection, using the profit centre key instead.
      If GetRelObject(Of DataRowObject)("DefAddDeducProfC") Is Nothing Then
        ' Without a FinancialManager, the relation cannot be resolved and Nothing is returned
        ' uncached.
        If Me.Manager?.Application?.FinancialManager Is Nothing Then Return Nothing
        SetRelObject("DefAddDeducProfC", Me.Manager.Application.FinancialManager.Accounts.FindItem("Key", Me.DefAddDeducProfCKey))
      End If
      Return GetRelObject(Of DataRowObject)("DefAddDeducProfC")
    End Get
  End Property

  ''' <summary>
  ''' Raw Guid of the VAT code applied to additions. Its foreign key targets tblTaxes rather than
  ''' tblAccounts.
  ''' </summary>
  <DisplayName("MwSt Code Zuschlag"),
   Description("Feld: AdditionsVatKey. Key to taxes table for invocie addition VAT <caption=MwSt Code Zuschlag> <fielduse=edit> <prompt=MwSt Code für Zuschlag> <sort=111>"),
   Display(Name:="MwSt Code Zuschlag", Description:="Key to taxes table for invocie addition VAT", ShortName:="MwSt Code Zuschlag", Prompt:="MwSt Code für Zuschlag", AutoGenerateField:=False, AutoGenerateFilter:=False),
   EntityMemberMetadata(FieldName:="AdditionsVatKey", Usage:=Usage.Edit, NoSearch:=True, NoFilter:=True, IsForeignKey:=True, PkTableName:="tblTaxes", PkFieldName:="Key"),
   Editable(False), Browsable(False)>
  Public Property AdditionsVatKey() As Nullable(Of Guid)
    Get
      Return Me.GetRowValue(Of Nullable(Of Guid))("AdditionsVatKey")
    End Get
    Set(ByVal Value As Nullable(Of Guid))
      ' Links this key to the AdditionsVat relation.
      Me.SetRowValue(Of Nullable(Of Guid))("AdditionsVatKey", Value, "AdditionsVat")
    End Set
  End Property

  <DisplayName("MwSt Code Zuschlag"),
   Description("Feld: AdditionsVatKey. Key to taxes table for invocie addition VAT <caption=MwSt Code Zuschlag> <fielduse=edit> <prompt=MwSt Code für Zuschlag> <sort=111>"),
   Display(Name:="MwSt Code Zuschlag", Description:="Key to taxes table for invocie addition VAT", ShortName:="MwSt Code Zuschlag", Prompt:="MwSt Code für Zuschlag", Order:=111, AutoGenerateField:=True, AutoGenerateFilter:=True),
   EntityMemberMetadata(FieldName:="AdditionsVatKey", Usage:=Usage.Edit, NoSearch:=True, IsForeignKey:=True, PkTableName:="tblTaxes", PkFieldName:="Key"),
   Editable(True), Browsable(True)>
  Public ReadOnly Property AdditionsVat() As DataRowObject
    Get
      ' Resolves the additions VAT code lazily. Unlike the cost centre and profit centre
      ' relations, it searches the Taxes collection rather than Accounts.
      If GetRelObject(Of DataRowObject)("AdditionsVat") Is Nothing Then
        ' Same guard as the account relations: the tax lookup needs the FinancialManager reached
        ' through Manager.Application.
        If Me.Manager?.Application?.FinancialManager Is Nothing Then Return Nothing
        ' A key of Nothing or an unknown tax key leaves the relation empty. AdditionsVat then
        ' returns Nothing rather than raising an error.
        SetRelObject("AdditionsVat", Me.Manager.Application.FinancialManager.Taxes.FindItem("Key", Me.AdditionsVatKey))
      End If
      Return GetRelObject(Of DataRowObject)("AdditionsVat")
    End Get
  End Property

  ''' <summary>
  ''' Raw Guid of the VAT code applied to deductions, kept separate from the additions code. The two
  ''' may point to different tax rows.
  ''' </summary>
  <DisplayName("MwSt Code Abzüge"),
   Description("Feld: DeductionsVatKey. Key to taxes table for invocie deduction VAT <caption=MwSt Code Abzüge> <fielduse=edit> <prompt=MwSt Code für Abzüge> <sort=112>"),
   Display(Name:="MwSt Code Abzüge", Description:="Key to taxes table for invocie deduction VAT", ShortName:="MwSt Code Abzüge", Prompt:="MwSt Code für Abzüge", AutoGenerateField:=False, AutoGenerateFilter:=False),
   EntityMemberMetadata(FieldName:="DeductionsVatKey", Usage:=Usage.Edit, NoSearch:=True, NoFilter:=True, IsForeignKey:=True, PkTableName:="tblTaxes", PkFieldName:="Key"),
   Editable(False), Browsable(False)>
  Public Property DeductionsVatKey() As Nullable(Of Guid)
    Get
      Return Me.GetRowValue(Of Nullable(Of Guid))("DeductionsVatKey")
    End Get
    Set(ByVal Value As Nullable(Of Guid))
      ' Links this key to the DeductionsVat relation.
      Me.SetRowValue(Of Nullable(Of Guid))("DeductionsVatKey", Value, "DeductionsVat")
    End Set
  End Property

  <DisplayName("MwSt Code Abzüge"),
   Description("Feld: DeductionsVatKey. Key to taxes table for invocie deduction VAT <caption=MwSt Code Abzüge> <fielduse=edit> <prompt=MwSt Code für Abzüge> <sort=112>"),
   Display(Name:="MwSt Code Abzüge", Description:="Key to taxes table for invocie deduction VAT", ShortName:="MwSt Code Abzüge", Prompt:="MwSt Code für Abzüge", Order:=112, AutoGenerateField:=True, AutoGenerateFilter:=True),
   EntityMemberMetadata(FieldName:="DeductionsVatKey", Usage:=Usage.Edit, NoSearch:=True, IsForeignKey:=True, PkTableName:="tblTaxes", PkFieldName:="Key"),
   Editable(True), Browsable(True)>
  Public ReadOnly Property DeductionsVat() As DataRowObject
    Get
      ' Mirrors AdditionsVat, resolving against Taxes with the deductions key.
      If GetRelObject(Of DataRowObject)("DeductionsVat") Is Nothing Then
        If Me.Manager?.Application?.FinancialManager Is Nothing Then Return Nothing
        SetRelObject("DeductionsVat", Me.Manager.Application.FinancialManager.Taxes.FindItem("Key", Me.DeductionsVatKey))
      End If
      Return GetRelObject(Of DataRowObject)("DeductionsVat")
    End Get
  End Property

  ''' <summary>
  ''' Plain Boolean column with no relation. NoSearch and NoFilter keep it out of search and filter
  ''' generation.
  ''' </summary>
  <DisplayName("Logo anzeigen"),
   Description("Feld: ShowLogoOnInvoice. <caption=Logo anzeigen> <fielduse=edit> <prompt=Logo auf Rechnung anzeigen> <nosearch> <nofilter> <sort=113>"),
   Display(Name:="Logo anzeigen", ShortName:="Logo anzeigen", Prompt:="Logo auf Rechnung anzeigen", Order:=113, AutoGenerateField:=True, AutoGenerateFilter:=False),
   EntityMemberMetadata(FieldName:="ShowLogoOnInvoice", Usage:=Usage.Edit, NoSearch:=True, NoFilter:=True),
   Editable(True), Browsable(True)>
  Public Property ShowLogoOnInvoice() As Boolean
    Get
      ' Supplies True as the fallback, so the logo shows unless the row explicitly says otherwise.
      Return Me.GetRowValue(Of Boolean)("ShowLogoOnInvoice", True)
    End Get
    Set(ByVal Value As Boolean)
      Me.SetRowValue(Of Boolean)("ShowLogoOnInvoice", Value)
    End Set
  End Property

  <DisplayName("Summation pro Standort"),
   Description("Feld: RentObjectSumPerPlace. <caption=Summation pro Standort> <fielduse=edit> <prompt=Totalisierung pro Standort> <nosearch> <nofilter> <sort=114>"),
   Display(Name:="Summation pro Standort", ShortName:="Summation pro Standort", Prompt:="Totalisierung pro Standort", Order:=114, AutoGenerateField:=True, AutoGenerateFilter:=False),
   EntityMemberMetadata(FieldName:="RentObjectSumPerPlace", Usage:=Usage.Edit, NoSearch:=True, NoFilter:=True),
   Editable(True), Browsable(True)>
  Public Property RentObjectSumPerPlace() As Boolean
    Get
      ' Supplies False as the fallback here, so per-place totals are off unless set. This is the
      ' opposite default to ShowLogoOnInvoice.
      Return Me.GetRowValue(Of Boolean)("RentObjectSumPerPlace", False)
    End Get
    Set(ByVal Value As Boolean)
      Me.SetRowValue(Of Boolean)("RentObjectSumPerPlace", Value)
    End Set
  End Property

  ''' <summary>
  ''' Raw Guid of a text block used as a prefix text for rent detail lines. It references
  ''' tblTextBlocks, not the financial tables.
  ''' </summary>
  <DisplayName("DetailTextcode Prefix"),
   Description("Feld: RentDetailPreTextCodeKey. <caption=DetailTextcode Prefix> <fielduse=edit> <prompt=Prefixtext zu Objekt> <nosearch> <nofilter> <sort=115>"),
   Display(Name:="DetailTextcode Prefix", ShortName:="DetailTextcode Prefix", Prompt:="Prefixtext zu Objekt", AutoGenerateField:=False, AutoGenerateFilter:=False),
   EntityMemberMetadata(FieldName:="RentDetailPreTextCodeKey", Usage:=Usage.Edit, NoSearch:=True, NoFilter:=True, IsForeignKey:=True, PkTableName:="tblTextBlocks", PkFieldName:="Key"),
   Editable(False), Browsable(False)>
  Public Property RentDetailPreTextCodeKey() As Nullable(Of Guid)
    Get
      Return Me.GetRowValue(Of Nullable(Of Guid))("RentDetailPreTextCodeKey")
    End Get
    Set(ByVal Value As Nullable(Of Guid))
      ' Links this key to the RentDetailPreTextCode relation.
      Me.SetRowValue(Of Nullable(Of Guid))("RentDetailPreTextCodeKey", Value, "RentDetailPreTextCode")
    End Set
  End Property

  <DisplayName("DetailTextcode Prefix"),
   Description("Feld: RentDetailPreTextCodeKey. <caption=DetailTextcode Prefix> <fielduse=edit> <prompt=Prefixtext zu Objekt> <nosearch> <nofilter> <sort=115>"),
   Display(Name:="DetailTextcode Prefix", ShortName:="DetailTextcode Prefix", Prompt:="Prefixtext zu Objekt", Order:=115, AutoGenerateField:=True, AutoGenerateFilter:=False),
   EntityMemberMetadata(FieldName:="RentDetailPreTextCodeKey", Usage:=Usage.Edit, NoSearch:=True, NoFilter:=True, IsForeignKey:=True, PkTableName:="tblTextBlocks", PkFieldName:="Key"),
   Editable(True), Browsable(True)>
  Public ReadOnly Property RentDetailPreTextCode() As DataRowObject
    Get
      ' Text-block relations depend on BaseDataManager instead of FinancialManager. A missing
      ' BaseDataManager therefore blocks these lookups independently of the financial ones.
      If GetRelObject(Of DataRowObject)("RentDetailPreTextCode") Is Nothing Then
        If Me.Manager?.Application?.BaseDataManager Is Nothing Then Return Nothing
        ' Resolves the prefix text block by its Key column. A null or unknown key leaves the
        ' relation empty.
        SetRelObject("RentDetailPreTextCode", Me.Manager.Application.BaseDataManager.TextBlocks.FindItem("Key", Me.RentDetailPreTextCodeKey))
      End If
      Return GetRelObject(Of DataRowObject)("RentDetailPreTextCode")
    End Get
  End Property

  ''' <summary>
  ''' Unlike the other Guid keys here, this key has no foreign key metadata and no paired relation
  ''' property. It is exposed directly as editable and browsable.
  ''' </summary>
  <DisplayName("Mengeneinheit für Objekt"),
   Description("Feld: RentSalesUnitKey. <caption=Mengeneinheit für Objekt> <fielduse=edit> <prompt=Mengeneinheit für das Objekt> <nosearch> <nofilter> <sort=116>"),
   Display(Name:="Mengeneinheit für Objekt", ShortName:="Mengeneinheit für Objekt", Prompt:="Mengeneinheit für das Objekt", Order:=116, AutoGenerateField:=True, AutoGenerateFilter:=False),
   EntityMemberMetadata(FieldName:="RentSalesUnitKey", Usage:=Usage.Edit, NoSearch:=True, NoFilter:=True),
   Editable(True), Browsable(True)>
  Public Property RentSalesUnitKey() As Nullable(Of Guid)
    Get
      Return Me.GetRowValue(Of Nullable(Of Guid))("RentSalesUnitKey")
    End Get
    Set(ByVal Value As Nullable(Of Guid))
      ' The setter passes no relation name, because no cached related object depends on this
      ' column.
      Me.SetRowValue(Of Nullable(Of Guid))("RentSalesUnitKey", Value)
    End Set
  End Property

  ''' <summary>
  ''' Raw Guid of the text block used for the invoice title on rent invoices. It is hidden behind
  ''' the RentInvHdrTextCode relation.
  ''' </summary>
  <DisplayName("Textcode Rechnungskopf"),
   Description("Feld: RentInvHdrTextCodeKey. <caption=Textcode Rechnungskopf> <fielduse=edit> <prompt=Textcode für Titel der Rechnung> <nosearch> <nofilter> <sort=117>"),
   Display(Name:="Textcode Rechnungskopf", ShortName:="Textcode Rechnungskopf", Prompt:="Textcode für Titel der Rechnung", AutoGenerateField:=False, AutoGenerateFilter:=False),
   EntityMemberMetadata(FieldName:="RentInvHdrTextCodeKey", Usage:=Usage.Edit, NoSearch:=True, NoFilter:=True, IsForeignKey:=True, PkTableName:="tblTextBlocks", PkFieldName:="Key"),
   Editable(False), Browsable(False)>
  Public Property RentInvHdrTextCodeKey() As Nullable(Of Guid)
    Get
      Return Me.GetRowValue(Of Nullable(Of Guid))("RentInvHdrTextCodeKey")
    End Get
    Set(ByVal Value As Nullable(Of Guid))
      ' Links this key to the RentInvHdrTextCode relation.
      Me.SetRowValue(Of Nullable(Of Guid))("RentInvHdrTextCodeKey", Value, "RentInvHdrTextCode")
    End Set
  End Property

  <DisplayName("Textcode Rechnungskopf"),
   Description("Feld: RentInvHdrTextCodeKey. <caption=Textcode Rechnungskopf> <fielduse=edit> <prompt=Textcode für Titel der Rechnung> <nosearch> <nofilter> <sort=117>"),
   Display(Name:="Textcode Rechnungskopf", ShortName:="Textcode Rechnungskopf", Prompt:="Textcode für Titel der Rechnung", Order:=117, AutoGenerateField:=True, AutoGenerateFilter:=False),
   EntityMemberMetadata(FieldName:="RentInvHdrTextCodeKey", Usage:=Usage.Edit, NoSearch:=True, NoFilter:=True, IsForeignKey:=True, PkTableName:="tblTextBlocks", PkFieldName:="Key"),
   Editable(True), Browsable(True)>
  Public ReadOnly Property RentInvHdrTextCode() As DataRowObject
    Get
      ' Same BaseDataManager and TextBlocks lazy lookup as RentDetailPreTextCode, keyed by the
      ' header text code.
      If GetRelObject(Of DataRowObject)("RentInvHdrTextCode") Is Nothing Then
        If Me.Manager?.Application?.BaseDataManager Is Nothing Then Return Nothing
        SetRelObject("RentInvHdrTextCode", Me.Manager.Application.BaseDataManager.TextBlocks.FindItem("Key", Me.RentInvHdrTextCodeKey))
      End If
      Return GetRelObject(Of DataRowObject)("RentInvHdrTextCode")
    End Get
  End Property

  ''' <summary>
  ''' Raw Guid of the document source row in tblDocSource.
  ''' </summary>
  <DisplayName("Dokuementensource"),
   Description("Feld: DocSourceKey. Key to tblDocSouce table <caption=Dokuementensource> <fielduse=edit> <prompt=Herkunftstyp des Dokuemnts> <sort=118>"),
   Display(Name:="Dokuementensource", Description:="Key to tblDocSouce table", ShortName:="Dokuementensource", Prompt:="Herkunftstyp des Dokuemnts", AutoGenerateField:=False, AutoGenerateFilter:=False),
   EntityMemberMetadata(FieldName:="DocSourceKey", Usage:=Usage.Edit, NoSearch:=True, NoFilter:=True, IsForeignKey:=True, PkTableName:="tblDocSource", PkFieldName:="Key"),
   Editable(False), Browsable(False)>
  Public Property DocSourceKey() As Nullable(Of Guid)
    Get
      Return Me.GetRowValue(Of Nullable(Of Guid))("DocSourceKey")
    End Get
    Set(ByVal Value As Nullable(Of Guid))
      ' Links this key to the DocSource relation.
      Me.SetRowValue(Of Nullable(Of Guid))("DocSourceKey", Value, "DocSource")
    End Set
  End Property

  ''' <summary>
  ''' source of the document
  ''' </summary>
  <DisplayName("Dokuementensource"),
   Description("Feld: DocSourceKey. Key to tblDocSouce table <caption=Dokuementensource> <fielduse=edit> <prompt=Herkunftstyp des Dokuemnts> <sort=118>"),
   Display(Name:="Dokuementensource", Description:="Key to tblDocSouce table", ShortName:="Dokuementensource", Prompt:="Herkunftstyp des Dokuemnts", Order:=118, AutoGenerateField:=True, AutoGenerateFilter:=True),
   EntityMemberMetadata(FieldName:="DocSourceKey", Usage:=Usage.Edit, NoSearch:=True, IsForeignKey:=True, PkTableName:="tblDocSource", PkFieldName:="Key"),
   Editable(True), Browsable(True)>
  Public ReadOnly Property DocSource() As DocSource
    Get
      ' Unlike the other relations, this one is typed as DocSource rather than DataRowObject. It
      ' is looked up in the DocSources collection on the InvoiceManager itself.
      If GetRelObject(Of DocSource)("DocSource") Is Nothing Then
        ' Only the manager is required here, since DocSources is reached directly from Manager
        ' without going through Application.
        If Me.Manager Is Nothing Then Return Nothing
        ' Caches the DocSource whose Key matches DocSourceKey. A null or unmatched key leaves it
        ' empty, so the lookup repeats on later reads.
        SetRelObject("DocSource", Me.Manager.DocSources.FindItem("Key", Me.DocSourceKey))
      End If
      Return GetRelObject(Of DocSource)("DocSource")
    End Get
  End Property

#Region "get system changes / System properties"
  ''' <summary>
  ''' View-only system column: Usage.View, Editable(False) and no setter. This class never writes
  ''' it; it is only read from the row.
  ''' </summary>
  <DisplayName("Aenderungsdatum"),
  Description("Feld: DateEdited. <caption=Aenderungsdatum> <fielduse=view> <prompt=Aenderungsdatum> <sort=120>"),
  Display(Name:="Aenderungsdatum", ShortName:="Aenderungsdatum", Prompt:="Aenderungsdatum", Order:=120, AutoGenerateField:=True, AutoGenerateFilter:=True),
  EntityMemberMetadata(FieldName:="DateEdited", Usage:=Usage.View),
  Editable(False), Browsable(True)>
  Public ReadOnly Property DateEdited() As Nullable(Of DateTime)
    Get
      ' Returns Nothing when the row has no edit timestamp.
      Return Me.GetRowValue(Of Nullable(Of DateTime))("DateEdited")
    End Get
  End Property

  ''' <summary>
  ''' View-only name of the last editor, capped at 25 characters by its metadata. It has no setter.
  ''' </summary>
  <DisplayName("Erfasser"),
   Description("Feld: UserEdited. <caption=Erfasser> <fielduse=view> <prompt=Erfasser> <sort=121>"),
   Display(Name:="Erfasser", ShortName:="Erfasser", Prompt:="Erfasser", Order:=121, AutoGenerateField:=True, AutoGenerateFilter:=True),
   EntityMemberMetadata(FieldName:="UserEdited", Usage:=Usage.View, MaxLength:=25),
   Editable(False), Browsable(True)>
  Public ReadOnly Property UserEdited() As String
    Get
      ' Falls back to "sys" when the row holds no user, so callers receive a non-empty name in
      ' that case.
      Return Me.GetRowValue(Of String)("UserEdited", "sys")
    End Get
  End Property
#End Region

#End Region

#Region "Convertion members"
  ''' <summary>
  ''' Compatibility alias for Manager. Obsolete with False as the second argument, so existing
  ''' callers compile with a warning rather than an error.
  ''' </summary>
  <Obsolete("Bitte verwenden Sie ab sofort das Property ""Manager""!" & vbNewLine &
                      "Please use the ""Manager"" property from now on!", False)>
  <Browsable(False), [ReadOnly](True)>
  Public ReadOnly Property InvoiceManager() As InvoiceManager
    Get
      ' Returns the same instance as Manager, typed as InvoiceManager through the generic base
      ' class.
      Return Me.Manager
    End Get
  End Property

  ''' <summary>
  ''' Browsable self-reference. A binding or property grid can reach the whole DocParam object
  ''' through a property path, which a plain field accessor cannot do.
  ''' </summary>
  <Browsable(True), [ReadOnly](True)>
  Public ReadOnly Property Myself() As DocParam
    Get
      ' Always the current instance; nothing is copied or computed.
      Return Me
    End Get
  End Property
#End Region

End Class
