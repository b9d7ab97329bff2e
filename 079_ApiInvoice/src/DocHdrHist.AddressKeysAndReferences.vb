' Exposes one invoice-history row's columns as typed properties, each reading and writing a named
' column through the GetRowValue and SetRowValue helpers inherited from the data-row base. The
' flag and date pairs for completion and accounting handover are stored independently. Each
' foreign-key property is paired with a read-only lookup property that resolves the referenced row
' on first access, through Manager.Application's BaseDataManager for language codes and employees
' or its AddressManager for addresses, and caches it in a relation slot of the same name. Lookups
' only work once Manager and its Application chain are wired; before that they return Nothing.
Imports System.ComponentModel
Imports System.ComponentModel.DataAnnotations
Imports Api.Base

Partial Public Class DocHdrHist
  Inherits Ixtelix.Data.DataRowObject(Of InvoiceManager)
  Implements IDocHdr

  ''' <summary>
  ''' tru if completed
  ''' <para>Feld: InvCompleted</para>
  ''' <para>&lt;caption=Abgeschlossen&gt; &lt;fielduse=edit&gt; &lt;prompt=Rechnung/Dokument ist abgeschlossen&gt; &lt;sort=13&gt;</para>
  ''' </summary>
  <DisplayName("Abgeschlossen")>
  <Description("Feld: InvCompleted. tru if completed <caption=Abgeschlossen> <fielduse=edit> <prompt=Rechnung/Dokument ist abgeschlossen> <sort=13>")>
  <Display(Name:="Abgeschlossen",
           Description:="tru if completed",
           ShortName:="Abgeschlossen",
           Prompt:="Rechnung/Dokument ist abgeschlossen",
           Order:=13,
           AutoGenerateField:=True,
           AutoGenerateFilter:=True)>
  <Ixtelix.Data.EntityMemberMetadata(FieldName:="InvCompleted",
           Usage:=Ixtelix.Data.Usage.Edit)>
  <Editable(True)>
  <Browsable(True)>
  Public Property InvCompleted As Boolean
    Get
      ' False is passed as the fallback for this non-nullable Boolean, so a row with no usable
      ' value reads as not completed. Callers cannot tell an unset column from an explicit False;
      ' the Date? getters below pass no fallback and can return Nothing instead.
      Return GetRowValue(Of Boolean)("InvCompleted", False)
    End Get
    Set(value As Boolean)
      ' Writes only the flag column and names no relation slot; InvCompleteDate is not touched, so
      ' code that completes a document must set both properties itself if it wants them
      ' consistent.
      SetRowValue("InvCompleted", value)
    End Set
  End Property

  ''' <summary>
  ''' Bill completion date
  ''' <para>Feld: InvCompleteDate</para>
  ''' <para>&lt;caption=Verrechnungsdatum&gt; &lt;fielduse=edit&gt; &lt;prompt=Verrechnung/Abschlussdatum&gt; &lt;sort=14&gt;</para>
  ''' </summary>
  <DisplayName("Verrechnungsdatum")>
  <Description("Feld: InvCompleteDate. Bill completion date <caption=Verrechnungsdatum> <fielduse=edit> <prompt=Verrechnung/Abschlussdatum> <sort=14>")>
  <Display(Name:="Verrechnungsdatum",
           Description:="Bill completion date",
           ShortName:="Verrechnungsdatum",
           Prompt:="Verrechnung/Abschlussdatum",
           Order:=14,
           AutoGenerateField:=True,
           AutoGenerateFilter:=True)>
  <Ixtelix.Data.EntityMemberMetadata(FieldName:="InvCompleteDate",
           Usage:=Ixtelix.Data.Usage.Edit)>
  <Editable(True)>
  <Browsable(True)>
  Public Property InvCompleteDate As Date?
    Get
      ' Nullable Date with no fallback, so an absent completion date surfaces as Nothing rather
      ' than a default date; callers must handle HasValue before using it.
      Return GetRowValue(Of Date?)("InvCompleteDate")
    End Get
    Set(value As Date?)
      ' Nothing is accepted and written as-is, and nothing here checks it against InvCompleted, so
      ' a completed document may carry no date or an open one may carry a date.
      SetRowValue("InvCompleteDate", value)
    End Set
  End Property

  ''' <summary>
  ''' delivered to accounting
  ''' <para>Feld: AccDelivered</para>
  ''' <para>&lt;caption=Wurde an Buchhaltung übergeben&gt; &lt;fielduse=edit&gt; &lt;prompt=Rechnung/Dokument wurde an Buchhaltung übergeben&gt; &lt;sort=15&gt;</para>
  ''' </summary>
  <DisplayName("Wurde an Buchhaltung übergeben")>
  <Description("Feld: AccDelivered. delivered to accounting <caption=Wurde an Buchhaltung übergeben> <fielduse=edit> <prompt=Rechnung/Dokument wurde an Buchhaltung übergeben> <sort=15>")>
  <Display(Name:="Wurde an Buchhaltung übergeben",
           Description:="delivered to accounting",
           ShortName:="Wurde an Buchhaltung übergeben",
           Prompt:="Rechnung/Dokument wurde an Buchhaltung übergeben",
           Order:=15,
           AutoGenerateField:=True,
           AutoGenerateFilter:=True)>
  <Ixtelix.Data.EntityMemberMetadata(FieldName:="AccDelivered",
           Usage:=Ixtelix.Data.Usage.Edit)>
  <Editable(True)>
  <Browsable(True)>
  Public Property AccDelivered As Boolean
    Get
      ' Same False fallback as InvCompleted: a missing value is reported as not delivered to
      ' accounting, indistinguishable from an explicit False.
      Return GetRowValue(Of Boolean)("AccDelivered", False)
    End Get
    Set(value As Boolean)
      ' Sets only the handover flag; AccDeliveredDate is a separate column and must be written
      ' separately if the two are meant to agree.
      SetRowValue("AccDelivered", value)
    End Set
  End Property

  ''' <summary>
  ''' delivered to accounting date
  ''' <para>Feld: AccDeliveredDate</para>
  ''' <para>&lt;caption=An Buchhaltung übergeben am&gt; &lt;fielduse=edit&gt; &lt;prompt=Rechnung/Dokument wurde an Buchhaltung übergeben am&gt; &lt;sort=16&gt;</para>
  ''' </summary>
  <DisplayName("An Buchhaltung übergeben am")>
  <Description("Feld: AccDeliveredDate. delivered to accounting date <caption=An Buchhaltung übergeben am> <fielduse=edit> <prompt=Rechnung/Dokument wurde an Buchhaltung übergeben am> <sort=16>")>
  <Display(Name:="An Buchhaltung übergeben am",
           Description:="delivered to accounting date",
           ShortName:="An Buchhaltung übergeben am",
           Prompt:="Rechnung/Dokument wurde an Buchhaltung übergeben am",
           Order:=16,
           AutoGenerateField:=True,
           AutoGenerateFilter:=True)>
  <Ixtelix.Data.EntityMemberMetadata(FieldName:="AccDeliveredDate",
           Usage:=Ixtelix.Data.Usage.Edit)>
  <Editable(True)>
  <Browsable(True)>
  Public Property AccDeliveredDate As Date?
    Get
      ' Returns Nothing when no handover date is stored, so callers comparing or formatting it
      ' must handle the empty case first.
      Return GetRowValue(Of Date?)("AccDeliveredDate")
    End Get
    Set(value As Date?)
      ' Stored unchanged, including Nothing; there is no coupling to AccDelivered in this setter.
      SetRowValue("AccDeliveredDate", value)
    End Set
  End Property

  ''' <summary>
  ''' language Code from table tblLangCodes
  ''' <para>Feld: LanguageCode</para>
  ''' <para>&lt;caption=Sprach Code&gt; &lt;fielduse=edit&gt; &lt;prompt=Sprache für Rechnung, Lieferschein usw.&gt; &lt;sort=17&gt;</para>
  ''' </summary>
  <DisplayName("Sprach Code")>
  <Description("Feld: LanguageCode. language Code from table tblLangCodes <caption=Sprach Code> <fielduse=edit> <prompt=Sprache für Rechnung, Lieferschein usw.> <sort=17>")>
  <Display(Name:="Sprach Code",
           Description:="language Code from table tblLangCodes",
           ShortName:="Sprach Code",
           Prompt:="Sprache für Rechnung, Lieferschein usw.",
           AutoGenerateField:=False,
           AutoGenerateFilter:=False)>
  <Ixtelix.Data.EntityMemberMetadata(FieldName:="LanguageCode",
           Usage:=Ixtelix.Data.Usage.Edit,
           MaxLength:=2,
           NoSearch:=True,
           NoFilter:=True,
           IsForeignKey:=True,
           PkTableName:="tblLangCodes",
           PkFieldName:="Code")>
  <Editable(False)>
  <Browsable(False)>
  Public Property LanguageCode As String
    Get
      ' Raw code string; the metadata marks it as a foreign key into tblLangCodes with a
      ' two-character limit, but this getter neither trims nor validates. The key itself is
      ' declared not editable and not browsable, while LanguageCodeObj below carries the visible
      ' order 17, so generated forms show the lookup object instead of the code.
      Return GetRowValue(Of String)("LanguageCode")
    End Get
    Set(value As String)
      ' The third argument names the relation slot LanguageCodeObj, tying this key column to the
      ' cached object that LanguageCodeObj resolves from it.
      SetRowValue("LanguageCode", value, "LanguageCodeObj")
    End Set
  End Property

  ''' <summary>
  ''' language Code from table tblLangCodes
  ''' <para>Feld: LanguageCode</para>
  ''' <para>&lt;caption=Sprach Code&gt; &lt;fielduse=edit&gt; &lt;prompt=Sprache für Rechnung, Lieferschein usw.&gt; &lt;sort=17&gt;</para>
  ''' </summary>
  <DisplayName("Sprach Code")>
  <Description("Feld: LanguageCode. language Code from table tblLangCodes <caption=Sprach Code> <fielduse=edit> <prompt=Sprache für Rechnung, Lieferschein usw.> <sort=17>")>
  <Display(Name:="Sprach Code",
           Description:="language Code from table tblLangCodes",
           ShortName:="Sprach Code",
           Prompt:="Sprache für Rechnung, Lieferschein usw.",
           Order:=17,
           AutoGenerateField:=True,
           AutoGenerateFilter:=True)>
  <Ixtelix.Data.EntityMemberMetadata(FieldName:="LanguageCode",
           Usage:=Ixtelix.Data.Usage.Edit,
           MaxLength:=2,
           NoSearch:=True,
           IsForeignKey:=True,
           PkTableName:="tblLangCodes",
           PkFieldName:="Code")>
  <Editable(True)>
  <Browsable(True)>
  Public ReadOnly Property LanguageCodeObj As Ixtelix.Data.DataRowObject
    Get
      ' Resolution runs only while the relation slot is empty. If an earlier lookup found no
      ' matching code, the slot stays empty and the search is repeated on every access.
      If IsNothing(GetRelObject(Of Ixtelix.Data.DataRowObject)("LanguageCodeObj")) Then
        ' Each missing link in the Manager, Application and BaseDataManager chain returns Nothing
        ' before anything is cached, so a row read before it is attached to a manager will still
        ' resolve correctly on a later access.
        If IsNothing(Manager) Then Return Nothing
        If IsNothing(Manager.Application) Then Return Nothing
        If IsNothing(Manager.Application.BaseDataManager) Then Return Nothing
        ' Searches the LangCodes collection for an item whose Code equals the current
        ' LanguageCode, and stores whatever FindItem returns, including Nothing, in the slot.
        SetRelObject("LanguageCodeObj", Manager.Application.BaseDataManager.LangCodes.FindItem("Code", LanguageCode))
      End If
      ' Reads back from the slot rather than returning the FindItem result directly, so both the
      ' first and later calls go through the same cached value.
      Return GetRelObject(Of Ixtelix.Data.DataRowObject)("LanguageCodeObj")
    End Get
  End Property

  ''' <summary>
  ''' Key to invoice adress
  ''' <para>Feld: InvAddressKey</para>
  ''' <para>&lt;caption=Rechnungsadresse&gt; &lt;fielduse=hidden&gt; &lt;prompt=Adresskey Invoiceadress&gt; &lt;sort=18&gt;</para>
  ''' </summary>
  <DisplayName("Rechnungsadresse")>
  <Description("Feld: InvAddressKey. Key to invoice adress <caption=Rechnungsadresse> <fielduse=hidden> <prompt=Adresskey Invoiceadress> <sort=18>")>
  <Display(Name:="Rechnungsadresse",
           Description:="Key to invoice adress",
           ShortName:="Rechnungsadresse",
           Prompt:="Adresskey Invoiceadress",
           AutoGenerateField:=False,
           AutoGenerateFilter:=False)>
  <Ixtelix.Data.EntityMemberMetadata(FieldName:="InvAddressKey",
           Usage:=Ixtelix.Data.Usage.Hidden,
           NoSearch:=True,
           NoFilter:=True,
           IsForeignKey:=True,
           PkTableName:="tblAddresses",
           PkFieldName:="Key")>
  <Editable(False)>
  <Browsable(False)>
  Public Property InvAddressKey As Guid?
    Get
      ' Nullable Guid key into tblAddresses; Nothing means no invoice address is linked. The key
      ' is hidden, not editable and excluded from search and filter by its metadata.
      Return GetRowValue(Of Guid?)("InvAddressKey")
    End Get
    Set(value As Guid?)
      ' Names the relation slot InvAddress, linking this key to the cached address object that the
      ' InvAddress property resolves.
      SetRowValue("InvAddressKey", value, "InvAddress")
    End Set
  End Property

  ''' <summary>
  ''' Key to invoice adress
  ''' <para>Feld: InvAddressKey</para>
  ''' <para>&lt;caption=Rechnungsadresse&gt; &lt;fielduse=hidden&gt; &lt;prompt=Adresskey Invoiceadress&gt; &lt;sort=18&gt;</para>
  ''' </summary>
  <DisplayName("Rechnungsadresse")>
  <Description("Feld: InvAddressKey. Key to invoice adress <caption=Rechnungsadresse> <fielduse=hidden> <prompt=Adresskey Invoiceadress> <sort=18>")>
  <Display(Name:="Rechnungsadresse",
           Description:="Key to invoice adress",
           ShortName:="Rechnungsadresse",
           Prompt:="Adresskey Invoiceadress",
           Order:=18,
           AutoGenerateField:=False,
           AutoGenerateFilter:=False)>
  <Ixtelix.Data.EntityMemberMetadata(FieldName:="InvAddressKey",
           Usage:=Ixtelix.Data.Usage.Hidden,
           NoSearch:=True,
           NoFilter:=True,
           IsForeignKey:=True,
           PkTableName:="tblAddresses",
           PkFieldName:="Key")>
  <Editable(True)>
  <Browsable(True)>
  Public ReadOnly Property InvAddress As Ixtelix.Data.DataRowObject
    Get
      ' Lazy resolve-and-cache. The address is looked up only while the InvAddress slot holds
      ' nothing, so repeated reads after a successful lookup do not search again.
      If IsNothing(GetRelObject(Of Ixtelix.Data.DataRowObject)("InvAddress")) Then
        ' Guards on Manager, then Application, then AddressManager. Any missing link returns
        ' Nothing without caching, so resolution can succeed later once the chain exists.
        If IsNothing(Manager) Then Return Nothing
        If IsNothing(Manager.Application) Then Return Nothing
        If IsNothing(Manager.Application.AddressManager) Then Return Nothing
        ' Looks up the row in AddressManager.Addresses whose Key matches InvAddressKey as read at
        ' this moment, and caches the result under InvAddress.
        SetRelObject("InvAddress", Manager.Application.AddressManager.Addresses.FindItem("Key", InvAddressKey))
      End If
      ' Returns the cached object. Unlike LanguageCodeObj, this lookup keeps AutoGenerateField
      ' False, so even though it is browsable and editable it is not auto-placed on generated
      ' forms.
      Return GetRelObject(Of Ixtelix.Data.DataRowObject)("InvAddress")
    End Get
  End Property

  ''' <summary>
  ''' Key to invoice delivery adress
  ''' <para>Feld: InvDeliveryAddressKey</para>
  ''' <para>&lt;caption=Rechnungliefersadresse&gt; &lt;fielduse=hidden&gt; &lt;prompt=invAdressdeliverykey Invoiceadress&gt; &lt;sort=19&gt;</para>
  ''' </summary>
  <DisplayName("Rechnungliefersadresse")>
  <Description("Feld: InvDeliveryAddressKey. Key to invoice delivery adress <caption=Rechnungliefersadresse> <fielduse=hidden> <prompt=invAdressdeliverykey Invoiceadress> <sort=19>")>
  <Display(Name:="Rechnungliefersadresse",
           Description:="Key to invoice delivery adress",
           ShortName:="Rechnungliefersadresse",
           Prompt:="invAdressdeliverykey Invoiceadress",
           AutoGenerateField:=False,
           AutoGenerateFilter:=False)>
  <Ixtelix.Data.EntityMemberMetadata(FieldName:="InvDeliveryAddressKey",
           Usage:=Ixtelix.Data.Usage.Hidden,
           NoSearch:=True,
           NoFilter:=True,
           IsForeignKey:=True,
           PkTableName:="tblAddresses",
           PkFieldName:="Key")>
  <Editable(False)>
  <Browsable(False)>
  Public Property InvDeliveryAddressKey As Guid?
    Get
      ' Separate nullable key into the same tblAddresses table as the invoice address; the two
      ' keys may point to the same or different rows.
      Return GetRowValue(Of Guid?)("InvDeliveryAddressKey")
    End Get
    Set(value As Guid?)
      ' Pairs the key with the InvDeliveryAddress slot rather than InvAddress, so each address
      ' role keeps its own cached object.
      SetRowValue("InvDeliveryAddressKey", value, "InvDeliveryAddress")
    End Set
  End Property

  ''' <summary>
  ''' Key to invoice delivery adress
  ''' <para>Feld: InvDeliveryAddressKey</para>
  ''' <para>&lt;caption=Rechnungliefersadresse&gt; &lt;fielduse=hidden&gt; &lt;prompt=invAdressdeliverykey Invoiceadress&gt; &lt;sort=19&gt;</para>
  ''' </summary>
  <DisplayName("Rechnungliefersadresse")>
  <Description("Feld: InvDeliveryAddressKey. Key to invoice delivery adress <caption=Rechnungliefersadresse> <fielduse=hidden> <prompt=invAdressdeliverykey Invoiceadress> <sort=19>")>
  <Display(Name:="Rechnungliefersadresse",
           Description:="Key to invoice delivery adress",
           ShortName:="Rechnungliefersadresse",
           Prompt:="invAdressdeliverykey Invoiceadress",
           Order:=19,
           AutoGenerateField:=False,
           AutoGenerateFilter:=False)>
  <Ixtelix.Data.EntityMemberMetadata(FieldName:="InvDeliveryAddressKey",
           Usage:=Ixtelix.Data.Usage.Hidden,
           NoSearch:=True,
           NoFilter:=True,
           IsForeignKey:=True,
           PkTableName:="tblAddresses",
           PkFieldName:="Key")>
  <Editable(True)>
  <Browsable(True)>
  Public ReadOnly Property InvDeliveryAddress As Ixtelix.Data.DataRowObject
    Get
      ' Same empty-slot check as InvAddress, but on the InvDeliveryAddress slot; a lookup that
      ' found no address leaves the slot empty and is retried on the next read.
      If IsNothing(GetRelObject(Of Ixtelix.Data.DataRowObject)("InvDeliveryAddress")) Then
        ' An unwired Manager, Application or AddressManager yields Nothing and leaves the slot
        ' untouched for a later retry.
        If IsNothing(Manager) Then Return Nothing
        If IsNothing(Manager.Application) Then Return Nothing
        If IsNothing(Manager.Application.AddressManager) Then Return Nothing
        ' Searches the shared Addresses collection by Key using InvDeliveryAddressKey, so a
        ' missing or Nothing key produces whatever FindItem returns for that value.
        SetRelObject("InvDeliveryAddress", Manager.Application.AddressManager.Addresses.FindItem("Key", InvDeliveryAddressKey))
      End If
      ' Always answers from the slot, so the result matches what was cached for this role.
      Return GetRelObject(Of Ixtelix.Data.DataRowObject)("InvDeliveryAddress")
    End Get
  End Property

  ''' <summary>
  ''' Key to Ddelivery adress
  ''' <para>Feld: DeliveryAddressKey</para>
  ''' <para>&lt;caption=Lieferadresse&gt; &lt;fielduse=hidden&gt; &lt;prompt=Lieferadresse&gt; &lt;sort=20&gt;</para>
  ''' </summary>
  <DisplayName("Lieferadresse")>
  <Description("Feld: DeliveryAddressKey. Key to Ddelivery adress <caption=Lieferadresse> <fielduse=hidden> <prompt=Lieferadresse> <sort=20>")>
  <Display(Name:="Lieferadresse",
           Description:="Key to Ddelivery adress",
           ShortName:="Lieferadresse",
           Prompt:="Lieferadresse",
           AutoGenerateField:=False,
           AutoGenerateFilter:=False)>
  <Ixtelix.Data.EntityMemberMetadata(FieldName:="DeliveryAddressKey",
           Usage:=Ixtelix.Data.Usage.Hidden,
           NoSearch:=True,
           NoFilter:=True,
           IsForeignKey:=True,
           PkTableName:="tblAddresses",
           PkFieldName:="Key")>
  <Editable(False)>
  <Browsable(False)>
  Public Property DeliveryAddressKey As Guid?
    Get
      ' Delivery address key, a third independent reference into tblAddresses, distinct from both
      ' the invoice and invoice-delivery keys.
      Return GetRowValue(Of Guid?)("DeliveryAddressKey")
    End Get
    Set(value As Guid?)
      ' The slot name DeliveryAddress must match the name used by the DeliveryAddress getter
      ' below; renaming one without the other would break the link between key and cached object.
      SetRowValue("DeliveryAddressKey", value, "DeliveryAddress")
    End Set
  End Property

  ''' <summary>
  ''' Key to Ddelivery adress
  ''' <para>Feld: DeliveryAddressKey</para>
  ''' <para>&lt;caption=Lieferadresse&gt; &lt;fielduse=hidden&gt; &lt;prompt=Lieferadresse&gt; &lt;sort=20&gt;</para>
  ''' </summary>
  <DisplayName("Lieferadresse")>
  <Description("Feld: DeliveryAddressKey. Key to Ddelivery adress <caption=Lieferadresse> <fielduse=hidden> <prompt=Lieferadresse> <sort=20>")>
  <Display(Name:="Lieferadresse",
           Description:="Key to Ddelivery adress",
           ShortName:="Lieferadresse",
           Prompt:="Lieferadresse",
           Order:=20,
           AutoGenerateField:=False,
           AutoGenerateFilter:=False)>
  <Ixtelix.Data.EntityMemberMetadata(FieldName:="DeliveryAddressKey",
           Usage:=Ixtelix.Data.Usage.Hidden,
           NoSearch:=True,
           NoFilter:=True,
           IsForeignKey:=True,
           PkTableName:="tblAddresses",
           PkFieldName:="Key")>
  <Editable(True)>
  <Browsable(True)>
  Public ReadOnly Property DeliveryAddress As Ixtelix.Data.DataRowObject
    Get
      ' Resolution only happens on an empty DeliveryAddress slot; once an address is cached, later
      ' reads reuse it.
      If IsNothing(GetRelObject(Of Ixtelix.Data.DataRowObject)("DeliveryAddress")) Then
        ' Missing Manager, Application or AddressManager ends the lookup with Nothing and stores
        ' nothing, keeping resolution possible later.
        If IsNothing(Manager) Then Return Nothing
        If IsNothing(Manager.Application) Then Return Nothing
        If IsNothing(Manager.Application.AddressManager) Then Return Nothing
        ' Same Addresses collection and Key column as the other address roles; only the key
        ' property and slot name differ.
        SetRelObject("DeliveryAddress", Manager.Application.AddressManager.Addresses.FindItem("Key", DeliveryAddressKey))
      End If
      ' Returns the slot content, which is Nothing when the key matched no address.
      Return GetRelObject(Of Ixtelix.Data.DataRowObject)("DeliveryAddress")
    End Get
  End Property

  ''' <summary>
  ''' Key to owner adress
  ''' <para>Feld: OwnerAddressKey</para>
  ''' <para>&lt;caption=Eigentümeradresse&gt; &lt;fielduse=hidden&gt; &lt;prompt=Eigentümeradresse&gt; &lt;sort=21&gt;</para>
  ''' </summary>
  <DisplayName("Eigentümeradresse")>
  <Description("Feld: OwnerAddressKey. Key to owner adress <caption=Eigentümeradresse> <fielduse=hidden> <prompt=Eigentümeradresse> <sort=21>")>
  <Display(Name:="Eigentümeradresse",
           Description:="Key to owner adress",
           ShortName:="Eigentümeradresse",
           Prompt:="Eigentümeradresse",
           AutoGenerateField:=False,
           AutoGenerateFilter:=False)>
  <Ixtelix.Data.EntityMemberMetadata(FieldName:="OwnerAddressKey",
           Usage:=Ixtelix.Data.Usage.Hidden,
           NoSearch:=True,
           NoFilter:=True,
           IsForeignKey:=True,
           PkTableName:="tblAddresses",
           PkFieldName:="Key")>
  <Editable(False)>
  <Browsable(False)>
  Public Property OwnerAddressKey As Guid?
    Get
      ' Owner address reference; Nothing means no owner is linked. Its metadata hides it from
      ' editing, search and filtering like the other address keys.
      Return GetRowValue(Of Guid?)("OwnerAddressKey")
    End Get
    Set(value As Guid?)
      ' Associates this key with the OwnerAddress slot read by the OwnerAddress property.
      SetRowValue("OwnerAddressKey", value, "OwnerAddress")
    End Set
  End Property

  ''' <summary>
  ''' Key to owner adress
  ''' <para>Feld: OwnerAddressKey</para>
  ''' <para>&lt;caption=Eigentümeradresse&gt; &lt;fielduse=hidden&gt; &lt;prompt=Eigentümeradresse&gt; &lt;sort=21&gt;</para>
  ''' </summary>
  <DisplayName("Eigentümeradresse")>
  <Description("Feld: OwnerAddressKey. Key to owner adress <caption=Eigentümeradresse> <fielduse=hidden> <prompt=Eigentümeradresse> <sort=21>")>
  <Display(Name:="Eigentümeradresse",
           Description:="Key to owner adress",
           ShortName:="Eigentümeradresse",
           Prompt:="Eigentümeradresse",
           Order:=21,
           AutoGenerateField:=False,
           AutoGenerateFilter:=False)>
  <Ixtelix.Data.EntityMemberMetadata(FieldName:="OwnerAddressKey",
           Usage:=Ixtelix.Data.Usage.Hidden,
           NoSearch:=True,
           NoFilter:=True,
           IsForeignKey:=True,
           PkTableName:="tblAddresses",
           PkFieldName:="Key")>
  <Editable(True)>
  <Browsable(True)>
  Public ReadOnly Property OwnerAddress As Ixtelix.Data.DataRowObject
    Get
      ' Checks the OwnerAddress slot first, so the AddressManager is consulted only when nothing
      ' has been cached yet.
      If IsNothing(GetRelObject(Of Ixtelix.Data.DataRowObject)("OwnerAddress")) Then
        ' Each guard returns early without caching, so owner resolution works as soon as the
        ' manager chain is in place.
        If IsNothing(Manager) Then Return Nothing
        If IsNothing(Manager.Application) Then Return Nothing
        If IsNothing(Manager.Application.AddressManager) Then Return Nothing
        ' Finds the owner row by matching Key against OwnerAddressKey and stores the result, even
        ' when it is Nothing.
        SetRelObject("OwnerAddress", Manager.Application.AddressManager.Addresses.FindItem("Key", OwnerAddressKey))
      End If
      ' Reads back from the slot, so callers always get the cached owner address or Nothing.
      Return GetRelObject(Of Ixtelix.Data.DataRowObject)("OwnerAddress")
    End Get
  End Property

  ''' <summary>
  ''' Key to biller adress
  ''' <para>Feld: BillerAddressKey</para>
  ''' <para>&lt;caption=Rechnungssteller&gt; &lt;fielduse=hidden&gt; &lt;prompt=Adresse des Rechnungsstellers&gt; &lt;sort=22&gt;</para>
  ''' </summary>
  <DisplayName("Rechnungssteller")>
  <Description("Feld: BillerAddressKey. Key to biller adress <caption=Rechnungssteller> <fielduse=hidden> <prompt=Adresse des Rechnungsstellers> <sort=22>")>
  <Display(Name:="Rechnungssteller",
           Description:="Key to biller adress",
           ShortName:="Rechnungssteller",
           Prompt:="Adresse des Rechnungsstellers",
           AutoGenerateField:=False,
           AutoGenerateFilter:=False)>
  <Ixtelix.Data.EntityMemberMetadata(FieldName:="BillerAddressKey",
           Usage:=Ixtelix.Data.Usage.Hidden,
           NoSearch:=True,
           NoFilter:=True,
           IsForeignKey:=True,
           PkTableName:="tblAddresses",
           PkFieldName:="Key")>
  <Editable(False)>
  <Browsable(False)>
  Public Property BillerAddressKey As Guid?
    Get
      ' Biller address key, the last of the five address roles held on this row, all pointing into
      ' tblAddresses.
      Return GetRowValue(Of Guid?)("BillerAddressKey")
    End Get
    Set(value As Guid?)
      ' The BillerAddress slot name passed here is the same string the BillerAddress getter checks
      ' and fills.
      SetRowValue("BillerAddressKey", value, "BillerAddress")
    End Set
  End Property

  ''' <summary>
  ''' Key to biller adress
  ''' <para>Feld: BillerAddressKey</para>
  ''' <para>&lt;caption=Rechnungssteller&gt; &lt;fielduse=hidden&gt; &lt;prompt=Adresse des Rechnungsstellers&gt; &lt;sort=22&gt;</para>
  ''' </summary>
  <DisplayName("Rechnungssteller")>
  <Description("Feld: BillerAddressKey. Key to biller adress <caption=Rechnungssteller> <fielduse=hidden> <prompt=Adresse des Rechnungsstellers> <sort=22>")>
  <Display(Name:="Rechnungssteller",
           Description:="Key to biller adress",
           ShortName:="Rechnungssteller",
           Prompt:="Adresse des Rechnungsstellers",
           Order:=22,
           AutoGenerateField:=False,
           AutoGenerateFilter:=False)>
  <Ixtelix.Data.EntityMemberMetadata(FieldName:="BillerAddressKey",
           Usage:=Ixtelix.Data.Usage.Hidden,
           NoSearch:=True,
           NoFilter:=True,
           IsForeignKey:=True,
           PkTableName:="tblAddresses",
           PkFieldName:="Key")>
  <Editable(True)>
  <Browsable(True)>
  Public ReadOnly Property BillerAddress As Ixtelix.Data.DataRowObject
    Get
      ' Resolves lazily on an empty BillerAddress slot; a failed match leaves it empty, so each
      ' access repeats the search.
      If IsNothing(GetRelObject(Of Ixtelix.Data.DataRowObject)("BillerAddress")) Then
        ' Without Manager, Application or AddressManager the getter gives Nothing and caches
        ' nothing.
        If IsNothing(Manager) Then Return Nothing
        If IsNothing(Manager.Application) Then Return Nothing
        If IsNothing(Manager.Application.AddressManager) Then Return Nothing
        ' Searches Addresses by Key with BillerAddressKey and caches the match under
        ' BillerAddress.
        SetRelObject("BillerAddress", Manager.Application.AddressManager.Addresses.FindItem("Key", BillerAddressKey))
      End If
      ' Returns the cached biller address, or Nothing when none was found or the chain was
      ' incomplete.
      Return GetRelObject(Of Ixtelix.Data.DataRowObject)("BillerAddress")
    End Get
  End Property

  ''' <summary>
  ''' Key to Employee table for ref to copy in OurRef
  ''' <para>Feld: OurRefKey</para>
  ''' <para>&lt;caption=Angestelltenkey&gt; &lt;fielduse=hidden&gt; &lt;prompt=Key zu Angestellten&gt; &lt;sort13=&gt; &lt;sort=23&gt;</para>
  ''' </summary>
  <DisplayName("Angestelltenkey")>
  <Description("Feld: OurRefKey. Key to Employee table for ref to copy in OurRef <caption=Angestelltenkey> <fielduse=hidden> <prompt=Key zu Angestellten> <sort13=> <sort=23>")>
  <Display(Name:="Angestelltenkey",
           Description:="Key to Employee table for ref to copy in OurRef",
           ShortName:="Angestelltenkey",
           Prompt:="Key zu Angestellten",
           AutoGenerateField:=False,
           AutoGenerateFilter:=False)>
  <Ixtelix.Data.EntityMemberMetadata(FieldName:="OurRefKey",
           Usage:=Ixtelix.Data.Usage.Hidden,
           NoSearch:=True,
           NoFilter:=True,
           IsForeignKey:=True,
           PkTableName:="tblEmployees",
           PkFieldName:="Key")>
  <Editable(False)>
  <Browsable(False)>
  Public Property OurRefKey As Guid?
    Get
      ' Nullable key into tblEmployees. It is stored separately from the OurRef text column, and
      ' this getter reads only the key.
      Return GetRowValue(Of Guid?)("OurRefKey")
    End Get
    Set(value As Guid?)
      ' Writes only the key and names the OurRefObj slot; the OurRef column is not changed here,
      ' so any copying into OurRef has to happen elsewhere.
      SetRowValue("OurRefKey", value, "OurRefObj")
    End Set
  End Property

  ''' <summary>
  ''' Key to Employee table for ref to copy in OurRef
  ''' <para>Feld: OurRefKey</para>
  ''' <para>&lt;caption=Angestelltenkey&gt; &lt;fielduse=hidden&gt; &lt;prompt=Key zu Angestellten&gt; &lt;sort13=&gt; &lt;sort=23&gt;</para>
  ''' </summary>
  <DisplayName("Angestelltenkey")>
  <Description("Feld: OurRefKey. Key to Employee table for ref to copy in OurRef <caption=Angestelltenkey> <fielduse=hidden> <prompt=Key zu Angestellten> <sort13=> <sort=23>")>
  <Display(Name:="Angestelltenkey",
           Description:="Key to Employee table for ref to copy in OurRef",
           ShortName:="Angestelltenkey",
           Prompt:="Key zu Angestellten",
           Order:=23,
           AutoGenerateField:=False,
           AutoGenerateFilter:=False)>
  <Ixtelix.Data.EntityMemberMetadata(FieldName:="OurRefKey",
           Usage:=Ixtelix.Data.Usage.Hidden,
           NoSearch:=True,
           NoFilter:=True,
           IsForeignKey:=True,
           PkTableName:="tblEmployees",
           PkFieldName:="Key")>
  <Editable(True)>
  <Browsable(True)>
  Public ReadOnly Property OurRefObj As Ixtelix.Data.DataRowObject
    Get
      ' Employee lookup uses the same cache-on-empty pattern as the address lookups, but on the
      ' OurRefObj slot.
      If IsNothing(GetRelObject(Of Ixtelix.Data.DataRowObject)("OurRefObj")) Then
        ' Guards on Manager, Application and BaseDataManager rather than AddressManager, because
        ' employees are held by BaseDataManager; any missing link returns Nothing uncached.
        If IsNothing(Manager) Then Return Nothing
        If IsNothing(Manager.Application) Then Return Nothing
        If IsNothing(Manager.Application.BaseDataManager) Then Return Nothing
        ' Finds the employee in BaseDataManager.Employees whose Key equals OurRefKey and stores
        ' the result in the slot.
        SetRelObject("OurRefObj", Manager.Application.BaseDataManager.Employees.FindItem("Key", OurRefKey))
      End If
      ' Returns the cached employee row or Nothing.
      Return GetRelObject(Of Ixtelix.Data.DataRowObject)("OurRefObj")
    End Get
  End Property

  ''' <summary>
  ''' our reference
  ''' <para>Feld: OurRef</para>
  ''' <para>&lt;caption=u / Zeichen&gt; &lt;fielduse=edit&gt; &lt;prompt=Unsere eigene Referenz&gt; &lt;sort=24&gt;</para>
  ''' </summary>
  <DisplayName("u / Zeichen")>
  <Description("Feld: OurRef. our reference <caption=u / Zeichen> <fielduse=edit> <prompt=Unsere eigene Referenz> <sort=24>")>
  <Display(Name:="u / Zeichen",
           Description:="our reference",
           ShortName:="u / Zeichen",
           Prompt:="Unsere eigene Referenz",
           Order:=24,
           AutoGenerateField:=True,
           AutoGenerateFilter:=True)>
  <Ixtelix.Data.EntityMemberMetadata(FieldName:="OurRef",
           Usage:=Ixtelix.Data.Usage.Edit,
           MaxLength:=50)>
  <Editable(True)>
  <Browsable(True)>
  Public Property OurRef As String
    Get
      ' Free-text reference column; its 50-character limit is declared in metadata only, and this
      ' getter returns the stored string unchanged, including Nothing.
      Return GetRowValue(Of String)("OurRef")
    End Get
    Set(value As String)
      ' Passes the string straight through, with no trimming or length check, and no relation slot
      ' since this is plain text.
      SetRowValue("OurRef", value)
    End Set
  End Property

  ''' <summary>
  ''' your reference
  ''' <para>Feld: YourRef</para>
  ''' <para>&lt;caption=I / Zeichen&gt; &lt;fielduse=edit&gt; &lt;prompt=Referenz des Kunden&gt; &lt;sort=25&gt;</para>
  ''' </summary>
  <DisplayName("I / Zeichen")>
  <Description("Feld: YourRef. your reference <caption=I / Zeichen> <fielduse=edit> <prompt=Referenz des Kunden> <sort=25>")>
  <Display(Name:="I / Zeichen",
           Description:="your reference",
           ShortName:="I / Zeichen",
           Prompt:="Referenz des Kunden",
           Order:=25,
           AutoGenerateField:=True,
           AutoGenerateFilter:=True)>
  <Ixtelix.Data.EntityMemberMetadata(FieldName:="YourRef",
           Usage:=Ixtelix.Data.Usage.Edit,
           MaxLength:=50)>
  <Editable(True)>
  <Browsable(True)>
  Public Property YourRef As String
    Get
      ' Customer's own reference text, read as stored; 50 characters is the declared metadata
      ' limit.
      Return GetRowValue(Of String)("YourRef")
    End Get
    Set(value As String)
      ' Stored unchanged; any length limit would have to be enforced by whatever consumes the
      ' metadata or by the data layer.
      SetRowValue("YourRef", value)
    End Set
  End Property

  ''' <summary>
  ''' Order reference
  ''' <para>Feld: OrderRef</para>
  ''' <para>&lt;caption=Bestellreferenz&gt; &lt;fielduse=edit&gt; &lt;prompt=Referenz zur Bestellung&gt; &lt;sort=26&gt;</para>
  ''' </summary>
  <DisplayName("Bestellreferenz")>
  <Description("Feld: OrderRef. Order reference <caption=Bestellreferenz> <fielduse=edit> <prompt=Referenz zur Bestellung> <sort=26>")>
  <Display(Name:="Bestellreferenz",
           Description:="Order reference",
           ShortName:="Bestellreferenz",
           Prompt:="Referenz zur Bestellung",
           Order:=26,
           AutoGenerateField:=True,
           AutoGenerateFilter:=True)>
  <Ixtelix.Data.EntityMemberMetadata(FieldName:="OrderRef",
           Usage:=Ixtelix.Data.Usage.Edit,
           MaxLength:=100)>
  <Editable(True)>
  <Browsable(True)>
  Public Property OrderRef As String
    Get
      ' Order reference allows up to 100 characters per metadata, twice the other reference
      ' fields, and is returned as stored.
      Return GetRowValue(Of String)("OrderRef")
    End Get
    Set(value As String)
      ' Written as given, with no relation slot and no validation in this setter.
      SetRowValue("OrderRef", value)
    End Set
  End Property

  ''' <summary>
  ''' project number
  ''' <para>Feld: ProjectNbr</para>
  ''' <para>&lt;caption=Projektnummer&gt; &lt;fielduse=edit&gt; &lt;prompt=Projektnummer&gt; &lt;sort=27&gt;</para>
  ''' </summary>
  <DisplayName("Projektnummer")>
  <Description("Feld: ProjectNbr. project number <caption=Projektnummer> <fielduse=edit> <prompt=Projektnummer> <sort=27>")>
  <Display(Name:="Projektnummer",
           Description:="project number",
           ShortName:="Projektnummer",
           Prompt:="Projektnummer",
           Order:=27,
           AutoGenerateField:=True,
           AutoGenerateFilter:=True)>
  <Ixtelix.Data.EntityMemberMetadata(FieldName:="ProjectNbr",
           Usage:=Ixtelix.Data.Usage.Edit,
           MaxLength:=50)>
  <Editable(True)>
  <Browsable(True)>
  Public Property ProjectNbr As String
    Get
      ' Project number is held as a string (up to 50 characters per metadata), so leading zeros or
      ' letters are kept exactly as entered.
      Return GetRowValue(Of String)("ProjectNbr")
    End Get
    Set(value As String)
      ' Stores the text unchanged; nothing here parses or checks it as a number.
      SetRowValue("ProjectNbr", value)
    End Set
  End Property

  ''' <summary>
  ''' notes to doc
  ''' <para>Feld: DocNotes</para>
  ''' <para>&lt;caption=Bemerkungen&gt; &lt;fielduse=edit&gt; &lt;prompt=Notizen zum Dokument&gt; &lt;sort=28&gt; &lt;rtf&gt;</para>
  ''' </summary>
  <DisplayName("Bemerkungen")>
  <Description("Feld: DocNotes. notes to doc <caption=Bemerkungen> <fielduse=edit> <prompt=Notizen zum Dokument> <sort=28> <rtf>")>
  <Display(Name:="Bemerkungen",
           Description:="notes to doc",
           ShortName:="Bemerkungen",
           Prompt:="Notizen zum Dokument",
           Order:=28,
           AutoGenerateField:=True,
           AutoGenerateFilter:=True)>
  <Ixtelix.Data.EntityMemberMetadata(FieldName:="DocNotes",
           Usage:=Ixtelix.Data.Usage.Edit,
           MaxLength:=8000,
           IsRtfText:=True)>
  <Editable(True)>
  <Browsable(True)>
  Public Property DocNotes As String
    Get
      ' Notes are held as RTF text (IsRtfText in metadata), so the returned string includes
      ' markup, and the 8000-character limit counts that markup, not just the visible text.
      Return GetRowValue(Of String)("DocNotes")
    End Get
    Set(value As String)
      ' Stores the RTF string as-is; callers must supply valid RTF themselves, because no
      ' conversion or length check happens here.
      SetRowValue("DocNotes", value)
    End Set
  End Property

End Class
