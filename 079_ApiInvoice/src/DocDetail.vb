' Wraps one row of tblDocDetail, a line of an invoice, quote or delivery document, as a data-row
' object owned by an InvoiceManager. It exposes typed properties over the row fields and lazily
' cached lookups for the header, part, object item, unit and tax rows. Edits flow through
' OnPropertyChanged. Quantity, price, percent and amount changes keep DiscountPct and DiscountAmt
' in step and rerun CalculateHorizontal. Line-type, object-number, part and object-item changes
' refresh GUI flags, keys, position numbers and related lines in the owning DocDetails list.
' EndEdit resolves a typed number to a key, Validating rejects article and object-item lines that
' have no key, and Save recalculates once more before it stores the row.
Imports Api.Parts
Imports Api.Financial
Imports System.ComponentModel
Imports System.ComponentModel.DataAnnotations
Imports System.Text
Imports Ixtelix.Data
Imports Ixtelix.Core
Imports Ixtelix.Windows.Tools
Imports Api.Pricing.DocDetailPricingExtensions


''' <summary>
''' Each instance wraps one row of tblDocDetail, and Manager is typed as InvoiceManager through the
''' DataRowObject base. The class metadata declares PosiSort as the default sort. Nearly all
''' properties read and write the row through GetRowValue and SetRowValue, and the overrides further
''' down react to those writes.
''' </summary>
<DisplayName("Fakturadetails")>
<[Description]("Tabelle: tblDocDetail. Table holding the details of documents like innvoices, quotes, delivery papers, e.g.")>
<GridEditableAttribute(True)>
<EntityClassMetadata(TableName:="tblDocDetail", DataTableName:="DocDetail", ConflictOption:=System.Data.ConflictOption.OverwriteChanges, FilteringOnServer:=True, DefaultSort:="PosiSort")>
Public Class DocDetail
  Inherits DataRowObject(Of InvoiceManager)

#Region "Constructors"

  Public Sub New()
    ' Bei allen anderen Konstruktoren können überladene Konstruktoren verwendet
    ' werden, oder es können optional Parameter für Konstruktoren definiert werden!
    ' Das liegt an der Möglichkeit, diese Konstruktoren direkt über den Designer
    ' des WinApi-Generators generieren zu lassen!

  End Sub

#End Region

  ''' <summary>
  ''' true if the price can be set (article, manual or object item line)
  ''' </summary>
  ''' <value>
  ''' true if the price can be set (article, manual or object item line)
  ''' </value>
  Public ReadOnly Property CanSetPrice As Boolean
    Get
      ' Price is editable only for Article, ArticleManual and ObjectItem lines, and every other
      ' line type returns False. OnPropertyChanged re-announces this flag, IsDgCellReadOnly and
      ' CanSetPosiNbr whenever LineType changes, so bound cells switch state at once.
      Select Case LineType
        Case LineType.Article, LineType.ArticleManual, LineType.ObjectItem
          Return True
        Case Else
          Return False
      End Select
    End Get
  End Property

  ''' <summary>
  ''' Exact inverse of CanSetPrice: cells are read-only for every line type except Article,
  ''' ArticleManual and ObjectItem.
  ''' </summary>
  Public ReadOnly Property IsDgCellReadOnly As Boolean
    Get
      Select Case LineType
        Case Invoice.LineType.Article,
         Invoice.LineType.ArticleManual,
         Invoice.LineType.ObjectItem
          Return False
        Case Else
          Return True
      End Select
    End Get
  End Property

  ''' <summary>
  ''' true if cell posinbr can be set
  ''' </summary>
  ''' <value>
  ''' true if cell posinbr can be set (article, manual or object item line)
  ''' </value>
  Public ReadOnly Property CanSetPosiNbr As Boolean
    Get
      ' Uses the same three line types as CanSetPrice, so both flags agree for any given LineType.
      Select Case LineType
        Case Invoice.LineType.Article, LineType.ArticleManual, Invoice.LineType.ObjectItem
          Return True
        Case Else
          Return False
      End Select
    End Get
  End Property

  ''' <summary>
  ''' Computed on each read from the stored totals and held nowhere. Example: RetailPriceTot 120.00
  ''' and PurchasePriceTot 80.00 return 40.00, and a negative result means the line sells below
  ''' purchase cost. OnPropertyChanged re-announces Marge when either total changes.
  ''' </summary>
  <Display(Name:="Marge", ShortName:="Marge", Prompt:="Marge", AutoGenerateField:=True, AutoGenerateFilter:=False, Order:=100)>
<EntityMemberMetadata(Usage:=Usage.View, NoSearch:=False, NoFilter:=True)>
  Public ReadOnly Property Marge As Decimal
    Get
      Return RetailPriceTot - PurchasePriceTot
    End Get
  End Property

  ''' <summary>
  ''' Returns the same lazily cached tax row as VatCodeObj, so it is Nothing whenever VatCodeObj is.
  ''' </summary>
  Public ReadOnly Property Tax As Tax
    Get
      Return Me.VatCodeObj ' as Tax
    End Get
  End Property

  ' HINWEIS: Eigene öffentliche oder private Properties/Methoden können Sie nach Belieben hinzufügen!
  '          - Änderungen bleiben erhalten, wenn Sie die Datei neu generieren! -    

  Private _partMngr As Api.Parts.PartsManager
  ''' <summary>
  ''' Holds the cast of MyCollection to DocDetails. It stays Nothing while the line is not held by a
  ''' DocDetails list, and because MyList only tests for Nothing, the cast is retried on each read
  ''' until it succeeds.
  ''' </summary>
  Private _myList As DocDetails
  ''' <summary>
  ''' Set while one discount field is being derived from the other. If that write raises a change
  ''' notification, the handler for the derived field sees the flag and does not compute the first
  ''' field back again.
  ''' </summary>
  Private detCalcInProgress As Boolean
  Private ReadOnly Property MyList As DocDetails
    Get
      If _myList Is Nothing Then _myList = TryCast(MyCollection, DocDetails)
      Return _myList
    End Get
  End Property

  ''' <summary>
  ''' Only new Article and ObjectItem lines with an ObjectNbr get their PartKey or ObjectItemKey
  ''' resolved here, and this happens before MyBase.EndEdit commits the edit. Validating checks
  ''' exactly those keys for these two line types. Existing lines and every other line type go
  ''' straight to the base.
  ''' </summary>
  Public Overrides Sub EndEdit()
    If IsNew Then
      If LineType = LineType.Article OrElse LineType = LineType.ObjectItem Then
        If Not String.IsNullOrEmpty(ObjectNbr) Then
          UpdateArticleObjectKey(ObjectNbr)
        End If
      End If
    End If
    MyBase.EndEdit()
  End Sub

  ''' <summary>
  ''' Parts are searched first, so a number that exists as both a part and an object item resolves
  ''' to the part. A part match sets only PartKey, and an object-item match sets only ObjectItemKey,
  ''' so the other key keeps its old value. When neither list knows the number, both keys are
  ''' cleared to Guid.Empty, and Validating then rejects Article and ObjectItem lines. The parts
  ''' manager is fetched once and kept in _partMngr.
  ''' </summary>
  Private Sub UpdateArticleObjectKey(objNbr As String)
    If _partMngr Is Nothing Then _partMngr = TryCast(Manager.Application.PartsManager, PartsManager)
    If _partMngr.Parts.Exists(objNbr) Then
      ' Setting PartKey names Part as the related property, which is the name the Part case of
      ' OnPropertyChanged handles.
      Me.PartKey = _partMngr.Parts.Find(objNbr).Key
    ElseIf _partMngr.ObjectItems.Exists(objNbr) Then
      Me.ObjectItemKey = _partMngr.ObjectItems.Find(objNbr).Key
    Else
      Me.PartKey = Guid.Empty
      Me.ObjectItemKey = Guid.Empty
    End If
  End Sub

  ''' <summary>
  ''' Handles the moment before the ObjectItem relation changes, while the line still points at the
  ''' old object item, so the lines that belong to it can be removed first. The Changed handler
  ''' inserts the new item's parts afterwards. Only ObjectItem lines inside a DocDetails list take
  ''' part.
  ''' </summary>
  Protected Overrides Sub OnPropertyChanging(propertyName As String)
    Select Case propertyName
      Case "ObjectItem"
        If LineType = LineType.ObjectItem AndAlso MyList IsNot Nothing Then
          ' remove related parts from list of DocDetails for invoice
          MyList.RemoveRelatedParts(Me)
        End If
    End Select
    MyBase.OnPropertyChanging(propertyName)
  End Sub

  ''' <summary>
  ''' Dispatcher for derived values. Each case updates dependent fields or the owning list, and
  ''' MyBase.OnPropertyChanged runs at the end, so the original notification comes after the
  ''' dependent work. Cases that call Me.OnPropertyChanged re-enter this method for the property
  ''' they name; this is how a price change also reruns the discount case.
  ''' </summary>
  Protected Overrides Sub OnPropertyChanged(ByVal propertyName As String)
    Select Case propertyName
      Case "LineType"
        ' MyBase is called directly for these computed flags, so they skip the Select in this
        ' method and only tell bindings that editability changed.
        MyBase.OnPropertyChanged(NameOf(DocDetail.IsDgCellReadOnly)) ' force alternation in GUI
        MyBase.OnPropertyChanged(NameOf(DocDetail.CanSetPosiNbr)) ' force alternation in GUI
        MyBase.OnPropertyChanged(NameOf(DocDetail.CanSetPrice)) ' force alternation in GUI

        ' renumerate PosiNbr in DataGridView
        If MyList IsNot Nothing Then
          With MyList
            ' RefreshPosiNbr is called on the list. A line outside a DocDetails list keeps its
            ' PosiNbr unchanged.
            .RefreshPosiNbr()
          End With
        End If

      ' Keys are resolved as the number is typed only on new lines, so editing ObjectNbr on a
      ' saved line leaves PartKey and ObjectItemKey untouched. Numbers that are empty or
      ' whitespace only are skipped.
      Case "ObjectNbr"
        ' take ObjectKey
        If IsNew AndAlso Not String.IsNullOrWhiteSpace(ObjectNbr) Then UpdateArticleObjectKey(ObjectNbr)

      Case "Part"
        ' The part's data is taken first and its price second, the same order the ObjectItem case
        ' uses below.
        Me.TakePartInfos()
        Me.GetPartDocDetailPrice()

      ' Mirrors the Part case for object items. The matching removal of the previous item's
      ' related parts already happened in OnPropertyChanging, so the list does not keep both
      ' item's parts.
      Case "ObjectItem"
        Me.TakeObjectItemInfos()
        Me.GetObjectItemDocDetailPrice()

        ' Add ObjectItem to invoice detail list and insert all child parts
        If LineType = LineType.ObjectItem AndAlso MyList IsNot Nothing Then
          ' insert related parts to list of DocDetails for invoice
          MyList.InsertRelatedParts(Me)
        End If

      Case NameOf(PurchasePriceTot), NameOf(RetailPriceTot)
        ' Marge has no case in this Select, so re-entering through Me.OnPropertyChanged only
        ' reaches the base notification for Marge.
        Me.OnPropertyChanged(NameOf(Marge))

      ' A new retail price, purchase price or tax row reruns the line calculation and then
      ' re-announces DiscountPct. That call re-enters this method in the DiscountPct case, which
      ' recomputes DiscountAmt from the new price with the same percent and calculates again.
      ' Example: 10 percent on 3 units at 20.00 gives 6.00, and raising RetailPrice to 30.00 makes
      ' DiscountAmt 9.00.
      Case NameOf(RetailPrice), NameOf(VatCodeObj), NameOf(PurchasePrice)
        Me.CalculateHorizontal()
        Me.OnPropertyChanged(NameOf(DiscountPct))

      Case NameOf(PartUnits), NameOf(DiscountPct)
        ' If setting DiscountAmt raises its change notification, the DiscountAmt case sees this
        ' flag and skips deriving the percent. The rounded amount therefore never replaces the
        ' percent that was entered.
        If Not detCalcInProgress Then
          detCalcInProgress = True
          ' Set DicountAmt property and get DiscountAmt value
          Dim baseAmt As Decimal = Convert.ToDecimal(Me.PartUnits) * Me.RetailPrice
          ' Example: PartUnits 3 and RetailPrice 20.00 give a base of 60.00, and DiscountPct 10
          ' yields 60.00 / 100 * 10 = 6.00 before SwissCommercialRound. A zero percent sets the
          ' amount to exactly 0 and does no rounding.
          If Me.DiscountPct <> 0.0 Then
            Me.DiscountAmt =
            (baseAmt / 100D * Convert.ToDecimal(Me.DiscountPct)).SwissCommercialRound()
          Else
            Me.DiscountAmt = 0D
          End If
          ' The flag is cleared only after the assignment, so any nested notification for
          ' DiscountAmt runs while the guard is still up.
          detCalcInProgress = False
        End If

        ' Runs on every PartUnits or DiscountPct change, including nested ones where the guard
        ' skipped the discount step, so the line is always recalculated with the current discount.
        Me.CalculateHorizontal()

      Case NameOf(DiscountAmt)
        If Not detCalcInProgress Then
          detCalcInProgress = True
          ' Set DiscountPct property and get DiscountPct value
          Dim baseAmt As Decimal = Convert.ToDecimal(Me.PartUnits) * Me.RetailPrice
          ' A percent is derived only from a nonzero base (PartUnits times RetailPrice). With a
          ' zero base the percent is set to zero.
          If Me.DiscountAmt <> 0D AndAlso baseAmt <> 0D Then
            ' Example: DiscountAmt 6.00 on a base of 60.00 gives 6.00 / 60.00 * 100 = 10 percent.
            ' The result is converted to Single and not rounded, so an amount of 5.00 stores about
            ' 8.333 percent.
            Me.DiscountPct =
            Convert.ToSingle(Me.DiscountAmt / baseAmt * 100D)
          Else
            Me.DiscountPct = 0.0
          End If
          detCalcInProgress = False
        End If

        ' Recalculates after an amount change, just as the percent branch does.
        Me.CalculateHorizontal()

    End Select

    ' Reached for every property name, so bindings hear about the original property after all
    ' dependent fields have been updated.
    MyBase.OnPropertyChanged(propertyName)
  End Sub

  ''' <summary>
  ''' Every typed setter goes through this method. After the base stores the value, a PartName write
  ''' also refreshes PartNameRaw. PartName is hidden and excluded from search, so PartNameRaw is the
  ''' column that is shown and filtered.
  ''' </summary>
  Protected Overrides Sub SetRowValue(Of T)(fieldName As String, value As T,
     Optional relPropertyName As String = Nothing)

    MyBase.SetRowValue(fieldName, value, relPropertyName)

    Select Case fieldName
      Case "PartName"
        ' Writing PartNameRaw comes back through this override with a different field name, so it
        ' does not recurse.
        Me.PartNameRaw = Me.PartName.RtfToPlainText()
    End Select

  End Sub

  ''' <summary>
  ''' CalculateHorizontal runs first so the stored totals reflect the current price, quantity and
  ''' discount even when no property change triggered it. enableRefCollectionUpdater is passed to
  ''' the base unchanged.
  ''' </summary>
  Public Overrides Function Save(Optional enableRefCollectionUpdater As Boolean = False) As Boolean
    Me.CalculateHorizontal()

    Return MyBase.Save(enableRefCollectionUpdater)
  End Function

  ''' <summary>
  ''' Builds a one-line label from the line type's short name, PosiSort, ObjectNbr and the
  ''' plain-text name. Example: an article at PosiSort 3 with ObjectNbr A-17 and a 150-character
  ''' name gives the short name, then ": 3, A-17 ", then the first 100 characters of the name
  ''' followed by "...".
  ''' </summary>
  Public Overrides Function ToString() As String
    Dim sb As New StringBuilder()
    sb.Append(GetLineTypeShortName(LineType))
    sb.Append(": ")
    sb.Append(PosiSort)
    sb.Append(", ")
    sb.Append(ObjectNbr)

    If Not String.IsNullOrWhiteSpace(PartNameRaw) Then
      If sb.Length > 0 Then sb.Append(" ")
      ' A name of exactly 100 characters is kept whole, and only longer names are cut.
      If PartNameRaw.Length > 100 Then
        sb.Append(PartNameRaw.Substring(0, 100))
        sb.Append("...")
      Else
        sb.Append(PartNameRaw)
      End If
    End If

    Return sb.ToString()
  End Function


  ''' <summary>
  ''' Only Article and ObjectItem lines need a selected key; an Article line may hold a container
  ''' instead of a part, as the invoice run writes it. Text, summing, title and page lines
  ''' always pass. The error is attached to ObjectNbr, the column where the number is typed.
  ''' </summary>
  Protected Overrides Function Validating() As Boolean
    Dim result As Boolean = True ' assume ok

    If LineType = LineType.Article Then
      ' GetValueOrDefault turns a null key into Guid.Empty, so a missing key and an empty key
      ' count alike. Either key is enough here, which matches UpdateArticleObjectKey setting only
      ' ObjectItemKey when the number is found among object items.
      If PartKey.GetValueOrDefault() = Guid.Empty AndAlso ObjectItemKey.GetValueOrDefault() = Guid.Empty Then
        ' container column, because of cell.edit!
        SetColumnError("Ein Artikel muss ausgewählt werden!", NameOf(ObjectNbr))
        result = False
      End If

    ElseIf LineType = LineType.ObjectItem Then
      ' An ObjectItem line accepts only ObjectItemKey, so a PartKey alone does not satisfy it.
      If ObjectItemKey.GetValueOrDefault() = Guid.Empty Then
        ' container column, because of cell.edit!
        SetColumnError("Ein Behälter muss ausgewählt werden!", NameOf(ObjectNbr))
        result = False
      End If

    End If

    Return result

  End Function

  ''' <summary>
  ''' No dependent data is removed with a line, and the method reports success without doing any
  ''' work.
  ''' </summary>
  Protected Overrides Function DeleteReferenceData() As Boolean
    Return True
  End Function

  ''' <summary>
  ''' No dependent data is written with a line, and the method reports success without doing any
  ''' work.
  ''' </summary>
  Protected Overrides Function SaveReferenceData() As Boolean
    Return True

  End Function

#Region "Table Definition - Data Columns and Relations (Field Primary) "

  ''' <summary>
  ''' Primary key with no setter here, so the value is whatever the row holds.
  ''' </summary>
  <System.ComponentModel.DisplayName("Key")>
  <System.ComponentModel.Description("Feld: Key. <caption=Key> <fielduse=hidden> <prompt=> <sort=1>")>
  <DataAnnotations.Display(Name:="Key", ShortName:="Key", AutoGenerateField:=False, AutoGenerateFilter:=False, Order:=1)>
  <EntityMemberMetadata(Usage:=Usage.Hidden, NoSearch:=True, NoFilter:=True, IsPrimaryKey:=True, FieldName:="Key")>
  <DataAnnotations.Editable(True)>
  <Browsable(False)>
  Public ReadOnly Property Key As Guid
    Get
      Return GetRowValue(Of Guid)(NameOf(DocDetail.Key))
    End Get
  End Property

  ''' <summary>
  ''' The setter passes DocHdr as the related property name. This is the same name the DocHdr getter
  ''' uses to cache the header object.
  ''' </summary>
  <System.ComponentModel.DisplayName("Header Key")>
  <System.ComponentModel.Description("Feld: DocHdrKey. Key to header table <caption=Header Key> <fielduse=hidden> <prompt=> <sort=2>")>
  <DataAnnotations.Display(Name:="Header Key", Description:="Key to header table", ShortName:="Header Key", AutoGenerateField:=False, AutoGenerateFilter:=False)>
  <EntityMemberMetadata(Usage:=Usage.Hidden, NoSearch:=True, NoFilter:=True, IsForeignKey:=True, FieldName:="DocHdrKey", PkTableName:="tblDocHdr", PkFieldName:="Key")>
  <DataAnnotations.Editable(False)>
  <Browsable(False)>
  Public Property DocHdrKey As Guid
    Get
      Return GetRowValue(Of Guid)(NameOf(DocDetail.DocHdrKey))
    End Get
    Set(value As Guid)
      SetRowValue(Of Guid)(NameOf(DocDetail.DocHdrKey), value, NameOf(DocDetail.DocHdr))
    End Set
  End Property

  <System.ComponentModel.DisplayName("Header Key")>
  <System.ComponentModel.Description("Feld: DocHdrKey. Key to header table <caption=Header Key> <fielduse=hidden> <prompt=> <sort=2>")>
  <DataAnnotations.Display(Name:="Header Key", Description:="Key to header table", ShortName:="Header Key", AutoGenerateField:=False, AutoGenerateFilter:=False, Order:=2)>
  <EntityMemberMetadata(Usage:=Usage.Hidden, NoSearch:=True, NoFilter:=True, IsForeignKey:=True, FieldName:="DocHdrKey", PkTableName:="tblDocHdr", PkFieldName:="Key")>
  <DataAnnotations.Editable(True)>
  <Browsable(True)>
  Public ReadOnly Property DocHdr As DocHdr
    Get
      ' The header of the list holding the line (a new document's lines find it before it is
      ' saved), else the one looked up by key, is cached as a related object. Without a Manager it
      ' returns Nothing and caches nothing. If the lookup yields Nothing, the next read looks up
      ' again.
      If GetRelObject(Of DocHdr)(NameOf(DocDetail.DocHdr)) Is Nothing Then
        If Manager Is Nothing Then Return Nothing

        ' MyList?.DocHdr is preferred over the key lookup, so a line inside a list follows that
        ' list's header even if DocHdrKey would point elsewhere.
        SetRelObject(NameOf(DocDetail.DocHdr), If(MyList?.DocHdr, Manager.DocHdrs.FindItem("Key", DocHdrKey)))
      End If
      Return GetRelObject(Of DocHdr)(NameOf(DocDetail.DocHdr))
    End Get
  End Property

  <System.ComponentModel.DisplayName("Lt")>
  <System.ComponentModel.Description("Feld: LineType. Type of Line can be: 1=textual line; 2=Article; 3=manual article ; 4=summing line ; 5=Titel line ; 6=New page ; 7=ObjectItem <caption=Lt> <fielduse=view> <prompt=Typ der Positionszeile> <sort=3>")>
  <DataAnnotations.Display(Name:="Lt", Description:="Type of Line can be: 1=textual line; 2=Article; 3=manual article ; 4=summing line ; 5=Titel line ; 6=New page ; 7=ObjectItem", ShortName:="Lt", Prompt:="Typ der Positionszeile", AutoGenerateField:=True, AutoGenerateFilter:=True, Order:=3)>
  <EntityMemberMetadata(Usage:=Usage.View, FieldName:="LineType")>
  <DataAnnotations.Editable(False)>
  <Browsable(True)>
  Public Property LineType As LineType
    Get
      ' Article is the fallback passed to GetRowValue, so a line without a stored type reads as an
      ' article line.
      Return GetRowValue(Of LineType)(NameOf(DocDetail.LineType), LineType.Article)
    End Get
    Set(value As LineType)
      SetRowValue(Of LineType)(NameOf(DocDetail.LineType), value)
    End Set
  End Property

  <System.ComponentModel.DisplayName("Sort")>
  <System.ComponentModel.Description("Feld: PosiSort. Internal sorting order for detail ; <caption=Sort> <fielduse=view> <prompt=Reihenfolge der Positionen> <sort=4>")>
  <DataAnnotations.Display(Name:="Sort", Description:="Internal sorting order for detail ;", ShortName:="Sort", Prompt:="Reihenfolge der Positionen", AutoGenerateField:=True, AutoGenerateFilter:=True, Order:=4)>
  <EntityMemberMetadata(Usage:=Usage.View, FieldName:="PosiSort")>
  <DataAnnotations.Editable(False)>
  <Browsable(True)>
  Public Property PosiSort As Integer
    Get
      Return GetRowValue(Of Integer)(NameOf(DocDetail.PosiSort), 0)
    End Get
    Set(value As Integer)
      SetRowValue(Of Integer)(NameOf(DocDetail.PosiSort), value)
    End Set
  End Property

  <System.ComponentModel.DisplayName("Pos.")>
  <System.ComponentModel.Description("Feld: PosiNbr. Automatic position number in the doc <caption=Pos.> <fielduse=view> <prompt=Position der Zeile im Dokument> <sort=5>")>
  <DataAnnotations.Display(Name:="Pos.", Description:="Automatic position number in the doc", ShortName:="Pos.", Prompt:="Position der Zeile im Dokument", AutoGenerateField:=True, AutoGenerateFilter:=True, Order:=5)>
  <EntityMemberMetadata(Usage:=Usage.View, FieldName:="PosiNbr")>
  <DataAnnotations.Editable(False)>
  <Browsable(True)>
  Public Property PosiNbr As Integer?
    Get
      Return GetRowValue(Of Integer?)(NameOf(DocDetail.PosiNbr))
    End Get
    Set(value As Integer?)
      SetRowValue(Of Integer?)(NameOf(DocDetail.PosiNbr), value)
    End Set
  End Property

  <System.ComponentModel.DisplayName("Artikelschlüssel")>
  <System.ComponentModel.Description("Feld: PartKey. Article key as reference <caption=Artikelschlüssel> <fielduse=hidden> <prompt=Key des Artikels> <sort=6>")>
  <DataAnnotations.Display(Name:="Artikelschlüssel", Description:="Article key as reference", ShortName:="Artikelschlüssel", Prompt:="Key des Artikels", AutoGenerateField:=False, AutoGenerateFilter:=False)>
  <EntityMemberMetadata(Usage:=Usage.Hidden, NoSearch:=True, NoFilter:=True, IsForeignKey:=True, FieldName:="PartKey", PkTableName:="tblParts", PkFieldName:="Key")>
  <DataAnnotations.Editable(False)>
  <Browsable(False)>
  Public Property PartKey As Guid?
    Get
      Return GetRowValue(Of Guid?)(NameOf(DocDetail.PartKey))
    End Get
    Set(value As Guid?)
      ' The setter names Part as the related property. Part is the slot the Part getter caches and
      ' the name the Part case of OnPropertyChanged handles.
      SetRowValue(Of Guid?)(NameOf(DocDetail.PartKey), value, NameOf(DocDetail.Part))
    End Set
  End Property

  <System.ComponentModel.DisplayName("Artikelschlüssel")>
  <System.ComponentModel.Description("Feld: PartKey. Article key as reference <caption=Artikelschlüssel> <fielduse=hidden> <prompt=Key des Artikels> <sort=6>")>
  <DataAnnotations.Display(Name:="Artikelschlüssel", Description:="Article key as reference", ShortName:="Artikelschlüssel", Prompt:="Key des Artikels", AutoGenerateField:=False, AutoGenerateFilter:=False, Order:=6)>
  <EntityMemberMetadata(Usage:=Usage.Hidden, NoSearch:=True, NoFilter:=True, IsForeignKey:=True, FieldName:="PartKey", PkTableName:="tblParts", PkFieldName:="Key")>
  <DataAnnotations.Editable(True)>
  <Browsable(True)>
  Public ReadOnly Property Part As DataRowObject
    Get
      ' Looked up by PartKey in the parts list and cached as a related object. A missing Manager,
      ' Application or PartsManager returns Nothing and caches nothing, and a lookup that finds
      ' nothing is repeated on the next read.
      If GetRelObject(Of DataRowObject)(NameOf(DocDetail.Part)) Is Nothing Then
        If Manager Is Nothing Then Return Nothing

        If Manager.Application Is Nothing Then Return Nothing

        If Manager.Application.PartsManager Is Nothing Then Return Nothing

        SetRelObject(NameOf(DocDetail.Part), Manager.Application.PartsManager.Parts.FindItem("Key", PartKey))
      End If
      Return GetRelObject(Of DataRowObject)(NameOf(DocDetail.Part))
    End Get
  End Property

  <System.ComponentModel.DisplayName("Behälterschlüssell")>
  <System.ComponentModel.Description("Feld: ObjectItemKey. ObjectItem key as reference <caption=Behälterschlüssell> <fielduse=hidden> <prompt=Key des Behälters> <sort=7>")>
  <DataAnnotations.Display(Name:="Behälterschlüssell", Description:="ObjectItem key as reference", ShortName:="Behälterschlüssell", Prompt:="Key des Behälters", AutoGenerateField:=False, AutoGenerateFilter:=False)>
  <EntityMemberMetadata(Usage:=Usage.Hidden, NoSearch:=True, NoFilter:=True, IsForeignKey:=True, FieldName:="ObjectItemKey", PkTableName:="tblObjectItems", PkFieldName:="Key")>
  <DataAnnotations.Editable(False)>
  <Browsable(False)>
  Public Property ObjectItemKey As Guid?
    Get
      Return GetRowValue(Of Guid?)(NameOf(DocDetail.ObjectItemKey))
    End Get
    Set(value As Guid?)
      ' The setter names ObjectItem as the related property. ObjectItem is the slot the ObjectItem
      ' getter caches and the name both OnPropertyChanging and OnPropertyChanged handle.
      SetRowValue(Of Guid?)(NameOf(DocDetail.ObjectItemKey), value, NameOf(DocDetail.ObjectItem))
    End Set
  End Property

  <System.ComponentModel.DisplayName("Behälterschlüssell")>
  <System.ComponentModel.Description("Feld: ObjectItemKey. ObjectItem key as reference <caption=Behälterschlüssell> <fielduse=hidden> <prompt=Key des Behälters> <sort=7>")>
  <DataAnnotations.Display(Name:="Behälterschlüssell", Description:="ObjectItem key as reference", ShortName:="Behälterschlüssell", Prompt:="Key des Behälters", AutoGenerateField:=False, AutoGenerateFilter:=False, Order:=7)>
  <EntityMemberMetadata(Usage:=Usage.Hidden, NoSearch:=True, NoFilter:=True, IsForeignKey:=True, FieldName:="ObjectItemKey", PkTableName:="tblObjectItems", PkFieldName:="Key")>
  <DataAnnotations.Editable(True)>
  <Browsable(True)>
  Public ReadOnly Property ObjectItem As DataRowObject
    Get
      ' Same lazy, cached lookup as Part, here by ObjectItemKey in the object-item list, with the
      ' same Nothing returns and retries.
      If GetRelObject(Of DataRowObject)(NameOf(DocDetail.ObjectItem)) Is Nothing Then
        If Manager Is Nothing Then Return Nothing

        If Manager.Application Is Nothing Then Return Nothing

        If Manager.Application.PartsManager Is Nothing Then Return Nothing

        SetRelObject(NameOf(DocDetail.ObjectItem), Manager.Application.PartsManager.ObjectItems.FindItem("Key", ObjectItemKey))
      End If
      Return GetRelObject(Of DataRowObject)(NameOf(DocDetail.ObjectItem))
    End Get
  End Property

  ''' <summary>
  ''' Holds the typed article, manual or object-item number. On new lines a change resolves PartKey
  ''' or ObjectItemKey, and Validating attaches its missing-key errors to this column.
  ''' </summary>
  <System.ComponentModel.DisplayName("Art.-Nr.")>
  <System.ComponentModel.Description("Feld: ObjectNbr. Artikelnumber as reference <caption=Art.-Nr.> <fielduse=edit> <prompt=Artikel-, manuelle- oder Behälter-Nr.> <sort=8>")>
  <DataAnnotations.Display(Name:="Art.-Nr.", Description:="Artikelnumber as reference", ShortName:="Art.-Nr.", Prompt:="Artikel-, manuelle- oder Behälter-Nr.", AutoGenerateField:=True, AutoGenerateFilter:=True, Order:=8)>
  <EntityMemberMetadata(Usage:=Usage.Edit, FieldName:="ObjectNbr", MaxLength:=35)>
  <DataAnnotations.Editable(True)>
  <Browsable(True)>
  Public Property ObjectNbr As String
    Get
      Return GetRowValue(Of String)(NameOf(DocDetail.ObjectNbr))
    End Get
    Set(value As String)
      SetRowValue(Of String)(NameOf(DocDetail.ObjectNbr), value)
    End Set
  End Property

  ''' <summary>
  ''' Holds RTF text. Each write also rewrites PartNameRaw through SetRowValue, so a direct edit of
  ''' PartNameRaw is replaced on the next PartName write.
  ''' </summary>
  <System.ComponentModel.DisplayName("Bezeichnung")>
  <System.ComponentModel.Description("Feld: PartName. Partsname copied from parts or possibly overwriten by manual input <caption=Bezeichnung> <fielduse=hidden> <prompt=Beschreibung der Zeile (Artkel, Text, etc.)> <rtf> <sort=9>")>
  <DataAnnotations.Display(Name:="Bezeichnung", Description:="Partsname copied from parts or possibly overwriten by manual input", ShortName:="Bezeichnung", Prompt:="Beschreibung der Zeile (Artkel, Text, etc.)", AutoGenerateField:=False, AutoGenerateFilter:=False, Order:=9)>
  <EntityMemberMetadata(Usage:=Usage.Hidden, FieldName:="PartName", MaxLength:=8000, NoSearch:=True, NoFilter:=True, IsRtfText:=True)>
  <DataAnnotations.Editable(True)>
  <Browsable(True)>
  Public Property PartName As String
    Get
      Return GetRowValue(Of String)(NameOf(DocDetail.PartName))
    End Get
    Set(value As String)
      SetRowValue(Of String)(NameOf(DocDetail.PartName), value)
    End Set
  End Property

  <System.ComponentModel.DisplayName("Bezeichnung")>
  <System.ComponentModel.Description("Feld: PartNameRaw. Partsname copied from parts or possibly overwriten by manual input in raw format <caption=Bezeichnung> <fielduse=view> <prompt=Beschreibung der Zeile (Artkel, Text, etc.)> <sort=10>")>
  <DataAnnotations.Display(Name:="Bezeichnung", Description:="Partsname copied from parts or possibly overwriten by manual input in raw format", ShortName:="Bezeichnung", Prompt:="Beschreibung der Zeile (Artkel, Text, etc.)", AutoGenerateField:=True, AutoGenerateFilter:=True, Order:=10)>
  <EntityMemberMetadata(Usage:=Usage.View, FieldName:="PartNameRaw", MaxLength:=8000)>
  <DataAnnotations.Editable(False)>
  <Browsable(True)>
  Public Property PartNameRaw As String
    Get
      Return GetRowValue(Of String)(NameOf(DocDetail.PartNameRaw))
    End Get
    Set(value As String)
      SetRowValue(Of String)(NameOf(DocDetail.PartNameRaw), value)
    End Set
  End Property

  <System.ComponentModel.DisplayName("Datum")>
  <System.ComponentModel.Description("Feld: DetailDate. <caption=Datum> <fielduse=edit> <prompt=Datum> <sort=11>")>
  <DataAnnotations.Display(Name:="Datum", ShortName:="Datum", Prompt:="Datum", AutoGenerateField:=True, AutoGenerateFilter:=True, Order:=11)>
  <EntityMemberMetadata(Usage:=Usage.Edit, FieldName:="DetailDate")>
  <DataAnnotations.Editable(True)>
  <Browsable(True)>
  Public Property DetailDate As Date?
    Get
      Return GetRowValue(Of Date?)(NameOf(DocDetail.DetailDate))
    End Get
    Set(value As Date?)
      SetRowValue(Of Date?)(NameOf(DocDetail.DetailDate), value)
    End Set
  End Property

  <System.ComponentModel.DisplayName("ME")>
  <System.ComponentModel.Description("Feld: UnitCode. Type of units like Hours, pieces, etc. <caption=ME> <fielduse=edit> <prompt=Mengeneinheit z.B. Stck; Std, etc.> <sort=12>")>
  <DataAnnotations.Display(Name:="ME", Description:="Type of units like Hours, pieces, etc.", ShortName:="ME", Prompt:="Mengeneinheit z.B. Stck; Std, etc.", AutoGenerateField:=False, AutoGenerateFilter:=False)>
  <EntityMemberMetadata(Usage:=Usage.Edit, NoSearch:=True, NoFilter:=True, IsForeignKey:=True, FieldName:="UnitCode", PkTableName:="tblUnits", PkFieldName:="UCode", MaxLength:=8)>
  <DataAnnotations.Editable(False)>
  <Browsable(False)>
  Public Property UnitCode As String
    Get
      Return GetRowValue(Of String)(NameOf(DocDetail.UnitCode))
    End Get
    Set(value As String)
      ' The setter names UnitCodeObj as the related property, the slot the UnitCodeObj getter
      ' caches.
      SetRowValue(Of String)(NameOf(DocDetail.UnitCode), value, NameOf(DocDetail.UnitCodeObj))
    End Set
  End Property

  <System.ComponentModel.DisplayName("ME")>
  <System.ComponentModel.Description("Feld: UnitCode. Type of units like Hours, pieces, etc. <caption=ME> <fielduse=edit> <prompt=Mengeneinheit z.B. Stck; Std, etc.> <sort=12>")>
  <DataAnnotations.Display(Name:="ME", Description:="Type of units like Hours, pieces, etc.", ShortName:="ME", Prompt:="Mengeneinheit z.B. Stck; Std, etc.", AutoGenerateField:=True, AutoGenerateFilter:=True, Order:=12)>
  <EntityMemberMetadata(Usage:=Usage.Edit, NoSearch:=True, IsForeignKey:=True, FieldName:="UnitCode", PkTableName:="tblUnits", PkFieldName:="UCode", MaxLength:=8)>
  <DataAnnotations.Editable(True)>
  <Browsable(True)>
  Public ReadOnly Property UnitCodeObj As DataRowObject
    Get
      ' Looked up by UCode in the base-data units and cached. It follows the same Nothing and
      ' retry rules as Part.
      If GetRelObject(Of DataRowObject)(NameOf(DocDetail.UnitCodeObj)) Is Nothing Then
        If Manager Is Nothing Then Return Nothing

        If Manager.Application Is Nothing Then Return Nothing

        If Manager.Application.BaseDataManager Is Nothing Then Return Nothing

        SetRelObject(NameOf(DocDetail.UnitCodeObj), Manager.Application.BaseDataManager.Units.FindItem("UCode", UnitCode))
      End If
      Return GetRelObject(Of DataRowObject)(NameOf(DocDetail.UnitCodeObj))
    End Get
  End Property

  <System.ComponentModel.DisplayName("Menge")>
  <System.ComponentModel.Description("Feld: PartUnits. Amount of the parts <caption=Menge> <fielduse=edit> <prompt=Anzahl Artikel/Behälter> <sort=13>")>
  <DataAnnotations.Display(Name:="Menge", Description:="Amount of the parts", ShortName:="Menge", Prompt:="Anzahl Artikel/Behälter", AutoGenerateField:=True, AutoGenerateFilter:=True, Order:=13)>
  <EntityMemberMetadata(Usage:=Usage.Edit, FieldName:="PartUnits")>
  <DataAnnotations.Editable(True)>
  <Browsable(True)>
  Public Property PartUnits As Single
    Get
      ' Stored as a Single with 0 as the fallback. A change recomputes DiscountAmt from the
      ' current percent and reruns the line calculation.
      Return GetRowValue(Of Single)(NameOf(DocDetail.PartUnits), 0)
    End Get
    Set(value As Single)
      SetRowValue(Of Single)(NameOf(DocDetail.PartUnits), value)
    End Set
  End Property

  ''' <summary>
  ''' Together with PartUnits, this forms the base for both discount conversions. A change keeps the
  ''' percent and recomputes the amount.
  ''' </summary>
  <System.ComponentModel.DisplayName("VP")>
  <System.ComponentModel.Description("Feld: RetailPrice. singleprice sale <caption=VP> <fielduse=edit> <prompt=Verkaufspreis> <sort=14>")>
  <DataAnnotations.Display(Name:="VP", Description:="singleprice sale", ShortName:="VP", Prompt:="Verkaufspreis", AutoGenerateField:=True, AutoGenerateFilter:=True, Order:=14)>
  <EntityMemberMetadata(Usage:=Usage.Edit, FieldName:="RetailPrice", MaxLength:=19)>
  <DataAnnotations.Editable(True)>
  <Browsable(True)>
  Public Property RetailPrice As Decimal
    Get
      Return GetRowValue(Of Decimal)(NameOf(DocDetail.RetailPrice), 0D)
    End Get
    Set(value As Decimal)
      SetRowValue(Of Decimal)(NameOf(DocDetail.RetailPrice), value)
    End Set
  End Property

  ''' <summary>
  ''' Holds the percent as a plain number, for example 10 for ten percent, because the discount math
  ''' divides and multiplies by 100.
  ''' </summary>
  <System.ComponentModel.DisplayName("Rab.")>
  <System.ComponentModel.Description("Feld: DiscountPct. Discount % <caption=Rab.> <fielduse=edit> <prompt=Rabatt in Prozenten> <sort=15>")>
  <DataAnnotations.Display(Name:="Rab.", Description:="Discount %", ShortName:="Rab.", Prompt:="Rabatt in Prozenten", AutoGenerateField:=True, AutoGenerateFilter:=True, Order:=15)>
  <EntityMemberMetadata(Usage:=Usage.Edit, FieldName:="DiscountPct")>
  <DataAnnotations.Editable(True)>
  <Browsable(True)>
  Public Property DiscountPct As Single
    Get
      Return GetRowValue(Of Single)(NameOf(DocDetail.DiscountPct), 0.0!)
    End Get
    Set(value As Single)
      SetRowValue(Of Single)(NameOf(DocDetail.DiscountPct), value)
    End Set
  End Property

  ''' <summary>
  ''' Kept in step with DiscountPct by OnPropertyChanged. Either value can be entered, and the other
  ''' is derived from the quantity and retail price.
  ''' </summary>
  <System.ComponentModel.DisplayName("Rab. Fr.")>
  <System.ComponentModel.Description("Feld: DiscountAmt. Discount in Amount <caption=Rab. Fr.> <fielduse=edit> <prompt=Rabattbetrag> <sort=16>")>
  <DataAnnotations.Display(Name:="Rab. Fr.", Description:="Discount in Amount", ShortName:="Rab. Fr.", Prompt:="Rabattbetrag", AutoGenerateField:=True, AutoGenerateFilter:=True, Order:=16)>
  <EntityMemberMetadata(Usage:=Usage.Edit, FieldName:="DiscountAmt", MaxLength:=19)>
  <DataAnnotations.Editable(True)>
  <Browsable(True)>
  Public Property DiscountAmt As Decimal
    Get
      Return GetRowValue(Of Decimal)(NameOf(DocDetail.DiscountAmt), 0D)
    End Get
    Set(value As Decimal)
      SetRowValue(Of Decimal)(NameOf(DocDetail.DiscountAmt), value)
    End Set
  End Property

  <System.ComponentModel.DisplayName("MC")>
  <System.ComponentModel.Description("Feld: VatCode. VAT Code from vat table stored in this table <caption=MC> <fielduse=edit> <prompt=Mehwertsteuercode> <sort=17>")>
  <DataAnnotations.Display(Name:="MC", Description:="VAT Code from vat table stored in this table", ShortName:="MC", Prompt:="Mehwertsteuercode", AutoGenerateField:=False, AutoGenerateFilter:=False)>
  <EntityMemberMetadata(Usage:=Usage.Edit, NoSearch:=True, NoFilter:=True, IsForeignKey:=True, FieldName:="VatCode", PkTableName:="tblTaxes", PkFieldName:="TaxCode", MaxLength:=10)>
  <DataAnnotations.Editable(False)>
  <Browsable(False)>
  Public Property VatCode As String
    Get
      Return GetRowValue(Of String)(NameOf(DocDetail.VatCode))
    End Get
    Set(value As String)
      ' The setter names VatCodeObj as the related property. VatCodeObj is the slot the VatCodeObj
      ' getter caches, and a VatCodeObj change reruns the line calculation.
      SetRowValue(Of String)(NameOf(DocDetail.VatCode), value, NameOf(DocDetail.VatCodeObj))
    End Set
  End Property

  <System.ComponentModel.DisplayName("MC")>
  <System.ComponentModel.Description("Feld: VatCode. VAT Code from vat table stored in this table <caption=MC> <fielduse=edit> <prompt=Mehwertsteuercode> <sort=17>")>
  <DataAnnotations.Display(Name:="MC", Description:="VAT Code from vat table stored in this table", ShortName:="MC", Prompt:="Mehwertsteuercode", AutoGenerateField:=True, AutoGenerateFilter:=True, Order:=17)>
  <EntityMemberMetadata(Usage:=Usage.Edit, NoSearch:=True, IsForeignKey:=True, FieldName:="VatCode", PkTableName:="tblTaxes", PkFieldName:="TaxCode", MaxLength:=10)>
  <DataAnnotations.Editable(True)>
  <Browsable(True)>
  Public ReadOnly Property VatCodeObj As DataRowObject
    Get
      ' Looked up by TaxCode among the financial manager's taxes and cached. It follows the same
      ' Nothing and retry rules as Part, and Tax returns this same object.
      If GetRelObject(Of DataRowObject)(NameOf(DocDetail.VatCodeObj)) Is Nothing Then
        If Manager Is Nothing Then Return Nothing

        If Manager.Application Is Nothing Then Return Nothing

        If Manager.Application.FinancialManager Is Nothing Then Return Nothing

        SetRelObject(NameOf(DocDetail.VatCodeObj), Manager.Application.FinancialManager.Taxes.FindItem("TaxCode", VatCode))
      End If
      Return GetRelObject(Of DataRowObject)(NameOf(DocDetail.VatCodeObj))
    End Get
  End Property

  <System.ComponentModel.DisplayName("MwSt. %")>
  <System.ComponentModel.Description("Feld: VatPct. Vat in % <caption=MwSt. %> <fielduse=edit> <prompt=Mehrwertsteuer in Prozenten> <sort=18>")>
  <DataAnnotations.Display(Name:="MwSt. %", Description:="Vat in %", ShortName:="MwSt. %", Prompt:="Mehrwertsteuer in Prozenten", AutoGenerateField:=True, AutoGenerateFilter:=True, Order:=18)>
  <EntityMemberMetadata(Usage:=Usage.Edit, FieldName:="VatPct")>
  <DataAnnotations.Editable(True)>
  <Browsable(True)>
  Public Property VatPct As Single
    Get
      Return GetRowValue(Of Single)(NameOf(DocDetail.VatPct), 0.0!)
    End Get
    Set(value As Single)
      SetRowValue(Of Single)(NameOf(DocDetail.VatPct), value)
    End Set
  End Property

  <System.ComponentModel.DisplayName("Berechnete MwSt.")>
  <System.ComponentModel.Description("Feld: VatAmt. calculated VAT amount <caption=Berechnete MwSt.> <fielduse=edit> <prompt=Berechneter Mehrertsteuersatz> <sort=19>")>
  <DataAnnotations.Display(Name:="Berechnete MwSt.", Description:="calculated VAT amount", ShortName:="Berechnete MwSt.", Prompt:="Berechneter Mehrertsteuersatz", AutoGenerateField:=True, AutoGenerateFilter:=True, Order:=19)>
  <EntityMemberMetadata(Usage:=Usage.Edit, FieldName:="VatAmt", MaxLength:=19)>
  <DataAnnotations.Editable(True)>
  <Browsable(True)>
  Public Property VatAmt As Decimal
    Get
      Return GetRowValue(Of Decimal)(NameOf(DocDetail.VatAmt), 0D)
    End Get
    Set(value As Decimal)
      SetRowValue(Of Decimal)(NameOf(DocDetail.VatAmt), value)
    End Set
  End Property

  ''' <summary>
  ''' A change re-announces Marge, which is computed from this total.
  ''' </summary>
  <System.ComponentModel.DisplayName("Betrag")>
  <System.ComponentModel.Description("Feld: RetailPriceTot. summing price sale <caption=Betrag> <fielduse=edit> <prompt=Gesamt für diese Position> <sort=20>")>
  <DataAnnotations.Display(Name:="Betrag", Description:="summing price sale", ShortName:="Betrag", Prompt:="Gesamt für diese Position", AutoGenerateField:=True, AutoGenerateFilter:=True, Order:=20)>
  <EntityMemberMetadata(Usage:=Usage.Edit, FieldName:="RetailPriceTot", MaxLength:=19)>
  <DataAnnotations.Editable(True)>
  <Browsable(True)>
  Public Property RetailPriceTot As Decimal
    Get
      Return GetRowValue(Of Decimal)(NameOf(DocDetail.RetailPriceTot), 0D)
    End Get
    Set(value As Decimal)
      SetRowValue(Of Decimal)(NameOf(DocDetail.RetailPriceTot), value)
    End Set
  End Property

  <System.ComponentModel.DisplayName("Lieferscheinnummer")>
  <System.ComponentModel.Description("Feld: DeliverySlipNbr. Field for delivery slip infos <caption=Lieferscheinnummer> <fielduse=edit> <prompt=Lieferscheinnummer> <sort=21>")>
  <DataAnnotations.Display(Name:="Lieferscheinnummer", Description:="Field for delivery slip infos", ShortName:="Lieferscheinnummer", Prompt:="Lieferscheinnummer", AutoGenerateField:=True, AutoGenerateFilter:=True, Order:=21)>
  <EntityMemberMetadata(Usage:=Usage.Edit, FieldName:="DeliverySlipNbr", MaxLength:=25)>
  <DataAnnotations.Editable(True)>
  <Browsable(True)>
  Public Property DeliverySlipNbr As String
    Get
      Return GetRowValue(Of String)(NameOf(DocDetail.DeliverySlipNbr))
    End Get
    Set(value As String)
      SetRowValue(Of String)(NameOf(DocDetail.DeliverySlipNbr), value)
    End Set
  End Property

  <System.ComponentModel.DisplayName("E-Kto")>
  <System.ComponentModel.Description("Feld: IncAccount. Income Account <caption=E-Kto> <fielduse=edit> <prompt=Ertragskonto> <sort=22>")>
  <DataAnnotations.Display(Name:="E-Kto", Description:="Income Account", ShortName:="E-Kto", Prompt:="Ertragskonto", AutoGenerateField:=True, AutoGenerateFilter:=True, Order:=22)>
  <EntityMemberMetadata(Usage:=Usage.Edit, FieldName:="IncAccount", MaxLength:=25)>
  <DataAnnotations.Editable(True)>
  <Browsable(True)>
  Public Property IncAccount As String
    Get
      Return GetRowValue(Of String)(NameOf(DocDetail.IncAccount))
    End Get
    Set(value As String)
      SetRowValue(Of String)(NameOf(DocDetail.IncAccount), value)
    End Set
  End Property

  <System.ComponentModel.DisplayName("A-Kto")>
  <System.ComponentModel.Description("Feld: ExpAccount. Expens Account <caption=A-Kto> <fielduse=edit> <prompt=Aufwandsskonto> <sort=23>")>
  <DataAnnotations.Display(Name:="A-Kto", Description:="Expens Account", ShortName:="A-Kto", Prompt:="Aufwandsskonto", AutoGenerateField:=True, AutoGenerateFilter:=True, Order:=23)>
  <EntityMemberMetadata(Usage:=Usage.Edit, FieldName:="ExpAccount", MaxLength:=25)>
  <DataAnnotations.Editable(True)>
  <Browsable(True)>
  Public Property ExpAccount As String
    Get
      Return GetRowValue(Of String)(NameOf(DocDetail.ExpAccount))
    End Get
    Set(value As String)
      SetRowValue(Of String)(NameOf(DocDetail.ExpAccount), value)
    End Set
  End Property

  <System.ComponentModel.DisplayName("Kst")>
  <System.ComponentModel.Description("Feld: CostCenter. Costcenter <caption=Kst> <fielduse=edit> <prompt=Kostenstelle> <sort=24>")>
  <DataAnnotations.Display(Name:="Kst", Description:="Costcenter", ShortName:="Kst", Prompt:="Kostenstelle", AutoGenerateField:=True, AutoGenerateFilter:=True, Order:=24)>
  <EntityMemberMetadata(Usage:=Usage.Edit, FieldName:="CostCenter", MaxLength:=25)>
  <DataAnnotations.Editable(True)>
  <Browsable(True)>
  Public Property CostCenter As String
    Get
      Return GetRowValue(Of String)(NameOf(DocDetail.CostCenter))
    End Get
    Set(value As String)
      SetRowValue(Of String)(NameOf(DocDetail.CostCenter), value)
    End Set
  End Property

  <System.ComponentModel.DisplayName("Ktr")>
  <System.ComponentModel.Description("Feld: ProfitCenter. Expens Account <caption=Ktr> <fielduse=edit> <prompt=Kostenträger oder Projekt> <sort=25>")>
  <DataAnnotations.Display(Name:="Ktr", Description:="Expens Account", ShortName:="Ktr", Prompt:="Kostenträger oder Projekt", AutoGenerateField:=True, AutoGenerateFilter:=True, Order:=25)>
  <EntityMemberMetadata(Usage:=Usage.Edit, FieldName:="ProfitCenter", MaxLength:=25)>
  <DataAnnotations.Editable(True)>
  <Browsable(True)>
  Public Property ProfitCenter As String
    Get
      Return GetRowValue(Of String)(NameOf(DocDetail.ProfitCenter))
    End Get
    Set(value As String)
      SetRowValue(Of String)(NameOf(DocDetail.ProfitCenter), value)
    End Set
  End Property

  ''' <summary>
  ''' A change reruns the line calculation and the discount case, just as a RetailPrice change does.
  ''' </summary>
  <System.ComponentModel.DisplayName("EP")>
  <System.ComponentModel.Description("Feld: PurchasePrice. Einkaufspreis <caption=EP> <fielduse=edit> <prompt=Einkaufspreis> <sort=26>")>
  <DataAnnotations.Display(Name:="EP", Description:="Einkaufspreis", ShortName:="EP", Prompt:="Einkaufspreis", AutoGenerateField:=True, AutoGenerateFilter:=True, Order:=26)>
  <EntityMemberMetadata(Usage:=Usage.Edit, FieldName:="PurchasePrice", MaxLength:=19)>
  <DataAnnotations.Editable(True)>
  <Browsable(True)>
  Public Property PurchasePrice As Decimal
    Get
      Return GetRowValue(Of Decimal)(NameOf(DocDetail.PurchasePrice), 0D)
    End Get
    Set(value As Decimal)
      SetRowValue(Of Decimal)(NameOf(DocDetail.PurchasePrice), value)
    End Set
  End Property

  ''' <summary>
  ''' A change re-announces Marge, which is computed from this total.
  ''' </summary>
  <System.ComponentModel.DisplayName("EP Betrag")>
  <System.ComponentModel.Description("Feld: PurchasePriceTot. Gesamteinkaufspreis <caption=EP Betrag> <fielduse=edit> <prompt=Einkaufspreissumme> <sort=27>")>
  <DataAnnotations.Display(Name:="EP Betrag", Description:="Gesamteinkaufspreis", ShortName:="EP Betrag", Prompt:="Einkaufspreissumme", AutoGenerateField:=True, AutoGenerateFilter:=True, Order:=27)>
  <EntityMemberMetadata(Usage:=Usage.Edit, FieldName:="PurchasePriceTot", MaxLength:=19)>
  <DataAnnotations.Editable(True)>
  <Browsable(True)>
  Public Property PurchasePriceTot As Decimal
    Get
      Return GetRowValue(Of Decimal)(NameOf(DocDetail.PurchasePriceTot), 0D)
    End Get
    Set(value As Decimal)
      SetRowValue(Of Decimal)(NameOf(DocDetail.PurchasePriceTot), value)
    End Set
  End Property

  <System.ComponentModel.DisplayName("Sammelfakturalaufnummer")>
  <System.ComponentModel.Description("Feld: InvSummaryRunNbr. Holds number of an invoice summary run <caption=Sammelfakturalaufnummer> <fielduse=view> <prompt=Nummer des Fakturasammellaufes> <sort=28>")>
  <DataAnnotations.Display(Name:="Sammelfakturalaufnummer", Description:="Holds number of an invoice summary run", ShortName:="Sammelfakturalaufnummer", Prompt:="Nummer des Fakturasammellaufes", AutoGenerateField:=True, AutoGenerateFilter:=True, Order:=28)>
  <EntityMemberMetadata(Usage:=Usage.View, FieldName:="InvSummaryRunNbr")>
  <DataAnnotations.Editable(False)>
  <Browsable(True)>
  Public Property InvSummaryRunNbr As Integer?
    Get
      Return GetRowValue(Of Integer?)(NameOf(DocDetail.InvSummaryRunNbr))
    End Get
    Set(value As Integer?)
      SetRowValue(Of Integer?)(NameOf(DocDetail.InvSummaryRunNbr), value)
    End Set
  End Property

  <System.ComponentModel.DisplayName("Aenderungsdatum")>
  <System.ComponentModel.Description("Feld: DateEdited. <caption=Aenderungsdatum> <fielduse=view> <prompt=Aenderungsdatum> <sort=30>")>
  <DataAnnotations.Display(Name:="Aenderungsdatum", ShortName:="Aenderungsdatum", Prompt:="Aenderungsdatum", AutoGenerateField:=True, AutoGenerateFilter:=True, Order:=30)>
  <EntityMemberMetadata(Usage:=Usage.View, FieldName:="DateEdited")>
  <DataAnnotations.Editable(False)>
  <Browsable(True)>
  Public ReadOnly Property DateEdited As Date
    Get
      ' Reads as 1 January 1900 when the row holds no date, because that value is the fallback
      ' passed to GetRowValue.
      Return GetRowValue(Of Date)(NameOf(DocDetail.DateEdited), New Date(1900, 1, 1, 0, 0, 0))
    End Get
  End Property

  <System.ComponentModel.DisplayName("Erfasser")>
  <System.ComponentModel.Description("Feld: UserEdited. <caption=Erfasser> <fielduse=view> <prompt=Erfasser> <sort=31>")>
  <DataAnnotations.Display(Name:="Erfasser", ShortName:="Erfasser", Prompt:="Erfasser", AutoGenerateField:=True, AutoGenerateFilter:=True, Order:=31)>
  <EntityMemberMetadata(Usage:=Usage.View, FieldName:="UserEdited", MaxLength:=25)>
  <DataAnnotations.Editable(False)>
  <Browsable(True)>
  Public ReadOnly Property UserEdited As String
    Get
      ' "sys" is the fallback passed to GetRowValue when the row holds no user.
      Return GetRowValue(Of String)(NameOf(DocDetail.UserEdited), "sys")
    End Get
  End Property

#End Region

#Region "Common Properties"

  ''' <summary>
  ''' Marked Obsolete with the error flag False, so callers compile with a warning only. It returns
  ''' the same object as Manager.
  ''' </summary>
  <Obsolete("Bitte verwenden Sie ab sofort das Property ""Manager""!" & vbCrLf &
    "Please use the ""Manager"" property from now on!", False)>
  <Browsable(False)>
  <[ReadOnly](True)>
  Public ReadOnly Property InvoiceManager As InvoiceManager
    Get
      Return Me.Manager
    End Get
  End Property

  ''' <summary>
  ''' Returns the instance itself, so a binding or grid column can refer to the whole line object as
  ''' one property.
  ''' </summary>
  <Browsable(True)>
  <[ReadOnly](True)>
  Public ReadOnly Property Myself As Api.Invoice.DocDetail
    Get
      Return Me
    End Get
  End Property

#End Region

End Class
