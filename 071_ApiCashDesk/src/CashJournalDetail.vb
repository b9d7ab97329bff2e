' CashJournalDetail wraps one row of the tblCashJournalDetail table, a single position of a cash
' journal. Each column is read and written through GetRowValue and SetRowValue on the
' DataRowObject base. Foreign keys are turned into related objects on first read: the lookup goes
' through the owning CashDeskManager, or through managers reached via Manager.Application, and the
' result is cached under a name that the matching key setter also passes to SetRowValue. Tax lives
' only in a field and never touches the row. GetNextPosNbr probes the manager's detail collection
' to find the lowest position number not yet used in this detail's journal.
Imports System.ComponentModel
Imports Ixtelix.Data
Imports Api.Financial

''' <summary>
''' The metadata binds the class to tblCashJournalDetail, filters on the server and sorts by PosNbr
''' by default, so lists follow the numbering that GetNextPosNbr hands out; GridEditable(False)
''' marks the rows as not editable in grids.
''' </summary>
<DisplayName("Journaldetails"), Description("Tabelle: tblCashJournalDetail. Details positions of cash journal")>
<GridEditable(False), EntityClassMetadata(TableName:="tblCashJournalDetail", DataTableName:="CashJournalDetail", ConflictOption:=ConflictOption.OverwriteChanges, FilteringOnServer:=True, DefaultSort:="PosNbr")>
Public Class CashJournalDetail
  Inherits DataRowObject(Of CashDeskManager)

  ''' <summary>
  ''' Held only in memory: no row column backs it, so a new instance starts with Nothing and the
  ''' value goes away with the object rather than being stored by SetRowValue.
  ''' </summary>
  Private _tax As Tax

#Region " Object properties "

  ''' <summary>
  ''' TaxObject
  ''' </summary>
  Public Property Tax As Tax
    Get
      Return _tax
    End Get
    Set(value As Tax)
      ' The check is by reference, so assigning the same Tax instance again raises no
      ' notification, while a different instance with equal content still does.
      If _tax Is value Then Return
      _tax = value
      ' The string must match the property name exactly, or bound controls listening for "Tax"
      ' will not refresh.
      OnPropertyChanged("Tax")
    End Set
  End Property

#End Region

  ''' <summary>
  ''' Returns 0 when the detail is not attached to a manager, since there is no collection to probe;
  ''' otherwise it searches from 1 upward, so gaps are reused: with 1, 2 and 4 taken in the journal,
  ''' the result is 3, not 5.
  ''' </summary>
  Public Function GetNextPosNbr() As Integer
    If Manager Is Nothing Then Return 0
    ' Starting at 1 instead of the current PosNbr is what makes the search fill the lowest gap.
    Return GetNextNumber(1)
  End Function

  ''' <summary>
  ''' Requires a non-Nothing Manager, which is why it is private and only reached after the check in
  ''' GetNextPosNbr. A start of 0 is raised to 1 so position numbers begin at one; other values,
  ''' negatives included, are used as given.
  ''' </summary>
  Private Function GetNextNumber(posNr As Integer) As Integer
    Dim number As Integer = posNr
    If number = 0 Then number = 1

    ' The check is scoped by CashJournalKey, so numbers are unique within one journal but may
    ' repeat across journals. Each taken number costs one ExistsPosNbr call, so with 1 to 5 taken
    ' the loop probes six times and returns 6.
    While Manager.CashJournalDetails.ExistsPosNbr(number, CashJournalKey)
      number += 1
    End While

    Return number
  End Function

  ''' <summary>
  ''' Get the name of the part
  ''' </summary>
  Public Overrides Function [ToString]() As String
    ' The grid and lists show the part name.
    Return PartName
  End Function

  ''' <summary>
  ''' Wird nicht aufgerufen, da ReadOnly
  ''' </summary>
  Protected Overrides Function Validating() As Boolean
    ' Returning True reports every row as valid, so no field rules are enforced for this class.
    Return True
  End Function

  ''' <summary>
  ''' Wird nicht aufgerufen, da ReadOnly
  ''' </summary>
  Protected Overrides Function DeleteReferenceData() As Boolean
    ' True signals success with nothing removed, so deleting a detail leaves its journal, part,
    ' unit and weighing rows alone.
    Return True
  End Function

  ''' <summary>
  ''' Wird nicht aufgerufen, da ReadOnly
  ''' </summary>
  Protected Overrides Function SaveReferenceData() As Boolean
    ' True signals success without writing anything besides the row itself, so Tax and the cached
    ' related objects are never saved from here.
    Return True
  End Function

#Region " Table Columns "

  <DisplayName("Key"), Description("Feld: Key. <caption=Key> <fielduse=hidden> <prompt=> <sort=1>")>
  <EntityMemberMetadata(FieldName:="Key", usage:=Usage.Hidden, NoSearch:=True, NoFilter:=True, IsPrimaryKey:=True)>
  <DataAnnotations.Display(name:="Key", ShortName:="Key", order:=1, AutoGenerateField:=False, AutoGenerateFilter:=False)>
  <DataAnnotations.Editable(True), Browsable(False)>
  Public ReadOnly Property Key As Guid
    Get
      ' Primary key of the row; there is no setter, so the key can only come from the underlying
      ' row.
      Return GetRowValue(Of Guid)("Key")
    End Get
  End Property

  <DisplayName("Key zu Journal"), Description("Feld: CashJournalKey. Key to journal <caption=Key zu Journal> <fielduse=edit> <prompt=Journalkey> <sort=2>")>
  <EntityMemberMetadata(FieldName:="CashJournalKey", usage:=Usage.Edit, NoSearch:=True, NoFilter:=True, IsForeignKey:=True, PkTableName:="tblCashJournal", PkFieldName:="Key")>
  <DataAnnotations.Display(name:="Key zu Journal", description:="Key to journal", ShortName:="Key zu Journal", prompt:="Journalkey", AutoGenerateField:=False, AutoGenerateFilter:=False)>
  <DataAnnotations.Editable(False), Browsable(False)>
  Public Property CashJournalKey As Guid
    Get
      ' Raw foreign key to tblCashJournal; it is hidden from the UI, and the CashJournal property
      ' shows the resolved journal instead.
      Return GetRowValue(Of Guid)("CashJournalKey")
    End Get
    Set(value As Guid)
      ' The third argument "CashJournal" is the same name the CashJournal getter uses for its
      ' cached object, linking the key to that cache.
      SetRowValue(Of Guid)("CashJournalKey", value, "CashJournal")
    End Set
  End Property

  ''' <summary>
  ''' Maps to the same CashJournalKey field as the key property, but is the visible, filterable
  ''' column, so grids show the journal object rather than a Guid.
  ''' </summary>
  <DisplayName("Key zu Journal"), Description("Feld: CashJournalKey. Key to journal <caption=Key zu Journal> <fielduse=edit> <prompt=Journalkey> <sort=2>")>
  <EntityMemberMetadata(FieldName:="CashJournalKey", usage:=Usage.Edit, NoSearch:=True, IsForeignKey:=True, PkTableName:="tblCashJournal", PkFieldName:="Key")>
  <DataAnnotations.Display(name:="Key zu Journal", description:="Key to journal", ShortName:="Key zu Journal", prompt:="Journalkey", order:=2, AutoGenerateField:=True, AutoGenerateFilter:=True)>
  <DataAnnotations.Editable(True), Browsable(True)>
  Public ReadOnly Property CashJournal As CashJournal
    Get
      ' The cache is tested for Nothing on every read, so a lookup that yields nothing is retried
      ' on the next read instead of being remembered.
      If GetRelObject(Of CashJournal)("CashJournal") Is Nothing Then
        ' A detailed not yet attached to a manager returns Nothing without caching anything, so
        ' the journal resolves once a manager is present.
        If Manager Is Nothing Then Return Nothing
        ' The lookup matches the journal's "Key" column against CashJournalKey in the manager's
        ' CashJournals collection.
        Call SetRelObject("CashJournal", Manager.CashJournals.FindItem("Key", CashJournalKey))
      End If

      ' Reads back from the cache instead of returning the lookup result directly, so the caller
      ' gets whatever SetRelObject stored.
      Return GetRelObject(Of CashJournal)("CashJournal")
    End Get
  End Property

  ''' <summary>
  ''' The metadata caps the weighing receipt number at 15 characters.
  ''' </summary>
  <DisplayName("Waage Beleg-Nr."), Description("Feld: WeighingRecipeNbr. <caption=Waage Beleg-Nr.> <fielduse=edit> <prompt=Waage Beleg-Nr.> <sort=3>")>
  <EntityMemberMetadata(FieldName:="WeighingRecipeNbr", usage:=Usage.Edit, maxLength:=15)>
  <DataAnnotations.Display(name:="Waage Beleg-Nr.", ShortName:="Waage Beleg-Nr.", prompt:="Waage Beleg-Nr.", order:=3, AutoGenerateField:=True, AutoGenerateFilter:=True)>
  <DataAnnotations.Editable(True), Browsable(True)>
  Public Property WeighingRecipeNbr As String
    Get
      Return GetRowValue(Of String)("WeighingRecipeNbr")
    End Get
    Set(value As String)
      SetRowValue(Of String)("WeighingRecipeNbr", value)
    End Set
  End Property

  <DisplayName("Waage Beleg-Datum."), Description("Feld: WeighingRecipeDate. <caption=Waage Beleg-Datum.> <fielduse=edit> <prompt=Waage Beleg-Datum.> <sort=4>")>
  <EntityMemberMetadata(FieldName:="WeighingRecipeDate", usage:=Usage.Edit)>
  <DataAnnotations.Display(name:="Waage Beleg-Datum.", ShortName:="Waage Beleg-Datum.", prompt:="Waage Beleg-Datum.", order:=4, AutoGenerateField:=True, AutoGenerateFilter:=True)>
  <DataAnnotations.Editable(True), Browsable(True)>
  Public Property WeighingRecipeDate As Date?
    Get
      ' Date? allows a detail with no weighing receipt to carry no date.
      Return GetRowValue(Of Date?)("WeighingRecipeDate")
    End Get
    Set(value As Date?)
      SetRowValue(Of Date?)("WeighingRecipeDate", value)
    End Set
  End Property

  <DisplayName("Key zur Waage"), Description("Feld: WeighingDataKey. Key to weighing device <caption=Key zur Waage> <fielduse=edit> <prompt=Waagekey> <sort=5>")>
  <EntityMemberMetadata(FieldName:="WeighingDataKey", usage:=Usage.Edit, NoSearch:=True, NoFilter:=True, IsForeignKey:=True, PkTableName:="tblWeighingData", PkFieldName:="Key")>
  <DataAnnotations.Display(name:="Key zur Waage", description:="Key to weighing device", ShortName:="Key zur Waage", prompt:="Waagekey", AutoGenerateField:=False, AutoGenerateFilter:=False)>
  <DataAnnotations.Editable(False), Browsable(False)>
  Public Property WeighingDataKey As Guid?
    Get
      ' Nullable because a detail need not come from a weighing; WeighingData is the resolved form
      ' of this key.
      Return GetRowValue(Of Guid?)("WeighingDataKey")
    End Get
    Set(value As Guid?)
      ' "WeighingData" is the cache name the WeighingData getter reads.
      SetRowValue(Of Guid?)("WeighingDataKey", value, "WeighingData")
    End Set
  End Property

  <DisplayName("Key zur Waage"), Description("Feld: WeighingDataKey. Key to weighing device <caption=Key zur Waage> <fielduse=edit> <prompt=Waagekey> <sort=5>")>
  <EntityMemberMetadata(FieldName:="WeighingDataKey", usage:=Usage.Edit, NoSearch:=True, IsForeignKey:=True, PkTableName:="tblWeighingData", PkFieldName:="Key")>
  <DataAnnotations.Display(name:="Key zur Waage", description:="Key to weighing device", ShortName:="Key zur Waage", prompt:="Waagekey", order:=5, AutoGenerateField:=True, AutoGenerateFilter:=True)>
  <DataAnnotations.Editable(True), Browsable(True)>
  Public ReadOnly Property WeighingData As DataRowObject
    Get
      ' Weighing data lives in another manager, reached through Manager.Application; each link in
      ' the chain is checked, so a missing application or weighing manager yields Nothing instead
      ' of an exception.
      If GetRelObject(Of DataRowObject)("WeighingData") Is Nothing Then
        If Manager Is Nothing Then Return Nothing
        If Manager.Application Is Nothing Then Return Nothing
        If Manager.Application.StationaryWeighingManager Is Nothing Then Return Nothing

        ' WeighingDataKey may be Nothing here, and it is passed to FindItem as is.
        Call SetRelObject("WeighingData", Manager.Application.StationaryWeighingManager.WeighingDatas.FindItem("Key", WeighingDataKey))
      End If

      ' Typed as the DataRowObject base, so callers must cast to use members of the weighing
      ' record.
      Return GetRelObject(Of DataRowObject)("WeighingData")
    End Get
  End Property

  <DisplayName("Detailpositionsnummer"), Description("Feld: PosNbr. Position Number <caption=Detailpositionsnummer> <fielduse=edit> <prompt=Eindeutige Positionsnummer> <sort=6>")>
  <EntityMemberMetadata(FieldName:="PosNbr", usage:=Usage.Edit)>
  <DataAnnotations.Display(name:="Detailpositionsnummer", description:="Position Number", ShortName:="Detailpositionsnummer", prompt:="Eindeutige Positionsnummer", order:=6, AutoGenerateField:=True, AutoGenerateFilter:=True)>
  <DataAnnotations.Editable(True), Browsable(True)>
  Public Property PosNbr As Integer
    Get
      ' 0 is passed as the default for this column; GetNextPosNbr also returns 0 when no number
      ' can be found.
      Return GetRowValue(Of Integer)("PosNbr", 0)
    End Get
    Set(value As Integer)
      ' Nothing here checks uniqueness, so callers that need a free number should take it from
      ' GetNextPosNbr first.
      SetRowValue(Of Integer)("PosNbr", value)
    End Set
  End Property

  <DisplayName("Artikel"), Description("Feld: PartKey. Key to parts table <caption=Artikel> <fielduse=edit> <prompt=Artikel> <sort=7>")>
  <EntityMemberMetadata(FieldName:="PartKey", usage:=Usage.Edit, NoSearch:=True, NoFilter:=True, IsForeignKey:=True, PkTableName:="tblParts", PkFieldName:="Key")>
  <DataAnnotations.Display(name:="Artikel", description:="Key to parts table", ShortName:="Artikel", prompt:="Artikel", AutoGenerateField:=False, AutoGenerateFilter:=False)>
  <DataAnnotations.Editable(False), Browsable(False)>
  Public Property PartKey As Guid?
    Get
      ' Nullable, so a position can carry a free-text PartName without a linked part.
      Return GetRowValue(Of Guid?)("PartKey")
    End Get
    Set(value As Guid?)
      ' "Part" is the cache name used by the Part getter.
      SetRowValue(Of Guid?)("PartKey", value, "Part")
    End Set
  End Property

  <DisplayName("Artikel"), Description("Feld: PartKey. Key to parts table <caption=Artikel> <fielduse=edit> <prompt=Artikel> <sort=7>")>
  <EntityMemberMetadata(FieldName:="PartKey", usage:=Usage.Edit, NoSearch:=True, IsForeignKey:=True, PkTableName:="tblParts", PkFieldName:="Key")>
  <DataAnnotations.Display(name:="Artikel", description:="Key to parts table", ShortName:="Artikel", prompt:="Artikel", order:=7, AutoGenerateField:=True, AutoGenerateFilter:=True)>
  <DataAnnotations.Editable(True), Browsable(True)>
  Public ReadOnly Property Part As DataRowObject
    Get
      ' Same lazy pattern as WeighingData, but through PartsManager; any missing link in the chain
      ' returns Nothing.
      If GetRelObject(Of DataRowObject)("Part") Is Nothing Then
        If Manager Is Nothing Then Return Nothing
        If Manager.Application Is Nothing Then Return Nothing
        If Manager.Application.PartsManager Is Nothing Then Return Nothing

        ' The part is matched on its "Key" column.
        Call SetRelObject("Part", Manager.Application.PartsManager.Parts.FindItem("Key", PartKey))
      End If

      Return GetRelObject(Of DataRowObject)("Part")
    End Get
  End Property

  <DisplayName("Artikelname"), Description("Feld: PartName. Partsname <caption=Artikelname> <fielduse=edit> <prompt=Bezeichnung des Artikels> <sort=8>")>
  <EntityMemberMetadata(FieldName:="PartName", usage:=Usage.Edit, maxLength:=8000)>
  <DataAnnotations.Display(name:="Artikelname", description:="Partsname", ShortName:="Artikelname", prompt:="Bezeichnung des Artikels", order:=8, AutoGenerateField:=True, AutoGenerateFilter:=True)>
  <DataAnnotations.Editable(True), Browsable(True)>
  Public Property PartName As String
    Get
      ' Also what ToString returns, so it is the text grids and lists show for a detail.
      Return GetRowValue(Of String)("PartName")
    End Get
    Set(value As String)
      SetRowValue(Of String)("PartName", value)
    End Set
  End Property

  <DisplayName("Mengeneinheit"), Description("Feld: UnitCode. Key Units <caption=Mengeneinheit> <fielduse=edit> <prompt=Mengenenheit des Eintrages> <sort=9>")>
  <EntityMemberMetadata(FieldName:="UnitCode", usage:=Usage.Edit, maxLength:=8, NoSearch:=True, NoFilter:=True, IsForeignKey:=True, PkTableName:="tblUnits", PkFieldName:="UCode")>
  <DataAnnotations.Display(name:="Mengeneinheit", description:="Key Units", ShortName:="Mengeneinheit", prompt:="Mengenenheit des Eintrages", AutoGenerateField:=False, AutoGenerateFilter:=False)>
  <DataAnnotations.Editable(False), Browsable(False)>
  Public Property UnitCode As String
    Get
      ' The unit key is a short code of at most 8 characters rather than a Guid.
      Return GetRowValue(Of String)("UnitCode")
    End Get
    Set(value As String)
      ' The cache name "UnitCodeObj" is the property name, not the column name, and has to match
      ' the getter below.
      SetRowValue(Of String)("UnitCode", value, "UnitCodeObj")
    End Set
  End Property

  <DisplayName("Mengeneinheit"), Description("Feld: UnitCode. Key Units <caption=Mengeneinheit> <fielduse=edit> <prompt=Mengenenheit des Eintrages> <sort=9>")>
  <EntityMemberMetadata(FieldName:="UnitCode", usage:=Usage.Edit, maxLength:=8, NoSearch:=True, IsForeignKey:=True, PkTableName:="tblUnits", PkFieldName:="UCode")>
  <DataAnnotations.Display(name:="Mengeneinheit", description:="Key Units", ShortName:="Mengeneinheit", prompt:="Mengenenheit des Eintrages", order:=9, AutoGenerateField:=True, AutoGenerateFilter:=True)>
  <DataAnnotations.Editable(True), Browsable(True)>
  Public ReadOnly Property UnitCodeObj As DataRowObject
    Get
      If GetRelObject(Of DataRowObject)("UnitCodeObj") Is Nothing Then
        If Manager Is Nothing Then Return Nothing
        If Manager.Application Is Nothing Then Return Nothing
        If Manager.Application.BaseDataManager Is Nothing Then Return Nothing

        ' Units are matched on their "UCode" column, not on "Key", because tblUnits is keyed by
        ' code.
        Call SetRelObject("UnitCodeObj", Manager.Application.BaseDataManager.Units.FindItem("UCode", UnitCode))
      End If

      Return GetRelObject(Of DataRowObject)("UnitCodeObj")
    End Get
  End Property

  <DisplayName("Anzahl"), Description("Feld: PartUnits. Nbr of Unit <caption=Anzahl> <fielduse=edit> <prompt=Anzahl/Menge> <sort=10>")>
  <EntityMemberMetadata(FieldName:="PartUnits", usage:=Usage.Edit)>
  <DataAnnotations.Display(name:="Anzahl", description:="Nbr of Unit", ShortName:="Anzahl", prompt:="Anzahl/Menge", order:=10, AutoGenerateField:=True, AutoGenerateFilter:=True)>
  <DataAnnotations.Editable(True), Browsable(True)>
  Public Property PartUnits As Single
    Get
      ' Quantities and percentages in this class are Single, while prices and money amounts are
      ' Decimal.
      Return GetRowValue(Of Single)("PartUnits", 0)
    End Get
    Set(value As Single)
      SetRowValue(Of Single)("PartUnits", value)
    End Set
  End Property

  <DisplayName("Verkaufspreis"), Description("Feld: RetailPrice. Retailprice <caption=Verkaufspreis> <fielduse=edit> <prompt=Preis der Verkaufseinheit> <sort=11>")>
  <EntityMemberMetadata(FieldName:="RetailPrice", usage:=Usage.Edit, maxLength:=19)>
  <DataAnnotations.Display(name:="Verkaufspreis", description:="Retailprice", ShortName:="Verkaufspreis", prompt:="Preis der Verkaufseinheit", order:=11, AutoGenerateField:=True, AutoGenerateFilter:=True)>
  <DataAnnotations.Editable(True), Browsable(True)>
  Public Property RetailPrice As Decimal
    Get
      ' Decimal.Zero is the default passed for this column.
      Return GetRowValue(Of Decimal)("RetailPrice", Decimal.Zero)
    End Get
    Set(value As Decimal)
      SetRowValue(Of Decimal)("RetailPrice", value)
    End Set
  End Property

  <DisplayName("Verkaufspreis inkl."), Description("Feld: RetailPriceIncl. Retailprice including VAT <caption=Verkaufspreis inkl.> <fielduse=edit> <prompt=Preis der Verkaufspreis inkl.> <sort=12>")>
  <EntityMemberMetadata(FieldName:="RetailPriceIncl", usage:=Usage.Edit, maxLength:=19)>
  <DataAnnotations.Display(name:="Verkaufspreis inkl.", description:="Retailprice including VAT", shortName:="Verkaufspreis inkl.", prompt:="Preis der Verkaufspreis inkl.", order:=12, autoGenerateField:=True, autoGenerateFilter:=True)>
  <DataAnnotations.Editable(True), Browsable(True)>
  Public Property RetailPriceIncl As Decimal
    Get
      ' Stored on its own; nothing in this class derives it from RetailPrice and VatPct.
      Return GetRowValue(Of Decimal)("RetailPriceIncl", Decimal.Zero)
    End Get
    Set(value As Decimal)
      SetRowValue(Of Decimal)("RetailPriceIncl", value)
    End Set
  End Property

  <DisplayName("Anzahl"), Description("Feld: Amount. Amount <caption=Anzahl> <fielduse=edit> <prompt=Anzahl des Artikels> <sort=13>")>
  <EntityMemberMetadata(FieldName:="Amount", usage:=Usage.Edit)>
  <DataAnnotations.Display(name:="Anzahl", description:="Amount", ShortName:="Anzahl", prompt:="Anzahl des Artikels", order:=13, AutoGenerateField:=True, AutoGenerateFilter:=True)>
  <DataAnnotations.Editable(True), Browsable(True)>
  Public Property Amount As Single
    Get
      ' Amount and PartUnits share the caption "Anzahl", so the prompts are what tell the two
      ' apart in the UI.
      Return GetRowValue(Of Single)("Amount", 0)
    End Get
    Set(value As Single)
      SetRowValue(Of Single)("Amount", value)
    End Set
  End Property

  <DisplayName("Rabatt"), Description("Feld: DiscountPct. Discount <caption=Rabatt> <fielduse=edit> <prompt=Rabatt in %> <sort=14>")>
  <EntityMemberMetadata(FieldName:="DiscountPct", usage:=Usage.Edit)>
  <DataAnnotations.Display(name:="Rabatt", description:="Discount", ShortName:="Rabatt", prompt:="Rabatt in %", order:=14, AutoGenerateField:=True, AutoGenerateFilter:=True)>
  <DataAnnotations.Editable(True), Browsable(True)>
  Public Property DiscountPct As Single
    Get
      ' Held as a percentage, as the prompt "Rabatt in %" states; DiscountAmt is a separate stored
      ' value.
      Return GetRowValue(Of Single)("DiscountPct", 0)
    End Get
    Set(value As Single)
      SetRowValue(Of Single)("DiscountPct", value)
    End Set
  End Property

  <DisplayName("Rabatt CHF"), Description("Feld: DiscountAmt. Discount <caption=Rabatt CHF> <fielduse=edit> <prompt=Rabatt in CHF> <sort=15>")>
  <EntityMemberMetadata(FieldName:="DiscountAmt", usage:=Usage.Edit, maxLength:=19)>
  <DataAnnotations.Display(name:="Rabatt CHF", description:="Discount", ShortName:="Rabatt CHF", prompt:="Rabatt in CHF", order:=15, AutoGenerateField:=True, AutoGenerateFilter:=True)>
  <DataAnnotations.Editable(True), Browsable(True)>
  Public Property DiscountAmt As Decimal
    Get
      Return GetRowValue(Of Decimal)("DiscountAmt", Decimal.Zero)
    End Get
    Set(value As Decimal)
      ' Not checked against DiscountPct; keeping the two consistent is up to the caller.
      SetRowValue(Of Decimal)("DiscountAmt", value)
    End Set
  End Property

  <DisplayName("Total"), Description("Feld: RetailPriceTot. Amount <caption=Total> <fielduse=edit> <prompt=Total exklusiv> <sort=16>")>
  <EntityMemberMetadata(FieldName:="RetailPriceTot", usage:=Usage.Edit, maxLength:=19)>
  <DataAnnotations.Display(name:="Total", description:="Amount", ShortName:="Total", prompt:="Total exklusiv", order:=16, AutoGenerateField:=True, AutoGenerateFilter:=True)>
  <DataAnnotations.Editable(True), Browsable(True)>
  Public Property RetailPriceTot As Decimal
    Get
      ' All totals are plain stored columns: changing RetailPrice, Amount or the discount does not
      ' update RetailPriceTot, VatAmt or RetailPriceTotIncl here.
      Return GetRowValue(Of Decimal)("RetailPriceTot", Decimal.Zero)
    End Get
    Set(value As Decimal)
      SetRowValue(Of Decimal)("RetailPriceTot", value)
    End Set
  End Property

  <DisplayName("MwSt %"), Description("Feld: VatPct. VAT % <caption=MwSt %> <fielduse=edit> <prompt=MwSt in %> <sort=17>")>
  <EntityMemberMetadata(FieldName:="VatPct", usage:=Usage.Edit)>
  <DataAnnotations.Display(name:="MwSt %", description:="VAT %", ShortName:="MwSt %", prompt:="MwSt in %", order:=17, AutoGenerateField:=True, AutoGenerateFilter:=True)>
  <DataAnnotations.Editable(True), Browsable(True)>
  Public Property VatPct As Single
    Get
      ' The VAT rate is stored on the detail itself, so it does not follow later changes to the
      ' Tax object.
      Return GetRowValue(Of Single)("VatPct", 0)
    End Get
    Set(value As Single)
      SetRowValue(Of Single)("VatPct", value)
    End Set
  End Property

  <DisplayName("MwSt CHF"), Description("Feld: VatAmt. VAT CHF <caption=MwSt CHF> <fielduse=edit> <prompt=MwSt in CHF> <sort=18>")>
  <EntityMemberMetadata(FieldName:="VatAmt", usage:=Usage.Edit, maxLength:=19)>
  <DataAnnotations.Display(name:="MwSt CHF", description:="VAT CHF", ShortName:="MwSt CHF", prompt:="MwSt in CHF", order:=18, AutoGenerateField:=True, AutoGenerateFilter:=True)>
  <DataAnnotations.Editable(True), Browsable(True)>
  Public Property VatAmt As Decimal
    Get
      Return GetRowValue(Of Decimal)("VatAmt", Decimal.Zero)
    End Get
    Set(value As Decimal)
      SetRowValue(Of Decimal)("VatAmt", value)
    End Set
  End Property

  <DisplayName("Total Inkl."), Description("Feld: RetailPriceTotIncl. Amt incl. Vat <caption=Total Inkl.> <fielduse=edit> <prompt=Total inklusiv MwSt> <sort=19>")>
  <EntityMemberMetadata(FieldName:="RetailPriceTotIncl", usage:=Usage.Edit, maxLength:=19)>
  <DataAnnotations.Display(name:="Total Inkl.", description:="Amt incl. Vat", shortName:="Total Inkl.", prompt:="Total inklusiv MwSt", order:=19, autoGenerateField:=True, autoGenerateFilter:=True)>
  <DataAnnotations.Editable(True), Browsable(True)>
  Public Property RetailPriceTotIncl As Decimal
    Get
      ' As with the other totals, no sum is computed here, so it reads back exactly the value last
      ' set.
      Return GetRowValue(Of Decimal)("RetailPriceTotIncl", Decimal.Zero)
    End Get
    Set(value As Decimal)
      SetRowValue(Of Decimal)("RetailPriceTotIncl", value)
    End Set
  End Property


  <DisplayName("Speicherungsdatum"), Description("Feld: DateEdited. Date saved <caption=Speicherungsdatum> <fielduse=edit> <promp=Datum gespeichert> <sort=21>")>
  <EntityMemberMetadata(FieldName:="DateEdited", usage:=Usage.Edit)>
  <DataAnnotations.Display(name:="Speicherungsdatum", description:="Date saved", ShortName:="Speicherungsdatum", order:=21, AutoGenerateField:=True, AutoGenerateFilter:=True)>
  <DataAnnotations.Editable(True), Browsable(True)>
  Public ReadOnly Property DateEdited As Date
    Get
      ' Read-only; an empty column yields midnight on 1 January 1900 as the default.
      Return GetRowValue(Of Date)("DateEdited", New Date(1900, 1, 1, 0, 0, 0))
    End Get
  End Property

  <DisplayName("Benutzer"), Description("Feld: UserEdited. User edited <caption=Benutzer> <fielduse=edit> <promp=Benutzername Speicherung> <sort=22>")>
  <EntityMemberMetadata(FieldName:="UserEdited", usage:=Usage.Edit, maxLength:=25)>
  <DataAnnotations.Display(name:="Benutzer", description:="User edited", ShortName:="Benutzer", order:=22, AutoGenerateField:=True, AutoGenerateFilter:=True)>
  <DataAnnotations.Editable(True), Browsable(True)>
  Public ReadOnly Property UserEdited As String
    Get
      ' Read-only, with "sys" as the default value passed for the column.
      Return GetRowValue(Of String)("UserEdited", "sys")
    End Get
  End Property

#End Region

#Region " Internals "

  ''' <summary>
  ''' The False flag on Obsolete makes use of this property a compiler warning, not an error; it
  ''' returns Manager unchanged.
  ''' </summary>
  <Browsable(False), [ReadOnly](True), Obsolete("Bitte verwenden Sie ab sofort das Property ""Manager""!" & vbNewLine &
    "Please use the ""Manager"" property from now on!", False)>
  Public ReadOnly Property CashDeskManager As CashDeskManager
    Get
      Return Manager
    End Get
  End Property

#End Region

#Region "Zusatzfunktionen"

  ''' <summary>
  ''' Returning Me gives data binding a property path to the whole detail object, for example so one
  ''' grid column can bind to the row itself.
  ''' </summary>
  <Browsable(True), [ReadOnly](True)>
  Public ReadOnly Property Myself As CashJournalDetail
    Get
      Return Me
    End Get
  End Property

#End Region

End Class
