' Holds the payment and VAT fields of an invoice header history row, and each value is read from
' and written to a named column of the underlying row through GetRowValue and SetRowValue.
' Foreign-key columns come in pairs: a hidden key property holds the raw value, and a visible
' read-only property resolves it to the related row. That related row is looked up on first read
' and kept with SetRelObject under the name that the key's setter also passes to SetRowValue. The
' Display Order values place these fields at positions 29 to 47 in generated forms. Three parallel
' VAT slots each carry a code, a percentage, an amount and a base amount.
Imports System.ComponentModel
Imports System.ComponentModel.DataAnnotations
Imports Ixtelix.Data


Partial Public Class DocHdrHist
  Inherits DataRowObject(Of InvoiceManager)
  Implements IDocHdr


  ''' <summary>
  ''' Feld: PaymentTermKey. payment term key <caption=Zahlungsbedingung> <fielduse=edit> <prompt=Zahlungsbedingung> <sort=29>
  ''' </summary>
  <DisplayName("Zahlungsbedingung")>
  <Description("Feld: PaymentTermKey. payment term key <caption=Zahlungsbedingung> <fielduse=edit> <prompt=Zahlungsbedingung> <sort=29>")>
  <Display(Name:="Zahlungsbedingung",
           Description:="payment term key",
           ShortName:="Zahlungsbedingung",
           Prompt:="Zahlungsbedingung",
           AutoGenerateField:=False,
           AutoGenerateFilter:=False)>
  <EntityMemberMetadata(FieldName:="PaymentTermKey", Usage:=Usage.Edit, NoSearch:=True, NoFilter:=True, IsForeignKey:=True, PkTableName:="tblPaymentTerms", PkFieldName:="Key")>
  <Editable(False), Browsable(False)>
  Public Property PaymentTermKey() As Nullable(Of Guid)
    Get
      ' The column is read as a nullable Guid with no fallback argument, so a missing payment term
      ' comes back as a Guid with no value rather than as an empty Guid.
      Return GetRowValue(Of Nullable(Of Guid))("PaymentTermKey")
    End Get
    Set(ByVal value As Nullable(Of Guid))
      ' The third argument "PaymentTerm" is the same relation name that the PaymentTerm getter
      ' uses with GetRelObject and SetRelObject, which ties this column to that cached related
      ' row.
      SetRowValue(Of Nullable(Of Guid))("PaymentTermKey", value, "PaymentTerm")
    End Set
  End Property

  ''' <summary>
  ''' Feld: PaymentTermKey. payment term key <caption=Zahlungsbedingung> <fielduse=edit> <prompt=Zahlungsbedingung> <sort=29>
  ''' </summary>
  <DisplayName("Zahlungsbedingung")>
  <Description("Feld: PaymentTermKey. payment term key <caption=Zahlungsbedingung> <fielduse=edit> <prompt=Zahlungsbedingung> <sort=29>")>
  <Display(Name:="Zahlungsbedingung",
           Description:="payment term key",
           ShortName:="Zahlungsbedingung",
           Prompt:="Zahlungsbedingung",
           AutoGenerateField:=True,
           AutoGenerateFilter:=True, Order:=29)>
  <EntityMemberMetadata(FieldName:="PaymentTermKey", Usage:=Usage.Edit, NoSearch:=True, IsForeignKey:=True, PkTableName:="tblPaymentTerms", PkFieldName:="Key")>
  <Editable(True), Browsable(True)>
  Public ReadOnly Property PaymentTerm() As DataRowObject
    Get
      ' A lookup happens only when nothing is cached under "PaymentTerm". Once a row has been
      ' found, later reads return it without searching the collection again.
      If GetRelObject(Of DataRowObject)("PaymentTerm") Is Nothing Then
        ' These three guards return Nothing without storing anything, so a record read before it
        ' is attached to a manager and application gets another chance to resolve once those links
        ' exist.
        If Me.Manager Is Nothing Then Return Nothing
        If Me.Manager.Application Is Nothing Then Return Nothing
        If Me.Manager.Application.FinancialManager Is Nothing Then Return Nothing
        ' Searches the financial manager's PaymentTerms collection for the row whose "Key" column
        ' equals PaymentTermKey, and stores the result under "PaymentTerm". If FindItem yields
        ' Nothing, the check above stays true and the search runs again on the next read.
        SetRelObject("PaymentTerm", Me.Manager.Application.FinancialManager.PaymentTerms.FindItem("Key", PaymentTermKey))
      End If
      ' The value is read back from the relation store rather than returned straight from
      ' FindItem, so the caller gets whatever GetRelObject holds under this name.
      Return GetRelObject(Of DataRowObject)("PaymentTerm")
    End Get

  End Property


  ''' <summary>
  ''' Feld: ValueDate. invdate plus payment terms (Fällig am) <caption=Fällig am> <fielduse=edit> <prompt=Zahlung ist fällig am> <sort=30>
  ''' </summary>
  <DisplayName("Fällig am")>
  <Description("Feld: ValueDate. invdate plus payment terms (Fällig am) <caption=Fällig am> <fielduse=edit> <prompt=Zahlung ist fällig am> <sort=30>")>
  <Display(Name:="Fällig am",
           Description:="invdate plus payment terms (Fällig am)",
           ShortName:="Fällig am",
           Prompt:="Zahlung ist fällig am",
           AutoGenerateField:=True,
           AutoGenerateFilter:=True, Order:=30)>
  <EntityMemberMetadata(FieldName:="ValueDate", Usage:=Usage.Edit)>
  <Editable(True), Browsable(True)>
  Public Property ValueDate() As Nullable(Of DateTime)
    Get
      ' This is a nullable date with no fallback, so an unset due date reads as a DateTime with no
      ' value. Nothing in this file derives it from the invoice date or the payment term; it is
      ' stored exactly as it was set.
      Return GetRowValue(Of Nullable(Of DateTime))("ValueDate")
    End Get
    Set(ByVal value As Nullable(Of DateTime))
      ' The setter passes no relation name, because this column has no related object to tie to.
      SetRowValue(Of Nullable(Of DateTime))("ValueDate", value)
    End Set
  End Property


  ''' <summary>
  ''' Feld: IntBankKey. internal bank key <caption=Interne Bank> <fielduse=edit> <prompt=Interne Bank> <sort=31>
  ''' </summary>
  <DisplayName("Interne Bank")>
  <Description("Feld: IntBankKey. internal bank key <caption=Interne Bank> <fielduse=edit> <prompt=Interne Bank> <sort=31>")>
  <Display(Name:="Interne Bank",
           Description:="internal bank key",
           ShortName:="Interne Bank",
           Prompt:="Interne Bank",
           AutoGenerateField:=False,
           AutoGenerateFilter:=False)>
  <EntityMemberMetadata(FieldName:="IntBankKey", Usage:=Usage.Edit, NoSearch:=True, NoFilter:=True, IsForeignKey:=True, PkTableName:="tblIntBanks", PkFieldName:="Key")>
  <Editable(False), Browsable(False)>
  Public Property IntBankKey() As Nullable(Of Guid)
    Get
      ' The internal bank reference is read as a nullable Guid with no fallback, in the same way
      ' as PaymentTermKey.
      Return GetRowValue(Of Nullable(Of Guid))("IntBankKey")
    End Get
    Set(ByVal value As Nullable(Of Guid))
      ' Passes "IntBank", the name under which the IntBank getter caches the resolved bank row, so
      ' the column and that cached entry share one name.
      SetRowValue(Of Nullable(Of Guid))("IntBankKey", value, "IntBank")
    End Set
  End Property

  ''' <summary>
  ''' Feld: IntBankKey. internal bank key <caption=Interne Bank> <fielduse=edit> <prompt=Interne Bank> <sort=31>
  ''' </summary>
  <DisplayName("Interne Bank")>
  <Description("Feld: IntBankKey. internal bank key <caption=Interne Bank> <fielduse=edit> <prompt=Interne Bank> <sort=31>")>
  <Display(Name:="Interne Bank",
           Description:="internal bank key",
           ShortName:="Interne Bank",
           Prompt:="Interne Bank",
           AutoGenerateField:=True,
           AutoGenerateFilter:=True, Order:=31)>
  <EntityMemberMetadata(FieldName:="IntBankKey", Usage:=Usage.Edit, NoSearch:=True, IsForeignKey:=True, PkTableName:="tblIntBanks", PkFieldName:="Key")>
  <Editable(True), Browsable(True)>
  Public ReadOnly Property IntBank() As DataRowObject
    Get
      ' Uses the same lazy pattern as PaymentTerm. A cached bank row is returned at once, and
      ' otherwise the row is searched for once the manager chain is available.
      If GetRelObject(Of DataRowObject)("IntBank") Is Nothing Then
        ' When any link in Manager, Application or FinancialManager is Nothing, the getter returns
        ' Nothing and leaves the cache empty.
        If Me.Manager Is Nothing Then Return Nothing
        If Me.Manager.Application Is Nothing Then Return Nothing
        If Me.Manager.Application.FinancialManager Is Nothing Then Return Nothing
        ' Looks up the bank in FinancialManager.IntBanks by its "Key" column, using the current
        ' IntBankKey. A key that matches no row leaves the cache empty, so the search repeats on
        ' each read.
        SetRelObject("IntBank", Me.Manager.Application.FinancialManager.IntBanks.FindItem("Key", IntBankKey))
      End If
      ' Returns the row from the relation store under "IntBank".
      Return GetRelObject(Of DataRowObject)("IntBank")
    End Get

  End Property


  ''' <summary>
  ''' Feld: DeliveryType. deliverytypes (Versandart) like Post, Fax, DHL, etc. <caption=Versandart> <fielduse=edit> <prompt=Versandart> <sort=32>
  ''' </summary>
  <DisplayName("Versandart")>
  <Description("Feld: DeliveryType. deliverytypes (Versandart) like Post, Fax, DHL, etc. <caption=Versandart> <fielduse=edit> <prompt=Versandart> <sort=32>")>
  <Display(Name:="Versandart",
           Description:="deliverytypes (Versandart) like Post, Fax, DHL, etc.",
           ShortName:="Versandart",
           Prompt:="Versandart",
           AutoGenerateField:=True,
           AutoGenerateFilter:=True, Order:=32)>
  <EntityMemberMetadata(FieldName:="DeliveryType", Usage:=Usage.Edit, MaxLength:=35)>
  <Editable(True), Browsable(True)>
  Public Property DeliveryType() As String
    Get
      ' This is a free-text value with no fallback, so an unset column may read as Nothing rather
      ' than as a string.
      Return GetRowValue(Of String)("DeliveryType")
    End Get
    Set(ByVal value As String)
      ' MaxLength 35 appears only in the metadata attribute. This setter writes the value
      ' unchanged and does not shorten or check it.
      SetRowValue(Of String)("DeliveryType", value)
    End Set
  End Property


  ''' <summary>
  ''' Feld: DocSourceKey. If generated from where or manual (example: balance, cleaning, etc.) <caption=Generierungsursprung> <fielduse=edit> <prompt=Ursprung der Generierung (Manuell, Reinigung, etc.> <sort=33>
  ''' </summary>
  <DisplayName("Generierungsursprung")>
  <Description("Feld: DocSourceKey. If generated from where or manual (example: balance, cleaning, etc.) <caption=Generierungsursprung> <fielduse=edit> <prompt=Ursprung der Generierung (Manuell, Reinigung, etc.> <sort=33>")>
  <Display(Name:="Generierungsursprung",
           Description:="If generated from where or manual (example: balance, cleaning, etc.)",
           ShortName:="Generierungsursprung",
           Prompt:="Ursprung der Generierung (Manuell, Reinigung, etc.",
           AutoGenerateField:=False,
           AutoGenerateFilter:=False)>
  <EntityMemberMetadata(FieldName:="DocSourceKey", Usage:=Usage.Edit, NoSearch:=True, NoFilter:=True, IsForeignKey:=True, PkTableName:="tblDocSource", PkFieldName:="Key")>
  <Editable(False), Browsable(False)>
  Public Property DocSourceKey() As Nullable(Of Guid)
    Get
      ' The generation-source reference is read as a nullable Guid with no fallback.
      Return GetRowValue(Of Nullable(Of Guid))("DocSourceKey")
    End Get
    Set(ByVal value As Nullable(Of Guid))
      ' Passes "DocSource", the relation name that the DocSource getter uses for its cached row.
      SetRowValue(Of Nullable(Of Guid))("DocSourceKey", value, "DocSource")
    End Set
  End Property

  ''' <summary>
  ''' Feld: DocSourceKey. If generated from where or manual (example: balance, cleaning, etc.) <caption=Generierungsursprung> <fielduse=edit> <prompt=Ursprung der Generierung (Manuell, Reinigung, etc.> <sort=33>
  ''' </summary>
  <DisplayName("Generierungsursprung")>
  <Description("Feld: DocSourceKey. If generated from where or manual (example: balance, cleaning, etc.) <caption=Generierungsursprung> <fielduse=edit> <prompt=Ursprung der Generierung (Manuell, Reinigung, etc.> <sort=33>")>
  <Display(Name:="Generierungsursprung",
           Description:="If generated from where or manual (example: balance, cleaning, etc.)",
           ShortName:="Generierungsursprung",
           Prompt:="Ursprung der Generierung (Manuell, Reinigung, etc.",
           AutoGenerateField:=True,
           AutoGenerateFilter:=True, Order:=33)>
  <EntityMemberMetadata(FieldName:="DocSourceKey", Usage:=Usage.Edit, NoSearch:=True, IsForeignKey:=True, PkTableName:="tblDocSource", PkFieldName:="Key")>
  <Editable(True), Browsable(True)>
  Public ReadOnly Property DocSource() As DocSource
    Get
      ' Unlike the other lookups, this relation is typed as DocSource and is resolved from the
      ' InvoiceManager itself, not through Application.FinancialManager.
      If GetRelObject(Of DocSource)("DocSource") Is Nothing Then
        ' Only the manager is guarded here. When the record has no manager, Nothing is returned
        ' and nothing is cached.
        If Me.Manager Is Nothing Then Return Nothing
        ' Searches Manager.DocSources by its "Key" column for DocSourceKey. A Nothing result is
        ' stored, which leaves the check above true for the next read.
        SetRelObject("DocSource", Manager.DocSources.FindItem("Key", DocSourceKey))
      End If
      ' Reads the cached DocSource back from the relation store under the same name.
      Return GetRelObject(Of DocSource)("DocSource")
    End Get

  End Property


  ''' <summary>
  ''' Feld: UID. Companynumber <caption=UID-Nummer> <fielduse=edit> <prompt=Nummer des Unternehmens> <sort=34>
  ''' </summary>
  <DisplayName("UID-Nummer")>
  <Description("Feld: UID. Companynumber <caption=UID-Nummer> <fielduse=edit> <prompt=Nummer des Unternehmens> <sort=34>")>
  <Display(Name:="UID-Nummer",
           Description:="Companynumber",
           ShortName:="UID-Nummer",
           Prompt:="Nummer des Unternehmens",
           AutoGenerateField:=True,
           AutoGenerateFilter:=True, Order:=34)>
  <EntityMemberMetadata(FieldName:="UID", Usage:=Usage.Edit, MaxLength:=25)>
  <Editable(True), Browsable(True)>
  Public Property UID() As String
    Get
      ' This is a plain string column with no fallback and no related lookup, so an unset UID may
      ' read as Nothing.
      Return GetRowValue(Of String)("UID")
    End Get
    Set(ByVal value As String)
      ' MaxLength 25 exists only in the metadata. The value is stored as given.
      SetRowValue(Of String)("UID", value)
    End Set
  End Property


  ''' <summary>
  ''' Feld: VatInclusive. Beträge inklusiv MwSt <caption=Inklusive MwSt> <fielduse=edit> <prompt=Inklusive MwSt> <sort=35>
  ''' </summary>
  <DisplayName("Inklusive MwSt")>
  <Description("Feld: VatInclusive. Beträge inklusiv MwSt <caption=Inklusive MwSt> <fielduse=edit> <prompt=Inklusive MwSt> <sort=35>")>
  <Display(Name:="Inklusive MwSt",
           Description:="Beträge inklusiv MwSt",
           ShortName:="Inklusive MwSt",
           Prompt:="Inklusive MwSt",
           AutoGenerateField:=True,
           AutoGenerateFilter:=True, Order:=35)>
  <EntityMemberMetadata(FieldName:="VatInclusive", Usage:=Usage.Edit)>
  <Editable(True), Browsable(True)>
  Public Property VatInclusive() As Boolean
    Get
      ' The fallback False means the flag reads as False when the column holds no value, so
      ' callers never get a null here.
      Return GetRowValue(Of Boolean)("VatInclusive", False)
    End Get
    Set(ByVal value As Boolean)
      ' This flag is stored on its own. Nothing in this file recalculates the VAT amounts or base
      ' amounts when it changes.
      SetRowValue(Of Boolean)("VatInclusive", value)
    End Set
  End Property


  ''' <summary>
  ''' Feld: VatCode1. VAT Rate 1 <caption=Mwst Code 1> <fielduse=edit> <prompt=Code zu Mwst 1> <sort=36>
  ''' </summary>
  <DisplayName("Mwst Code 1")>
  <Description("Feld: VatCode1. VAT Rate 1 <caption=Mwst Code 1> <fielduse=edit> <prompt=Code zu Mwst 1> <sort=36>")>
  <Display(Name:="Mwst Code 1",
           Description:="VAT Rate 1",
           ShortName:="Mwst Code 1",
           Prompt:="Code zu Mwst 1",
           AutoGenerateField:=False,
           AutoGenerateFilter:=False)>
  <EntityMemberMetadata(FieldName:="VatCode1", Usage:=Usage.Edit, MaxLength:=10, NoSearch:=True, NoFilter:=True, IsForeignKey:=True, PkTableName:="tblTaxes", PkFieldName:="TaxCode")>
  <Editable(False), Browsable(False)>
  Public Property VatCode1() As String
    Get
      ' The tax reference is a string code of at most 10 characters in the metadata, not a Guid.
      ' It is matched against the "TaxCode" column of the tax table rather than against "Key".
      Return GetRowValue(Of String)("VatCode1")
    End Get
    Set(ByVal value As String)
      ' Passes "VatCode1Obj", which ties this code to the cached tax row that VatCode1Obj
      ' resolves.
      SetRowValue(Of String)("VatCode1", value, "VatCode1Obj")
    End Set
  End Property

  ''' <summary>
  ''' Feld: VatCode1. VAT Rate 1 <caption=Mwst Code 1> <fielduse=edit> <prompt=Code zu Mwst 1> <sort=36>
  ''' </summary>
  <DisplayName("Mwst Code 1")>
  <Description("Feld: VatCode1. VAT Rate 1 <caption=Mwst Code 1> <fielduse=edit> <prompt=Code zu Mwst 1> <sort=36>")>
  <Display(Name:="Mwst Code 1",
           Description:="VAT Rate 1",
           ShortName:="Mwst Code 1",
           Prompt:="Code zu Mwst 1",
           AutoGenerateField:=True,
           AutoGenerateFilter:=True, Order:=36)>
  <EntityMemberMetadata(FieldName:="VatCode1", Usage:=Usage.Edit, MaxLength:=10, NoSearch:=True, IsForeignKey:=True, PkTableName:="tblTaxes", PkFieldName:="TaxCode")>
  <Editable(True), Browsable(True)>
  Public ReadOnly Property VatCode1Obj() As DataRowObject
    Get
      ' Same lazy lookup as PaymentTerm: an empty or unknown code is searched again on
      ' every read.
      If GetRelObject(Of DataRowObject)("VatCode1Obj") Is Nothing Then
        ' Returns Nothing without caching when the record is not yet attached to a manager,
        ' application and financial manager.
        If Me.Manager Is Nothing Then Return Nothing
        If Me.Manager.Application Is Nothing Then Return Nothing
        If Me.Manager.Application.FinancialManager Is Nothing Then Return Nothing
        ' Looks up the tax row in FinancialManager.Taxes by matching its "TaxCode" column against
        ' VatCode1, and stores the result under "VatCode1Obj".
        SetRelObject("VatCode1Obj", Me.Manager.Application.FinancialManager.Taxes.FindItem("TaxCode", VatCode1))
      End If
      ' Returns whatever the relation store now holds for VatCode1Obj.
      Return GetRelObject(Of DataRowObject)("VatCode1Obj")
    End Get

  End Property


  ''' <summary>
  ''' Feld: VatPct1. VAT Value 1 <caption=MwSt.-Satz 1> <fielduse=edit> <prompt=Mehrwertsteuersatz 1> <sort=37>
  ''' </summary>
  <DisplayName("MwSt.-Satz 1")>
  <Description("Feld: VatPct1. VAT Value 1 <caption=MwSt.-Satz 1> <fielduse=edit> <prompt=Mehrwertsteuersatz 1> <sort=37>")>
  <Display(Name:="MwSt.-Satz 1",
           Description:="VAT Value 1",
           ShortName:="MwSt.-Satz 1",
           Prompt:="Mehrwertsteuersatz 1",
           AutoGenerateField:=True,
           AutoGenerateFilter:=True, Order:=37)>
  <EntityMemberMetadata(FieldName:="VatPct1", Usage:=Usage.Edit)>
  <Editable(True), Browsable(True)>
  Public Property VatPct1() As Single
    Get
      ' The rate is a Single with fallback 0, while the VAT amounts are Decimal. A calculation
      ' that mixes them needs an explicit conversion, and a Single cannot represent every decimal
      ' fraction exactly.
      Return GetRowValue(Of Single)("VatPct1", 0)
    End Get
    Set(ByVal value As Single)
      ' The rate is stored as given. VatAmount1 is not recalculated from it, so setting VatPct1 to
      ' 20 leaves VatAmount1 and VatAmount1Base at their previous values.
      SetRowValue(Of Single)("VatPct1", value)
    End Set
  End Property


  ''' <summary>
  ''' Feld: VatAmount1. VAT Amount 1 <caption=MwSt. 1> <fielduse=edit> <prompt=MwSt. Betrag 1> <sort=38>
  ''' </summary>
  <DisplayName("MwSt. 1")>
  <Description("Feld: VatAmount1. VAT Amount 1 <caption=MwSt. 1> <fielduse=edit> <prompt=MwSt. Betrag 1> <sort=38>")>
  <Display(Name:="MwSt. 1",
           Description:="VAT Amount 1",
           ShortName:="MwSt. 1",
           Prompt:="MwSt. Betrag 1",
           AutoGenerateField:=True,
           AutoGenerateFilter:=True, Order:=38)>
  <EntityMemberMetadata(FieldName:="VatAmount1", Usage:=Usage.Edit, MaxLength:=19)>
  <Editable(True), Browsable(True)>
  Public Property VatAmount1() As Decimal
    Get
      ' The fallback 0 means an empty column reads as 0D. A zero amount and a missing amount
      ' therefore look the same to callers.
      Return GetRowValue(Of Decimal)("VatAmount1", 0)
    End Get
    Set(ByVal value As Decimal)
      ' Each VAT amount is stored as set, and this file does not check it against VatPct1 or
      ' VatAmount1Base.
      SetRowValue(Of Decimal)("VatAmount1", value)
    End Set
  End Property


  ''' <summary>
  ''' Feld: VatAmount1Base. VAT BaseAmount 1 <caption=MwSt Summe 1> <fielduse=edit> <prompt=Betrag für MwSt 1> <sort=39>
  ''' </summary>
  <DisplayName("MwSt Summe 1")>
  <Description("Feld: VatAmount1Base. VAT BaseAmount 1 <caption=MwSt Summe 1> <fielduse=edit> <prompt=Betrag für MwSt 1> <sort=39>")>
  <Display(Name:="MwSt Summe 1",
           Description:="VAT BaseAmount 1",
           ShortName:="MwSt Summe 1",
           Prompt:="Betrag für MwSt 1",
           AutoGenerateField:=True,
           AutoGenerateFilter:=True, Order:=39)>
  <EntityMemberMetadata(FieldName:="VatAmount1Base", Usage:=Usage.Edit, MaxLength:=19)>
  <Editable(True), Browsable(True)>
  Public Property VatAmount1Base() As Decimal
    Get
      ' The base amount for VAT slot 1 reads as 0D when the column is empty. A slot with a base of
      ' 0 is indistinguishable from an unused slot.
      Return GetRowValue(Of Decimal)("VatAmount1Base", 0)
    End Get
    Set(ByVal value As Decimal)
      ' Stored independently of VatAmount1 and VatPct1.
      SetRowValue(Of Decimal)("VatAmount1Base", value)
    End Set
  End Property


  ''' <summary>
  ''' Feld: VatCode2. VAT Rate 2 <caption=Mwst Code 2> <fielduse=edit> <prompt=Code zu Mwst 2> <sort=40>
  ''' </summary>
  <DisplayName("Mwst Code 2")>
  <Description("Feld: VatCode2. VAT Rate 2 <caption=Mwst Code 2> <fielduse=edit> <prompt=Code zu Mwst 2> <sort=40>")>
  <Display(Name:="Mwst Code 2",
           Description:="VAT Rate 2",
           ShortName:="Mwst Code 2",
           Prompt:="Code zu Mwst 2",
           AutoGenerateField:=False,
           AutoGenerateFilter:=False)>
  <EntityMemberMetadata(FieldName:="VatCode2", Usage:=Usage.Edit, MaxLength:=10, NoSearch:=True, NoFilter:=True, IsForeignKey:=True, PkTableName:="tblTaxes", PkFieldName:="TaxCode")>
  <Editable(False), Browsable(False)>
  Public Property VatCode2() As String
    Get
      ' This is the tax code for the second VAT slot and is matched against "TaxCode", as for slot
      ' 1.
      Return GetRowValue(Of String)("VatCode2")
    End Get
    Set(ByVal value As String)
      ' Passes "VatCode2Obj", which pairs this code with the second slot's cached tax row.
      SetRowValue(Of String)("VatCode2", value, "VatCode2Obj")
    End Set
  End Property

  ''' <summary>
  ''' Feld: VatCode2. VAT Rate 2 <caption=Mwst Code 2> <fielduse=edit> <prompt=Code zu Mwst 2> <sort=40>
  ''' </summary>
  <DisplayName("Mwst Code 2")>
  <Description("Feld: VatCode2. VAT Rate 2 <caption=Mwst Code 2> <fielduse=edit> <prompt=Code zu Mwst 2> <sort=40>")>
  <Display(Name:="Mwst Code 2",
           Description:="VAT Rate 2",
           ShortName:="Mwst Code 2",
           Prompt:="Code zu Mwst 2",
           AutoGenerateField:=True,
           AutoGenerateFilter:=True, Order:=40)>
  <EntityMemberMetadata(FieldName:="VatCode2", Usage:=Usage.Edit, MaxLength:=10, NoSearch:=True, IsForeignKey:=True, PkTableName:="tblTaxes", PkFieldName:="TaxCode")>
  <Editable(True), Browsable(True)>
  Public ReadOnly Property VatCode2Obj() As DataRowObject
    Get
      ' Uses the same lazy lookup as VatCode1Obj, but under its own relation name, so each slot
      ' caches its tax row separately.
      If GetRelObject(Of DataRowObject)("VatCode2Obj") Is Nothing Then
        ' If any link in the manager chain is missing, the getter returns Nothing with nothing
        ' stored.
        If Me.Manager Is Nothing Then Return Nothing
        If Me.Manager.Application Is Nothing Then Return Nothing
        If Me.Manager.Application.FinancialManager Is Nothing Then Return Nothing
        ' Searches FinancialManager.Taxes by "TaxCode" using VatCode2. If both slots carry the
        ' same code, each slot still caches its own lookup result.
        SetRelObject("VatCode2Obj", Me.Manager.Application.FinancialManager.Taxes.FindItem("TaxCode", VatCode2))
      End If
      ' Returns the cached entry for VatCode2Obj.
      Return GetRelObject(Of DataRowObject)("VatCode2Obj")
    End Get

  End Property


  ''' <summary>
  ''' Feld: VatPct2. VAT Value 2 <caption=MwSt.-Satz 2> <fielduse=edit> <prompt=Mehrwertsteuersatz 2> <sort=41>
  ''' </summary>
  <DisplayName("MwSt.-Satz 2")>
  <Description("Feld: VatPct2. VAT Value 2 <caption=MwSt.-Satz 2> <fielduse=edit> <prompt=Mehrwertsteuersatz 2> <sort=41>")>
  <Display(Name:="MwSt.-Satz 2",
           Description:="VAT Value 2",
           ShortName:="MwSt.-Satz 2",
           Prompt:="Mehrwertsteuersatz 2",
           AutoGenerateField:=True,
           AutoGenerateFilter:=True, Order:=41)>
  <EntityMemberMetadata(FieldName:="VatPct2", Usage:=Usage.Edit)>
  <Editable(True), Browsable(True)>
  Public Property VatPct2() As Single
    Get
      ' This is the second slot's rate as a Single, with fallback 0 for an empty column.
      Return GetRowValue(Of Single)("VatPct2", 0)
    End Get
    Set(ByVal value As Single)
      ' The rate is stored as given and is not linked to VatAmount2.
      SetRowValue(Of Single)("VatPct2", value)
    End Set
  End Property


  ''' <summary>
  ''' Feld: VatAmount2. VAT Amount 1 <caption=MwSt. 2> <fielduse=edit> <prompt=MwSt. Betrag 2> <sort=42>
  ''' </summary>
  <DisplayName("MwSt. 2")>
  <Description("Feld: VatAmount2. VAT Amount 1 <caption=MwSt. 2> <fielduse=edit> <prompt=MwSt. Betrag 2> <sort=42>")>
  <Display(Name:="MwSt. 2",
           Description:="VAT Amount 1",
           ShortName:="MwSt. 2",
           Prompt:="MwSt. Betrag 2",
           AutoGenerateField:=True,
           AutoGenerateFilter:=True, Order:=42)>
  <EntityMemberMetadata(FieldName:="VatAmount2", Usage:=Usage.Edit, MaxLength:=19)>
  <Editable(True), Browsable(True)>
  Public Property VatAmount2() As Decimal
    Get
      ' Reads as 0D when the column is empty.
      Return GetRowValue(Of Decimal)("VatAmount2", 0)
    End Get
    Set(ByVal value As Decimal)
      ' Stored without checking it against VatPct2 or VatAmount2Base.
      SetRowValue(Of Decimal)("VatAmount2", value)
    End Set
  End Property


  ''' <summary>
  ''' Feld: VatAmount2Base. VAT BaseAmount 2 <caption=MwSt Summe 2> <fielduse=edit> <prompt=Betrag für MwSt 2> <sort=43>
  ''' </summary>
  <DisplayName("MwSt Summe 2")>
  <Description("Feld: VatAmount2Base. VAT BaseAmount 2 <caption=MwSt Summe 2> <fielduse=edit> <prompt=Betrag für MwSt 2> <sort=43>")>
  <Display(Name:="MwSt Summe 2",
           Description:="VAT BaseAmount 2",
           ShortName:="MwSt Summe 2",
           Prompt:="Betrag für MwSt 2",
           AutoGenerateField:=True,
           AutoGenerateFilter:=True, Order:=43)>
  <EntityMemberMetadata(FieldName:="VatAmount2Base", Usage:=Usage.Edit, MaxLength:=19)>
  <Editable(True), Browsable(True)>
  Public Property VatAmount2Base() As Decimal
    Get
      ' The second slot's base amount defaults to 0D when the column has no value.
      Return GetRowValue(Of Decimal)("VatAmount2Base", 0)
    End Get
    Set(ByVal value As Decimal)
      ' Written independently of the other slot-2 fields.
      SetRowValue(Of Decimal)("VatAmount2Base", value)
    End Set
  End Property


  ''' <summary>
  ''' Feld: VatCode3. VAT Rate 3 <caption=Mwst Code 3> <fielduse=edit> <prompt=Code zu Mwst 3> <sort=44>
  ''' </summary>
  <DisplayName("Mwst Code 3")>
  <Description("Feld: VatCode3. VAT Rate 3 <caption=Mwst Code 3> <fielduse=edit> <prompt=Code zu Mwst 3> <sort=44>")>
  <Display(Name:="Mwst Code 3",
           Description:="VAT Rate 3",
           ShortName:="Mwst Code 3",
           Prompt:="Code zu Mwst 3",
           AutoGenerateField:=False,
           AutoGenerateFilter:=False)>
  <EntityMemberMetadata(FieldName:="VatCode3", Usage:=Usage.Edit, MaxLength:=10, NoSearch:=True, NoFilter:=True, IsForeignKey:=True, PkTableName:="tblTaxes", PkFieldName:="TaxCode")>
  <Editable(False), Browsable(False)>
  Public Property VatCode3() As String
    Get
      ' This is the third slot's tax code, matched against the "TaxCode" column in the same way as
      ' the first two slots.
      Return GetRowValue(Of String)("VatCode3")
    End Get
    Set(ByVal value As String)
      ' Passes "VatCode3Obj", tying this code to the third slot's cached tax row.
      SetRowValue(Of String)("VatCode3", value, "VatCode3Obj")
    End Set
  End Property

  ''' <summary>
  ''' Feld: VatCode3. VAT Rate 3 <caption=Mwst Code 3> <fielduse=edit> <prompt=Code zu Mwst 3> <sort=44>
  ''' </summary>
  <DisplayName("Mwst Code 3")>
  <Description("Feld: VatCode3. VAT Rate 3 <caption=Mwst Code 3> <fielduse=edit> <prompt=Code zu Mwst 3> <sort=44>")>
  <Display(Name:="Mwst Code 3",
           Description:="VAT Rate 3",
           ShortName:="Mwst Code 3",
           Prompt:="Code zu Mwst 3",
           AutoGenerateField:=True,
           AutoGenerateFilter:=True, Order:=44)>
  <EntityMemberMetadata(FieldName:="VatCode3", Usage:=Usage.Edit, MaxLength:=10, NoSearch:=True, IsForeignKey:=True, PkTableName:="tblTaxes", PkFieldName:="TaxCode")>
  <Editable(True), Browsable(True)>
  Public ReadOnly Property VatCode3Obj() As DataRowObject
    Get
      ' Uses the same lazy lookup as the other two slots, kept under the name "VatCode3Obj".
      If GetRelObject(Of DataRowObject)("VatCode3Obj") Is Nothing Then
        ' When the manager, the application or the financial manager is missing, the getter
        ' returns Nothing and the lookup is deferred.
        If Me.Manager Is Nothing Then Return Nothing
        If Me.Manager.Application Is Nothing Then Return Nothing
        If Me.Manager.Application.FinancialManager Is Nothing Then Return Nothing
        ' Looks up VatCode3 in FinancialManager.Taxes by its "TaxCode" column, and stores whatever
        ' is found under "VatCode3Obj".
        SetRelObject("VatCode3Obj", Me.Manager.Application.FinancialManager.Taxes.FindItem("TaxCode", VatCode3))
      End If
      ' Returns the third slot's tax row from the relation store.
      Return GetRelObject(Of DataRowObject)("VatCode3Obj")
    End Get

  End Property


  ''' <summary>
  ''' Feld: VatPct3. VAT Value 3 <caption=MwSt.-Satz 3> <fielduse=edit> <prompt=Mehrwertsteuersatz 3> <sort=45>
  ''' </summary>
  <DisplayName("MwSt.-Satz 3")>
  <Description("Feld: VatPct3. VAT Value 3 <caption=MwSt.-Satz 3> <fielduse=edit> <prompt=Mehrwertsteuersatz 3> <sort=45>")>
  <Display(Name:="MwSt.-Satz 3",
           Description:="VAT Value 3",
           ShortName:="MwSt.-Satz 3",
           Prompt:="Mehrwertsteuersatz 3",
           AutoGenerateField:=True,
           AutoGenerateFilter:=True, Order:=45)>
  <EntityMemberMetadata(FieldName:="VatPct3", Usage:=Usage.Edit)>
  <Editable(True), Browsable(True)>
  Public Property VatPct3() As Single
    Get
      ' This is the third slot's rate as a Single, reading 0 when the column is empty.
      Return GetRowValue(Of Single)("VatPct3", 0)
    End Get
    Set(ByVal value As Single)
      ' Stored as given, with no recalculation of VatAmount3.
      SetRowValue(Of Single)("VatPct3", value)
    End Set
  End Property


  ''' <summary>
  ''' Feld: VatAmount3. VAT Amount 3 <caption=MwSt. 3> <fielduse=edit> <prompt=MwSt. Betrag 3> <sort=46>
  ''' </summary>
  <DisplayName("MwSt. 3")>
  <Description("Feld: VatAmount3. VAT Amount 3 <caption=MwSt. 3> <fielduse=edit> <prompt=MwSt. Betrag 3> <sort=46>")>
  <Display(Name:="MwSt. 3",
           Description:="VAT Amount 3",
           ShortName:="MwSt. 3",
           Prompt:="MwSt. Betrag 3",
           AutoGenerateField:=True,
           AutoGenerateFilter:=True, Order:=46)>
  <EntityMemberMetadata(FieldName:="VatAmount3", Usage:=Usage.Edit, MaxLength:=19)>
  <Editable(True), Browsable(True)>
  Public Property VatAmount3() As Decimal
    Get
      ' Reads as 0D when the column is empty, like the amounts of the other two slots.
      Return GetRowValue(Of Decimal)("VatAmount3", 0)
    End Get
    Set(ByVal value As Decimal)
      ' Stored as set. This file does not total the three VAT amounts anywhere.
      SetRowValue(Of Decimal)("VatAmount3", value)
    End Set
  End Property


  ''' <summary>
  ''' Feld: VatAmount3Base. VAT BaseAmount 3 <caption=MwSt Summe 3> <fielduse=edit> <prompt=Betrag für MwSt 3> <sort=47>
  ''' </summary>
  <DisplayName("MwSt Summe 3")>
  <Description("Feld: VatAmount3Base. VAT BaseAmount 3 <caption=MwSt Summe 3> <fielduse=edit> <prompt=Betrag für MwSt 3> <sort=47>")>
  <Display(Name:="MwSt Summe 3",
           Description:="VAT BaseAmount 3",
           ShortName:="MwSt Summe 3",
           Prompt:="Betrag für MwSt 3",
           AutoGenerateField:=True,
           AutoGenerateFilter:=True, Order:=47)>
  <EntityMemberMetadata(FieldName:="VatAmount3Base", Usage:=Usage.Edit, MaxLength:=19)>
  <Editable(True), Browsable(True)>
  Public Property VatAmount3Base() As Decimal
    Get
      ' The third slot's base amount falls back to 0D when the column is empty.
      Return GetRowValue(Of Decimal)("VatAmount3Base", 0)
    End Get
    Set(ByVal value As Decimal)
      ' Written independently of the other fields. Keeping the three base amounts consistent with
      ' the invoice totals is not done in this file.
      SetRowValue(Of Decimal)("VatAmount3Base", value)
    End Set
  End Property


End Class
