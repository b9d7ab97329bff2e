' Wraps one history detail line of a document as a typed object over a data row. Every scalar
' property reads and writes one named column through the inherited GetRowValue and SetRowValue.
' The attributes on each property give the data layer and grids the column name, order,
' visibility, length and key role. Each foreign-key column appears twice: once as a hidden raw
' key, and once as a browsable related object. That object is found on first read through a
' manager reached from Manager, then cached under a relation name that the key's setter also
' passes to SetRowValue. Nothing is calculated here: totals, VAT and discounts are stored exactly
' as set, and the validation and save hooks accept every row.
Imports Ixtelix.Data
Imports System.ComponentModel
Imports System.ComponentModel.DataAnnotations

''' <summary>
''' Binds the type to table tblDocDetailHist and data table DocDetailHist, with server-side
''' filtering and PosiSort as the default sort, so lines list in their internal order rather than by
''' the printed PosiNbr. GridEditable(True) allows grid editing, and the Editable and Browsable
''' flags on each property then decide which columns take part.
''' </summary>
<DisplayName("History-Fakturadetails")>
<Description("Tabelle: tblDocDetailHist. Table holding the details of documents from the DocHdrHist like innvoices, quotes, delivery papers, e.g.")>
<EntityClassMetadata(TableName:="tblDocDetailHist",
                DataTableName:="DocDetailHist",
                ConflictOption:=ConflictOption.OverwriteChanges,
                FilteringOnServer:=True,
                DefaultSort:="PosiSort")>
  <GridEditable(True)>
  Public Class DocDetailHist
  Inherits DataRowObject(Of InvoiceManager)

  ''' <summary>
  ''' Returns ObjectNbr unchanged, so two lines that share an object number print as the same text,
  ''' and a line without a number shows whatever that column read yields.
  ''' </summary>
  Public Overrides Function ToString() As String
          Return ObjectNbr
      End Function

      ''' <summary>
      ''' Always returns True, so no field, range or relation check in this class ever rejects a
      ''' row. Negative quantities, or a VatCode with no matching tax row, go through as given.
      ''' </summary>
      Protected Overrides Function Validating() As Boolean
          Return True
      End Function

      ''' <summary>
      ''' Reports success without touching any other table, so deleting a history detail leaves its
      ''' header, part, object item, unit and tax rows as they are.
      ''' </summary>
      Protected Overrides Function DeleteReferenceData() As Boolean
          Return True
      End Function

      ''' <summary>
      ''' Likewise reports success without writing any related row, so header, part and lookup
      ''' records are never saved from here.
      ''' </summary>
      Protected Overrides Function SaveReferenceData() As Boolean
          Return True
      End Function

      ''' <summary>
      ''' Primary key of the row. It is hidden from grids, search and filters, and it has no setter
      ''' here, so its value only ever comes from the underlying row.
      ''' </summary>
      <DisplayName("Key")>
      <Display(Name:="Key", ShortName:="Key", Order:=1, AutoGenerateField:=False, AutoGenerateFilter:=False)>
      <Description("Feld: Key. <caption=Key> <fielduse=hidden> <prompt=> <sort=1>")>
      <EntityMemberMetadata(FieldName:="Key", Usage:=Usage.Hidden, NoSearch:=True, NoFilter:=True, IsPrimaryKey:=True)>
      <Editable(True)>
      <Browsable(False)>
      Public ReadOnly Property Key As Guid
          Get
              Return GetRowValue(Of Guid)("Key")
          End Get
      End Property

      ''' <summary>
      ''' Raw Guid link to the header in tblDocHdrHist, hidden and not editable. The DocHdrHist
      ''' property below repeats the same column metadata in browsable form and is what users see.
      ''' </summary>
      <DisplayName("Header Key")>
      <Display(Name:="Header Key", Description:="Key to header table", ShortName:="Header Key", AutoGenerateField:=False, AutoGenerateFilter:=False)>
      <Description("Feld: DocHdrHistKey. Key to header table <caption=Header Key> <fielduse=hidden> <prompt=> <sort=2>")>
      <EntityMemberMetadata(FieldName:="DocHdrHistKey", Usage:=Usage.Hidden, NoSearch:=True, NoFilter:=True, IsForeignKey:=True, PkTableName:="tblDocHdrHist", PkFieldName:="Key")>
      <Editable(False)>
      <Browsable(False)>
      Public Property DocHdrHistKey As Guid
          Get
              Return GetRowValue(Of Guid)("DocHdrHistKey")
          End Get
          Set(value As Guid)
              ' The third argument "DocHdrHist" is the same cache key the DocHdrHist property
              ' reads, which links a change of this key to that cached header object.
              SetRowValue(Of Guid)("DocHdrHistKey", value, "DocHdrHist")
          End Set
      End Property

      ''' <summary>
      ''' Same DocHdrHistKey column, but exposed as the resolved header object with Order 2, so
      ''' grids show the header instead of a bare Guid.
      ''' </summary>
      <DisplayName("Header Key")>
      <Display(Name:="Header Key", Description:="Key to header table", ShortName:="Header Key", Order:=2, AutoGenerateField:=False, AutoGenerateFilter:=False)>
      <Description("Feld: DocHdrHistKey. Key to header table <caption=Header Key> <fielduse=hidden> <prompt=> <sort=2>")>
      <EntityMemberMetadata(FieldName:="DocHdrHistKey", Usage:=Usage.Hidden, NoSearch:=True, NoFilter:=True, IsForeignKey:=True, PkTableName:="tblDocHdrHist", PkFieldName:="Key")>
      <Editable(True)>
      <Browsable(True)>
      Public ReadOnly Property DocHdrHist As DocHdrHist
          Get
              ' Lazy lookup: only when nothing is cached under "DocHdrHist" does it search the
              ' manager's DocHdrHists for the item whose Key equals DocHdrHistKey.
              If GetRelObject(Of DocHdrHist)("DocHdrHist") Is Nothing Then
                  ' Without a manager there is nowhere to search, so Nothing is returned and
                  ' nothing is cached. A later read, once a manager is present, tries again.
                  If Me.Manager Is Nothing Then Return Nothing
                  ' When FindItem yields Nothing, the cache still reads as Nothing, so the search
                  ' repeats on every access until a header is found.
                  SetRelObject("DocHdrHist", Me.Manager.DocHdrHists.FindItem("Key", DocHdrHistKey))
              End If
              ' Reads back from the cache instead of returning the FindItem result directly, so
              ' callers get exactly what SetRelObject holds.
              Return GetRelObject(Of DocHdrHist)("DocHdrHist")
          End Get
      End Property

  <DisplayName("Lt")>
  <Display(Name:="Lt",
               Description:="Type of Line can be: 1=textual line; 2=Article; 3=manual article ; 4=summing line ; 5=Titel line ; 6=New page ; 7=ObjectItem",
               ShortName:="Lt",
               Prompt:="Typ der Positionszeile", Order:=3, AutoGenerateField:=False, AutoGenerateFilter:=False)>
      <Description("Feld: LineType. Type of Line can be: 1=textual line; 2=Article; 3=manual article ; 4=summing line ; 5=Titel line ; 6=New page ; 7=ObjectItem <caption=Lt> <fielduse=hidden> <prompt=Typ der Positionszeile> <sort=3>")>
  <EntityMemberMetadata(FieldName:="LineType", Usage:=Usage.Hidden, NoSearch:=True, NoFilter:=True)>
  <Editable(True)>
  <Browsable(True)>
  Public Property LineType As Api.Invoice.LineType
    Get
      ' LineType.Article is handed to GetRowValue as the fallback, so a line whose LineType column
      ' is empty reads as an article line rather than a text or summing line.
      Return GetRowValue("LineType", Api.Invoice.LineType.Article)
    End Get
    Set(ByVal value As Api.Invoice.LineType)
      SetRowValue("LineType", value)
    End Set
  End Property

  <DisplayName("Sort")>
  <Display(Name:="Sort", Description:="Internal sorting order for detail ;", ShortName:="Sort", Prompt:="Typ der Positionszeile", Order:=4, AutoGenerateField:=False, AutoGenerateFilter:=False)>
  <Description("Feld: PosiSort. Internal sorting order for detail ; <caption=Sort> <fielduse=hidden> <prompt=Typ der Positionszeile> <sort=4>")>
  <EntityMemberMetadata(FieldName:="PosiSort", Usage:=Usage.Hidden, NoSearch:=True, NoFilter:=True)>
  <Editable(True)>
  <Browsable(True)>
  Public Property PosiSort As Int32
    Get
      ' This is the column the class sorts on by default, with 0 passed as the fallback. Three
      ' lines that were never given a PosiSort all read 0, so this column does not fix their order
      ' among themselves.
      Return GetRowValue("PosiSort", 0)
    End Get
    Set(ByVal value As Int32)
      SetRowValue("PosiSort", value)
    End Set
  End Property

  ''' <summary>
  ''' Nullable, unlike PosiSort: a line can carry no position number (Nothing) while still holding a
  ''' sort value, so the printed numbering and the ordering are kept in separate columns.
  ''' </summary>
  <DisplayName("Pos.")>
  <Display(Name:="Pos.", Description:="Automatic position number in the doc", ShortName:="Pos.", Prompt:="Position der Zeile in Dokument", Order:=5, AutoGenerateField:=True, AutoGenerateFilter:=True)>
  <Description("Feld: PosiNbr. Automatic position number in the doc <caption=Pos.> <fielduse=edit> <prompt=Position der Zeile in Dokument> <sort=5>")>
  <EntityMemberMetadata(FieldName:="PosiNbr", Usage:=Usage.Edit)>
  <Editable(True)>
  <Browsable(True)>
  Public Property PosiNbr As Int32?
    Get
      Return GetRowValue(Of Int32?)("PosiNbr")
    End Get
    Set(ByVal value As Int32?)
      SetRowValue(Of Int32?)("PosiNbr", value)
    End Set
  End Property

  ''' <summary>
  ''' Hidden nullable Guid into tblParts, so a line may have no part at all. The Part property below
  ''' is its browsable twin.
  ''' </summary>
  <DisplayName("Artikelschlüssel")>
  <Display(Name:="Artikelschlüssel", Description:="Article key as reference", ShortName:="Artikelschlüssel", Prompt:="Key des Artikels", AutoGenerateField:=False, AutoGenerateFilter:=False)>
  <Description("Feld: PartKey. Article key as reference <caption=Artikelschlüssel> <fielduse=hidden> <prompt=Key des Artikels> <sort=6>")>
  <EntityMemberMetadata(FieldName:="PartKey", Usage:=Usage.Hidden, NoSearch:=True, NoFilter:=True, IsForeignKey:=True, PkTableName:="tblParts", PkFieldName:="Key")>
  <Editable(False)>
  <Browsable(False)>
Public Property PartKey As Guid?
Get
	Return GetRowValue(Of Guid?)("PartKey")
End Get
Set(ByVal value As Guid?)
	' "Part" matches the cache key of the Part property, tying this key to the cached part object.
	SetRowValue(Of Guid?)("PartKey", value, "Part")
End Set
End Property

  <DisplayName("Artikelschlüssel")>
  <Display(Name:="Artikelschlüssel", Description:="Article key as reference", ShortName:="Artikelschlüssel", Prompt:="Key des Artikels", Order:=6, AutoGenerateField:=False, AutoGenerateFilter:=False)>
  <Description("Feld: PartKey. Article key as reference <caption=Artikelschlüssel> <fielduse=hidden> <prompt=Key des Artikels> <sort=6>")>
  <EntityMemberMetadata(FieldName:="PartKey", Usage:=Usage.Hidden, NoSearch:=True, NoFilter:=True, IsForeignKey:=True, PkTableName:="tblParts", PkFieldName:="Key")>
  <Editable(True)>
  <Browsable(True)>
  Public ReadOnly Property Part As DataRowObject
Get
	' Resolves the part only on a cache miss. Manager, Application and PartsManager are checked in
	' turn, and the first one that is Nothing ends the read with Nothing and no cache entry.
	If GetRelObject(Of DataRowObject)("Part") Is Nothing Then
		If Me.Manager Is Nothing Then Return Nothing
		If Me.Manager.Application Is Nothing Then Return Nothing
		If Me.Manager.Application.PartsManager Is Nothing Then Return Nothing
		' PartKey is passed as a nullable Guid. For a line without a part, the search runs with
		' Nothing as the value, and it runs again on each read for as long as the cache stays
		' empty.
		SetRelObject("Part", Me.Manager.Application.PartsManager.Parts.FindItem("Key", PartKey))
	End If
	Return GetRelObject(Of DataRowObject)("Part")
End Get
End Property

  ''' <summary>
  ''' Hidden nullable Guid into tblObjectItems, handled exactly like PartKey. Its browsable twin is
  ''' ObjectItem.
  ''' </summary>
  <DisplayName("Behälterschlüssell")>
  <Display(Name:="Behälterschlüssell", Description:="ObjectItem key as reference", ShortName:="Behälterschlüssell", Prompt:="Key des Behälters", AutoGenerateField:=False, AutoGenerateFilter:=False)>
  <Description("Feld: ObjectItemKey. ObjectItem key as reference <caption=Behälterschlüssell> <fielduse=hidden> <prompt=Key des Behälters> <sort=7>")>
  <EntityMemberMetadata(FieldName:="ObjectItemKey", Usage:=Usage.Hidden, NoSearch:=True, NoFilter:=True, IsForeignKey:=True, PkTableName:="tblObjectItems", PkFieldName:="Key")>
  <Editable(False)>
  <Browsable(False)>
Public Property ObjectItemKey As Guid?
Get
	Return GetRowValue(Of Guid?)("ObjectItemKey")
End Get
Set(ByVal value As Guid?)
	' "ObjectItem" matches the cache key read by the ObjectItem property.
	SetRowValue(Of Guid?)("ObjectItemKey", value, "ObjectItem")
End Set
End Property

  <DisplayName("Behälterschlüssell")>
  <Display(Name:="Behälterschlüssell", Description:="ObjectItem key as reference", ShortName:="Behälterschlüssell", Prompt:="Key des Behälters", Order:=7, AutoGenerateField:=False, AutoGenerateFilter:=False)>
  <Description("Feld: ObjectItemKey. ObjectItem key as reference <caption=Behälterschlüssell> <fielduse=hidden> <prompt=Key des Behälters> <sort=7>")>
  <EntityMemberMetadata(FieldName:="ObjectItemKey", Usage:=Usage.Hidden, NoSearch:=True, NoFilter:=True, IsForeignKey:=True, PkTableName:="tblObjectItems", PkFieldName:="Key")>
  <Editable(True)>
  <Browsable(True)>
  Public ReadOnly Property ObjectItem As DataRowObject
Get
	' Same three-step null guard as Part, because object items are reached through the same
	' PartsManager that owns the parts.
	If GetRelObject(Of DataRowObject)("ObjectItem") Is Nothing Then
		If Me.Manager Is Nothing Then Return Nothing
		If Me.Manager.Application Is Nothing Then Return Nothing
		If Me.Manager.Application.PartsManager Is Nothing Then Return Nothing
		' Searches PartsManager.ObjectItems on Key. As with parts, a miss leaves the cache empty,
		' so the lookup is retried on the next read.
		SetRelObject("ObjectItem", Me.Manager.Application.PartsManager.ObjectItems.FindItem("Key", ObjectItemKey))
	End If
	Return GetRelObject(Of DataRowObject)("ObjectItem")
End Get
End Property

  ''' <summary>
  ''' The 35-character limit applies to the text that ToString also returns, so anything relying on
  ''' that text sees at most 35 characters.
  ''' </summary>
  <DisplayName("Art.-Nr.")>
  <Display(Name:="Art.-Nr.", Description:="Artikelnumber as reference", ShortName:="Art.-Nr.", Prompt:="Artikel-, manuelle- oder Behälter-Nr.", Order:=8, AutoGenerateField:=True, AutoGenerateFilter:=True)>
  <Description("Feld: ObjectNbr. Artikelnumber as reference <caption=Art.-Nr.> <fielduse=edit> <prompt=Artikel-, manuelle- oder Behälter-Nr.> <sort=8>")>
  <EntityMemberMetadata(FieldName:="ObjectNbr", Usage:=Usage.Edit, MaxLength:=35)>
  <Editable(True)>
  <Browsable(True)>
Public Property ObjectNbr As String
Get
	Return GetRowValue(Of String)("ObjectNbr")
End Get
Set(ByVal value As String)
	SetRowValue(Of String)("ObjectNbr", value)
End Set
End Property

  ''' <summary>
  ''' Rich-text form of the line description, hidden and up to 8000 characters. Nothing in this
  ''' class keeps it in step with PartNameRaw: setting one leaves the other unchanged.
  ''' </summary>
  <DisplayName("Bezeichnung")>
  <Display(Name:="Bezeichnung", Description:="Partsname copied from parts or possibly overwriten by manual input", ShortName:="Bezeichnung", Prompt:="Beschreibung der Zeile (Artkel, Text, etc.)", Order:=9, AutoGenerateField:=False, AutoGenerateFilter:=False)>
  <Description("Feld: PartName. Partsname copied from parts or possibly overwriten by manual input <caption=Bezeichnung> <fielduse=hidden> <prompt=Beschreibung der Zeile (Artkel, Text, etc.)> <rtf> <sort=9>")>
  <EntityMemberMetadata(FieldName:="PartName", Usage:=Usage.Hidden, MaxLength:=8000, NoSearch:=True, NoFilter:=True, IsRtfText:=True)>
  <Editable(True)>
  <Browsable(True)>
Public Property PartName As String
Get
	Return GetRowValue(Of String)("PartName")
End Get
Set(ByVal value As String)
	SetRowValue(Of String)("PartName", value)
End Set
End Property

''' <summary>
''' Shares the caption "Bezeichnung" with PartName but is the edit-usage, generated and filterable
''' column. In a grid, only Order and usage tell the two apart.
''' </summary>
<DisplayName("Bezeichnung")>
<Display(Name:="Bezeichnung", Description:="Partsname copied from parts or possibly overwriten by manual input in raw format", ShortName:="Bezeichnung", Prompt:="Beschreibung der Zeile (Artkel, Text, etc.)", Order:=10, AutoGenerateField:=True, AutoGenerateFilter:=True)>
  <Description("Feld: PartNameRaw. Partsname copied from parts or possibly overwriten by manual input in raw format <caption=Bezeichnung> <fielduse=edit> <prompt=Beschreibung der Zeile (Artkel, Text, etc.)> <sort=10>")>
  <EntityMemberMetadata(FieldName:="PartNameRaw", Usage:=Usage.Edit, MaxLength:=8000)>
  <Editable(True)>
  <Browsable(True)>
Public Property PartNameRaw As String
Get
	Return GetRowValue(Of String)("PartNameRaw")
End Get
Set(ByVal value As String)
	SetRowValue(Of String)("PartNameRaw", value)
End Set
End Property

  ''' <summary>
  ''' Nullable, so a line without a date reads Nothing rather than a placeholder date, unlike
  ''' DateEdited below.
  ''' </summary>
  <DisplayName("Datum")>
  <Display(Name:="Datum", ShortName:="Datum", Prompt:="Datum", Order:=11, AutoGenerateField:=True, AutoGenerateFilter:=True)>
  <Description("Feld: DetailDate. <caption=Datum> <fielduse=edit> <prompt=Datum> <sort=11> <rtf>")>
  <EntityMemberMetadata(FieldName:="DetailDate", Usage:=Usage.Edit, IsRtfText:=True)>
  <Editable(True)>
  <Browsable(True)>
Public Property DetailDate As Date?
Get
	Return GetRowValue(Of Date?)("DetailDate")
End Get
Set(ByVal value As Date?)
	SetRowValue(Of Date?)("DetailDate", value)
End Set
End Property

  ''' <summary>
  ''' String key into tblUnits matched on UCode, not on a Guid Key like the other relations here. It
  ''' is limited to 8 characters.
  ''' </summary>
  <DisplayName("ME")>
  <Display(Name:="ME", Description:="Type of units like Hours, pieces, etc.", ShortName:="ME", Prompt:="Mengeneinheit z.B. Stck; Std, etc.", AutoGenerateField:=False, AutoGenerateFilter:=False)>
  <Description("Feld: UnitCode. Type of units like Hours, pieces, etc. <caption=ME> <fielduse=edit> <prompt=Mengeneinheit z.B. Stck; Std, etc.> <sort=12>")>
  <EntityMemberMetadata(FieldName:="UnitCode", Usage:=Usage.Edit, MaxLength:=8, NoSearch:=True, NoFilter:=True, IsForeignKey:=True, PkTableName:="tblUnits", PkFieldName:="UCode")>
  <Editable(False)>
  <Browsable(False)>
Public Property UnitCode As String
Get
	Return GetRowValue(Of String)("UnitCode")
End Get
Set(ByVal value As String)
	' "UnitCodeObj" ties this code to the cached unit object read by UnitCodeObj.
	SetRowValue(Of String)("UnitCode", value, "UnitCodeObj")
End Set
End Property

  ''' <summary>
  ''' Unlike the raw UnitCode metadata, this twin leaves out NoFilter while keeping NoSearch, so the
  ''' unit column differs from its raw key in that one flag.
  ''' </summary>
  <DisplayName("ME")>
  <Display(Name:="ME", Description:="Type of units like Hours, pieces, etc.", ShortName:="ME", Prompt:="Mengeneinheit z.B. Stck; Std, etc.", Order:=12, AutoGenerateField:=True, AutoGenerateFilter:=True)>
  <Description("Feld: UnitCode. Type of units like Hours, pieces, etc. <caption=ME> <fielduse=edit> <prompt=Mengeneinheit z.B. Stck; Std, etc.> <sort=12>")>
  <EntityMemberMetadata(FieldName:="UnitCode", Usage:=Usage.Edit, MaxLength:=8, NoSearch:=True, IsForeignKey:=True, PkTableName:="tblUnits", PkFieldName:="UCode")>
  <Editable(True)>
  <Browsable(True)>
  Public ReadOnly Property UnitCodeObj As DataRowObject
Get
	' Units live under Application.BaseDataManager, so the null guard walks Manager, Application
	' and BaseDataManager before any search is made.
	If GetRelObject(Of DataRowObject)("UnitCodeObj") Is Nothing Then
		If Me.Manager Is Nothing Then Return Nothing
		If Me.Manager.Application Is Nothing Then Return Nothing
		If Me.Manager.Application.BaseDataManager Is Nothing Then Return Nothing
		' Matches UnitCode against the UCode column of Units. A Nothing or unmatched code leaves
		' the cache empty, so the search repeats on each read.
		SetRelObject("UnitCodeObj", Me.Manager.Application.BaseDataManager.Units.FindItem("UCode", UnitCode))
	End If
	Return GetRelObject(Of DataRowObject)("UnitCodeObj")
End Get
End Property

<DisplayName("Menge")>
<Display(Name:="Menge", Description:="Amount of the parts", ShortName:="Menge", Prompt:="Anzahl Artikel/Behälter", Order:=13, AutoGenerateField:=True, AutoGenerateFilter:=True)>
  <Description("Feld: PartUnits. Amount of the parts <caption=Menge> <fielduse=edit> <prompt=Anzahl Artikel/Behälter> <sort=13>")>
  <EntityMemberMetadata(FieldName:="PartUnits", Usage:=Usage.Edit)>
  <Editable(True)>
  <Browsable(True)>
Public Property PartUnits As Single
Get
	' The quantity is a Single while every money column is Decimal. Combining the two requires
	' converting one side, and a quantity such as 0.1 is held only approximately as a Single.
	Return GetRowValue(Of Single)("PartUnits", 0)
End Get
Set(ByVal value As Single)
	SetRowValue(Of Single)("PartUnits", value)
End Set
End Property

  <DisplayName("VP")>
  <Display(Name:="VP", Description:="singleprice sale", ShortName:="VP", Prompt:="Verkaufspreis", Order:=14, AutoGenerateField:=True, AutoGenerateFilter:=True)>
  <Description("Feld: RetailPrice. singleprice sale <caption=VP> <fielduse=edit> <prompt=Verkaufspreis> <sort=14>")>
  <EntityMemberMetadata(FieldName:="RetailPrice", Usage:=Usage.Edit, MaxLength:=19)>
  <Editable(True)>
  <Browsable(True)>
Public Property RetailPrice As Decimal
Get
	' Unit sale price. The 0.0 fallback is converted to Decimal 0, so an empty column reads as a
	' zero price rather than failing.
	Return GetRowValue(Of Decimal)("RetailPrice", 0.0)
End Get
Set(ByVal value As Decimal)
	SetRowValue(Of Decimal)("RetailPrice", value)
End Set
End Property

  <DisplayName("Rab.")>
  <Display(Name:="Rab.", Description:="Discount %", ShortName:="Rab.", Prompt:="Rabatt in Prozenten", Order:=15, AutoGenerateField:=True, AutoGenerateFilter:=True)>
  <Description("Feld: DiscountPct. Discount % <caption=Rab.> <fielduse=edit> <prompt=Rabatt in Prozenten> <sort=15>")>
  <EntityMemberMetadata(FieldName:="DiscountPct", Usage:=Usage.Edit)>
  <Editable(True)>
  <Browsable(True)>
Public Property DiscountPct As Single
Get
	' Percentage kept in its own column. Nothing here derives DiscountAmt from it, so 10 percent
	' on a price of 200 does not by itself turn DiscountAmt into 20.
	Return GetRowValue(Of Single)("DiscountPct", 0)
End Get
Set(ByVal value As Single)
	SetRowValue(Of Single)("DiscountPct", value)
End Set
End Property

  <DisplayName("Rab. Fr.")>
  <Display(Name:="Rab. Fr.", Description:="Discount in Ammount", ShortName:="Rab. Fr.", Prompt:="Rabattbetrag", Order:=16, AutoGenerateField:=True, AutoGenerateFilter:=True)>
  <Description("Feld: DiscountAmt. Discount in Ammount <caption=Rab. Fr.> <fielduse=edit> <prompt=Rabattbetrag> <sort=16>")>
  <EntityMemberMetadata(FieldName:="DiscountAmt", Usage:=Usage.Edit, MaxLength:=19)>
  <Editable(True)>
  <Browsable(True)>
Public Property DiscountAmt As Decimal
Get
	' Absolute discount, stored independently of DiscountPct. Both can hold values at once, and
	' this class does not reconcile them.
	Return GetRowValue(Of Decimal)("DiscountAmt", 0.0)
End Get
Set(ByVal value As Decimal)
	SetRowValue(Of Decimal)("DiscountAmt", value)
End Set
End Property

  ''' <summary>
  ''' String key into tblTaxes matched on TaxCode, up to 10 characters. Setting it goes through
  ''' SetRowValue with the relation name "VatCodeObj".
  ''' </summary>
  <DisplayName("MC")>
  <Display(Name:="MC", Description:="VAT Code from vat table stored in this table", ShortName:="MC", Prompt:="Mehwertsteuercode", AutoGenerateField:=False, AutoGenerateFilter:=False)>
  <Description("Feld: VatCode. VAT Code from vat table stored in this table <caption=MC> <fielduse=edit> <prompt=Mehwertsteuercode> <sort=17>")>
  <EntityMemberMetadata(FieldName:="VatCode", Usage:=Usage.Edit, MaxLength:=10, NoSearch:=True, NoFilter:=True, IsForeignKey:=True, PkTableName:="tblTaxes", PkFieldName:="TaxCode")>
  <Editable(False)>
  <Browsable(False)>
Public Property VatCode As String
Get
	Return GetRowValue(Of String)("VatCode")
End Get
Set(ByVal value As String)
	SetRowValue(Of String)("VatCode", value, "VatCodeObj")
End Set
End Property

  ''' <summary>
  ''' Browsable twin of VatCode. As with UnitCodeObj, its metadata sets NoSearch but not NoFilter.
  ''' </summary>
  <DisplayName("MC")>
  <Display(Name:="MC", Description:="VAT Code from vat table stored in this table", ShortName:="MC", Prompt:="Mehwertsteuercode", Order:=17, AutoGenerateField:=True, AutoGenerateFilter:=True)>
  <Description("Feld: VatCode. VAT Code from vat table stored in this table <caption=MC> <fielduse=edit> <prompt=Mehwertsteuercode> <sort=17>")>
  <EntityMemberMetadata(FieldName:="VatCode", Usage:=Usage.Edit, MaxLength:=10, NoSearch:=True, IsForeignKey:=True, PkTableName:="tblTaxes", PkFieldName:="TaxCode")>
  <Editable(True)>
  <Browsable(True)>
  Public ReadOnly Property VatCodeObj As DataRowObject
Get
	' Taxes are reached through Application.FinancialManager, so all three links must be present
	' before the lookup runs. Otherwise Nothing is returned without caching.
	If GetRelObject(Of DataRowObject)("VatCodeObj") Is Nothing Then
		If Me.Manager Is Nothing Then Return Nothing
		If Me.Manager.Application Is Nothing Then Return Nothing
		If Me.Manager.Application.FinancialManager Is Nothing Then Return Nothing
		' Searches Taxes on TaxCode with the stored VatCode. The match is cached under
		' "VatCodeObj", the same name VatCode's setter passes.
		SetRelObject("VatCodeObj", Me.Manager.Application.FinancialManager.Taxes.FindItem("TaxCode", VatCode))
	End If
	Return GetRelObject(Of DataRowObject)("VatCodeObj")
End Get
End Property

  <DisplayName("MwSt. %")>
  <Display(Name:="MwSt. %", Description:="Vat in %", ShortName:="MwSt. %", Prompt:="Mehrwertsteuer in Prozenten", Order:=18, AutoGenerateField:=True, AutoGenerateFilter:=True)>
  <Description("Feld: VatPct. Vat in % <caption=MwSt. %> <fielduse=edit> <prompt=Mehrwertsteuer in Prozenten> <sort=18>")>
  <EntityMemberMetadata(FieldName:="VatPct", Usage:=Usage.Edit)>
  <Editable(True)>
  <Browsable(True)>
Public Property VatPct As Single
Get
	' The rate lives in its own column, separate from the tax row found through VatCodeObj, so the
	' line keeps the percentage written on it even if the tax table changes later.
	Return GetRowValue(Of Single)("VatPct", 0)
End Get
Set(ByVal value As Single)
	SetRowValue(Of Single)("VatPct", value)
End Set
End Property

  <DisplayName("Berechnete MwSt.")>
  <Display(Name:="Berechnete MwSt.", Description:="calculated VAT amount", ShortName:="Berechnete MwSt.", Prompt:="Berechneter Mehrertsteuersatz", Order:=19, AutoGenerateField:=True, AutoGenerateFilter:=True)>
  <Description("Feld: VatAmt. calculated VAT amount <caption=Berechnete MwSt.> <fielduse=edit> <prompt=Berechneter Mehrertsteuersatz> <sort=19>")>
  <EntityMemberMetadata(FieldName:="VatAmt", Usage:=Usage.Edit, MaxLength:=19)>
  <Editable(True)>
  <Browsable(True)>
Public Property VatAmt As Decimal
Get
	' Stored amount, never recomputed here from VatPct and the line total, so it holds whatever
	' value was last assigned.
	Return GetRowValue(Of Decimal)("VatAmt", 0.0)
End Get
Set(ByVal value As Decimal)
	SetRowValue(Of Decimal)("VatAmt", value)
End Set
End Property

<DisplayName("Betrag")>
<Display(Name:="Betrag", Description:="summing price sale", ShortName:="Betrag", Prompt:="Gesamt für diese Position", Order:=20, AutoGenerateField:=True, AutoGenerateFilter:=True)>
<Description("Feld: RetailPriceTot. summing price sale <caption=Betrag> <fielduse=edit> <prompt=Gesamt für diese Position> <sort=20>")>
<EntityMemberMetadata(FieldName:="RetailPriceTot", Usage:=Usage.Edit, MaxLength:=19)>
<Editable(True)>
<Browsable(True)>
Public Property RetailPriceTot As Decimal
Get
	' Not derived in this class: a quantity of 3 at a RetailPrice of 10 does not by itself make
	' this 30. It holds exactly what was set.
	Return GetRowValue(Of Decimal)("RetailPriceTot", 0.0)
End Get
Set(ByVal value As Decimal)
	SetRowValue(Of Decimal)("RetailPriceTot", value)
End Set
End Property

<DisplayName("Lieferscheinnummer")>
<Display(Name:="Lieferscheinnummer", Description:="Field for delivery slip infos", ShortName:="Lieferscheinnummer", Prompt:="Lieferscheinnummer", Order:=21, AutoGenerateField:=True, AutoGenerateFilter:=True)>
<Description("Feld: DeliverySlipNumber. Field for delivery slip infos <caption=Lieferscheinnummer> <fielduse=edit> <prompt=Lieferscheinnummer> <sort=21>")>
<EntityMemberMetadata(FieldName:="DeliverySlipNumber", Usage:=Usage.Edit, MaxLength:=25)>
<Editable(True)>
<Browsable(True)>
Public Property DeliverySlipNumber As String
Get
	' Free text of up to 25 characters, with no lookup or relation attached.
	Return GetRowValue(Of String)("DeliverySlipNumber")
End Get
Set(ByVal value As String)
	SetRowValue(Of String)("DeliverySlipNumber", value)
End Set
End Property

  <DisplayName("E-Kto")>
  <Display(Name:="E-Kto", Description:="Income Account", ShortName:="E-Kto", Prompt:="Ertragskonto", Order:=22, AutoGenerateField:=True, AutoGenerateFilter:=True)>
  <Description("Feld: IncAccount. Income Account <caption=E-Kto> <fielduse=edit> <prompt=Ertragskonto> <sort=22>")>
  <EntityMemberMetadata(FieldName:="IncAccount", Usage:=Usage.Edit, MaxLength:=25)>
  <Editable(True)>
  <Browsable(True)>
Public Property IncAccount As String
Get
	' The income account, like the expense account, cost center and profit center below, is a
	' plain string of up to 25 characters. None of them is resolved against another table here.
	Return GetRowValue(Of String)("IncAccount")
End Get
Set(ByVal value As String)
	SetRowValue(Of String)("IncAccount", value)
End Set
End Property

  <DisplayName("A-Kto")>
  <Display(Name:="A-Kto", Description:="Expens Account", ShortName:="A-Kto", Prompt:="Aufwandsskonto", Order:=23, AutoGenerateField:=True, AutoGenerateFilter:=True)>
  <Description("Feld: ExpAccount. Expens Account <caption=A-Kto> <fielduse=edit> <prompt=Aufwandsskonto> <sort=23>")>
  <EntityMemberMetadata(FieldName:="ExpAccount", Usage:=Usage.Edit, MaxLength:=25)>
  <Editable(True)>
  <Browsable(True)>
Public Property ExpAccount As String
Get
	Return GetRowValue(Of String)("ExpAccount")
End Get
Set(ByVal value As String)
	SetRowValue(Of String)("ExpAccount", value)
End Set
End Property

  <DisplayName("Kst")>
  <Display(Name:="Kst", Description:="Costcenter", ShortName:="Kst", Prompt:="Kostenstelle", Order:=24, AutoGenerateField:=True, AutoGenerateFilter:=True)>
  <Description("Feld: CostCenter. Costcenter <caption=Kst> <fielduse=edit> <prompt=Kostenstelle> <sort=24>")>
  <EntityMemberMetadata(FieldName:="CostCenter", Usage:=Usage.Edit, MaxLength:=25)>
  <Editable(True)>
  <Browsable(True)>
Public Property CostCenter As String
Get
	Return GetRowValue(Of String)("CostCenter")
End Get
Set(ByVal value As String)
	SetRowValue(Of String)("CostCenter", value)
End Set
End Property

  <DisplayName("Ktr")>
  <Display(Name:="Ktr", Description:="Expens Account", ShortName:="Ktr", Prompt:="Kostenträger oder Projekt", Order:=25, AutoGenerateField:=True, AutoGenerateFilter:=True)>
  <Description("Feld: ProfitCenter. Expens Account <caption=Ktr> <fielduse=edit> <prompt=Kostenträger oder Projekt> <sort=25>")>
  <EntityMemberMetadata(FieldName:="ProfitCenter", Usage:=Usage.Edit, MaxLength:=25)>
  <Editable(True)>
  <Browsable(True)>
Public Property ProfitCenter As String
Get
	Return GetRowValue(Of String)("ProfitCenter")
End Get
Set(ByVal value As String)
	SetRowValue(Of String)("ProfitCenter", value)
End Set
End Property

  <DisplayName("EP")>
  <Display(Name:="EP", Description:="Einkaufspreis", ShortName:="EP", Prompt:="Einkaufspreissummes", Order:=26, AutoGenerateField:=True, AutoGenerateFilter:=True)>
  <Description("Feld: PurchasePrice. Einkaufspreis <caption=EP> <fielduse=edit> <prompt=Einkaufspreissummes> <sort=26>")>
  <EntityMemberMetadata(FieldName:="PurchasePrice", Usage:=Usage.Edit, MaxLength:=19)>
  <Editable(True)>
  <Browsable(True)>
Public Property PurchasePrice As Decimal
Get
	' Unit purchase price, stored like RetailPrice with 0.0 as the Decimal fallback.
	Return GetRowValue(Of Decimal)("PurchasePrice", 0.0)
End Get
Set(ByVal value As Decimal)
	SetRowValue(Of Decimal)("PurchasePrice", value)
End Set
End Property

  <DisplayName("EP Betrag")>
  <Display(Name:="EP Betrag", Description:="Gesamteinkaufspreis", ShortName:="EP Betrag", Prompt:="Einkaufspreissummes gesamt", Order:=27, AutoGenerateField:=True, AutoGenerateFilter:=True)>
  <Description("Feld: PurchasePriceTot. Gesamteinkaufspreis <caption=EP Betrag> <fielduse=edit> <prompt=Einkaufspreissummes gesamt> <sort=27>")>
  <EntityMemberMetadata(FieldName:="PurchasePriceTot", Usage:=Usage.Edit, MaxLength:=19)>
  <Editable(True)>
  <Browsable(True)>
Public Property PurchasePriceTot As Decimal
Get
	' Stored purchase total, not computed from PurchasePrice and PartUnits anywhere in this class.
	Return GetRowValue(Of Decimal)("PurchasePriceTot", 0.0)
End Get
Set(ByVal value As Decimal)
	SetRowValue(Of Decimal)("PurchasePriceTot", value)
End Set
End Property

  <DisplayName("Sammelfakturalaufnummer")>
  <Display(Name:="Sammelfakturalaufnummer", Description:="Holds number of an invoice summary run", ShortName:="Sammelfakturalaufnummer", Prompt:="Nummer des Fakturasammellaufes", Order:=28, AutoGenerateField:=True, AutoGenerateFilter:=True)>
  <Description("Feld: InvSummaryRunNbr. Holds number of an invoice summary run <caption=Sammelfakturalaufnummer> <fielduse=view> <prompt=Nummer des Fakturasammellaufes> <sort=28>")>
  <EntityMemberMetadata(FieldName:="InvSummaryRunNbr", Usage:=Usage.View)>
  <Editable(False)>
  <Browsable(True)>
Public Property InvSummaryRunNbr As Nullable(Of Int32)
Get
	' Read-only in grids through Editable(False) and view usage, but the public setter still lets
	' code assign a run number. Nothing means the line belongs to no summary run.
	Return GetRowValue(Of Nullable(Of Int32))("InvSummaryRunNbr")
End Get
Set(ByVal value As Nullable(Of Int32))
	SetRowValue(Of Nullable(Of Int32))("InvSummaryRunNbr", value)
End Set
End Property

<DisplayName("Aenderungsdatum")>
<Display(Name:="Aenderungsdatum", ShortName:="Aenderungsdatum", Prompt:="Aenderungsdatum", Order:=30, AutoGenerateField:=True, AutoGenerateFilter:=True)>
<Description("Feld: DateEdited. <caption=Aenderungsdatum> <fielduse=view> <prompt=Aenderungsdatum> <sort=30>")>
<EntityMemberMetadata(FieldName:="DateEdited", Usage:=Usage.View)>
<Editable(False)>
<Browsable(True)>
Public ReadOnly Property DateEdited As DateTime
Get
    ' No setter, so only the underlying row supplies the value. An empty column reads as 1 January
    ' 1900 rather than failing or returning Nothing.
    Return GetRowValue(Of DateTime)("DateEdited", New DateTime(1900, 1, 1))
  End Get
End Property

<DisplayName("Erfasser")>
<Display(Name:="Erfasser", ShortName:="Erfasser", Prompt:="Erfasser", Order:=31, AutoGenerateField:=True, AutoGenerateFilter:=True)>
<Description("Feld: UserEdited. <caption=Erfasser> <fielduse=view> <prompt=Erfasser> <sort=31>")>
<EntityMemberMetadata(FieldName:="UserEdited", Usage:=Usage.View, MaxLength:=25)>
<Editable(False)>
<Browsable(True)>
Public ReadOnly Property UserEdited As String
Get
	' No setter, and "sys" is the fallback, so a row with no recorded user reads as "sys".
	Return GetRowValue(Of String)("UserEdited", "sys")
End Get
End Property

  <Obsolete("Bitte verwenden Sie ab sofort das Property ""Manager""!" & vbCrLf & "Please use the ""Manager"" property from now on!", False)>
<Browsable(False)>
<[ReadOnly](True)>
Public ReadOnly Property InvoiceManager As InvoiceManager
Get
	' Returns the same object as Manager. The False argument to Obsolete makes uses compile with a
	' warning rather than an error.
	Return Me.Manager
End Get
End Property

<Browsable(True)>
<[ReadOnly](True)>
Public ReadOnly Property Myself As DocDetailHist
Get
	' Returns the row object itself as a browsable read-only property, so a binding or grid column
	' that works by property path can reach the whole row.
	Return Me
End Get
End Property

End Class
