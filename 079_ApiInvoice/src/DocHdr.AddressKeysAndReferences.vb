' Exposes the invoice header's address, employee, payment, bank, document-source and tax-code
' columns as typed properties over an underlying data row. Every read and write goes through the
' base class's GetRowValue and SetRowValue by column name. Most foreign-key columns come in pairs:
' a hidden Guid? key property that writes the column and passes a relation name, and a read-only
' browsable property that resolves the key lazily through the application's managers. That
' property caches the found row with SetRelObject under the same name. Text, date and flag columns
' have no relation and are read and written directly, while the attributes supply captions,
' prompts, ordering, length limits and foreign-key targets for generated forms and grids.
Imports System.ComponentModel.DataAnnotations
Imports Ixtelix.Data
Imports System.ComponentModel

Partial Public Class DocHdr
  Inherits DataRowObject(Of InvoiceManager)
  Implements IDocHdr

#Region "Feld Definitionen"


  ''' <summary>
  ''' The key is kept out of generated UI: Editable and Browsable are false, AutoGenerateField is
  ''' false and no Order is given. The paired DeliveryAddress property below carries Order 19 and is
  ''' the column that shows. Captions, prompts and the sort tag are duplicated between the two
  ''' attribute sets, so a change to one must be copied to the other.
  ''' </summary>
  <DisplayName("Lieferadresse")> _
  <Description("Feld: DeliveryAddressKey. Key to Ddelivery adress <caption=Lieferadresse> <fielduse=hidden> <prompt=Lieferadresse> <sort=19>")> _
  <Display(Name:="Lieferadresse", Description:="Key to Ddelivery adress", ShortName:="Lieferadresse", Prompt:="Lieferadresse", AutoGenerateField:=False, AutoGenerateFilter:=False)> _
  <EntityMemberMetadata(FieldName:="DeliveryAddressKey", Usage:=Usage.Hidden, NoSearch:=True, NoFilter:=True, IsForeignKey:=True, PkTableName:="tblAddresses", PkFieldName:="Key")> _
  <Editable(False)> _
  <Browsable(False)> _
  Public Property DeliveryAddressKey() As Guid?
    Get
      ' A Nothing result means no delivery address is linked; DeliveryAddress then calls FindItem
      ' with a Nothing key.
      Return GetRowValue(Of Guid?)("DeliveryAddressKey")
    End Get
    Set(value As Guid?)
      ' The third argument is the relation name under which DeliveryAddress caches its resolved
      ' row. It must match the string used in that getter exactly, or the key and its cached
      ' object are no longer tied together.
      SetRowValue(Of Guid?)("DeliveryAddressKey", value, "DeliveryAddress")
    End Set
  End Property

  <DisplayName("Lieferadresse")> _
  <Description("Feld: DeliveryAddressKey. Key to Ddelivery adress <caption=Lieferadresse> <fielduse=hidden> <prompt=Lieferadresse> <sort=19>")> _
  <Display(Name:="Lieferadresse", Description:="Key to Ddelivery adress", ShortName:="Lieferadresse", Prompt:="Lieferadresse", Order:=19, AutoGenerateField:=False, AutoGenerateFilter:=False)> _
  <EntityMemberMetadata(FieldName:="DeliveryAddressKey", Usage:=Usage.Hidden, NoSearch:=True, NoFilter:=True, IsForeignKey:=True, PkTableName:="tblAddresses", PkFieldName:="Key")> _
  <Editable(True)> _
  <Browsable(True)> _
  Public ReadOnly Property DeliveryAddress() As DataRowObject
    Get
      ' Lazy lookup: only an empty cache triggers a search. Because the test is Is Nothing, a
      ' search that finds no row stores Nothing and runs again on every later read. For example, a
      ' key whose address row is gone costs one FindItem per access.
      If GetRelObject(Of DataRowObject)("DeliveryAddress") Is Nothing Then
        ' The guards run in the order Manager, Application, AddressManager, so the chained access
        ' below never dereferences a missing link. An early return caches nothing, so a read made
        ' once the managers exist still resolves.
        If Manager Is Nothing Then Return Nothing
        If Manager.Application Is Nothing Then Return Nothing
        If Manager.Application.AddressManager Is Nothing Then Return Nothing
        ' Searches the Addresses collection for the row whose Key column equals DeliveryAddressKey
        ' and stores the result, even when it is Nothing.
        SetRelObject("DeliveryAddress", Manager.Application.AddressManager.Addresses.FindItem("Key", DeliveryAddressKey))
      End If
      ' Reads back through GetRelObject instead of returning the FindItem result, so the cached
      ' path and the fresh path return the same way.
      Return GetRelObject(Of DataRowObject)("DeliveryAddress")
    End Get
  End Property


  <DisplayName("Eigentümeradresse")> _
  <Description("Feld: OwnerAddressKey. Key to owner adress <caption=Eigentümeradresse> <fielduse=hidden> <prompt=Eigentümeradresse> <sort=20>")> _
  <Display(Name:="Eigentümeradresse", Description:="Key to owner adress", ShortName:="Eigentümeradresse", Prompt:="Eigentümeradresse", AutoGenerateField:=False, AutoGenerateFilter:=False)> _
  <EntityMemberMetadata(FieldName:="OwnerAddressKey", Usage:=Usage.Hidden, NoSearch:=True, NoFilter:=True, IsForeignKey:=True, PkTableName:="tblAddresses", PkFieldName:="Key")> _
  <Editable(False)> _
  <Browsable(False)> _
  Public Property OwnerAddressKey() As Guid?
    Get
      ' Nothing here leaves OwnerAddress unresolved.
      Return GetRowValue(Of Guid?)("OwnerAddressKey")
    End Get
    Set(value As Guid?)
      ' The relation name OwnerAddress must match the string used in the OwnerAddress getter.
      SetRowValue(Of Guid?)("OwnerAddressKey", value, "OwnerAddress")
    End Set
  End Property

  <DisplayName("Eigentümeradresse")> _
  <Description("Feld: OwnerAddressKey. Key to owner adress <caption=Eigentümeradresse> <fielduse=hidden> <prompt=Eigentümeradresse> <sort=20>")> _
  <Display(Name:="Eigentümeradresse", Description:="Key to owner adress", ShortName:="Eigentümeradresse", Prompt:="Eigentümeradresse", Order:=20, AutoGenerateField:=False, AutoGenerateFilter:=False)> _
  <EntityMemberMetadata(FieldName:="OwnerAddressKey", Usage:=Usage.Hidden, NoSearch:=True, NoFilter:=True, IsForeignKey:=True, PkTableName:="tblAddresses", PkFieldName:="Key")> _
  <Editable(True)> _
  <Browsable(True)> _
  Public ReadOnly Property OwnerAddress() As DataRowObject
    Get
      ' This uses the same lazy pattern as DeliveryAddress and searches the same Addresses
      ' collection. Owner, delivery and biller keys that are equal resolve to the same address
      ' row.
      If GetRelObject(Of DataRowObject)("OwnerAddress") Is Nothing Then
        If Manager Is Nothing Then Return Nothing
        If Manager.Application Is Nothing Then Return Nothing
        If Manager.Application.AddressManager Is Nothing Then Return Nothing
        ' If no row is found, Nothing is cached and the next read searches again.
        SetRelObject("OwnerAddress", Manager.Application.AddressManager.Addresses.FindItem("Key", OwnerAddressKey))
      End If
      Return GetRelObject(Of DataRowObject)("OwnerAddress")
    End Get
  End Property


  <DisplayName("Rechnungssteller")> _
  <Description("Feld: BillerAddressKey. Key to biller adress <caption=Rechnungssteller> <fielduse=hidden> <prompt=Adresse des Rechnungsstellers> <sort=21>")> _
  <Display(Name:="Rechnungssteller", Description:="Key to biller adress", ShortName:="Rechnungssteller", Prompt:="Adresse des Rechnungsstellers", AutoGenerateField:=False, AutoGenerateFilter:=False)> _
  <EntityMemberMetadata(FieldName:="BillerAddressKey", Usage:=Usage.Hidden, NoSearch:=True, NoFilter:=True, IsForeignKey:=True, PkTableName:="tblAddresses", PkFieldName:="Key")> _
  <Editable(False)> _
  <Browsable(False)> _
  Public Property BillerAddressKey() As Guid?
    Get
      ' The biller key is read independently of the other two address keys; any of them may be
      ' Nothing.
      Return GetRowValue(Of Guid?)("BillerAddressKey")
    End Get
    Set(value As Guid?)
      ' The relation name BillerAddress must match the getter below.
      SetRowValue(Of Guid?)("BillerAddressKey", value, "BillerAddress")
    End Set
  End Property

  <DisplayName("Rechnungssteller")> _
  <Description("Feld: BillerAddressKey. Key to biller adress <caption=Rechnungssteller> <fielduse=hidden> <prompt=Adresse des Rechnungsstellers> <sort=21>")> _
  <Display(Name:="Rechnungssteller", Description:="Key to biller adress", ShortName:="Rechnungssteller", Prompt:="Adresse des Rechnungsstellers", Order:=21, AutoGenerateField:=False, AutoGenerateFilter:=False)> _
  <EntityMemberMetadata(FieldName:="BillerAddressKey", Usage:=Usage.Hidden, NoSearch:=True, NoFilter:=True, IsForeignKey:=True, PkTableName:="tblAddresses", PkFieldName:="Key")> _
  <Editable(True)> _
  <Browsable(True)> _
  Public ReadOnly Property BillerAddress() As DataRowObject
    Get
      ' The lookup is cached per relation name, so resolving BillerAddress does not fill the owner
      ' or delivery caches, even for an equal key.
      If GetRelObject(Of DataRowObject)("BillerAddress") Is Nothing Then
        If Manager Is Nothing Then Return Nothing
        If Manager.Application Is Nothing Then Return Nothing
        If Manager.Application.AddressManager Is Nothing Then Return Nothing
        SetRelObject("BillerAddress", Manager.Application.AddressManager.Addresses.FindItem("Key", BillerAddressKey))
      End If
      Return GetRelObject(Of DataRowObject)("BillerAddress")
    End Get
  End Property

  ''' <summary>
  ''' This key points to the Key column of tblEmployees rather than an address table; like the
  ''' address keys it is hidden and unsearchable.
  ''' </summary>
  <DisplayName("Angestelltenkey")> _
  <Description("Feld: OurRefKey. Key to Employee table for ref to copy in OurRef <caption=Angestelltenkey> <fielduse=hidden> <prompt=Key zu Angestellten> <sort13=> <sort=22>")> _
  <Display(Name:="Angestelltenkey", Description:="Key to Employee table for ref to copy in OurRef", ShortName:="Angestelltenkey", Prompt:="Key zu Angestellten", AutoGenerateField:=False, AutoGenerateFilter:=False)> _
  <EntityMemberMetadata(FieldName:="OurRefKey", Usage:=Usage.Hidden, NoSearch:=True, NoFilter:=True, IsForeignKey:=True, PkTableName:="tblEmployees", PkFieldName:="Key")> _
  <Editable(False)> _
  <Browsable(False)> _
  Public Property OurRefKey() As Guid?
    Get
      Return GetRowValue(Of Guid?)("OurRefKey")
    End Get
    Set(value As Guid?)
      ' The relation name is OurRefObj because OurRef already names the separate free-text column
      ' below, and the two strings must stay distinct.
      SetRowValue(Of Guid?)("OurRefKey", value, "OurRefObj")
    End Set
  End Property

  <DisplayName("Angestelltenkey")> _
  <Description("Feld: OurRefKey. Key to Employee table for ref to copy in OurRef <caption=Angestelltenkey> <fielduse=hidden> <prompt=Key zu Angestellten> <sort13=> <sort=22>")> _
  <Display(Name:="Angestelltenkey", Description:="Key to Employee table for ref to copy in OurRef", ShortName:="Angestelltenkey", Prompt:="Key zu Angestellten", Order:=22, AutoGenerateField:=False, AutoGenerateFilter:=False)> _
  <EntityMemberMetadata(FieldName:="OurRefKey", Usage:=Usage.Hidden, NoSearch:=True, NoFilter:=True, IsForeignKey:=True, PkTableName:="tblEmployees", PkFieldName:="Key")> _
  <Editable(True)> _
  <Browsable(True)> _
  Public ReadOnly Property OurRefObj() As DataRowObject
    Get
      ' Resolves through BaseDataManager.Employees instead of AddressManager; the guard chain
      ' checks that manager before use.
      If GetRelObject(Of DataRowObject)("OurRefObj") Is Nothing Then
        If Manager Is Nothing Then Return Nothing
        If Manager.Application Is Nothing Then Return Nothing
        If Manager.Application.BaseDataManager Is Nothing Then Return Nothing
        ' No employee data is written into OurRef here; OurRef keeps whatever text was last
        ' assigned to it.
        SetRelObject("OurRefObj", Manager.Application.BaseDataManager.Employees.FindItem("Key", OurRefKey))
      End If
      Return GetRelObject(Of DataRowObject)("OurRefObj")
    End Get
  End Property

  ''' <summary>
  ''' This is an editable text column with MaxLength 50 as metadata only. The setter does not
  ''' truncate or reject longer values.
  ''' </summary>
  <DisplayName("u / Zeichen")> _
  <Description("Feld: OurRef. our reference <caption=u / Zeichen> <fielduse=edit> <prompt=Unsere eigene Referenz> <sort=23>")> _
  <Display(Name:="u / Zeichen", Description:="our reference", ShortName:="u / Zeichen", Prompt:="Unsere eigene Referenz", Order:=23, AutoGenerateField:=True, AutoGenerateFilter:=True)> _
  <EntityMemberMetadata(FieldName:="OurRef", Usage:=CType(0, Usage), MaxLength:=50)> _
  <Editable(True)> _
  <Browsable(True)> _
  Public Property OurRef() As String
    Get
      Return GetRowValue(Of String)("OurRef")
    End Get
    Set(value As String)
      ' The two-argument SetRowValue is used because no cached relation depends on this column.
      SetRowValue(Of String)("OurRef", value)
    End Set
  End Property

  <DisplayName("I / Zeichen")> _
  <Description("Feld: YourRef. your reference <caption=I / Zeichen> <fielduse=edit> <prompt=Referenz des Kunden> <sort=24>")> _
  <Display(Name:="I / Zeichen", Description:="your reference", ShortName:="I / Zeichen", Prompt:="Referenz des Kunden", Order:=24, AutoGenerateField:=True, AutoGenerateFilter:=True)> _
  <EntityMemberMetadata(FieldName:="YourRef", Usage:=CType(0, Usage), MaxLength:=50)> _
  <Editable(True)> _
  <Browsable(True)> _
  Public Property YourRef() As String
    Get
      ' Returns the stored string as is, which may be Nothing for an empty column.
      Return GetRowValue(Of String)("YourRef")
    End Get
    Set(value As String)
      SetRowValue(Of String)("YourRef", value)
    End Set
  End Property

  ''' <summary>
  ''' OrderRef allows 100 characters, twice the limit of OurRef, YourRef and ProjectNbr.
  ''' </summary>
  <DisplayName("Bestellreferenz")> _
  <Description("Feld: OrderRef. Order reference <caption=Bestellreferenz> <fielduse=edit> <prompt=Referenz zur Bestellung> <sort=25>")> _
  <Display(Name:="Bestellreferenz", Description:="Order reference", ShortName:="Bestellreferenz", Prompt:="Referenz zur Bestellung", Order:=25, AutoGenerateField:=True, AutoGenerateFilter:=True)> _
  <EntityMemberMetadata(FieldName:="OrderRef", Usage:=CType(0, Usage), MaxLength:=100)> _
  <Editable(True)> _
  <Browsable(True)> _
  Public Property OrderRef() As String
    Get
      Return GetRowValue(Of String)("OrderRef")
    End Get
    Set(value As String)
      SetRowValue(Of String)("OrderRef", value)
    End Set
  End Property

  ''' <summary>
  ''' The project number is kept as a string, so leading zeros and letters survive, and sorting is
  ''' by text, not by numeric value.
  ''' </summary>
  <DisplayName("Projektnummer")> _
  <Description("Feld: ProjectNbr. project number <caption=Projektnummer> <fielduse=edit> <prompt=Projektnummer> <sort=26>")> _
  <Display(Name:="Projektnummer", Description:="project number", ShortName:="Projektnummer", Prompt:="Projektnummer", Order:=26, AutoGenerateField:=True, AutoGenerateFilter:=True)> _
  <EntityMemberMetadata(FieldName:="ProjectNbr", Usage:=CType(0, Usage), MaxLength:=50)> _
  <Editable(True)> _
  <Browsable(True)> _
  Public Property ProjectNbr() As String
    Get
      Return GetRowValue(Of String)("ProjectNbr")
    End Get
    Set(value As String)
      SetRowValue(Of String)("ProjectNbr", value)
    End Set
  End Property

  ''' <summary>
  ''' DocNotes is flagged IsRtfText. If the value is held as RTF, its control words count toward the
  ''' 8000-character limit along with the visible text.
  ''' </summary>
  <DisplayName("Bemerkungen")> _
  <Description("Feld: DocNotes. notes to doc <caption=Bemerkungen> <fielduse=edit> <prompt=Notizen zum Dokument> <sort=27> <rtf>")> _
  <Display(Name:="Bemerkungen", Description:="notes to doc", ShortName:="Bemerkungen", Prompt:="Notizen zum Dokument", Order:=27, AutoGenerateField:=True, AutoGenerateFilter:=True)> _
  <EntityMemberMetadata(FieldName:="DocNotes", Usage:=CType(0, Usage), MaxLength:=8000, IsRtfText:=True)> _
  <Editable(True)> _
  <Browsable(True)> _
  Public Property DocNotes() As String
    Get
      Return GetRowValue(Of String)("DocNotes")
    End Get
    Set(value As String)
      SetRowValue(Of String)("DocNotes", value)
    End Set
  End Property

  ''' <summary>
  ''' The key and the PaymentTerm object share sort tag 28; only the object side gets Order and
  ''' auto-generation.
  ''' </summary>
  <DisplayName("Zahlungsbedingung")> _
  <Description("Feld: PaymentTermKey. payment term key <caption=Zahlungsbedingung> <fielduse=edit> <prompt=Zahlungsbedingung> <sort=28>")> _
  <Display(Name:="Zahlungsbedingung", Description:="payment term key", ShortName:="Zahlungsbedingung", Prompt:="Zahlungsbedingung", AutoGenerateField:=False, AutoGenerateFilter:=False)> _
  <EntityMemberMetadata(FieldName:="PaymentTermKey", Usage:=CType(0, Usage), NoSearch:=True, NoFilter:=True, IsForeignKey:=True, PkTableName:="tblPaymentTerms", PkFieldName:="Key")> _
  <Editable(False)> _
  <Browsable(False)> _
  Public Property PaymentTermKey() As Guid?
    Get
      Return GetRowValue(Of Guid?)("PaymentTermKey")
    End Get
    Set(value As Guid?)
      ' The relation name PaymentTerm must match the string used in the getter below.
      SetRowValue(Of Guid?)("PaymentTermKey", value, "PaymentTerm")
    End Set
  End Property

  ''' <summary>
  ''' Unlike the address relations, the object side omits NoFilter, so PaymentTerm can be filtered
  ''' while it stays excluded from search.
  ''' </summary>
  <DisplayName("Zahlungsbedingung")> _
  <Description("Feld: PaymentTermKey. payment term key <caption=Zahlungsbedingung> <fielduse=edit> <prompt=Zahlungsbedingung> <sort=28>")> _
  <Display(Name:="Zahlungsbedingung", Description:="payment term key", ShortName:="Zahlungsbedingung", Prompt:="Zahlungsbedingung", Order:=28, AutoGenerateField:=True, AutoGenerateFilter:=True)> _
  <EntityMemberMetadata(FieldName:="PaymentTermKey", Usage:=CType(0, Usage), NoSearch:=True, IsForeignKey:=True, PkTableName:="tblPaymentTerms", PkFieldName:="Key")> _
  <Editable(True)> _
  <Browsable(True)> _
  Public ReadOnly Property PaymentTerm() As DataRowObject
    Get
      ' Same cache-then-search pattern, but the list comes from FinancialManager.PaymentTerms, so
      ' a missing FinancialManager yields Nothing.
      If GetRelObject(Of DataRowObject)("PaymentTerm") Is Nothing Then
        If Manager Is Nothing Then Return Nothing
        If Manager.Application Is Nothing Then Return Nothing
        If Manager.Application.FinancialManager Is Nothing Then Return Nothing
        SetRelObject("PaymentTerm", Manager.Application.FinancialManager.PaymentTerms.FindItem("Key", PaymentTermKey))
      End If
      Return GetRelObject(Of DataRowObject)("PaymentTerm")
    End Get
  End Property

  ''' <summary>
  ''' The due date is stored as given. No code here derives it from the invoice date and
  ''' PaymentTerm, so changing PaymentTermKey leaves ValueDate unchanged.
  ''' </summary>
  <DisplayName("Fällig am")> _
  <Description("Feld: ValueDate. invdate plus payment terms (Fällig am) <caption=Fällig am> <fielduse=edit> <prompt=Zahlung ist fällig am> <sort=29>")> _
  <Display(Name:="Fällig am", Description:="invdate plus payment terms (Fällig am)", ShortName:="Fällig am", Prompt:="Zahlung ist fällig am", Order:=29, AutoGenerateField:=True, AutoGenerateFilter:=True)> _
  <EntityMemberMetadata(FieldName:="ValueDate", Usage:=CType(0, Usage))> _
  <Editable(True)> _
  <Browsable(True)> _
  Public Property ValueDate() As DateTime?
    Get
      ' Nullable, so Nothing means no due date has been set.
      Return GetRowValue(Of DateTime?)("ValueDate")
    End Get
    Set(value As DateTime?)
      SetRowValue(Of DateTime?)("ValueDate", value)
    End Set
  End Property

  ''' <summary>
  ''' The internal bank key targets tblIntBanks and, like the other keys, is hidden in favor of the
  ''' IntBank object.
  ''' </summary>
  <DisplayName("Interne Bank")> _
  <Description("Feld: IntBankKey. internal bank key <caption=Interne Bank> <fielduse=edit> <prompt=Interne Bank> <sort=30>")> _
  <Display(Name:="Interne Bank", Description:="internal bank key", ShortName:="Interne Bank", Prompt:="Interne Bank", AutoGenerateField:=False, AutoGenerateFilter:=False)> _
  <EntityMemberMetadata(FieldName:="IntBankKey", Usage:=CType(0, Usage), NoSearch:=True, NoFilter:=True, IsForeignKey:=True, PkTableName:="tblIntBanks", PkFieldName:="Key")> _
  <Editable(False)> _
  <Browsable(False)> _
  Public Property IntBankKey() As Guid?
    Get
      Return GetRowValue(Of Guid?)("IntBankKey")
    End Get
    Set(value As Guid?)
      ' The relation name IntBank ties this key to the cache used by IntBank.
      SetRowValue(Of Guid?)("IntBankKey", value, "IntBank")
    End Set
  End Property

  ''' <summary>
  ''' Like PaymentTerm, the object side can be filtered but not searched.
  ''' </summary>
  <DisplayName("Interne Bank")> _
  <Description("Feld: IntBankKey. internal bank key <caption=Interne Bank> <fielduse=edit> <prompt=Interne Bank> <sort=30>")> _
  <Display(Name:="Interne Bank", Description:="internal bank key", ShortName:="Interne Bank", Prompt:="Interne Bank", Order:=30, AutoGenerateField:=True, AutoGenerateFilter:=True)> _
  <EntityMemberMetadata(FieldName:="IntBankKey", Usage:=CType(0, Usage), NoSearch:=True, IsForeignKey:=True, PkTableName:="tblIntBanks", PkFieldName:="Key")> _
  <Editable(True)> _
  <Browsable(True)> _
  Public ReadOnly Property IntBank() As DataRowObject
    Get
      ' This resolves against FinancialManager.IntBanks. It shares the manager guard with
      ' PaymentTerm, so both return Nothing under the same missing-manager conditions.
      If GetRelObject(Of DataRowObject)("IntBank") Is Nothing Then
        If Manager Is Nothing Then Return Nothing
        If Manager.Application Is Nothing Then Return Nothing
        If Manager.Application.FinancialManager Is Nothing Then Return Nothing
        SetRelObject("IntBank", Manager.Application.FinancialManager.IntBanks.FindItem("Key", IntBankKey))
      End If
      Return GetRelObject(Of DataRowObject)("IntBank")
    End Get
  End Property

  ''' <summary>
  ''' The delivery type is free text limited to 35 characters, not a key, so values are not checked
  ''' against any list.
  ''' </summary>
  <DisplayName("Versandart")> _
  <Description("Feld: DeliveryType. deliverytypes (Versandart) like Post, Fax, DHL, etc. <caption=Versandart> <fielduse=edit> <prompt=Versandart> <sort=31>")> _
  <Display(Name:="Versandart", Description:="deliverytypes (Versandart) like Post, Fax, DHL, etc.", ShortName:="Versandart", Prompt:="Versandart", Order:=31, AutoGenerateField:=True, AutoGenerateFilter:=True)> _
  <EntityMemberMetadata(FieldName:="DeliveryType", Usage:=CType(0, Usage), MaxLength:=35)> _
  <Editable(True)> _
  <Browsable(True)> _
  Public Property DeliveryType() As String
    Get
      Return GetRowValue(Of String)("DeliveryType")
    End Get
    Set(value As String)
      SetRowValue(Of String)("DeliveryType", value)
    End Set
  End Property

  <DisplayName("Generierungsursprung")> _
  <Description("Feld: DocSourceKey. If generated from where or manual (example: balance, cleaning, etc.) <caption=Generierungsursprung> <fielduse=edit> <prompt=Ursprung der Generierung (Manuell, Reinigung, etc.> <sort=32>")> _
  <Display(Name:="Generierungsursprung", Description:="If generated from where or manual (example: balance, cleaning, etc.)", ShortName:="Generierungsursprung", Prompt:="Ursprung der Generierung (Manuell, Reinigung, etc.", AutoGenerateField:=False, AutoGenerateFilter:=False)> _
  <EntityMemberMetadata(FieldName:="DocSourceKey", Usage:=CType(0, Usage), NoSearch:=True, NoFilter:=True, IsForeignKey:=True, PkTableName:="tblDocSource", PkFieldName:="Key")> _
  <Editable(False)> _
  <Browsable(False)> _
  Public Property DocSourceKey() As Guid?
    Get
      ' Nothing leaves DocSource unresolved, and each read of DocSource then searches again.
      Return GetRowValue(Of Guid?)("DocSourceKey")
    End Get
    Set(value As Guid?)
      ' The relation name DocSource must match the string used in the getter below.
      SetRowValue(Of Guid?)("DocSourceKey", value, "DocSource")
    End Set
  End Property

  <DisplayName("Generierungsursprung")> _
  <Description("Feld: DocSourceKey. If generated from where or manual (example: balance, cleaning, etc.) <caption=Generierungsursprung> <fielduse=edit> <prompt=Ursprung der Generierung (Manuell, Reinigung, etc.> <sort=32>")> _
  <Display(Name:="Generierungsursprung", Description:="If generated from where or manual (example: balance, cleaning, etc.)", ShortName:="Generierungsursprung", Prompt:="Ursprung der Generierung (Manuell, Reinigung, etc.", Order:=32, AutoGenerateField:=True, AutoGenerateFilter:=True)> _
  <EntityMemberMetadata(FieldName:="DocSourceKey", Usage:=CType(0, Usage), NoSearch:=True, IsForeignKey:=True, PkTableName:="tblDocSource", PkFieldName:="Key")> _
  <Editable(True)> _
  <Browsable(True)> _
  Public ReadOnly Property DocSource() As DocSource
    Get
      ' The result is typed as DocSource instead of DataRowObject and is looked up in the invoice
      ' manager's own DocSources list. For that reason only Manager is checked and Application
      ' plays no part.
      If GetRelObject(Of DocSource)("DocSource") Is Nothing Then
        If Manager Is Nothing Then Return Nothing
        ' Stores the FindItem result even when it is Nothing, which keeps the repeat-search
        ' behavior of the other relations.
        SetRelObject("DocSource", Manager.DocSources.FindItem("Key", DocSourceKey))
      End If
      Return GetRelObject(Of DocSource)("DocSource")
    End Get
  End Property

  <DisplayName("UID-Nummer")> _
  <Description("Feld: UID. Companynumber <caption=UID-Nummer> <fielduse=edit> <prompt=Nummer des Unternehmens> <sort=33>")> _
  <Display(Name:="UID-Nummer", Description:="Companynumber", ShortName:="UID-Nummer", Prompt:="Nummer des Unternehmens", Order:=33, AutoGenerateField:=True, AutoGenerateFilter:=True)> _
  <EntityMemberMetadata(FieldName:="UID", Usage:=CType(0, Usage), MaxLength:=25)> _
  <Editable(True)> _
  <Browsable(True)> _
  Public Property UID() As String
    Get
      ' The company number is a string of at most 25 characters and is stored without any format
      ' check.
      Return GetRowValue(Of String)("UID")
    End Get
    Set(value As String)
      SetRowValue(Of String)("UID", value)
    End Set
  End Property

  <DisplayName("Inklusive MwSt")> _
  <Description("Feld: VatInclusive. Beträge inklusiv MwSt <caption=Inklusive MwSt> <fielduse=edit> <prompt=Inklusive MwSt> <sort=34>")> _
  <Display(Name:="Inklusive MwSt", Description:="Beträge inklusiv MwSt", ShortName:="Inklusive MwSt", Prompt:="Inklusive MwSt", Order:=34, AutoGenerateField:=True, AutoGenerateFilter:=True)> _
  <EntityMemberMetadata(FieldName:="VatInclusive", Usage:=CType(0, Usage))> _
  <Editable(True)> _
  <Browsable(True)> _
  Public Property VatInclusive() As Boolean
    Get
      ' The extra False argument serves as the default that the non-nullable Boolean needs.
      Return GetRowValue(Of Boolean)("VatInclusive", False)
    End Get
    Set(value As Boolean)
      ' This flag only records whether amounts include VAT; nothing here recalculates any amount
      ' when it changes.
      SetRowValue(Of Boolean)("VatInclusive", value)
    End Set
  End Property

  ''' <summary>
  ''' Unlike the Guid keys, VatCode1 is a string foreign key of at most 10 characters that matches
  ''' the TaxCode column of tblTaxes rather than a Key column.
  ''' </summary>
  <DisplayName("Mwst Code 1")> _
  <Description("Feld: VatCode1. VAT Rate 1 <caption=Mwst Code 1> <fielduse=edit> <prompt=Code zu Mwst 1> <sort=35>")> _
  <Display(Name:="Mwst Code 1", Description:="VAT Rate 1", ShortName:="Mwst Code 1", Prompt:="Code zu Mwst 1", AutoGenerateField:=False, AutoGenerateFilter:=False)> _
  <EntityMemberMetadata(FieldName:="VatCode1", Usage:=CType(0, Usage), MaxLength:=10, NoSearch:=True, NoFilter:=True, IsForeignKey:=True, PkTableName:="tblTaxes", PkFieldName:="TaxCode")> _
  <Editable(False)> _
  <Browsable(False)> _
  Public Property VatCode1() As String
    Get
      Return GetRowValue(Of String)("VatCode1")
    End Get
    Set(value As String)
      ' Passes VatCode1Obj as the relation name, following the same key-plus-relation pattern as
      ' the Guid keys above.
      SetRowValue(Of String)("VatCode1", value, "VatCode1Obj")
    End Set
  End Property


#End Region

End Class
