' Represents one row of the container table as a data-bound entity. Every column is read and
' written through GetRowValue and SetRowValue of the base row class. Each foreign key has a
' read-only companion property that looks up the referenced record through the owning manager's
' lists and caches it under a name with SetRelObject. OnPropertyChanged keeps derived state in
' step: a change of ObjectIDMan or IsBalance re-splits the ID into waste-type and area codes and
' then rewrites AreaCode; clearing an address clears its contact key; and tax changes are
' re-announced under the VAT interface names. The item joins VAT conversion through
' IVatConvertion, adding itself to or removing itself from the application's shared list as its
' selection flag toggles, and it sorts by ObjectIDMan, then ObjectID, then Key.
Imports System.ComponentModel
Imports System.ComponentModel.DataAnnotations
Imports System.ComponentModel.DataAnnotations.Schema
Imports Api.Common
Imports Api.Financial
Imports Api.Balance
Imports System.Text
Imports Api.Address
Imports Ixtelix.Data

''' <summary>
''' Class-level metadata maps the entity to table tblObjectItems and data table ObjectItems. It
''' overwrites changes on concurrency conflicts, filters on the server, and sorts by ObjectIDMan and
''' then ObjectID by default. The grid is marked not editable, so edits go through the individual
''' properties rather than inline grid editing.
''' </summary>
<DisplayName("Behälter"), Description("Tabelle: tblObjectItems. Table for object like Containers, Mulden, Pressmulden it can be iether a definition for mutliple object or for clear define objects with serial number"), GridEditable(False), EntityClassMetadata(TableName:="tblObjectItems", DataTableName:="ObjectItems", ConflictOption:=Data.ConflictOption.OverwriteChanges, FilteringOnServer:=True, DefaultSort:="ObjectIDMan, ObjectID")>
Public Class ObjectItem
  Inherits DataRowObject(Of PartsManager)
  Implements IVatConvertion
  Implements System.IComparable
  Implements System.IComparable(Of ObjectItem)

  ''' <summary>
  ''' Cut-off date for rental validation: a RentalFrom or RentalTo on or before 1 January 1900
  ''' counts as not entered, the same as a missing value.
  ''' </summary>
  Private Shared defaultDate As New Date(1900, 1, 1)

  ''' <summary>
  ''' Cache for the one-character waste-type code taken from ObjectIDMan. Nothing means either not
  ''' yet derived or not applicable, because IsBalance is off or the ID is shorter than three
  ''' characters.
  ''' </summary>
  Private _WasteTypeCode As String
  ''' <summary>
  ''' Cache for the two-character area code taken from ObjectIDMan. It follows the same Nothing
  ''' rules as _WasteTypeCode and is refilled together with it.
  ''' </summary>
  Private _AreaCodeStr As String
  Private _RentTax As Tax
  Private _ObjectTax As Tax
  Private _IdentTax As Tax

  ''' <summary>
  ''' Backs IsSelectedForConvertion. It is kept only in memory and not in a row column, so the
  ''' selection is not saved with the record.
  ''' </summary>
  Private _IsSelectedForConvertion As Boolean

#Region "Constructors"

  ''' <summary>
  ''' The constructor does no setup of its own. The cached codes and relation objects start empty
  ''' and are filled on first read.
  ''' </summary>
  Public Sub New()
  End Sub

#End Region

  ''' <summary>
  ''' Lazily builds the waste data collection for this item from the application's BalanceManager
  ''' and this item's Key. The result is cached in the relation slot "WasteDatas", so later reads
  ''' reuse the same instance.
  ''' </summary>
  Public ReadOnly Property WasteDatas As WasteDatas
    Get
      ' Only the first read, or a read after the slot was cleared, creates a new collection. This
      ' keeps one shared instance per item.
      If GetRelObject(Of WasteDatas)("WasteDatas") Is Nothing Then
        SetRelObject("WasteDatas", New WasteDatas(Manager.Application.BalanceManager, Key))
      End If
      Return GetRelObject(Of WasteDatas)("WasteDatas")
    End Get
  End Property

  ''' <summary>
  ''' Builds a short label of the form "ObjectIDMan - DescD". For example, ID "C12" and description
  ''' "Large" give "C12 - Large". A Nothing part appends nothing, so a missing description gives
  ''' "C12 - ".
  ''' </summary>
  Public ReadOnly Property ObjItemInfo As String
    Get
      Dim str As New StringBuilder
      str.Append(ObjectIDMan)
      str.Append(" - ")
      str.Append(DescD)

      Return str.ToString
    End Get
  End Property

  'Für den Balance Export: Wird aus den ersten Buchstaben der ObjectIDMan ermittelt
  Public ReadOnly Property WasteTypeCode As String
    Get
      ' The code is derived lazily on the first read. When IsBalance is off or the ID is too
      ' short, the cache stays Nothing, so every read repeats the derivation and still returns
      ' Nothing.
      If _WasteTypeCode Is Nothing Then
        UpdateWasteTypeAndAeraCode()
      End If
      Return _WasteTypeCode
    End Get
  End Property

  'Für den Balance Export: Bestimmt das Gebiet. Wird aus den Buchstaben 2,3 aus der ObjectIDMan ermittelt
  Private ReadOnly Property AreaCodeStr As String
    Get
      ' Same lazy pattern as WasteTypeCode. The property is private and is read only by
      ' UpdateAreaKey to look up the matching Area.
      If _AreaCodeStr Is Nothing Then
        UpdateWasteTypeAndAeraCode()
      End If
      Return _AreaCodeStr
    End Get
  End Property

  ''' <summary>
  ''' Formats the ID with the type description in parentheses when a type resolves. For example,
  ''' "C12" with type "Large" gives "C12 (Large)". Without a type it gives just "C12". Name in the
  ''' VAT interface reuses this text.
  ''' </summary>
  Public Overrides Function ToString() As String
    Dim str As New StringBuilder
    str.Append(ObjectIDMan)
    ' Reading ObjectType may trigger a lookup through the manager. If the key matches no type,
    ' only the ID is printed.
    If ObjectType IsNot Nothing Then
      str.Append(" (")
      str.Append(ObjectType.DesType)
      str.Append(")")
    End If
    Return str.ToString
  End Function

#Region "Base Overrides"
  ''' <summary>
  ''' Central hook for every property change notification of this item. It updates derived values or
  ''' related state for the names listed below, then always passes the original name on to the base
  ''' class so bound views are notified.
  ''' </summary>
  Protected Overrides Sub OnPropertyChanged(propertyName As String)
    Select Case propertyName
      ' The split must run before UpdateAreaKey. UpdateAreaKey reads AreaCodeStr, which would
      ' otherwise still hold the code of the previous ID, because the lazy getter only recomputes
      ' when the cache is Nothing.
      Case "ObjectIDMan", "IsBalance"
        'Mögliches Splitten der ID im Fall der Balance
        UpdateWasteTypeAndAeraCode()
        UpdateAreaKey()
      Case "SingleObject"
        'Beim Setzen der Prop SingleObj() On auf Information an den obergeordneten Manager weita für Property Refresh
        Manager.ResetSingleObjectItems()
      ' When the supplier address goes away, the supplier contact key is reset to Guid.Empty
      ' rather than Nothing. A contact from the old supplier therefore no longer stays attached.
      Case "Sup"
        If Sup Is Nothing Then
          SupContactKey = Guid.Empty
        End If
      ' Same rule for the place address: clearing it resets the place contact key to Guid.Empty.
      Case "PlaceAdr"
        If PlaceAdr Is Nothing Then
          PlaceContactKey = Guid.Empty
        End If
      ' Same rule for the invoice address and its contact key.
      Case "InvoiceAdr"
        If InvoiceAdr Is Nothing Then
          InvoiceContactKey = Guid.Empty
        End If
      ' Same rule for the owner address and its contact key.
      Case "OwnerAdr"
        If OwnerAdr Is Nothing Then
          OwnerContactKey = Guid.Empty
        End If


      ' Keeps the application's shared list of items chosen for VAT conversion in step with the
      ' flag. The setter raises this notification only on a real change, so one True assignment
      ' leads to one Add and one False assignment to one Remove.
      Case "IsSelectedForConvertion"
        If IsSelectedForConvertion = True Then
          Manager.Application.ItemsForVatConvertion.Add(Me)
        Else
          Manager.Application.ItemsForVatConvertion.Remove(Me)
        End If

      ' Each tax relation is re-announced under its interface name: RentTax as Tax1, ObjectTax as
      ' Tax2 and IdentTax as Tax3. The recursive call runs the base notification for the interface
      ' name first, then control returns here and the base is notified for the original name.
      Case "RentTax" : OnPropertyChanged("Tax1")
      Case "ObjectTax" : OnPropertyChanged("Tax2")
      Case "IdentTax" : OnPropertyChanged("Tax3")


    End Select

    ' This runs for every name, including WasteTypeCode, AreaCodeStr and the re-raised Tax names,
    ' which have no case of their own above.
    MyBase.OnPropertyChanged(propertyName)
  End Sub

  ''' <summary>
  ''' Sollte aufgerufen werden, wenn sich der Behälter ändert, bzw wenn das Objekt reloadet wird
  ''' </summary>
  ''' <remarks>abgeleitet von the object ID</remarks>
  Private Sub UpdateWasteTypeAndAeraCode()
    ' Both caches are cleared first, so a failed condition below leaves them Nothing instead of
    ' keeping codes from an earlier ID.
    _WasteTypeCode = Nothing
    _AreaCodeStr = Nothing
    ' All three conditions must hold. For example, with IsBalance on, "A05X" qualifies, while "AB"
    ' (two characters) or a blank ID leave both codes Nothing. IsNullOrWhiteSpace is tested before
    ' Length, so a Nothing ID never reaches the Length check.
    If IsBalance AndAlso (Not String.IsNullOrWhiteSpace(ObjectIDMan)) AndAlso (ObjectIDMan.Length >= 3) Then
      _WasteTypeCode = ObjectIDMan.Substring(0, 1)
      ' Announces the new waste-type code. It goes through this class's OnPropertyChanged, matches
      ' no case there and reaches the base class.
      OnPropertyChanged("WasteTypeCode")

      ' Characters two and three form the area code. For "A05X" that is "05". A length of at least
      ' three guarantees both characters exist.
      _AreaCodeStr = ObjectIDMan.Substring(1, 2)
      OnPropertyChanged("AreaCodeStr")
    End If
  End Sub
  ''' <summary>
  ''' Writes the AreaCode column from the area code derived from ObjectIDMan, but only for items
  ''' with IsBalance on. With IsBalance off, any AreaCode already stored is left as it is.
  ''' </summary>
  Private Sub UpdateAreaKey()
    If IsBalance Then
      ' A blank derived code clears AreaCode and stops, so no lookup is made with an empty code.
      If String.IsNullOrWhiteSpace(AreaCodeStr) Then
        AreaCode = Nothing
        Return
      Else
        ' Areas are matched on their AreaCode field, not on a Guid key. For "A05X" the search
        ' value is "05".
        Dim objArea = Manager.Application.AddressManager.Areas.FindItem("AreaCode", AreaCodeStr)

        ' When no area carries that code, AreaCode becomes Nothing instead of keeping a code that
        ' no area matches.
        AreaCode = If(objArea Is Nothing, Nothing, DirectCast(objArea, Area).AreaCode)
      End If
    End If
  End Sub

  ''' <summary>
  ''' Picks the description column by a one-letter language code: "D", "E", "F" or "I". Matching is
  ''' exact and case-sensitive, so "d", an unknown code or Nothing all fall back to the German
  ''' description DescD.
  ''' </summary>
  Public Function GetDescByLanguage(languageCode As String) As String
    Select Case languageCode
      Case "D"
        Return DescD
      Case "E"
        Return DescE
      Case "F"
        Return DescF
      Case "I"
        Return DescI
      Case Else
        Return DescD
    End Select
  End Function

  ''' <summary>
  ''' Checks every rule instead of stopping at the first failure. Each failure records a column
  ''' error on the named column and turns the result to False, so the user sees all problems at
  ''' once.
  ''' </summary>
  Protected Overrides Function Validating() As Boolean
    Dim Result As Boolean = True

    ' A blank ID is reported here, and the uniqueness check below still runs with the same value.
    If String.IsNullOrWhiteSpace(ObjectIDMan) Then
      SetColumnError(PartsStrings.ObjectIDManIsEmpty, "ObjectIDMan")
      Result = False
    End If

    ' Asks the manager's ObjectItems list whether the ID is already in use. A hit is reported on
    ' the same ObjectIDMan column as a blank ID.
    If Manager.ObjectItems.ExistsIDMan(ObjectIDMan) Then
      SetColumnError(PartsStrings.ObjectIDManAlreadyExists, "ObjectIDMan")
      Result = False
    End If

    ' Each required reference is checked through its resolving property, so a key that points to
    ' no existing record fails the same way as an empty key.
    If Me.ObjectType Is Nothing Then
      SetColumnError(PartsStrings.ObjectTypeIsNull, "ObjectTypeKey")
      Result = False
    End If

    If Me.ObjectItemType Is Nothing Then
      SetColumnError(PartsStrings.ObjectItemTypeIsNull, "ObjectItemTypeKey")
      Result = False
    End If

    If Me.ObjectIdentifier Is Nothing Then
      SetColumnError(PartsStrings.ObjectIdentifierIsNull, "ObjectIdentifierKey")
      Result = False
    End If

    'Mietzeiträume
    If RentalYN = True Then
      ' Rental dates are required only when RentalYN is on. A missing date and one on or before
      ' defaultDate both count as not entered.
      If Not RentalFrom.HasValue OrElse RentalFrom.Value <= defaultDate Then
        SetColumnError(PartsStrings.RentalFromIsNull, "RentalFrom")
        Result = False
      End If
      If Not RentalTo.HasValue OrElse RentalTo.Value <= defaultDate Then
        SetColumnError(PartsStrings.RentalToIsNull, "RentalTo")
        Result = False
      End If
      ' With nullable dates, a comparison where either side is Nothing yields Nothing, which If
      ' treats as False. This rule therefore fires only when both dates are present, for example
      ' when RentalTo is one day before RentalFrom.
      If RentalTo < RentalFrom Then
        SetColumnError(PartsStrings.RentalToIsbiggerThan, "RentalTo")
        Result = False
      End If
    End If

    ' True only if none of the checks above recorded an error.
    Return Result
  End Function


  ''' <summary>
  ''' Deleting has no dependent rows to remove here. The override only asks the manager to rebuild
  ''' its single-object list, then reports success.
  ''' </summary>
  Protected Overrides Function DeleteReferenceData() As Boolean
    Dim res As Boolean = True

    '' Following code to fix the binding problem
    Manager.ResetSingleObjectItems()

    Return res
  End Function


  ''' <summary>
  ''' No related data is saved along with this item, so saving continues with True.
  ''' </summary>
  Protected Overrides Function SaveReferenceData() As Boolean
    Return True
  End Function

#End Region

#Region "Interfaces"

  ''' <summary>
  ''' The display name for the VAT conversion list reuses ToString, giving the ID with the type
  ''' description in parentheses.
  ''' </summary>
  Public ReadOnly Property Name As String Implements IVatConvertion.Name
    Get
      Return ToString()
    End Get
  End Property

  ''' <summary>
  ''' Interface slot 1 maps to the rent tax. The getter returns the resolved Tax object, and the
  ''' setter writes only its key.
  ''' </summary>
  Public Property Tax1 As Object Implements IVatConvertion.Tax1
    Get
      Return RentTax
    End Get
    Set(value As Object)
      ' TryCast turns Nothing, or anything that is not a Tax, into Nothing. Such values store
      ' Guid.Empty in RentTaxKey rather than a null key.
      Dim t = TryCast(value, Tax)
      If t Is Nothing Then
        RentTaxKey = Guid.Empty
      Else
        RentTaxKey = t.Key
      End If
    End Set
  End Property

  ''' <summary>
  ''' Interface slot 2 maps to the object price tax. It follows the same rules as Tax1 but stores
  ''' into ObjectTaxKey.
  ''' </summary>
  Public Property Tax2 As Object Implements IVatConvertion.Tax2
    Get
      Return ObjectTax
    End Get
    Set(value As Object)
      ' A value that is not a Tax is stored as Guid.Empty, as in Tax1.
      Dim t = TryCast(value, Tax)
      If t Is Nothing Then
        ObjectTaxKey = Guid.Empty
      Else
        ObjectTaxKey = t.Key
      End If
    End Set
  End Property

  ''' <summary>
  ''' Interface slot 3 maps to the installation tax. It follows the same rules as Tax1 but stores
  ''' into IdentTaxKey.
  ''' </summary>
  Public Property Tax3 As Object Implements IVatConvertion.Tax3
    Get
      Return IdentTax
    End Get
    Set(value As Object)
      ' A value that is not a Tax is stored as Guid.Empty, as in Tax1.
      Dim t = TryCast(value, Tax)
      If t Is Nothing Then
        IdentTaxKey = Guid.Empty
      Else
        IdentTaxKey = t.Key
      End If
    End Set
  End Property

  ''' <summary>
  ''' Selection flag for VAT conversion. Setting it adds the item to or removes it from the
  ''' application's shared list through OnPropertyChanged.
  ''' </summary>
  Public Property IsSelectedForConvertion As Boolean Implements IVatConvertion.IsSelectedForConvertion
    Get
      Return _IsSelectedForConvertion
    End Get
    Set(Value As Boolean)
      ' Assigning the current value again does nothing. This prevents a second Add or a Remove for
      ' an item not in the list.
      If Object.Equals(_IsSelectedForConvertion, Value) = False Then
        _IsSelectedForConvertion = Value
        OnPropertyChanged("IsSelectedForConvertion")
      End If
    End Set
  End Property

  ''' <summary>
  ''' This item has no fourth tax. Reads return Nothing and writes are ignored, so conversion code
  ''' that walks all four slots sees an empty slot here.
  ''' </summary>
  Public Property Tax4 As Object Implements IVatConvertion.Tax4
    Get
      Return Nothing
    End Get
    Set(value As Object)
    End Set
  End Property

  ''' <summary>
  ''' Persists the row after a VAT conversion by calling the base Save with False.
  ''' </summary>
  Public Sub SaveVat() Implements IVatConvertion.SaveVat
    Save(False)
  End Sub

#End Region

#Region "IComparable"

  ''' <summary>
  ''' Non-generic comparison for sorting APIs that work on Object. It delegates to the typed
  ''' overload. Both Nothing and objects of another type become Nothing after TryCast, so both raise
  ''' an ArgumentException.
  ''' </summary>
  Public Function CompareTo(obj As Object) As Integer Implements IComparable.CompareTo
    Dim other = TryCast(obj, ObjectItem)
    If other Is Nothing Then
      Throw New ArgumentException("Object is not a ObjectItem")
    End If
    Return CompareTo(other)
  End Function

  ''' <summary>
  ''' Ordering for sorting. Null sorts before this item (this returns 1). A blank ObjectIDMan
  ''' sorts before a non-blank one, and among blank ones an ObjectID of zero before a positive one,
  ''' so both items decide the branch.
  ''' </summary>
  Public Function CompareTo(other As ObjectItem) As Integer Implements IComparable(Of ObjectItem).CompareTo
    If other Is Nothing Then
      Return 1
    End If

    ' Exactly one side blank: the blank side sorts first. For example, a blank ID compared with
    ' "A1" returns -1, and "A1" compared with a blank ID returns 1.
    If String.IsNullOrWhiteSpace(ObjectIDMan) <> String.IsNullOrWhiteSpace(other.ObjectIDMan) Then Return If(String.IsNullOrWhiteSpace(ObjectIDMan), -1, 1)
    If Not String.IsNullOrWhiteSpace(ObjectIDMan) Then
      ' String.CompareTo compares culture-aware, character by character, not numerically. "A10"
      ' sorts before "A9" because '1' comes before '9'.
      Return ObjectIDMan.CompareTo(other.ObjectIDMan)
    ElseIf ObjectID > 0 OrElse other.ObjectID > 0 Then
      ' Reached only when both IDs are blank. Plain integer order applies, so ObjectID 0 against 5
      ' gives -1, and 7 against 3 gives 1.
      Return ObjectID.CompareTo(other.ObjectID)
    Else
      ' Both IDs are blank and both ObjectIDs are zero or less. The Guid keys decide, so such
      ' items still get a fixed order instead of comparing as equal.
      Return Key.CompareTo(other.Key)
    End If
  End Function

#End Region

#Region "Relations"

  ''' <summary>
  ''' Lazily created collection of parts linked to this item. It is cached in the relation slot
  ''' "ObjectItemsToParts" after the first read.
  ''' </summary>
  <DisplayName("Table for n parts to 1 object"), Browsable(False)>
  Public ReadOnly Property ObjectItemsToParts As ObjectItemsToParts
    Get
      If GetRelObject(Of ObjectItemsToParts)("ObjectItemsToParts") Is Nothing Then
        ' Built with the owning manager and this item, so the collection is tied to this one
        ' container.
        SetRelObject("ObjectItemsToParts", New ObjectItemsToParts(Manager, Me))
      End If

      Return GetRelObject(Of ObjectItemsToParts)("ObjectItemsToParts")
    End Get
  End Property

#End Region

  ''' <summary>Feld: Key. <caption=Key> <fielduse=hidden> <prompt=Key> <sort=1></summary>
  <DisplayName("Key"), Description("Feld: Key. <caption=Key> <fielduse=hidden> <prompt=Key> <sort=1>")>
  <Display(Name:="Key", ShortName:="Key", Prompt:="Key", Order:=1, AutoGenerateField:=False, AutoGenerateFilter:=False)>
  <EntityMemberMetadata(FieldName:="Key", Usage:=Usage.Hidden, NoSearch:=True, NoFilter:=True, IsPrimaryKey:=True)>
  <Editable(True)>
  <Browsable(False)>
  Public ReadOnly Property Key As Guid
    Get
      ' Primary key of the row. It is read-only here, so the key is never changed through this
      ' class.
      Return GetRowValue(Of Guid)("Key")
    End Get
  End Property
  ''' <summary>Feld: ObjectID. Just a number which should be prposede automtically <caption=Behälter ID> <fielduse=view> <prompt=Automatische Behälter ID> <sort=2></summary>
  <DisplayName("Behälter ID"), Description("Feld: ObjectID. Just a number which should be prposede automtically <caption=Behälter ID> <fielduse=view> <prompt=Automatische Behälter ID> <sort=2>")>
  <Display(Name:="Behälter ID", Description:="Just a number which should be prposede automtically", ShortName:="Behälter ID", Prompt:="Automatische Behälter ID", Order:=2, AutoGenerateField:=True, AutoGenerateFilter:=True)>
  <EntityMemberMetadata(FieldName:="ObjectID", Usage:=Usage.View)>
  <Editable(False)>
  <Browsable(True)>
  Public Property ObjectID As Integer
    Get
      ' Numeric ID. An empty column reads as 0, which CompareTo treats the same as having no
      ' number.
      Return GetRowValue(Of Integer)("ObjectID", 0)
    End Get
    Set(value As Integer)
      SetRowValue(Of Integer)("ObjectID", value)
    End Set
  End Property
  ''' <summary>Feld: ObjectIDMan. Manually defined or by program generated ID <caption=Behälter ID> <fielduse=view> <prompt=Behälter ID> <sort=3></summary>
  <DisplayName("Behälter ID"), Description("Feld: ObjectIDMan. Manually defined or by program generated ID <caption=Behälter ID> <fielduse=view> <prompt=Behälter ID> <sort=3>")>
  <Display(Name:="Behälter ID", Description:="Manually defined or by program generated ID", ShortName:="Behälter ID", Prompt:="Behälter ID", Order:=3, AutoGenerateField:=True, AutoGenerateFilter:=True)>
  <EntityMemberMetadata(FieldName:="ObjectIDMan", Usage:=Usage.View, MaxLength:=25, IsUnique:=True)>
  <Editable(False)>
  <Browsable(True)>
  Public Property ObjectIDMan As String
    Get
      ' Main ID of the item. The metadata marks it unique with at most 25 characters, and
      ' Validating checks both blank and duplicate values. A change notification for it re-derives
      ' the waste-type and area codes.
      Return GetRowValue(Of String)("ObjectIDMan")
    End Get
    Set(value As String)
      SetRowValue(Of String)("ObjectIDMan", value)
    End Set
  End Property
  ''' <summary>Feld: DescD. Descritpion of the Object german <caption=Beschreibung D> <fielduse=mand> <prompt=Beschreibung des Behälters auf deutsch> <sort=4></summary>
  <DisplayName("Beschreibung D"), Description("Feld: DescD. Descritpion of the Object german <caption=Beschreibung D> <fielduse=mand> <prompt=Beschreibung des Behälters auf deutsch> <sort=4>")>
  <Display(Name:="Beschreibung D", Description:="Descritpion of the Object german", ShortName:="Beschreibung D", Prompt:="Beschreibung des Behälters auf deutsch", Order:=4, AutoGenerateField:=True, AutoGenerateFilter:=True)>
  <EntityMemberMetadata(FieldName:="DescD", Usage:=Usage.Mandatory, MaxLength:=26)>
  <Editable(True)>
  <Required()>
  <Browsable(True)>
  Public Property DescD As String
    Get
      ' German description. GetDescByLanguage falls back to it for any unknown language, and
      ' ObjItemInfo shows it after the ID.
      Return GetRowValue(Of String)("DescD")
    End Get
    Set(value As String)
      SetRowValue(Of String)("DescD", value)
    End Set
  End Property
  ''' <summary>Feld: DescF. Descritpion of the Object french <caption=Beschreibung F> <fielduse=mand> <prompt=Beschreibung des Behälters auf Franz.> <sort=5></summary>
  <DisplayName("Beschreibung F"), Description("Feld: DescF. Descritpion of the Object french <caption=Beschreibung F> <fielduse=mand> <prompt=Beschreibung des Behälters auf Franz.> <sort=5>")>
  <Display(Name:="Beschreibung F", Description:="Descritpion of the Object french", ShortName:="Beschreibung F", Prompt:="Beschreibung des Behälters auf Franz.", Order:=5, AutoGenerateField:=True, AutoGenerateFilter:=True)>
  <EntityMemberMetadata(FieldName:="DescF", Usage:=Usage.Mandatory, MaxLength:=25)>
  <Editable(True)>
  <Required()>
  <Browsable(True)>
  Public Property DescF As String
    Get
      ' French description, returned by GetDescByLanguage for code "F".
      Return GetRowValue(Of String)("DescF")
    End Get
    Set(value As String)
      SetRowValue(Of String)("DescF", value)
    End Set
  End Property
  ''' <summary>Feld: DescI. Descritpion of the Object italian <caption=Beschreibung I> <fielduse=mand> <prompt=Beschreibung des Behälters auf Italienisch> <sort=6></summary>
  <DisplayName("Beschreibung I"), Description("Feld: DescI. Descritpion of the Object italian <caption=Beschreibung I> <fielduse=mand> <prompt=Beschreibung des Behälters auf Italienisch> <sort=6>")>
  <Display(Name:="Beschreibung I", Description:="Descritpion of the Object italian", ShortName:="Beschreibung I", Prompt:="Beschreibung des Behälters auf Italienisch", Order:=6, AutoGenerateField:=True, AutoGenerateFilter:=True)>
  <EntityMemberMetadata(FieldName:="DescI", Usage:=Usage.Mandatory, MaxLength:=25)>
  <Editable(True)>
  <Required()>
  <Browsable(True)>
  Public Property DescI As String
    Get
      ' Italian description, returned by GetDescByLanguage for code "I".
      Return GetRowValue(Of String)("DescI")
    End Get
    Set(value As String)
      SetRowValue(Of String)("DescI", value)
    End Set
  End Property
  ''' <summary>Feld: DescE. Descritpion of the Object english <caption=Beschreibung E> <fielduse=mand> <prompt=Beschreibung des Behälters auf Englisch> <sort=7></summary>
  <DisplayName("Beschreibung E"), Description("Feld: DescE. Descritpion of the Object english <caption=Beschreibung E> <fielduse=mand> <prompt=Beschreibung des Behälters auf Englisch> <sort=7>")>
  <Display(Name:="Beschreibung E", Description:="Descritpion of the Object english", ShortName:="Beschreibung E", Prompt:="Beschreibung des Behälters auf Englisch", Order:=7, AutoGenerateField:=True, AutoGenerateFilter:=True)>
  <EntityMemberMetadata(FieldName:="DescE", Usage:=Usage.Mandatory, MaxLength:=25)>
  <Editable(True)>
  <Required()>
  <Browsable(True)>
  Public Property DescE As String
    Get
      ' English description, returned by GetDescByLanguage for code "E".
      Return GetRowValue(Of String)("DescE")
    End Get
    Set(value As String)
      SetRowValue(Of String)("DescE", value)
    End Set
  End Property
  ''' <summary>Feld: ObjectTypeKey. Key to objecttypes <caption=Behältertyp> <fielduse=mand> <prompt=Behältertyp> <sort=8></summary>
  <DisplayName("Behältertyp"), Description("Feld: ObjectTypeKey. Key to objecttypes <caption=Behältertyp> <fielduse=mand> <prompt=Behältertyp> <sort=8>")>
  <Display(Name:="Behältertyp", Description:="Key to objecttypes", ShortName:="Behältertyp", Prompt:="Behältertyp", AutoGenerateField:=False, AutoGenerateFilter:=False)>
  <EntityMemberMetadata(FieldName:="ObjectTypeKey", Usage:=Usage.Mandatory, NoSearch:=True, NoFilter:=True, IsForeignKey:=True, PkTableName:="tblObjectTypes", PkFieldName:="Key")>
  <Editable(False)>
  <Required()>
  <Browsable(False)>
  Public Property ObjectTypeKey As Guid
    Get
      Return GetRowValue(Of Guid)("ObjectTypeKey")
    End Get
    Set(value As Guid)
      ' The third argument names the ObjectType relation, which is the same name the ObjectType
      ' getter caches under.
      SetRowValue(Of Guid)("ObjectTypeKey", value, "ObjectType")
    End Set
  End Property

  ''' <summary>Feld: ObjectTypeKey. Key to objecttypes <caption=Behältertyp> <fielduse=mand> <prompt=Behältertyp> <sort=8></summary>
  <DisplayName("Behältertyp"), Description("Feld: ObjectTypeKey. Key to objecttypes <caption=Behältertyp> <fielduse=mand> <prompt=Behältertyp> <sort=8>")>
  <Display(Name:="Behältertyp", Description:="Key to objecttypes", ShortName:="Behältertyp", Prompt:="Behältertyp", Order:=8, AutoGenerateField:=True, AutoGenerateFilter:=True)>
  <EntityMemberMetadata(FieldName:="ObjectTypeKey", Usage:=Usage.Mandatory, NoSearch:=True, IsForeignKey:=True, PkTableName:="tblObjectTypes", PkFieldName:="Key")>
  <Editable(True)>
  <Required()>
  <Browsable(True)>
  Public ReadOnly Property ObjectType As ObjectType
    Get
      ' The type is looked up once through the manager's ObjectTypes list and then served from the
      ' cache. If the lookup finds nothing, the cache stays empty and the next read searches
      ' again.
      If GetRelObject(Of ObjectType)("ObjectType") Is Nothing Then
        ' Without a manager there is no list to search, so the item reports no type. Validating
        ' then reports the type as missing.
        If Manager Is Nothing Then Return Nothing
        SetRelObject("ObjectType", Manager.ObjectTypes.FindItem("Key", ObjectTypeKey))
      End If
      Return GetRelObject(Of ObjectType)("ObjectType")
    End Get
  End Property
  ''' <summary>Feld: ObjectItemTypeKey. Key to objectitemtypes <caption=Behälterinhalt> <fielduse=mand> <prompt=Behälterinhalt> <sort=9></summary>
  <DisplayName("Behälterinhalt"), Description("Feld: ObjectItemTypeKey. Key to objectitemtypes <caption=Behälterinhalt> <fielduse=mand> <prompt=Behälterinhalt> <sort=9>")>
  <Display(Name:="Behälterinhalt", Description:="Key to objectitemtypes", ShortName:="Behälterinhalt", Prompt:="Behälterinhalt", AutoGenerateField:=False, AutoGenerateFilter:=False)>
  <EntityMemberMetadata(FieldName:="ObjectItemTypeKey", Usage:=Usage.Mandatory, NoSearch:=True, NoFilter:=True, IsForeignKey:=True, PkTableName:="tblObjectItemTypes", PkFieldName:="Key")>
  <Editable(False)>
  <Required()>
  <Browsable(False)>
  Public Property ObjectItemTypeKey As Guid
    Get
      ' Key of the item type. Its resolved record is checked as required in Validating.
      Return GetRowValue(Of Guid)("ObjectItemTypeKey")
    End Get
    Set(value As Guid)
      ' Names the ObjectItemType relation cached by the getter below.
      SetRowValue(Of Guid)("ObjectItemTypeKey", value, "ObjectItemType")
    End Set
  End Property
  ''' <summary>Feld: ObjectItemTypeKey. Key to objectitemtypes <caption=Behälterinhalt> <fielduse=mand> <prompt=Behälterinhalt> <sort=9></summary>
  <DisplayName("Behälterinhalt"), Description("Feld: ObjectItemTypeKey. Key to objectitemtypes <caption=Behälterinhalt> <fielduse=mand> <prompt=Behälterinhalt> <sort=9>")>
  <Display(Name:="Behälterinhalt", Description:="Key to objectitemtypes", ShortName:="Behälterinhalt", Prompt:="Behälterinhalt", Order:=9, AutoGenerateField:=True, AutoGenerateFilter:=True)>
  <EntityMemberMetadata(FieldName:="ObjectItemTypeKey", Usage:=Usage.Mandatory, NoSearch:=True, IsForeignKey:=True, PkTableName:="tblObjectItemTypes", PkFieldName:="Key")>
  <Editable(True)>
  <Required()>
  <Browsable(True)>
  Public ReadOnly Property ObjectItemType As ObjectItemType
    Get
      If GetRelObject(Of ObjectItemType)("ObjectItemType") Is Nothing Then
        If Manager Is Nothing Then Return Nothing
        ' Resolved through the manager's own ObjectItemTypes list, so only the manager itself is
        ' checked for Nothing.
        SetRelObject("ObjectItemType", Manager.ObjectItemTypes.FindItem("Key", ObjectItemTypeKey))
      End If
      Return GetRelObject(Of ObjectItemType)("ObjectItemType")
    End Get
  End Property
  ''' <summary>Feld: ObjectIdentifier. Key to objectitemtypes <caption=Identifikationstyp> <fielduse=man> <prompt=Typ der Identifikation, z.B. RFID> <sort=10></summary>
  <DisplayName("Identifikationstyp"), Description("Feld: ObjectIdentifier. Key to objectitemtypes <caption=Identifikationstyp> <fielduse=man> <prompt=Typ der Identifikation, z.B. RFID> <sort=10>")>
  <Display(Name:="Identifikationstyp", Description:="Key to objectitemtypes", ShortName:="Identifikationstyp", Prompt:="Typ der Identifikation, z.B. RFID", AutoGenerateField:=False, AutoGenerateFilter:=False)>
  <EntityMemberMetadata(FieldName:="ObjectIdentifierKey", Usage:=Usage.Mandatory, NoSearch:=True, NoFilter:=True, IsForeignKey:=True, PkTableName:="tblObjectIdentifiers", PkFieldName:="Key")>
  <Editable(False)>
  <Browsable(False)>
  Public Property ObjectIdentifierKey As Guid
    Get
      Return GetRowValue(Of Guid)("ObjectIdentifierKey")
    End Get
    Set(value As Guid)
      ' Names the ObjectIdentifier relation cached by the getter below.
      SetRowValue(Of Guid)("ObjectIdentifierKey", value, "ObjectIdentifier")
    End Set
  End Property
  ''' <summary>Feld: ObjectIdentifier. Key to objectitemtypes <caption=Identifikationstyp> <fielduse=man> <prompt=Typ der Identifikation, z.B. RFID> <sort=10></summary>
  <DisplayName("Identifikationstyp"), Description("Feld: ObjectIdentifier. Key to objectitemtypes <caption=Identifikationstyp> <fielduse=man> <prompt=Typ der Identifikation, z.B. RFID> <sort=10>")>
  <Display(Name:="Identifikationstyp", Description:="Key to objectitemtypes", ShortName:="Identifikationstyp", Prompt:="Typ der Identifikation, z.B. RFID", Order:=10, AutoGenerateField:=True, AutoGenerateFilter:=True)>
  <EntityMemberMetadata(FieldName:="ObjectIdentifierKey", Usage:=Usage.Mandatory, NoSearch:=True, IsForeignKey:=True, PkTableName:="tblObjectIdentifiers", PkFieldName:="Key")>
  <Editable(True)>
  <Browsable(True)>
  Public ReadOnly Property ObjectIdentifier As ObjectIdentifier
    Get
      If GetRelObject(Of ObjectIdentifier)("ObjectIdentifier") Is Nothing Then
        If Manager Is Nothing Then Return Nothing
        ' Resolved through the manager's ObjectIdentifiers list. Validating requires a match.
        SetRelObject("ObjectIdentifier", Manager.ObjectIdentifiers.FindItem("Key", ObjectIdentifierKey))
      End If
      Return GetRelObject(Of ObjectIdentifier)("ObjectIdentifier")
    End Get
  End Property
  ''' <summary>Feld: SingleObject. True its a single defined object like a Pressmulde. Otherwise can be used sevral times <caption=Einzelobjekt> <fielduse=mand> <prompt=Ja wenn Einzelobjekt> <sort=11></summary>
  <DisplayName("Einzelobjekt"), Description("Feld: SingleObject. True its a single defined object like a Pressmulde. Otherwise can be used sevral times <caption=Einzelobjekt> <fielduse=mand> <prompt=Ja wenn Einzelobjekt> <sort=11>")>
  <Display(Name:="Einzelobjekt", Description:="True its a single defined object like a Pressmulde. Otherwise can be used sevral times", ShortName:="Einzelobjekt", Prompt:="Ja wenn Einzelobjekt", Order:=11, AutoGenerateField:=True, AutoGenerateFilter:=True)>
  <EntityMemberMetadata(FieldName:="SingleObject", Usage:=Usage.Mandatory)>
  <Editable(True)>
  <Required()>
  <Browsable(True)>
  Public Property SingleObject As Boolean
    Get
      ' An empty column reads as False. A change notification for this flag makes the manager
      ' rebuild its single-object list.
      Return GetRowValue(Of Boolean)("SingleObject", False)
    End Get
    Set(value As Boolean)
      SetRowValue(Of Boolean)("SingleObject", value)
    End Set
  End Property
  ''' <summary>Feld: IsActiv. true if it is active and can be used <caption=Behälter aktiv> <fielduse=mand> <prompt=Ja wenn aktiv> <sort=12></summary>
  <DisplayName("Behälter aktiv"), Description("Feld: IsActiv. true if it is active and can be used <caption=Behälter aktiv> <fielduse=mand> <prompt=Ja wenn aktiv> <sort=12>")>
  <Display(Name:="Behälter aktiv", Description:="true if it is active and can be used", ShortName:="Behälter aktiv", Prompt:="Ja wenn aktiv", Order:=12, AutoGenerateField:=True, AutoGenerateFilter:=True)>
  <EntityMemberMetadata(FieldName:="IsActiv", Usage:=Usage.Mandatory)>
  <Editable(True)>
  <Required()>
  <Browsable(True)>
  Public Property IsActiv As Boolean
    Get
      ' Unlike the other flags, an empty column reads as True, so a row without a value counts as
      ' active.
      Return GetRowValue(Of Boolean)("IsActiv", True)
    End Get
    Set(value As Boolean)
      SetRowValue(Of Boolean)("IsActiv", value)
    End Set
  End Property
  ''' <summary>Feld: VolumeLt. <caption=Volumen Lit.> <fielduse=edit> <prompt=Volumen in Litern> <sort=13> <nosearch></summary>
  <DisplayName("Volumen Lit."), Description("Feld: VolumeLt. <caption=Volumen Lit.> <fielduse=edit> <prompt=Volumen in Litern> <sort=13> <nosearch>")>
  <Display(Name:="Volumen Lit.", ShortName:="Volumen Lit.", Prompt:="Volumen in Litern", Order:=13, AutoGenerateField:=True, AutoGenerateFilter:=True)>
  <EntityMemberMetadata(FieldName:="VolumeLt", Usage:=Usage.Edit, NoSearch:=True)>
  <Editable(True)>
  <Browsable(True)>
  Public Property VolumeLt As Single
    Get
      ' Volume in litres. This and the following size and weight values read as 0 when the column
      ' is empty.
      Return GetRowValue(Of Single)("VolumeLt", 0)
    End Get
    Set(value As Single)
      SetRowValue(Of Single)("VolumeLt", value)
    End Set
  End Property
  ''' <summary>Feld: VolumeM3. Volumne in Qubic meter <caption=Volumne> <fielduse=edit> <prompt=Volumen des Behälter> <sort=14> <nofilter></summary>
  <DisplayName("Volumne"), Description("Feld: VolumeM3. Volumne in Qubic meter <caption=Volumne> <fielduse=edit> <prompt=Volumen des Behälter> <sort=14> <nofilter>")>
  <Display(Name:="Volumne", Description:="Volumne in Qubic meter", ShortName:="Volumne", Prompt:="Volumen des Behälter", Order:=14, AutoGenerateField:=True, AutoGenerateFilter:=False)>
  <EntityMemberMetadata(FieldName:="VolumeM3", Usage:=Usage.Edit, NoFilter:=True)>
  <Editable(True)>
  <Browsable(True)>
  Public Property VolumeM3 As Single
    Get
      ' Volume in cubic metres. It is not converted from or to VolumeLt here; the two columns are
      ' stored separately.
      Return GetRowValue(Of Single)("VolumeM3", 0)
    End Get
    Set(value As Single)
      SetRowValue(Of Single)("VolumeM3", value)
    End Set
  End Property
  ''' <summary>Feld: Length. Länge in meter <caption=Länge> <fielduse=edit> <prompt=Länges in m> <sort=15> <nosearch> <nofilter></summary>
  <DisplayName("Länge"), Description("Feld: Length. Länge in meter <caption=Länge> <fielduse=edit> <prompt=Länges in m> <sort=15> <nosearch> <nofilter>")>
  <Display(Name:="Länge", Description:="Länge in meter", ShortName:="Länge", Prompt:="Länges in m", Order:=15, AutoGenerateField:=True, AutoGenerateFilter:=False)>
  <EntityMemberMetadata(FieldName:="Length", Usage:=Usage.Edit, NoSearch:=True, NoFilter:=True)>
  <Editable(True)>
  <Browsable(True)>
  Public Property Length As Single
    Get
      Return GetRowValue(Of Single)("Length", 0)
    End Get
    Set(value As Single)
      SetRowValue(Of Single)("Length", value)
    End Set
  End Property
  ''' <summary>Feld: Width. Breite in meter <caption=Breite> <fielduse=edit> <prompt=Breite in m> <sort=16> <nosearch> <nofilter></summary>
  <DisplayName("Breite"), Description("Feld: Width. Breite in meter <caption=Breite> <fielduse=edit> <prompt=Breite in m> <sort=16> <nosearch> <nofilter>")>
  <Display(Name:="Breite", Description:="Breite in meter", ShortName:="Breite", Prompt:="Breite in m", Order:=16, AutoGenerateField:=True, AutoGenerateFilter:=False)>
  <EntityMemberMetadata(FieldName:="Width", Usage:=Usage.Edit, NoSearch:=True, NoFilter:=True)>
  <Editable(True)>
  <Browsable(True)>
  Public Property Width As Single
    Get
      Return GetRowValue(Of Single)("Width", 0)
    End Get
    Set(value As Single)
      SetRowValue(Of Single)("Width", value)
    End Set
  End Property
  ''' <summary>Feld: Height. Höhe in meter <caption=Höhe> <fielduse=edit> <prompt=Höhe in m> <sort=17> <nosearch> <nofilter></summary>
  <DisplayName("Höhe"), Description("Feld: Height. Höhe in meter <caption=Höhe> <fielduse=edit> <prompt=Höhe in m> <sort=17> <nosearch> <nofilter>")>
  <Display(Name:="Höhe", Description:="Höhe in meter", ShortName:="Höhe", Prompt:="Höhe in m", Order:=17, AutoGenerateField:=True, AutoGenerateFilter:=False)>
  <EntityMemberMetadata(FieldName:="Height", Usage:=Usage.Edit, NoSearch:=True, NoFilter:=True)>
  <Editable(True)>
  <Browsable(True)>
  Public Property Height As Single
    Get
      Return GetRowValue(Of Single)("Height", 0)
    End Get
    Set(value As Single)
      SetRowValue(Of Single)("Height", value)
    End Set
  End Property
  ''' <summary>Feld: TaraWeight. Tara ewicht des Objektes Höhe in meter <caption=Tara> <fielduse=edit> <prompt=Tara des Objektes> <sort=18> <nosearch> <nofilter></summary>
  <DisplayName("Tara"), Description("Feld: TaraWeight. Tara ewicht des Objektes Höhe in meter <caption=Tara> <fielduse=edit> <prompt=Tara des Objektes> <sort=18> <nosearch> <nofilter>")>
  <Display(Name:="Tara", Description:="Tara ewicht des Objektes Höhe in meter", ShortName:="Tara", Prompt:="Tara des Objektes", Order:=18, AutoGenerateField:=True, AutoGenerateFilter:=False)>
  <EntityMemberMetadata(FieldName:="TaraWeight", Usage:=Usage.Edit, NoSearch:=True, NoFilter:=True)>
  <Editable(True)>
  <Browsable(True)>
  Public Property TaraWeight As Single
    Get
      ' Tare weight. An empty column reads as 0.
      Return GetRowValue(Of Single)("TaraWeight", 0)
    End Get
    Set(value As Single)
      SetRowValue(Of Single)("TaraWeight", value)
    End Set
  End Property
  ''' <summary>Feld: AddNote. additional l notes to the object <caption=Bemerkungen> <fielduse=edit> <prompt=Notizen zum Behälter> <sort=19></summary>
  <DisplayName("Bemerkungen"), Description("Feld: AddNote. additional l notes to the object <caption=Bemerkungen> <fielduse=edit> <prompt=Notizen zum Behälter> <sort=19>")>
  <Display(Name:="Bemerkungen", Description:="additional l notes to the object", ShortName:="Bemerkungen", Prompt:="Notizen zum Behälter", Order:=19, AutoGenerateField:=True, AutoGenerateFilter:=True)>
  <EntityMemberMetadata(FieldName:="AddNote", Usage:=Usage.Edit, MaxLength:=1000)>
  <Editable(True)>
  <Browsable(True)>
  Public Property AddNote As String
    Get
      ' Free-text notes. The metadata caps them at 1000 characters.
      Return GetRowValue(Of String)("AddNote")
    End Get
    Set(value As String)
      SetRowValue(Of String)("AddNote", value)
    End Set
  End Property
  ''' <summary>Feld: IncomeAccKey. Income Account NBR <caption=Erlöskonto> <fielduse=dd> <prompt=Erlöskonto> <sort=20></summary>
  <DisplayName("Erlöskonto"), Description("Feld: IncomeAccKey. Income Account NBR <caption=Erlöskonto> <fielduse=dd> <prompt=Erlöskonto> <sort=20>")>
  <Display(Name:="Erlöskonto", Description:="Income Account NBR", ShortName:="Erlöskonto", Prompt:="Erlöskonto", AutoGenerateField:=False, AutoGenerateFilter:=False)>
  <EntityMemberMetadata(FieldName:="IncomeAccKey", Usage:=Usage.DropDown, NoSearch:=True, NoFilter:=True, IsForeignKey:=True, PkTableName:="tblAccounts", PkFieldName:="Key")>
  <Editable(False)>
  <Browsable(False)>
  Public Property IncomeAccKey As Guid?
    Get
      ' Nullable account key. An empty column reads as Nothing rather than Guid.Empty.
      Return GetRowValue(Of Guid?)("IncomeAccKey")
    End Get
    Set(value As Guid?)
      SetRowValue(Of Guid?)("IncomeAccKey", value, "IncomeAcc")
    End Set
  End Property
  ''' <summary>Feld: IncomeAccKey. Income Account NBR <caption=Erlöskonto> <fielduse=dd> <prompt=Erlöskonto> <sort=20></summary>
  <DisplayName("Erlöskonto"), Description("Feld: IncomeAccKey. Income Account NBR <caption=Erlöskonto> <fielduse=dd> <prompt=Erlöskonto> <sort=20>")>
  <Display(Name:="Erlöskonto", Description:="Income Account NBR", ShortName:="Erlöskonto", Prompt:="Erlöskonto", Order:=20, AutoGenerateField:=True, AutoGenerateFilter:=True)>
  <EntityMemberMetadata(FieldName:="IncomeAccKey", Usage:=Usage.DropDown, NoSearch:=True, IsForeignKey:=True, PkTableName:="tblAccounts", PkFieldName:="Key")>
  <Editable(True)>
  <Browsable(True)>
  Public ReadOnly Property IncomeAcc As Api.Financial.Account
    Get
      ' The account is resolved through three levels: manager, application and financial manager.
      ' The lookup runs only when every level is present, otherwise the getter returns Nothing
      ' without caching anything.
      If GetRelObject(Of Account)("IncomeAcc") Is Nothing Then
        If Manager Is Nothing Then Return Nothing
        If Manager.Application Is Nothing Then Return Nothing
        If Manager.Application.FinancialManager Is Nothing Then Return Nothing
        ' An unmatched or Nothing key leaves the cache empty, so a later read after the key is
        ' fixed finds the account.
        SetRelObject("IncomeAcc", Manager.Application.FinancialManager.Accounts.FindItem("Key", IncomeAccKey))
      End If
      Return GetRelObject(Of Account)("IncomeAcc")
    End Get
  End Property
  ''' <summary>Feld: ExpenseAccKey. Account NBR for expense <caption=Aufwandskonto> <fielduse=dd> <prompt=Aufwanskonto> <sort=21></summary>
  <DisplayName("Aufwandskonto"), Description("Feld: ExpenseAccKey. Account NBR for expense <caption=Aufwandskonto> <fielduse=dd> <prompt=Aufwanskonto> <sort=21>")>
  <Display(Name:="Aufwandskonto", Description:="Account NBR for expense", ShortName:="Aufwandskonto", Prompt:="Aufwanskonto", AutoGenerateField:=False, AutoGenerateFilter:=False)>
  <EntityMemberMetadata(FieldName:="ExpenseAccKey", Usage:=Usage.DropDown, NoSearch:=True, NoFilter:=True, IsForeignKey:=True, PkTableName:="tblAccounts", PkFieldName:="Key")>
  <Editable(False)>
  <Browsable(False)>
  Public Property ExpenseAccKey As Guid?
    Get
      Return GetRowValue(Of Guid?)("ExpenseAccKey")
    End Get
    Set(value As Guid?)
      SetRowValue(Of Guid?)("ExpenseAccKey", value, "ExpenseAcc")
    End Set
  End Property
  ''' <summary>Feld: ExpenseAccKey. Account NBR for expense <caption=Aufwandskonto> <fielduse=dd> <prompt=Aufwanskonto> <sort=21></summary>
  <DisplayName("Aufwandskonto"), Description("Feld: ExpenseAccKey. Account NBR for expense <caption=Aufwandskonto> <fielduse=dd> <prompt=Aufwanskonto> <sort=21>")>
  <Display(Name:="Aufwandskonto", Description:="Account NBR for expense", ShortName:="Aufwandskonto", Prompt:="Aufwanskonto", Order:=21, AutoGenerateField:=True, AutoGenerateFilter:=True)>
  <EntityMemberMetadata(FieldName:="ExpenseAccKey", Usage:=Usage.DropDown, NoSearch:=True, IsForeignKey:=True, PkTableName:="tblAccounts", PkFieldName:="Key")>
  <Editable(True)>
  <Browsable(True)>
  Public ReadOnly Property ExpenseAcc As Api.Financial.Account
    Get
      ' Same three-level lookup for the expense account, cached under "ExpenseAcc".
      If GetRelObject(Of Account)("ExpenseAcc") Is Nothing Then
        If Manager Is Nothing Then Return Nothing
        If Manager.Application Is Nothing Then Return Nothing
        If Manager.Application.FinancialManager Is Nothing Then Return Nothing
        SetRelObject("ExpenseAcc", Manager.Application.FinancialManager.Accounts.FindItem("Key", ExpenseAccKey))
      End If
      Return GetRelObject(Of Account)("ExpenseAcc")
    End Get
  End Property
  ''' <summary>Feld: CostCenterKey. <caption=Kostenstelle> <fielduse=dd> <prompt=Kostenstelle> <sort=22></summary>
  <DisplayName("Kostenstelle"), Description("Feld: CostCenterKey. <caption=Kostenstelle> <fielduse=dd> <prompt=Kostenstelle> <sort=22>")>
  <Display(Name:="Kostenstelle", ShortName:="Kostenstelle", Prompt:="Kostenstelle", AutoGenerateField:=False, AutoGenerateFilter:=False)>
  <EntityMemberMetadata(FieldName:="CostCenterKey", Usage:=Usage.DropDown, NoSearch:=True, NoFilter:=True, IsForeignKey:=True, PkTableName:="tblAccounts", PkFieldName:="Key")>
  <Editable(False)>
  <Browsable(False)>
  Public Property CostCenterKey As Guid?
    Get
      Return GetRowValue(Of Guid?)("CostCenterKey")
    End Get
    Set(value As Guid?)
      SetRowValue(Of Guid?)("CostCenterKey", value, "CostCenter")
    End Set
  End Property
  ''' <summary>Feld: CostCenterKey. <caption=Kostenstelle> <fielduse=dd> <prompt=Kostenstelle> <sort=22></summary>
  <DisplayName("Kostenstelle"), Description("Feld: CostCenterKey. <caption=Kostenstelle> <fielduse=dd> <prompt=Kostenstelle> <sort=22>")>
  <Display(Name:="Kostenstelle", ShortName:="Kostenstelle", Prompt:="Kostenstelle", Order:=22, AutoGenerateField:=True, AutoGenerateFilter:=True)>
  <EntityMemberMetadata(FieldName:="CostCenterKey", Usage:=Usage.DropDown, NoSearch:=True, IsForeignKey:=True, PkTableName:="tblAccounts", PkFieldName:="Key")>
  <Editable(True)>
  <Browsable(True)>
  Public ReadOnly Property CostCenter As Api.Financial.Account
    Get
      ' The cost center is an account from the same Accounts list, cached under "CostCenter".
      If GetRelObject(Of Account)("CostCenter") Is Nothing Then
        If Manager Is Nothing Then Return Nothing
        If Manager.Application Is Nothing Then Return Nothing
        If Manager.Application.FinancialManager Is Nothing Then Return Nothing
        SetRelObject("CostCenter", Manager.Application.FinancialManager.Accounts.FindItem("Key", CostCenterKey))
      End If
      Return GetRelObject(Of Account)("CostCenter")
    End Get
  End Property
  ''' <summary>Feld: ProfitCenterKey. <caption=Kostenträger> <fielduse=dd> <prompt=Kostenträger> <sort=23></summary>
  <DisplayName("Kostenträger"), Description("Feld: ProfitCenterKey. <caption=Kostenträger> <fielduse=dd> <prompt=Kostenträger> <sort=23>")>
  <Display(Name:="Kostenträger", ShortName:="Kostenträger", Prompt:="Kostenträger", AutoGenerateField:=False, AutoGenerateFilter:=False)>
  <EntityMemberMetadata(FieldName:="ProfitCenterKey", Usage:=Usage.DropDown, NoSearch:=True, NoFilter:=True, IsForeignKey:=True, PkTableName:="tblAccounts", PkFieldName:="Key")>
  <Editable(False)>
  <Browsable(False)>
  Public Property ProfitCenterKey As Guid?
    Get
      Return GetRowValue(Of Guid?)("ProfitCenterKey")
    End Get
    Set(value As Guid?)
      SetRowValue(Of Guid?)("ProfitCenterKey", value, "ProfitCenter")
    End Set
  End Property
  ''' <summary>Feld: ProfitCenterKey. <caption=Kostenträger> <fielduse=dd> <prompt=Kostenträger> <sort=23></summary>
  <DisplayName("Kostenträger"), Description("Feld: ProfitCenterKey. <caption=Kostenträger> <fielduse=dd> <prompt=Kostenträger> <sort=23>")>
  <Display(Name:="Kostenträger", ShortName:="Kostenträger", Prompt:="Kostenträger", Order:=23, AutoGenerateField:=True, AutoGenerateFilter:=True)>
  <EntityMemberMetadata(FieldName:="ProfitCenterKey", Usage:=Usage.DropDown, NoSearch:=True, IsForeignKey:=True, PkTableName:="tblAccounts", PkFieldName:="Key")>
  <Editable(True)>
  <Browsable(True)>
  Public ReadOnly Property ProfitCenter As Api.Financial.Account
    Get
      ' The profit center is also an account from the Accounts list, cached under "ProfitCenter".
      If GetRelObject(Of Account)("ProfitCenter") Is Nothing Then
        If Manager Is Nothing Then Return Nothing
        If Manager.Application Is Nothing Then Return Nothing
        If Manager.Application.FinancialManager Is Nothing Then Return Nothing
        SetRelObject("ProfitCenter", Manager.Application.FinancialManager.Accounts.FindItem("Key", ProfitCenterKey))
      End If
      Return GetRelObject(Of Account)("ProfitCenter")
    End Get
  End Property
  ''' <summary>Feld: RentalYN. can be rented <caption=Mietbar> <fielduse=edit> <prompt=Kann gemietet werden> <sort=24></summary>
  <DisplayName("Mietbar"), Description("Feld: RentalYN. can be rented <caption=Mietbar> <fielduse=edit> <prompt=Kann gemietet werden> <sort=24>")>
  <Display(Name:="Mietbar", Description:="can be rented", ShortName:="Mietbar", Prompt:="Kann gemietet werden", Order:=24, AutoGenerateField:=True, AutoGenerateFilter:=True)>
  <EntityMemberMetadata(FieldName:="RentalYN", Usage:=Usage.Edit)>
  <Editable(True)>
  <Browsable(True)>
  Public Property RentalYN As Boolean
    Get
      ' When True, Validating requires both rental dates and checks their order.
      Return GetRowValue(Of Boolean)("RentalYN", False)
    End Get
    Set(value As Boolean)
      SetRowValue(Of Boolean)("RentalYN", value)
    End Set
  End Property
  ''' <summary>Feld: RentalPeriodKey. chargeable period <caption=Mietperiode> <fielduse=edit> <prompt=Mietperiodizität der Verrechnung> <sort=25></summary>
  <DisplayName("Mietperiode"), Description("Feld: RentalPeriodKey. chargeable period <caption=Mietperiode> <fielduse=edit> <prompt=Mietperiodizität der Verrechnung> <sort=25>")>
  <Display(Name:="Mietperiode", Description:="chargeable period", ShortName:="Mietperiode", Prompt:="Mietperiodizität der Verrechnung", AutoGenerateField:=False, AutoGenerateFilter:=False)>
  <EntityMemberMetadata(FieldName:="RentalPeriodKey", Usage:=Usage.Edit, NoSearch:=True, NoFilter:=True, IsForeignKey:=True, PkTableName:="tblPeriods", PkFieldName:="Key")>
  <Editable(False)>
  <Browsable(False)>
  Public Property RentalPeriodKey As Guid?
    Get
      Return GetRowValue(Of Guid?)("RentalPeriodKey")
    End Get
    Set(value As Guid?)
      SetRowValue(Of Guid?)("RentalPeriodKey", value, "RentalPeriod")
    End Set
  End Property
  ''' <summary>Feld: RentalPeriodKey. chargeable period <caption=Mietperiode> <fielduse=edit> <prompt=Mietperiodizität der Verrechnung> <sort=25></summary>
  <DisplayName("Mietperiode"), Description("Feld: RentalPeriodKey. chargeable period <caption=Mietperiode> <fielduse=edit> <prompt=Mietperiodizität der Verrechnung> <sort=25>")>
  <Display(Name:="Mietperiode", Description:="chargeable period", ShortName:="Mietperiode", Prompt:="Mietperiodizität der Verrechnung", Order:=25, AutoGenerateField:=True, AutoGenerateFilter:=True)>
  <EntityMemberMetadata(FieldName:="RentalPeriodKey", Usage:=Usage.Edit, NoSearch:=True, IsForeignKey:=True, PkTableName:="tblPeriods", PkFieldName:="Key")>
  <Editable(True)>
  <Browsable(True)>
  Public ReadOnly Property RentalPeriod As Period
    Get
      If GetRelObject(Of Period)("RentalPeriod") Is Nothing Then
        If Manager Is Nothing Then Return Nothing
        If Manager.Application Is Nothing Then Return Nothing
        If Manager.Application.BaseDataManager Is Nothing Then Return Nothing
        ' Periods come from the base data manager rather than the financial one, so that manager
        ' is the one checked for Nothing.
        SetRelObject("RentalPeriod", Manager.Application.BaseDataManager.Periods.FindItem("Key", RentalPeriodKey))
      End If
      Return GetRelObject(Of Period)("RentalPeriod")
    End Get
  End Property
  ''' <summary>Feld: RentalFrom. <caption=Miete von> <fielduse=edit> <prompt=Miete gültig ab> <sort=26></summary>
  <DisplayName("Miete von"), Description("Feld: RentalFrom. <caption=Miete von> <fielduse=edit> <prompt=Miete gültig ab> <sort=26>")>
  <Display(Name:="Miete von", ShortName:="Miete von", Prompt:="Miete gültig ab", Order:=26, AutoGenerateField:=True, AutoGenerateFilter:=True)>
  <EntityMemberMetadata(FieldName:="RentalFrom", Usage:=Usage.Edit)>
  <Editable(True)>
  <Browsable(True)>
  Public Property RentalFrom As Date?
    Get
      ' Start of the rental. With RentalYN on, it must lie after defaultDate.
      Return GetRowValue(Of Date?)("RentalFrom")
    End Get
    Set(value As Date?)
      SetRowValue(Of Date?)("RentalFrom", value)
    End Set
  End Property
  ''' <summary>Feld: RentalTo. <caption=Miete bis> <fielduse=edit> <prompt=Miete gültig bis> <sort=27></summary>
  <DisplayName("Miete bis"), Description("Feld: RentalTo. <caption=Miete bis> <fielduse=edit> <prompt=Miete gültig bis> <sort=27>")>
  <Display(Name:="Miete bis", ShortName:="Miete bis", Prompt:="Miete gültig bis", Order:=27, AutoGenerateField:=True, AutoGenerateFilter:=True)>
  <EntityMemberMetadata(FieldName:="RentalTo", Usage:=Usage.Edit)>
  <Editable(True)>
  <Browsable(True)>
  Public Property RentalTo As Date?
    Get
      ' End of the rental. With RentalYN on, it must lie after defaultDate and not before
      ' RentalFrom.
      Return GetRowValue(Of Date?)("RentalTo")
    End Get
    Set(value As Date?)
      SetRowValue(Of Date?)("RentalTo", value)
    End Set
  End Property
  ''' <summary>Feld: RentPrice. Rentalprice <caption=Mietpreis> <fielduse=edit> <prompt=Mietkosten> <sort=28></summary>
  <DisplayName("Mietpreis"), Description("Feld: RentPrice. Rentalprice <caption=Mietpreis> <fielduse=edit> <prompt=Mietkosten> <sort=28>")>
  <Display(Name:="Mietpreis", Description:="Rentalprice", ShortName:="Mietpreis", Prompt:="Mietkosten", Order:=28, AutoGenerateField:=True, AutoGenerateFilter:=True)>
  <EntityMemberMetadata(FieldName:="RentPrice", Usage:=Usage.Edit, MaxLength:=19)>
  <Editable(True)>
  <Browsable(True)>
  Public Property RentPrice As Decimal
    Get
      ' Rental price. An empty column reads as 0.
      Return GetRowValue(Of Decimal)("RentPrice", 0)
    End Get
    Set(value As Decimal)
      SetRowValue(Of Decimal)("RentPrice", value)
    End Set
  End Property
  ''' <summary>Feld: RentTaxKey. VAT for Rentprice <caption=MwSt> <fielduse=edit> <prompt=MwSt für Mietpreis> <sort=29></summary>
  <DisplayName("MwSt"), Description("Feld: RentTaxKey. VAT for Rentprice <caption=MwSt> <fielduse=edit> <prompt=MwSt für Mietpreis> <sort=29>")>
  <Display(Name:="MwSt", Description:="VAT for Rentprice", ShortName:="MwSt", Prompt:="MwSt für Mietpreis", AutoGenerateField:=False, AutoGenerateFilter:=False)>
  <EntityMemberMetadata(FieldName:="RentTaxKey", Usage:=Usage.Edit, NoSearch:=True, NoFilter:=True, IsForeignKey:=True, PkTableName:="tblTaxes", PkFieldName:="Key")>
  <Editable(False)>
  <Browsable(False)>
  Public Property RentTaxKey As Guid?
    Get
      Return GetRowValue(Of Guid?)("RentTaxKey")
    End Get
    Set(value As Guid?)
      ' Written directly or through Tax1. The related rent tax is cached under "RentTax".
      SetRowValue(Of Guid?)("RentTaxKey", value, "RentTax")
    End Set
  End Property
  ''' <summary>Feld: RentTaxKey. VAT for Rentprice <caption=MwSt> <fielduse=edit> <prompt=MwSt für Mietpreis> <sort=29></summary>
  <DisplayName("MwSt"), Description("Feld: RentTaxKey. VAT for Rentprice <caption=MwSt> <fielduse=edit> <prompt=MwSt für Mietpreis> <sort=29>")>
  <Display(Name:="MwSt", Description:="VAT for Rentprice", ShortName:="MwSt", Prompt:="MwSt für Mietpreis", Order:=29, AutoGenerateField:=True, AutoGenerateFilter:=True)>
  <EntityMemberMetadata(FieldName:="RentTaxKey", Usage:=Usage.Edit, NoSearch:=True, IsForeignKey:=True, PkTableName:="tblTaxes", PkFieldName:="Key")>
  <Editable(True)>
  <Browsable(True)>
  Public ReadOnly Property RentTax As Tax
    Get
      If GetRelObject(Of Tax)("RentTax") Is Nothing Then
        If Manager Is Nothing Then Return Nothing
        If Manager.Application Is Nothing Then Return Nothing
        If Manager.Application.FinancialManager Is Nothing Then Return Nothing
        ' Taxes come from the financial manager's Taxes list. The same resolved object is returned
        ' by Tax1.
        SetRelObject("RentTax", Manager.Application.FinancialManager.Taxes.FindItem("Key", RentTaxKey))
      End If
      Return GetRelObject(Of Tax)("RentTax")
    End Get
  End Property
  ''' <summary>Feld: RentTextCodeKey. Textcode for renting description <caption=Miettext> <fielduse=edit> <prompt=Alternativ Text für Mietobjekt...> <sort=30></summary>
  <DisplayName("Miettext"), Description("Feld: RentTextCodeKey. Textcode for renting description <caption=Miettext> <fielduse=edit> <prompt=Alternativ Text für Mietobjekt...> <sort=30>")>
  <Display(Name:="Miettext", Description:="Textcode for renting description", ShortName:="Miettext", Prompt:="Alternativ Text für Mietobjekt...", AutoGenerateField:=False, AutoGenerateFilter:=False)>
  <EntityMemberMetadata(FieldName:="RentTextCodeKey", Usage:=Usage.Edit, NoSearch:=True, NoFilter:=True, IsForeignKey:=True, PkTableName:="tblTextBlocks", PkFieldName:="Key")>
  <Editable(False)>
  <Browsable(False)>
  Public Property RentTextCodeKey As Guid?
    Get
      Return GetRowValue(Of Guid?)("RentTextCodeKey")
    End Get
    Set(value As Guid?)
      SetRowValue(Of Guid?)("RentTextCodeKey", value, "RentTextCode")
    End Set
  End Property
  ''' <summary>Feld: RentTextCodeKey. Textcode for renting description <caption=Miettext> <fielduse=edit> <prompt=Alternativ Text für Mietobjekt...> <sort=30></summary>
  <DisplayName("Miettext"), Description("Feld: RentTextCodeKey. Textcode for renting description <caption=Miettext> <fielduse=edit> <prompt=Alternativ Text für Mietobjekt...> <sort=30>")>
  <Display(Name:="Miettext", Description:="Textcode for renting description", ShortName:="Miettext", Prompt:="Alternativ Text für Mietobjekt...", Order:=30, AutoGenerateField:=True, AutoGenerateFilter:=True)>
  <EntityMemberMetadata(FieldName:="RentTextCodeKey", Usage:=Usage.Edit, NoSearch:=True, IsForeignKey:=True, PkTableName:="tblTextBlocks", PkFieldName:="Key")>
  <Editable(True)>
  <Browsable(True)>
  Public ReadOnly Property RentTextCode As TextBlock
    Get
      If GetRelObject(Of TextBlock)("RentTextCode") Is Nothing Then
        If Manager Is Nothing Then Return Nothing
        If Manager.Application Is Nothing Then Return Nothing
        If Manager.Application.BaseDataManager Is Nothing Then Return Nothing
        ' The rental text block is looked up in the base data manager's TextBlocks list.
        SetRelObject("RentTextCode", Manager.Application.BaseDataManager.TextBlocks.FindItem("Key", RentTextCodeKey))
      End If
      Return GetRelObject(Of TextBlock)("RentTextCode")
    End Get
  End Property
  ''' <summary>Feld: RentInvociedUntil. invoiced until <caption=Fakturiert bis> <fielduse=edit> <prompt=Fakturen erstellt bis...> <sort=31></summary>
  <DisplayName("Fakturiert bis"), Description("Feld: RentInvociedUntil. invoiced until <caption=Fakturiert bis> <fielduse=edit> <prompt=Fakturen erstellt bis...> <sort=31>")>
  <Display(Name:="Fakturiert bis", Description:="invoiced until", ShortName:="Fakturiert bis", Prompt:="Fakturen erstellt bis...", Order:=31, AutoGenerateField:=True, AutoGenerateFilter:=True)>
  <EntityMemberMetadata(FieldName:="RentInvociedUntil", Usage:=Usage.Edit)>
  <Editable(True)>
  <Browsable(True)>
  Public Property RentInvociedUntil As Date?
    Get
      ' Date up to which rent has been invoiced. It stays Nothing until set.
      Return GetRowValue(Of Date?)("RentInvociedUntil")
    End Get
    Set(value As Date?)
      SetRowValue(Of Date?)("RentInvociedUntil", value)
    End Set
  End Property
  ''' <summary>Feld: RentInvociedUntilLast. previous invoiced until <caption=Fakturiert vorher bis> <fielduse=edit> <prompt=Fakturen erstellt bis vor aktuellem Datum...> <sort=32></summary>
  <DisplayName("Fakturiert vorher bis"), Description("Feld: RentInvociedUntilLast. previous invoiced until <caption=Fakturiert vorher bis> <fielduse=edit> <prompt=Fakturen erstellt bis vor aktuellem Datum...> <sort=32>")>
  <Display(Name:="Fakturiert vorher bis", Description:="previous invoiced until", ShortName:="Fakturiert vorher bis", Prompt:="Fakturen erstellt bis vor aktuellem Datum...", Order:=32, AutoGenerateField:=True, AutoGenerateFilter:=True)>
  <EntityMemberMetadata(FieldName:="RentInvociedUntilLast", Usage:=Usage.Edit)>
  <Editable(True)>
  <Browsable(True)>
  Public Property RentInvociedUntilLast As Date?
    Get
      ' Earlier invoiced-until date, kept next to RentInvociedUntil. This class does not move
      ' values between the two.
      Return GetRowValue(Of Date?)("RentInvociedUntilLast")
    End Get
    Set(value As Date?)
      SetRowValue(Of Date?)("RentInvociedUntilLast", value)
    End Set
  End Property
  ''' <summary>Feld: RentInvoiceNbr. actual invoice number <caption=Fakturanummer> <fielduse=edit> <prompt=Letzte Fakturanummer...> <sort=33></summary>
  <DisplayName("Fakturanummer"), Description("Feld: RentInvoiceNbr. actual invoice number <caption=Fakturanummer> <fielduse=edit> <prompt=Letzte Fakturanummer...> <sort=33>")>
  <Display(Name:="Fakturanummer", Description:="actual invoice number", ShortName:="Fakturanummer", Prompt:="Letzte Fakturanummer...", Order:=33, AutoGenerateField:=True, AutoGenerateFilter:=True)>
  <EntityMemberMetadata(FieldName:="RentInvoiceNbr", Usage:=Usage.Edit, MaxLength:=25)>
  <Editable(True)>
  <Browsable(True)>
  Public Property RentInvoiceNbr As String
    Get
      ' Invoice number. The metadata caps it at 25 characters.
      Return GetRowValue(Of String)("RentInvoiceNbr")
    End Get
    Set(value As String)
      SetRowValue(Of String)("RentInvoiceNbr", value)
    End Set
  End Property
  ''' <summary>Feld: RentInvoiceNbrLast. previous invoioce number <caption=Vorhergehende Fakturanummer> <fielduse=edit> <prompt=Vorletzte Fakturanummers...> <sort=34></summary>
  <DisplayName("Vorhergehende Fakturanummer"), Description("Feld: RentInvoiceNbrLast. previous invoioce number <caption=Vorhergehende Fakturanummer> <fielduse=edit> <prompt=Vorletzte Fakturanummers...> <sort=34>")>
  <Display(Name:="Vorhergehende Fakturanummer", Description:="previous invoioce number", ShortName:="Vorhergehende Fakturanummer", Prompt:="Vorletzte Fakturanummers...", Order:=34, AutoGenerateField:=True, AutoGenerateFilter:=True)>
  <EntityMemberMetadata(FieldName:="RentInvoiceNbrLast", Usage:=Usage.Edit, MaxLength:=25)>
  <Editable(True)>
  <Browsable(True)>
  Public Property RentInvoiceNbrLast As String
    Get
      ' Earlier invoice number, paired with RentInvoiceNbr. It is not updated automatically here.
      Return GetRowValue(Of String)("RentInvoiceNbrLast")
    End Get
    Set(value As String)
      SetRowValue(Of String)("RentInvoiceNbrLast", value)
    End Set
  End Property

#Region "Objekt Daten"

  ''' <summary>Feld: ObjectPrice. Objectprice <caption=Behälterpreis> <fielduse=edit> <prompt=Behälterpreis> <sort=35></summary>
  <DisplayName("Behälterpreis"), Description("Feld: ObjectPrice. Objectprice <caption=Behälterpreis> <fielduse=edit> <prompt=Behälterpreis> <sort=35>")>
  <Display(Name:="Behälterpreis", Description:="Objectprice", ShortName:="Behälterpreis", Prompt:="Behälterpreis", Order:=35, AutoGenerateField:=True, AutoGenerateFilter:=True)>
  <EntityMemberMetadata(FieldName:="ObjectPrice", Usage:=Usage.Edit, MaxLength:=19)>
  <Editable(True)>
  <Browsable(True)>
  Public Property ObjectPrice As Decimal
    Get
      ' Object price. An empty column reads as 0.
      Return GetRowValue(Of Decimal)("ObjectPrice", 0)
    End Get
    Set(value As Decimal)
      SetRowValue(Of Decimal)("ObjectPrice", value)
    End Set
  End Property
  ''' <summary>Feld: ObjectTaxKey. VAT for Objectprice <caption=MwSt Behälterpreis> <fielduse=edit> <prompt=MwSt für Behälterpreis> <sort=36></summary>
  <DisplayName("MwSt Behälterpreis"), Description("Feld: ObjectTaxKey. VAT for Objectprice <caption=MwSt Behälterpreis> <fielduse=edit> <prompt=MwSt für Behälterpreis> <sort=36>")>
  <Display(Name:="MwSt Behälterpreis", Description:="VAT for Objectprice", ShortName:="MwSt Behälterpreis", Prompt:="MwSt für Behälterpreis", AutoGenerateField:=False, AutoGenerateFilter:=False)>
  <EntityMemberMetadata(FieldName:="ObjectTaxKey", Usage:=Usage.Edit, NoSearch:=True, NoFilter:=True, IsForeignKey:=True, PkTableName:="tblTaxes", PkFieldName:="Key")>
  <Editable(False)>
  <Browsable(False)>
  Public Property ObjectTaxKey As Guid?
    Get
      Return GetRowValue(Of Guid?)("ObjectTaxKey")
    End Get
    Set(value As Guid?)
      ' Written directly or through Tax2. The related tax is cached under "ObjectTax".
      SetRowValue(Of Guid?)("ObjectTaxKey", value, "ObjectTax")
    End Set
  End Property
  ''' <summary>Feld: ObjectTaxKey. VAT for Objectprice <caption=MwSt Behälterpreis> <fielduse=edit> <prompt=MwSt für Behälterpreis> <sort=36></summary>
  <DisplayName("MwSt Behälterpreis"), Description("Feld: ObjectTaxKey. VAT for Objectprice <caption=MwSt Behälterpreis> <fielduse=edit> <prompt=MwSt für Behälterpreis> <sort=36>")>
  <Display(Name:="MwSt Behälterpreis", Description:="VAT for Objectprice", ShortName:="MwSt Behälterpreis", Prompt:="MwSt für Behälterpreis", Order:=36, AutoGenerateField:=True, AutoGenerateFilter:=True)>
  <EntityMemberMetadata(FieldName:="ObjectTaxKey", Usage:=Usage.Edit, NoSearch:=True, IsForeignKey:=True, PkTableName:="tblTaxes", PkFieldName:="Key")>
  <Editable(True)>
  <Browsable(True)>
  Public ReadOnly Property ObjectTax As Tax
    Get
      If GetRelObject(Of Tax)("ObjectTax") Is Nothing Then
        If Manager Is Nothing Then Return Nothing
        If Manager.Application Is Nothing Then Return Nothing
        If Manager.Application.FinancialManager Is Nothing Then Return Nothing
        ' Resolved from the Taxes list and returned by Tax2.
        SetRelObject("ObjectTax", Manager.Application.FinancialManager.Taxes.FindItem("Key", ObjectTaxKey))
      End If
      Return GetRelObject(Of Tax)("ObjectTax")
    End Get
  End Property
  ''' <summary>Feld: SalesUnitKey. Verkaufseinheit <caption=Verkaufseinheit> <fielduse=edit> <prompt=Bitte Verkaufseinheit erfassen...> <sort=37></summary>
  <DisplayName("Verkaufseinheit"), Description("Feld: SalesUnitKey. Verkaufseinheit <caption=Verkaufseinheit> <fielduse=edit> <prompt=Bitte Verkaufseinheit erfassen...> <sort=37>")>
  <Display(Name:="Verkaufseinheit", Description:="Verkaufseinheit", ShortName:="Verkaufseinheit", Prompt:="Bitte Verkaufseinheit erfassen...", AutoGenerateField:=False, AutoGenerateFilter:=False)>
  <EntityMemberMetadata(FieldName:="SalesUnitKey", Usage:=Usage.Edit, NoSearch:=True, NoFilter:=True, IsForeignKey:=True, PkTableName:="tblUnits", PkFieldName:="Key")>
  <Editable(False)>
  <Browsable(False)>
  Public Property SalesUnitKey As Guid?
    Get
      Return GetRowValue(Of Guid?)("SalesUnitKey")
    End Get
    Set(value As Guid?)
      ' Names the SalesUnit relation cached by the getter below.
      SetRowValue(Of Guid?)("SalesUnitKey", value, "SalesUnit")
    End Set
  End Property
  ''' <summary>Feld: SalesUnitKey. Verkaufseinheit <caption=Verkaufseinheit> <fielduse=edit> <prompt=Bitte Verkaufseinheit erfassen...> <sort=37></summary>
  <DisplayName("Verkaufseinheit"), Description("Feld: SalesUnitKey. Verkaufseinheit <caption=Verkaufseinheit> <fielduse=edit> <prompt=Bitte Verkaufseinheit erfassen...> <sort=37>")>
  <Display(Name:="Verkaufseinheit", Description:="Verkaufseinheit", ShortName:="Verkaufseinheit", Prompt:="Bitte Verkaufseinheit erfassen...", Order:=37, AutoGenerateField:=True, AutoGenerateFilter:=True)>
  <EntityMemberMetadata(FieldName:="SalesUnitKey", Usage:=Usage.Edit, NoSearch:=True, IsForeignKey:=True, PkTableName:="tblUnits", PkFieldName:="Key")>
  <Editable(True)>
  <Browsable(True)>
  Public ReadOnly Property SalesUnit As Unit
    Get
      If GetRelObject(Of Unit)("SalesUnit") Is Nothing Then
        If Manager Is Nothing Then Return Nothing
        If Manager.Application Is Nothing Then Return Nothing
        If Manager.Application.BaseDataManager Is Nothing Then Return Nothing
        ' Units are looked up in the base data manager's Units list.
        SetRelObject("SalesUnit", Manager.Application.BaseDataManager.Units.FindItem("Key", SalesUnitKey))
      End If
      Return GetRelObject(Of Unit)("SalesUnit")
    End Get
  End Property
  ''' <summary>Feld: SupKey. Adresskey to supplier <caption=Lieferant> <fielduse=dd> <prompt=Lieferantenadresse> <sort=38></summary>
  <DisplayName("Lieferant"), Description("Feld: SupKey. Adresskey to supplier <caption=Lieferant> <fielduse=dd> <prompt=Lieferantenadresse> <sort=38>")>
  <Display(Name:="Lieferant", Description:="Adresskey to supplier", ShortName:="Lieferant", Prompt:="Lieferantenadresse", AutoGenerateField:=False, AutoGenerateFilter:=False)>
  <EntityMemberMetadata(FieldName:="SupKey", Usage:=Usage.DropDown, NoSearch:=True, NoFilter:=True, IsForeignKey:=True, PkTableName:="tblAddresses", PkFieldName:="Key")>
  <Editable(False)>
  <Browsable(False)>
  Public Property SupKey As Guid?
    Get
      Return GetRowValue(Of Guid?)("SupKey")
    End Get
    Set(value As Guid?)
      ' Names the Sup relation. When the resolved Sup address becomes Nothing, OnPropertyChanged
      ' clears SupContactKey.
      SetRowValue(Of Guid?)("SupKey", value, "Sup")
    End Set
  End Property
  ''' <summary>Feld: SupKey. Adresskey to supplier <caption=Lieferant> <fielduse=dd> <prompt=Lieferantenadresse> <sort=38></summary>
  <DisplayName("Lieferant"), Description("Feld: SupKey. Adresskey to supplier <caption=Lieferant> <fielduse=dd> <prompt=Lieferantenadresse> <sort=38>")>
  <Display(Name:="Lieferant", Description:="Adresskey to supplier", ShortName:="Lieferant", Prompt:="Lieferantenadresse", Order:=38, AutoGenerateField:=True, AutoGenerateFilter:=True)>
  <EntityMemberMetadata(FieldName:="SupKey", Usage:=Usage.DropDown, NoSearch:=True, IsForeignKey:=True, PkTableName:="tblAddresses", PkFieldName:="Key")>
  <Editable(True)>
  <Browsable(True)>
  Public ReadOnly Property Sup As Api.Address.Address
    Get
      If GetRelObject(Of Api.Address.Address)("Sup") Is Nothing Then
        If Manager Is Nothing Then Return Nothing
        If Manager.Application Is Nothing Then Return Nothing
        If Manager.Application.AddressManager Is Nothing Then Return Nothing
        ' Supplier addresses come from the address manager's Addresses list.
        SetRelObject("Sup", Manager.Application.AddressManager.Addresses.FindItem("Key", SupKey))
      End If
      Return GetRelObject(Of Api.Address.Address)("Sup")
    End Get
  End Property
  ''' <summary>Feld: SupContactKey. Contactkey to supplier <caption=Lieferantenkontak> <fielduse=dd> <prompt=Kontakperson des Lieferanten> <sort=39></summary>
  <DisplayName("Lieferantenkontak"), Description("Feld: SupContactKey. Contactkey to supplier <caption=Lieferantenkontak> <fielduse=dd> <prompt=Kontakperson des Lieferanten> <sort=39>")>
  <Display(Name:="Lieferantenkontak", Description:="Contactkey to supplier", ShortName:="Lieferantenkontak", Prompt:="Kontakperson des Lieferanten", AutoGenerateField:=False, AutoGenerateFilter:=False)>
  <EntityMemberMetadata(FieldName:="SupContactKey", Usage:=Usage.DropDown, NoSearch:=True, NoFilter:=True, IsForeignKey:=True, PkTableName:="tblContacts", PkFieldName:="Key")>
  <Editable(False)>
  <Browsable(False)>
  Public Property SupContactKey As Guid?
    Get
      Return GetRowValue(Of Guid?)("SupContactKey")
    End Get
    Set(value As Guid?)
      ' Contact key of the supplier. It is set to Guid.Empty when the Sup address is cleared.
      SetRowValue(Of Guid?)("SupContactKey", value, "SupContact")
    End Set
  End Property
  ''' <summary>Feld: SupContactKey. Contactkey to supplier <caption=Lieferantenkontak> <fielduse=dd> <prompt=Kontakperson des Lieferanten> <sort=39></summary>
  <DisplayName("Lieferantenkontak"), Description("Feld: SupContactKey. Contactkey to supplier <caption=Lieferantenkontak> <fielduse=dd> <prompt=Kontakperson des Lieferanten> <sort=39>")>
  <Display(Name:="Lieferantenkontak", Description:="Contactkey to supplier", ShortName:="Lieferantenkontak", Prompt:="Kontakperson des Lieferanten", Order:=39, AutoGenerateField:=True, AutoGenerateFilter:=True)>
  <EntityMemberMetadata(FieldName:="SupContactKey", Usage:=Usage.DropDown, NoSearch:=True, IsForeignKey:=True, PkTableName:="tblContacts", PkFieldName:="Key")>
  <Editable(True)>
  <Browsable(True)>
  Public ReadOnly Property SupContact As Contact
    Get
      If GetRelObject(Of Contact)("SupContact") Is Nothing Then
        If Manager Is Nothing Then Return Nothing
        If Manager.Application Is Nothing Then Return Nothing
        If Manager.Application.AddressManager Is Nothing Then Return Nothing
        ' Contacts come from the address manager's Contacts list. A Guid.Empty key is looked up
        ' like any other value.
        SetRelObject("SupContact", Manager.Application.AddressManager.Contacts.FindItem("Key", SupContactKey))
      End If
      Return GetRelObject(Of Contact)("SupContact")
    End Get
  End Property
  ''' <summary>Feld: State. state if available true = Yes <caption=Status> <fielduse=edit> <prompt=Status der Verfügbarkeit> <sort=40></summary>
  <DisplayName("Status"), Description("Feld: State. state if available true = Yes <caption=Status> <fielduse=edit> <prompt=Status der Verfügbarkeit> <sort=40>")>
  <Display(Name:="Status", Description:="state if available true = Yes", ShortName:="Status", Prompt:="Status der Verfügbarkeit", Order:=40, AutoGenerateField:=True, AutoGenerateFilter:=True)>
  <EntityMemberMetadata(FieldName:="State", Usage:=Usage.Edit)>
  <Editable(True)>
  <Browsable(True)>
  Public Property State As Boolean
    Get
      ' Availability flag. An empty column reads as False.
      Return GetRowValue(Of Boolean)("State", False)
    End Get
    Set(value As Boolean)
      SetRowValue(Of Boolean)("State", value)
    End Set
  End Property
  ''' <summary>Feld: DateBuy. date buyed <caption=Kaufdatum> <fielduse=edit> <prompt=Datum der Beschaffung> <sort=41></summary>
  <DisplayName("Kaufdatum"), Description("Feld: DateBuy. date buyed <caption=Kaufdatum> <fielduse=edit> <prompt=Datum der Beschaffung> <sort=41>")>
  <Display(Name:="Kaufdatum", Description:="date buyed", ShortName:="Kaufdatum", Prompt:="Datum der Beschaffung", Order:=41, AutoGenerateField:=True, AutoGenerateFilter:=True)>
  <EntityMemberMetadata(FieldName:="DateBuy", Usage:=Usage.Edit)>
  <Editable(True)>
  <Browsable(True)>
  Public Property DateBuy As Date?
    Get
      ' Purchase date, nullable. This class applies no rules to it.
      Return GetRowValue(Of Date?)("DateBuy")
    End Get
    Set(value As Date?)
      SetRowValue(Of Date?)("DateBuy", value)
    End Set
  End Property
  ''' <summary>Feld: DeliverDate. Date of delivery <caption=Lieferdatum> <fielduse=edit> <prompt=Stelldatum> <sort=42></summary>
  <DisplayName("Lieferdatum"), Description("Feld: DeliverDate. Date of delivery <caption=Lieferdatum> <fielduse=edit> <prompt=Stelldatum> <sort=42>")>
  <Display(Name:="Lieferdatum", Description:="Date of delivery", ShortName:="Lieferdatum", Prompt:="Stelldatum", Order:=42, AutoGenerateField:=True, AutoGenerateFilter:=True)>
  <EntityMemberMetadata(FieldName:="DeliverDate", Usage:=Usage.Edit)>
  <Editable(True)>
  <Browsable(True)>
  Public Property DeliverDate As Date?
    Get
      ' Delivery date, nullable. This class applies no rules to it.
      Return GetRowValue(Of Date?)("DeliverDate")
    End Get
    Set(value As Date?)
      SetRowValue(Of Date?)("DeliverDate", value)
    End Set
  End Property
  ''' <summary>Feld: LeaveDate. Date sold or bad <caption=Verkaufsdatum> <fielduse=edit> <prompt=Datum Abwracken / Verkauf> <sort=43></summary>
  <DisplayName("Verkaufsdatum"), Description("Feld: LeaveDate. Date sold or bad <caption=Verkaufsdatum> <fielduse=edit> <prompt=Datum Abwracken / Verkauf> <sort=43>")>
  <Display(Name:="Verkaufsdatum", Description:="Date sold or bad", ShortName:="Verkaufsdatum", Prompt:="Datum Abwracken / Verkauf", Order:=43, AutoGenerateField:=True, AutoGenerateFilter:=True)>
  <EntityMemberMetadata(FieldName:="LeaveDate", Usage:=Usage.Edit)>
  <Editable(True)>
  <Browsable(True)>
  Public Property LeaveDate As Date?
    Get
      ' Date the item left stock, nullable. It does not affect IsActiv here.
      Return GetRowValue(Of Date?)("LeaveDate")
    End Get
    Set(value As Date?)
      SetRowValue(Of Date?)("LeaveDate", value)
    End Set
  End Property
  ''' <summary>Feld: Supserial. Serial od productnumber <caption=Geräteserienummer> <fielduse=edit> <prompt=Serienummer des Gerätes> <sort=44></summary>
  <DisplayName("Geräteserienummer"), Description("Feld: Supserial. Serial od productnumber <caption=Geräteserienummer> <fielduse=edit> <prompt=Serienummer des Gerätes> <sort=44>")>
  <Display(Name:="Geräteserienummer", Description:="Serial od productnumber", ShortName:="Geräteserienummer", Prompt:="Serienummer des Gerätes", Order:=44, AutoGenerateField:=True, AutoGenerateFilter:=True)>
  <EntityMemberMetadata(FieldName:="Supserial", Usage:=Usage.Edit, MaxLength:=50)>
  <Editable(True)>
  <Browsable(True)>
  Public Property Supserial As String
    Get
      ' Device serial number. The metadata caps it at 50 characters.
      Return GetRowValue(Of String)("Supserial")
    End Get
    Set(value As String)
      SetRowValue(Of String)("Supserial", value)
    End Set
  End Property
  ''' <summary>Feld: DecreaseDateLast. <caption=Letzte Abnahme> <fielduse=edit> <prompt=Datum letzte Abnahme> <sort=45></summary>
  <DisplayName("Letzte Abnahme"), Description("Feld: DecreaseDateLast. <caption=Letzte Abnahme> <fielduse=edit> <prompt=Datum letzte Abnahme> <sort=45>")>
  <Display(Name:="Letzte Abnahme", ShortName:="Letzte Abnahme", Prompt:="Datum letzte Abnahme", Order:=45, AutoGenerateField:=True, AutoGenerateFilter:=True)>
  <EntityMemberMetadata(FieldName:="DecreaseDateLast", Usage:=Usage.Edit)>
  <Editable(True)>
  <Browsable(True)>
  Public Property DecreaseDateLast As Date?
    Get
      ' Date of the last acceptance, nullable.
      Return GetRowValue(Of Date?)("DecreaseDateLast")
    End Get
    Set(value As Date?)
      SetRowValue(Of Date?)("DecreaseDateLast", value)
    End Set
  End Property
  ''' <summary>Feld: DecreaseDateNext. <caption=Nächste Abnahme> <fielduse=edit> <prompt=Datum nächste Abnahme> <sort=46></summary>
  <DisplayName("Nächste Abnahme"), Description("Feld: DecreaseDateNext. <caption=Nächste Abnahme> <fielduse=edit> <prompt=Datum nächste Abnahme> <sort=46>")>
  <Display(Name:="Nächste Abnahme", ShortName:="Nächste Abnahme", Prompt:="Datum nächste Abnahme", Order:=46, AutoGenerateField:=True, AutoGenerateFilter:=True)>
  <EntityMemberMetadata(FieldName:="DecreaseDateNext", Usage:=Usage.Edit)>
  <Editable(True)>
  <Browsable(True)>
  Public Property DecreaseDateNext As Date?
    Get
      ' Date of the next acceptance, nullable. It is not computed from the last date here.
      Return GetRowValue(Of Date?)("DecreaseDateNext")
    End Get
    Set(value As Date?)
      SetRowValue(Of Date?)("DecreaseDateNext", value)
    End Set
  End Property
  ''' <summary>Feld: LastDatePlaced. Last date gestellt <caption=Stelldatum> <fielduse=edit> <prompt=Letztes Stelldatum> <sort=47></summary>
  <DisplayName("Stelldatum"), Description("Feld: LastDatePlaced. Last date gestellt <caption=Stelldatum> <fielduse=edit> <prompt=Letztes Stelldatum> <sort=47>")>
  <Display(Name:="Stelldatum", Description:="Last date gestellt", ShortName:="Stelldatum", Prompt:="Letztes Stelldatum", Order:=47, AutoGenerateField:=True, AutoGenerateFilter:=True)>
  <EntityMemberMetadata(FieldName:="LastDatePlaced", Usage:=Usage.Edit)>
  <Editable(True)>
  <Browsable(True)>
  Public Property LastDatePlaced As Date?
    Get
      ' Date the item was last placed, nullable.
      Return GetRowValue(Of Date?)("LastDatePlaced")
    End Get
    Set(value As Date?)
      SetRowValue(Of Date?)("LastDatePlaced", value)
    End Set
  End Property
  ''' <summary>Feld: LastDateCleared. Lastdategestellt <caption=Leerungsdatum> <fielduse=edit> <prompt=Letztes Leerungsdatum> <sort=48></summary>
  <DisplayName("Leerungsdatum"), Description("Feld: LastDateCleared. Lastdategestellt <caption=Leerungsdatum> <fielduse=edit> <prompt=Letztes Leerungsdatum> <sort=48>")>
  <Display(Name:="Leerungsdatum", Description:="Lastdategestellt", ShortName:="Leerungsdatum", Prompt:="Letztes Leerungsdatum", Order:=48, AutoGenerateField:=True, AutoGenerateFilter:=True)>
  <EntityMemberMetadata(FieldName:="LastDateCleared", Usage:=Usage.Edit)>
  <Editable(True)>
  <Browsable(True)>
  Public Property LastDateCleared As Date?
    Get
      ' Date the item was last emptied, nullable.
      Return GetRowValue(Of Date?)("LastDateCleared")
    End Get
    Set(value As Date?)
      SetRowValue(Of Date?)("LastDateCleared", value)
    End Set
  End Property
  ''' <summary>Feld: Keynumber. Number of the key to lock the object <caption=Schlüsselnummer> <fielduse=edit> <prompt=ID des Schlüssels> <sort=49></summary>
  <DisplayName("Schlüsselnummer"), Description("Feld: Keynumber. Number of the key to lock the object <caption=Schlüsselnummer> <fielduse=edit> <prompt=ID des Schlüssels> <sort=49>")>
  <Display(Name:="Schlüsselnummer", Description:="Number of the key to lock the object", ShortName:="Schlüsselnummer", Prompt:="ID des Schlüssels", Order:=49, AutoGenerateField:=True, AutoGenerateFilter:=True)>
  <EntityMemberMetadata(FieldName:="Keynumber", Usage:=Usage.Edit, MaxLength:=10)>
  <Editable(True)>
  <Browsable(True)>
  Public Property Keynumber As String
    Get
      ' Key number for locking the item. The metadata caps it at 10 characters.
      Return GetRowValue(Of String)("Keynumber")
    End Get
    Set(value As String)
      SetRowValue(Of String)("Keynumber", value)
    End Set
  End Property
  ''' <summary>Feld: WigaNbr. Number from WIGA weighing system <caption=WIGA Nr.> <fielduse=edit> <prompt=WIGA ID> <sort=50></summary>
  <DisplayName("WIGA Nr."), Description("Feld: WigaNbr. Number from WIGA weighing system <caption=WIGA Nr.> <fielduse=edit> <prompt=WIGA ID> <sort=50>")>
  <Display(Name:="WIGA Nr.", Description:="Number from WIGA weighing system", ShortName:="WIGA Nr.", Prompt:="WIGA ID", Order:=50, AutoGenerateField:=True, AutoGenerateFilter:=True)>
  <EntityMemberMetadata(FieldName:="WigaNbr", Usage:=Usage.Edit, MaxLength:=20)>
  <Editable(True)>
  <Browsable(True)>
  Public Property WigaNbr As String
    Get
      ' External weighing system number. The metadata caps it at 20 characters.
      Return GetRowValue(Of String)("WigaNbr")
    End Get
    Set(value As String)
      SetRowValue(Of String)("WigaNbr", value)
    End Set
  End Property
  ''' <summary>Feld: DeisterNbr. Number from CONTENA weighing system <caption=Deister ID> <fielduse=edit> <prompt=Deister ID> <sort=51></summary>
  <DisplayName("Deister ID"), Description("Feld: DeisterNbr. Number from CONTENA weighing system <caption=Deister ID> <fielduse=edit> <prompt=Deister ID> <sort=51>")>
  <Display(Name:="Deister ID", Description:="Number from CONTENA weighing system", ShortName:="Deister ID", Prompt:="Deister ID", Order:=51, AutoGenerateField:=True, AutoGenerateFilter:=True)>
  <EntityMemberMetadata(FieldName:="DeisterNbr", Usage:=Usage.Edit, MaxLength:=8)>
  <Editable(True)>
  <Browsable(True)>
  Public Property DeisterNbr As String
    Get
      ' External system ID. The metadata caps it at 8 characters.
      Return GetRowValue(Of String)("DeisterNbr")
    End Get
    Set(value As String)
      SetRowValue(Of String)("DeisterNbr", value)
    End Set
  End Property
  ''' <summary>Feld: KollyNumber. Number fromKolly weighing system <caption=Kolly ID> <fielduse=edit> <prompt=Kolly ID> <sort=52></summary>
  <DisplayName("Kolly ID"), Description("Feld: KollyNumber. Number fromKolly weighing system <caption=Kolly ID> <fielduse=edit> <prompt=Kolly ID> <sort=52>")>
  <Display(Name:="Kolly ID", Description:="Number fromKolly weighing system", ShortName:="Kolly ID", Prompt:="Kolly ID", Order:=52, AutoGenerateField:=True, AutoGenerateFilter:=True)>
  <EntityMemberMetadata(FieldName:="KollyNumber", Usage:=Usage.Edit, MaxLength:=25)>
  <Editable(True)>
  <Browsable(True)>
  Public Property KollyNumber As String
    Get
      ' External system number. The metadata caps it at 25 characters.
      Return GetRowValue(Of String)("KollyNumber")
    End Get
    Set(value As String)
      SetRowValue(Of String)("KollyNumber", value)
    End Set
  End Property
  ''' <summary>Feld: Barcode. Barcode Number ?? <caption=Barcode> <fielduse=edit> <prompt=Barcode> <sort=53></summary>
  <DisplayName("Barcode"), Description("Feld: Barcode. Barcode Number ?? <caption=Barcode> <fielduse=edit> <prompt=Barcode> <sort=53>")>
  <Display(Name:="Barcode", Description:="Barcode Number ??", ShortName:="Barcode", Prompt:="Barcode", Order:=53, AutoGenerateField:=True, AutoGenerateFilter:=True)>
  <EntityMemberMetadata(FieldName:="Barcode", Usage:=Usage.Edit, MaxLength:=40)>
  <Editable(True)>
  <Browsable(True)>
  Public Property Barcode As String
    Get
      ' Barcode text. The metadata caps it at 40 characters.
      Return GetRowValue(Of String)("Barcode")
    End Get
    Set(value As String)
      SetRowValue(Of String)("Barcode", value)
    End Set
  End Property

  ''' <summary>Feld: IdentPricing. Individual installation fee active <caption=Montagegebühr indiv.> <fielduse=edit> <prompt=Individuelle Montagegebühr aktiv> <sort=54></summary>
  <DisplayName("Montagegebühr indiv."), Description("Feld: IdentPricing. Individual installation fee active <caption=Montagegebühr indiv.> <fielduse=edit> <prompt=Individuelle Montagegebühr aktiv> <sort=54>")>
  <Display(Name:="Montagegebühr indiv.", Description:="Individual installation fee active", ShortName:="Montagegebühr indiv.", Prompt:="Individuelle Montagegebühr aktiv", Order:=54, AutoGenerateField:=True, AutoGenerateFilter:=True)>
  <EntityMemberMetadata(FieldName:="IdentPricing", Usage:=Usage.Edit)>
  <Editable(True)>
  <Browsable(True)>
  Public Property IdentPricing As Boolean
    Get
      ' Flag for an individual installation fee. An empty column reads as False.
      Return GetRowValue(Of Boolean)("IdentPricing", False)
    End Get
    Set(value As Boolean)
      SetRowValue(Of Boolean)("IdentPricing", value)
    End Set
  End Property
  ''' <summary>Feld: IdentBigSmall. Identification (Checkbox) Big=true <caption=Chipgrösse Gross/Klein> <fielduse=edit> <prompt=Chipgrösse Gross oder klein> <sort=55></summary>
  <DisplayName("Chipgrösse Gross/Klein"), Description("Feld: IdentBigSmall. Identification (Checkbox) Big=true <caption=Chipgrösse Gross/Klein> <fielduse=edit> <prompt=Chipgrösse Gross oder klein> <sort=55>")>
  <Display(Name:="Chipgrösse Gross/Klein", Description:="Identification (Checkbox) Big=true", ShortName:="Chipgrösse Gross/Klein", Prompt:="Chipgrösse Gross oder klein", Order:=55, AutoGenerateField:=True, AutoGenerateFilter:=True)>
  <EntityMemberMetadata(FieldName:="IdentBigSmall", Usage:=Usage.Edit)>
  <Editable(True)>
  <Browsable(True)>
  Public Property IdentBigSmall As Boolean
    Get
      ' Size flag for the identification. An empty column reads as False, which is the small size.
      Return GetRowValue(Of Boolean)("IdentBigSmall", False)
    End Get
    Set(value As Boolean)
      SetRowValue(Of Boolean)("IdentBigSmall", value)
    End Set
  End Property
  ''' <summary>Feld: IdentPriceBig. Installation fee for ig objcets <caption=Montagegebühr Gross> <fielduse=edit> <prompt=Montagegebühr gross> <sort=56></summary>
  <DisplayName("Montagegebühr Gross"), Description("Feld: IdentPriceBig. Installation fee for ig objcets <caption=Montagegebühr Gross> <fielduse=edit> <prompt=Montagegebühr gross> <sort=56>")>
  <Display(Name:="Montagegebühr Gross", Description:="Installation fee for ig objcets", ShortName:="Montagegebühr Gross", Prompt:="Montagegebühr gross", Order:=56, AutoGenerateField:=True, AutoGenerateFilter:=True)>
  <EntityMemberMetadata(FieldName:="IdentPriceBig", Usage:=Usage.Edit, MaxLength:=19)>
  <Editable(True)>
  <Browsable(True)>
  Public Property IdentPriceBig As Decimal
    Get
      ' Installation fee for the large size. An empty column reads as 0.
      Return GetRowValue(Of Decimal)("IdentPriceBig", 0)
    End Get
    Set(value As Decimal)
      SetRowValue(Of Decimal)("IdentPriceBig", value)
    End Set
  End Property
  ''' <summary>Feld: IdentPriceSmall. Installation fee for ig objcets <caption=Montagegebühr Klein> <fielduse=edit> <prompt=Montagegebühr klein> <sort=57></summary>
  <DisplayName("Montagegebühr Klein"), Description("Feld: IdentPriceSmall. Installation fee for ig objcets <caption=Montagegebühr Klein> <fielduse=edit> <prompt=Montagegebühr klein> <sort=57>")>
  <Display(Name:="Montagegebühr Klein", Description:="Installation fee for ig objcets", ShortName:="Montagegebühr Klein", Prompt:="Montagegebühr klein", Order:=57, AutoGenerateField:=True, AutoGenerateFilter:=True)>
  <EntityMemberMetadata(FieldName:="IdentPriceSmall", Usage:=Usage.Edit, MaxLength:=19)>
  <Editable(True)>
  <Browsable(True)>
  Public Property IdentPriceSmall As Decimal
    Get
      ' Installation fee for the small size. An empty column reads as 0.
      Return GetRowValue(Of Decimal)("IdentPriceSmall", 0)
    End Get
    Set(value As Decimal)
      SetRowValue(Of Decimal)("IdentPriceSmall", value)
    End Set
  End Property
  ''' <summary>Feld: IdentTaxKey. VAT for identprice <caption=MwSt Montagegebühr> <fielduse=edit> <prompt=MwSt für Montagegebühr> <sort=58></summary>
  <DisplayName("MwSt Montagegebühr"), Description("Feld: IdentTaxKey. VAT for identprice <caption=MwSt Montagegebühr> <fielduse=edit> <prompt=MwSt für Montagegebühr> <sort=58>")>
  <Display(Name:="MwSt Montagegebühr", Description:="VAT for identprice", ShortName:="MwSt Montagegebühr", Prompt:="MwSt für Montagegebühr", AutoGenerateField:=False, AutoGenerateFilter:=False)>
  <EntityMemberMetadata(FieldName:="IdentTaxKey", Usage:=Usage.Edit, NoSearch:=True, NoFilter:=True, IsForeignKey:=True, PkTableName:="tblTaxes", PkFieldName:="Key")>
  <Editable(False)>
  <Browsable(False)>
  Public Property IdentTaxKey As Guid?
    Get
      Return GetRowValue(Of Guid?)("IdentTaxKey")
    End Get
    Set(value As Guid?)
      ' Written directly or through Tax3. The related tax is cached under "IdentTax".
      SetRowValue(Of Guid?)("IdentTaxKey", value, "IdentTax")
    End Set
  End Property
  ''' <summary>Feld: IdentTaxKey. VAT for identprice <caption=MwSt Montagegebühr> <fielduse=edit> <prompt=MwSt für Montagegebühr> <sort=58></summary>
  <DisplayName("MwSt Montagegebühr"), Description("Feld: IdentTaxKey. VAT for identprice <caption=MwSt Montagegebühr> <fielduse=edit> <prompt=MwSt für Montagegebühr> <sort=58>")>
  <Display(Name:="MwSt Montagegebühr", Description:="VAT for identprice", ShortName:="MwSt Montagegebühr", Prompt:="MwSt für Montagegebühr", Order:=58, AutoGenerateField:=True, AutoGenerateFilter:=True)>
  <EntityMemberMetadata(FieldName:="IdentTaxKey", Usage:=Usage.Edit, NoSearch:=True, IsForeignKey:=True, PkTableName:="tblTaxes", PkFieldName:="Key")>
  <Editable(True)>
  <Browsable(True)>
  Public ReadOnly Property IdentTax As Tax
    Get
      If GetRelObject(Of Tax)("IdentTax") Is Nothing Then
        If Manager Is Nothing Then Return Nothing
        If Manager.Application Is Nothing Then Return Nothing
        If Manager.Application.FinancialManager Is Nothing Then Return Nothing
        ' Resolved from the Taxes list and returned by Tax3.
        SetRelObject("IdentTax", Manager.Application.FinancialManager.Taxes.FindItem("Key", IdentTaxKey))
      End If
      Return GetRelObject(Of Tax)("IdentTax")
    End Get
  End Property
  ''' <summary>Feld: IdentTextCodeKey. Ident textcode <caption=Textcode> <fielduse=edit> <prompt=Textcode für Montagegebühr> <sort=59></summary>
  <DisplayName("Textcode"), Description("Feld: IdentTextCodeKey. Ident textcode <caption=Textcode> <fielduse=edit> <prompt=Textcode für Montagegebühr> <sort=59>")>
  <Display(Name:="Textcode", Description:="Ident textcode", ShortName:="Textcode", Prompt:="Textcode für Montagegebühr", AutoGenerateField:=False, AutoGenerateFilter:=False)>
  <EntityMemberMetadata(FieldName:="IdentTextCodeKey", Usage:=Usage.Edit, NoSearch:=True, NoFilter:=True, IsForeignKey:=True, PkTableName:="tblTextBlocks", PkFieldName:="Key")>
  <Editable(False)>
  <Browsable(False)>
  Public Property IdentTextCodeKey As Guid?
    Get
      Return GetRowValue(Of Guid?)("IdentTextCodeKey")
    End Get
    Set(value As Guid?)
      ' Names the IdentTextCode relation cached by the getter below.
      SetRowValue(Of Guid?)("IdentTextCodeKey", value, "IdentTextCode")
    End Set
  End Property
  ''' <summary>Feld: IdentTextCodeKey. Ident textcode <caption=Textcode> <fielduse=edit> <prompt=Textcode für Montagegebühr> <sort=59></summary>
  <DisplayName("Textcode"), Description("Feld: IdentTextCodeKey. Ident textcode <caption=Textcode> <fielduse=edit> <prompt=Textcode für Montagegebühr> <sort=59>")>
  <Display(Name:="Textcode", Description:="Ident textcode", ShortName:="Textcode", Prompt:="Textcode für Montagegebühr", Order:=59, AutoGenerateField:=True, AutoGenerateFilter:=True)>
  <EntityMemberMetadata(FieldName:="IdentTextCodeKey", Usage:=Usage.Edit, NoSearch:=True, IsForeignKey:=True, PkTableName:="tblTextBlocks", PkFieldName:="Key")>
  <Editable(True)>
  <Browsable(True)>
  Public ReadOnly Property IdentTextCode As TextBlock
    Get
      If GetRelObject(Of TextBlock)("IdentTextCode") Is Nothing Then
        If Manager Is Nothing Then Return Nothing
        If Manager.Application Is Nothing Then Return Nothing
        If Manager.Application.BaseDataManager Is Nothing Then Return Nothing
        ' Looked up in the base data manager's TextBlocks list, the same list used for the rental
        ' text.
        SetRelObject("IdentTextCode", Manager.Application.BaseDataManager.TextBlocks.FindItem("Key", IdentTextCodeKey))
      End If
      Return GetRelObject(Of TextBlock)("IdentTextCode")
    End Get
  End Property
  ''' <summary>Feld: IdentPriceCharged. Identification if payed <caption=Montagegebühr verrechnet> <fielduse=edit> <prompt=Chip verrechnet> <sort=60></summary>
  <DisplayName("Montagegebühr verrechnet"), Description("Feld: IdentPriceCharged. Identification if payed <caption=Montagegebühr verrechnet> <fielduse=edit> <prompt=Chip verrechnet> <sort=60>")>
  <Display(Name:="Montagegebühr verrechnet", Description:="Identification if payed", ShortName:="Montagegebühr verrechnet", Prompt:="Chip verrechnet", Order:=60, AutoGenerateField:=True, AutoGenerateFilter:=True)>
  <EntityMemberMetadata(FieldName:="IdentPriceCharged", Usage:=Usage.Edit)>
  <Editable(True)>
  <Browsable(True)>
  Public Property IdentPriceCharged As Boolean
    Get
      ' Whether the installation fee was charged. An empty column reads as False.
      Return GetRowValue(Of Boolean)("IdentPriceCharged", False)
    End Get
    Set(value As Boolean)
      SetRowValue(Of Boolean)("IdentPriceCharged", value)
    End Set
  End Property
  ''' <summary>Feld: IdentDocHdrNbr. Invoce with install fee <caption=Rechnung mit Montagegebühr> <fielduse=hidden> <prompt=Rechnung in der der Chip verrechnet wurde> <sort=61></summary>
  <DisplayName("Rechnung mit Montagegebühr"), Description("Feld: IdentDocHdrNbr. Invoce with install fee <caption=Rechnung mit Montagegebühr> <fielduse=hidden> <prompt=Rechnung in der der Chip verrechnet wurde> <sort=61>")>
  <Display(Name:="Rechnung mit Montagegebühr", Description:="Invoce with install fee", ShortName:="Rechnung mit Montagegebühr", Prompt:="Rechnung in der der Chip verrechnet wurde", Order:=61, AutoGenerateField:=False, AutoGenerateFilter:=False)>
  <EntityMemberMetadata(FieldName:="IdentDocHdrNbr", Usage:=Usage.Hidden, MaxLength:=25, NoSearch:=True, NoFilter:=True)>
  <Editable(True)>
  <Browsable(True)>
  Public Property IdentDocHdrNbr As String
    Get
      Return GetRowValue(Of String)("IdentDocHdrNbr")
    End Get
    Set(value As String)
      ' Number of the invoice that carried the installation fee. It is hidden in generated views
      ' and excluded from search and filter.
      SetRowValue(Of String)("IdentDocHdrNbr", value)
    End Set
  End Property

  ''' <summary>Feld: NumberAvail. Number available item in company <caption=Anzahl Behälter> <fielduse=edit> <prompt=Anzahl verfügbarer Behälter> <sort=62></summary>
  <DisplayName("Anzahl Behälter"), Description("Feld: NumberAvail. Number available item in company <caption=Anzahl Behälter> <fielduse=edit> <prompt=Anzahl verfügbarer Behälter> <sort=62>")>
  <Display(Name:="Anzahl Behälter", Description:="Number available item in company", ShortName:="Anzahl Behälter", Prompt:="Anzahl verfügbarer Behälter", Order:=62, AutoGenerateField:=True, AutoGenerateFilter:=True)>
  <EntityMemberMetadata(FieldName:="NumberAvail", Usage:=Usage.Edit)>
  <Editable(True)>
  <Browsable(True)>
  Public Property NumberAvail As Integer?
    Get
      ' Count of available items. It is nullable, so an empty column reads as Nothing rather than
      ' 0.
      Return GetRowValue(Of Integer?)("NumberAvail")
    End Get
    Set(value As Integer?)
      SetRowValue(Of Integer?)("NumberAvail", value)
    End Set
  End Property

#End Region

#Region "AdditionalAdr"

  ''' <summary>Feld: InvoiceAdrKey. Key to Invoice Adresse <caption=Rechnungsadresse> <fielduse=edit> <prompt=Rechnungsadresse> <sort=63></summary>
  <DisplayName("Rechnungsadresse"), Description("Feld: InvoiceAdrKey. Key to Invoice Adresse <caption=Rechnungsadresse> <fielduse=edit> <prompt=Rechnungsadresse> <sort=63>")>
  <Display(Name:="Rechnungsadresse", Description:="Key to Invoice Adresse", ShortName:="Rechnungsadresse", Prompt:="Rechnungsadresse", AutoGenerateField:=False, AutoGenerateFilter:=False)>
  <EntityMemberMetadata(FieldName:="InvoiceAdrKey", Usage:=Usage.Edit, NoSearch:=True, NoFilter:=True, IsForeignKey:=True, PkTableName:="tblAddresses", PkFieldName:="Key")>
  <Editable(False)>
  <Browsable(False)>
  Public Property InvoiceAdrKey As Guid?
    Get
      Return GetRowValue(Of Guid?)("InvoiceAdrKey")
    End Get
    Set(value As Guid?)
      ' Names the InvoiceAdr relation. Clearing that address also clears InvoiceContactKey.
      SetRowValue(Of Guid?)("InvoiceAdrKey", value, "InvoiceAdr")
    End Set
  End Property
  ''' <summary>Feld: InvoiceAdrKey. Key to Invoice Adresse <caption=Rechnungsadresse> <fielduse=edit> <prompt=Rechnungsadresse> <sort=63></summary>
  <DisplayName("Rechnungsadresse"), Description("Feld: InvoiceAdrKey. Key to Invoice Adresse <caption=Rechnungsadresse> <fielduse=edit> <prompt=Rechnungsadresse> <sort=63>")>
  <Display(Name:="Rechnungsadresse", Description:="Key to Invoice Adresse", ShortName:="Rechnungsadresse", Prompt:="Rechnungsadresse", Order:=63, AutoGenerateField:=True, AutoGenerateFilter:=True)>
  <EntityMemberMetadata(FieldName:="InvoiceAdrKey", Usage:=Usage.Edit, NoSearch:=True, IsForeignKey:=True, PkTableName:="tblAddresses", PkFieldName:="Key")>
  <Editable(True)>
  <Browsable(True)>
  Public ReadOnly Property InvoiceAdr As Api.Address.Address
    Get
      If GetRelObject(Of Api.Address.Address)("InvoiceAdr") Is Nothing Then
        If Manager Is Nothing Then Return Nothing
        If Manager.Application Is Nothing Then Return Nothing
        If Manager.Application.AddressManager Is Nothing Then Return Nothing
        ' The invoice address is resolved through the address manager's Addresses list, guarded at
        ' each level.
        SetRelObject("InvoiceAdr", Manager.Application.AddressManager.Addresses.FindItem("Key", InvoiceAdrKey))
      End If
      Return GetRelObject(Of Api.Address.Address)("InvoiceAdr")
    End Get
  End Property
  ''' <summary>Feld: InvoiceContactKey. Key to Invoice Contact <caption=Rechnungskontak> <fielduse=edit> <prompt=Kontakt der Rechnungsadresse> <sort=64></summary>
  <DisplayName("Rechnungskontak"), Description("Feld: InvoiceContactKey. Key to Invoice Contact <caption=Rechnungskontak> <fielduse=edit> <prompt=Kontakt der Rechnungsadresse> <sort=64>")>
  <Display(Name:="Rechnungskontak", Description:="Key to Invoice Contact", ShortName:="Rechnungskontak", Prompt:="Kontakt der Rechnungsadresse", AutoGenerateField:=False, AutoGenerateFilter:=False)>
  <EntityMemberMetadata(FieldName:="InvoiceContactKey", Usage:=Usage.Edit, NoSearch:=True, NoFilter:=True, IsForeignKey:=True, PkTableName:="tblContacts", PkFieldName:="Key")>
  <Editable(False)>
  <Browsable(False)>
  Public Property InvoiceContactKey As Guid?
    Get
      Return GetRowValue(Of Guid?)("InvoiceContactKey")
    End Get
    Set(value As Guid?)
      ' Contact key for the invoice address. It is reset to Guid.Empty when InvoiceAdr becomes
      ' Nothing.
      SetRowValue(Of Guid?)("InvoiceContactKey", value, "InvoiceContact")
    End Set
  End Property
  ''' <summary>Feld: InvoiceContactKey. Key to Invoice Contact <caption=Rechnungskontak> <fielduse=edit> <prompt=Kontakt der Rechnungsadresse> <sort=64></summary>
  <DisplayName("Rechnungskontak"), Description("Feld: InvoiceContactKey. Key to Invoice Contact <caption=Rechnungskontak> <fielduse=edit> <prompt=Kontakt der Rechnungsadresse> <sort=64>")>
  <Display(Name:="Rechnungskontak", Description:="Key to Invoice Contact", ShortName:="Rechnungskontak", Prompt:="Kontakt der Rechnungsadresse", Order:=64, AutoGenerateField:=True, AutoGenerateFilter:=True)>
  <EntityMemberMetadata(FieldName:="InvoiceContactKey", Usage:=Usage.Edit, NoSearch:=True, IsForeignKey:=True, PkTableName:="tblContacts", PkFieldName:="Key")>
  <Editable(True)>
  <Browsable(True)>
  Public ReadOnly Property InvoiceContact As Contact
    Get
      If GetRelObject(Of Contact)("InvoiceContact") Is Nothing Then
        If Manager Is Nothing Then Return Nothing
        If Manager.Application Is Nothing Then Return Nothing
        If Manager.Application.AddressManager Is Nothing Then Return Nothing
        ' The invoice contact is resolved from the Contacts list and cached under
        ' "InvoiceContact".
        SetRelObject("InvoiceContact", Manager.Application.AddressManager.Contacts.FindItem("Key", InvoiceContactKey))
      End If
      Return GetRelObject(Of Contact)("InvoiceContact")
    End Get
  End Property
  ''' <summary>Feld: PlaceAdrKey. Key to PlaceAdresse <caption=Standortadresse> <fielduse=edit> <prompt=Standortadresse> <sort=65></summary>
  <DisplayName("Standortadresse"), Description("Feld: PlaceAdrKey. Key to PlaceAdresse <caption=Standortadresse> <fielduse=edit> <prompt=Standortadresse> <sort=65>")>
  <Display(Name:="Standortadresse", Description:="Key to PlaceAdresse", ShortName:="Standortadresse", Prompt:="Standortadresse", AutoGenerateField:=False, AutoGenerateFilter:=False)>
  <EntityMemberMetadata(FieldName:="PlaceAdrKey", Usage:=Usage.Edit, NoSearch:=True, NoFilter:=True, IsForeignKey:=True, PkTableName:="tblAddresses", PkFieldName:="Key")>
  <Editable(False)>
  <Browsable(False)>
  Public Property PlaceAdrKey As Guid?
    Get
      Return GetRowValue(Of Guid?)("PlaceAdrKey")
    End Get
    Set(value As Guid?)
      ' Names the PlaceAdr relation. Clearing that address also clears PlaceContactKey.
      SetRowValue(Of Guid?)("PlaceAdrKey", value, "PlaceAdr")
    End Set
  End Property
  ''' <summary>Feld: PlaceAdrKey. Key to PlaceAdresse <caption=Standortadresse> <fielduse=edit> <prompt=Standortadresse> <sort=65></summary>
  <DisplayName("Standortadresse"), Description("Feld: PlaceAdrKey. Key to PlaceAdresse <caption=Standortadresse> <fielduse=edit> <prompt=Standortadresse> <sort=65>")>
  <Display(Name:="Standortadresse", Description:="Key to PlaceAdresse", ShortName:="Standortadresse", Prompt:="Standortadresse", Order:=65, AutoGenerateField:=True, AutoGenerateFilter:=True)>
  <EntityMemberMetadata(FieldName:="PlaceAdrKey", Usage:=Usage.Edit, NoSearch:=True, IsForeignKey:=True, PkTableName:="tblAddresses", PkFieldName:="Key")>
  <Editable(True)>
  <Browsable(True)>
  Public ReadOnly Property PlaceAdr As Api.Address.Address
    Get
      If GetRelObject(Of Api.Address.Address)("PlaceAdr") Is Nothing Then
        If Manager Is Nothing Then Return Nothing
        If Manager.Application Is Nothing Then Return Nothing
        If Manager.Application.AddressManager Is Nothing Then Return Nothing
        ' The place address is resolved through the Addresses list and cached under "PlaceAdr".
        SetRelObject("PlaceAdr", Manager.Application.AddressManager.Addresses.FindItem("Key", PlaceAdrKey))
      End If
      Return GetRelObject(Of Api.Address.Address)("PlaceAdr")
    End Get
  End Property
  ''' <summary>Feld: PlaceContactKey. Key to Placecontact <caption=Standortkontakt> <fielduse=edit> <prompt=Standortadresse> <sort=66></summary>
  <DisplayName("Standortkontakt"), Description("Feld: PlaceContactKey. Key to Placecontact <caption=Standortkontakt> <fielduse=edit> <prompt=Standortadresse> <sort=66>")>
  <Display(Name:="Standortkontakt", Description:="Key to Placecontact", ShortName:="Standortkontakt", Prompt:="Standortadresse", AutoGenerateField:=False, AutoGenerateFilter:=False)>
  <EntityMemberMetadata(FieldName:="PlaceContactKey", Usage:=Usage.Edit, NoSearch:=True, NoFilter:=True, IsForeignKey:=True, PkTableName:="tblContacts", PkFieldName:="Key")>
  <Editable(False)>
  <Browsable(False)>
  Public Property PlaceContactKey As Guid?
    Get
      Return GetRowValue(Of Guid?)("PlaceContactKey")
    End Get
    Set(value As Guid?)
      ' Contact key for the place address. It is reset to Guid.Empty when PlaceAdr becomes
      ' Nothing.
      SetRowValue(Of Guid?)("PlaceContactKey", value, "PlaceContact")
    End Set
  End Property
  ''' <summary>Feld: PlaceContactKey. Key to Placecontact <caption=Standortkontakt> <fielduse=edit> <prompt=Standortadresse> <sort=66></summary>
  <DisplayName("Standortkontakt"), Description("Feld: PlaceContactKey. Key to Placecontact <caption=Standortkontakt> <fielduse=edit> <prompt=Standortadresse> <sort=66>")>
  <Display(Name:="Standortkontakt", Description:="Key to Placecontact", ShortName:="Standortkontakt", Prompt:="Standortadresse", Order:=66, AutoGenerateField:=True, AutoGenerateFilter:=True)>
  <EntityMemberMetadata(FieldName:="PlaceContactKey", Usage:=Usage.Edit, NoSearch:=True, IsForeignKey:=True, PkTableName:="tblContacts", PkFieldName:="Key")>
  <Editable(True)>
  <Browsable(True)>
  Public ReadOnly Property PlaceContact As Contact
    Get
      If GetRelObject(Of Contact)("PlaceContact") Is Nothing Then
        If Manager Is Nothing Then Return Nothing
        If Manager.Application Is Nothing Then Return Nothing
        If Manager.Application.AddressManager Is Nothing Then Return Nothing
        ' The place contact is resolved from the Contacts list and cached under "PlaceContact".
        SetRelObject("PlaceContact", Manager.Application.AddressManager.Contacts.FindItem("Key", PlaceContactKey))
      End If
      Return GetRelObject(Of Contact)("PlaceContact")
    End Get
  End Property
  ''' <summary>Feld: OwnerAdrKey. Key to Owner adresse <caption=Eigentümeradresse> <fielduse=edit> <prompt=Eigentümeradresse> <sort=67></summary>
  <DisplayName("Eigentümeradresse"), Description("Feld: OwnerAdrKey. Key to Owner adresse <caption=Eigentümeradresse> <fielduse=edit> <prompt=Eigentümeradresse> <sort=67>")>
  <Display(Name:="Eigentümeradresse", Description:="Key to Owner adresse", ShortName:="Eigentümeradresse", Prompt:="Eigentümeradresse", AutoGenerateField:=False, AutoGenerateFilter:=False)>
  <EntityMemberMetadata(FieldName:="OwnerAdrKey", Usage:=Usage.Edit, NoSearch:=True, NoFilter:=True, IsForeignKey:=True, PkTableName:="tblAddresses", PkFieldName:="Key")>
  <Editable(False)>
  <Browsable(False)>
  Public Property OwnerAdrKey As Guid?
    Get
      Return GetRowValue(Of Guid?)("OwnerAdrKey")
    End Get
    Set(value As Guid?)
      ' Names the OwnerAdr relation. Clearing that address also clears OwnerContactKey.
      SetRowValue(Of Guid?)("OwnerAdrKey", value, "OwnerAdr")
    End Set
  End Property
  ''' <summary>Feld: OwnerAdrKey. Key to Owner adresse <caption=Eigentümeradresse> <fielduse=edit> <prompt=Eigentümeradresse> <sort=67></summary>
  <DisplayName("Eigentümeradresse"), Description("Feld: OwnerAdrKey. Key to Owner adresse <caption=Eigentümeradresse> <fielduse=edit> <prompt=Eigentümeradresse> <sort=67>")>
  <Display(Name:="Eigentümeradresse", Description:="Key to Owner adresse", ShortName:="Eigentümeradresse", Prompt:="Eigentümeradresse", Order:=67, AutoGenerateField:=True, AutoGenerateFilter:=True)>
  <EntityMemberMetadata(FieldName:="OwnerAdrKey", Usage:=Usage.Edit, NoSearch:=True, IsForeignKey:=True, PkTableName:="tblAddresses", PkFieldName:="Key")>
  <Editable(True)>
  <Browsable(True)>
  Public ReadOnly Property OwnerAdr As Api.Address.Address
    Get
      If GetRelObject(Of Api.Address.Address)("OwnerAdr") Is Nothing Then
        If Manager Is Nothing Then Return Nothing
        If Manager.Application Is Nothing Then Return Nothing
        If Manager.Application.AddressManager Is Nothing Then Return Nothing
        ' The owner address is resolved through the Addresses list and cached under "OwnerAdr".
        SetRelObject("OwnerAdr", Manager.Application.AddressManager.Addresses.FindItem("Key", OwnerAdrKey))
      End If
      Return GetRelObject(Of Api.Address.Address)("OwnerAdr")
    End Get
  End Property
  ''' <summary>Feld: OwnerContactKey. Key to Ownercontact <caption=Eigentümerkontakt> <fielduse=edit> <prompt=Kontakt der Eigentümeradresse> <sort=68></summary>
  <DisplayName("Eigentümerkontakt"), Description("Feld: OwnerContactKey. Key to Ownercontact <caption=Eigentümerkontakt> <fielduse=edit> <prompt=Kontakt der Eigentümeradresse> <sort=68>")>
  <Display(Name:="Eigentümerkontakt", Description:="Key to Ownercontact", ShortName:="Eigentümerkontakt", Prompt:="Kontakt der Eigentümeradresse", AutoGenerateField:=False, AutoGenerateFilter:=False)>
  <EntityMemberMetadata(FieldName:="OwnerContactKey", Usage:=Usage.Edit, NoSearch:=True, NoFilter:=True, IsForeignKey:=True, PkTableName:="tblContacts", PkFieldName:="Key")>
  <Editable(False)>
  <Browsable(False)>
  Public Property OwnerContactKey As Guid?
    Get
      Return GetRowValue(Of Guid?)("OwnerContactKey")
    End Get
    Set(value As Guid?)
      ' Contact key for the owner address. It is reset to Guid.Empty when OwnerAdr becomes
      ' Nothing.
      SetRowValue(Of Guid?)("OwnerContactKey", value, "OwnerContact")
    End Set
  End Property
  ''' <summary>Feld: OwnerContactKey. Key to Ownercontact <caption=Eigentümerkontakt> <fielduse=edit> <prompt=Kontakt der Eigentümeradresse> <sort=68></summary>
  <DisplayName("Eigentümerkontakt"), Description("Feld: OwnerContactKey. Key to Ownercontact <caption=Eigentümerkontakt> <fielduse=edit> <prompt=Kontakt der Eigentümeradresse> <sort=68>")>
  <Display(Name:="Eigentümerkontakt", Description:="Key to Ownercontact", ShortName:="Eigentümerkontakt", Prompt:="Kontakt der Eigentümeradresse", Order:=68, AutoGenerateField:=True, AutoGenerateFilter:=True)>
  <EntityMemberMetadata(FieldName:="OwnerContactKey", Usage:=Usage.Edit, NoSearch:=True, IsForeignKey:=True, PkTableName:="tblContacts", PkFieldName:="Key")>
  <Editable(True)>
  <Browsable(True)>
  Public ReadOnly Property OwnerContact As Contact
    Get
      If GetRelObject(Of Contact)("OwnerContact") Is Nothing Then
        If Manager Is Nothing Then Return Nothing
        If Manager.Application Is Nothing Then Return Nothing
        If Manager.Application.AddressManager Is Nothing Then Return Nothing
        ' The owner contact is resolved from the Contacts list and cached under "OwnerContact".
        SetRelObject("OwnerContact", Manager.Application.AddressManager.Contacts.FindItem("Key", OwnerContactKey))
      End If
      Return GetRelObject(Of Contact)("OwnerContact")
    End Get
  End Property

#End Region

  ''' <summary>Feld: ObjectUseKey. Cod for type of use <caption=Gebrauchscode> <fielduse=edit> <prompt=Gebrauchscode> <sort=69></summary>
  <DisplayName("Gebrauchscode"), Description("Feld: ObjectUseKey. Cod for type of use <caption=Gebrauchscode> <fielduse=edit> <prompt=Gebrauchscode> <sort=69>")>
  <Display(Name:="Gebrauchscode", Description:="Cod for type of use", ShortName:="Gebrauchscode", Prompt:="Gebrauchscode", AutoGenerateField:=False, AutoGenerateFilter:=False)>
  <EntityMemberMetadata(FieldName:="ObjectUseKey", Usage:=Usage.Edit, NoSearch:=True, NoFilter:=True, IsForeignKey:=True, PkTableName:="tblObjectUse", PkFieldName:="Key")>
  <Editable(False)>
  <Browsable(False)>
  Public Property ObjectUseKey As Guid?
    Get
      Return GetRowValue(Of Guid?)("ObjectUseKey")
    End Get
    Set(value As Guid?)
      ' Names the ObjectUse relation cached by the getter below.
      SetRowValue(Of Guid?)("ObjectUseKey", value, "ObjectUse")
    End Set
  End Property
  ''' <summary>Feld: ObjectUseKey. Cod for type of use <caption=Gebrauchscode> <fielduse=edit> <prompt=Gebrauchscode> <sort=69></summary>
  <DisplayName("Gebrauchscode"), Description("Feld: ObjectUseKey. Cod for type of use <caption=Gebrauchscode> <fielduse=edit> <prompt=Gebrauchscode> <sort=69>")>
  <Display(Name:="Gebrauchscode", Description:="Cod for type of use", ShortName:="Gebrauchscode", Prompt:="Gebrauchscode", Order:=69, AutoGenerateField:=True, AutoGenerateFilter:=True)>
  <EntityMemberMetadata(FieldName:="ObjectUseKey", Usage:=Usage.Edit, NoSearch:=True, IsForeignKey:=True, PkTableName:="tblObjectUse", PkFieldName:="Key")>
  <Editable(True)>
  <Browsable(True)>
  Public ReadOnly Property ObjectUse As ObjectUse
    Get
      If GetRelObject(Of ObjectUse)("ObjectUse") Is Nothing Then
        If Manager Is Nothing Then Return Nothing
        ' Resolved through the manager's own ObjectUses list, so only the manager is checked for
        ' Nothing.
        SetRelObject("ObjectUse", Manager.ObjectUses.FindItem("Key", ObjectUseKey))
      End If
      Return GetRelObject(Of ObjectUse)("ObjectUse")
    End Get
  End Property
  ''' <summary>Feld: IsBalance. True if used by Balance <caption=Balance> <fielduse=edit> <prompt=in Balance verwendet> <sort=70></summary>
  <DisplayName("Balance"), Description("Feld: IsBalance. True if used by Balance <caption=Balance> <fielduse=edit> <prompt=in Balance verwendet> <sort=70>")>
  <Display(Name:="Balance", Description:="True if used by Balance", ShortName:="Balance", Prompt:="in Balance verwendet", Order:=70, AutoGenerateField:=True, AutoGenerateFilter:=True)>
  <EntityMemberMetadata(FieldName:="IsBalance", Usage:=Usage.Edit)>
  <Editable(True)>
  <Browsable(True)>
  Public Property IsBalance As Boolean
    Get
      Return GetRowValue(Of Boolean)("IsBalance", False)
    End Get
    Set(value As Boolean)
      ' Turns on the ID split. With it on, ObjectIDMan yields the waste-type and area codes and
      ' AreaCode is filled from them. With it off, both codes read as Nothing and AreaCode is left
      ' alone.
      SetRowValue(Of Boolean)("IsBalance", value)
    End Set
  End Property
  ''' <summary>Feld: AreaCode. Gebietscode (Balance) <caption=Gebietscode> <fielduse=edit> <prompt=Gebietscode (Balance)> <sort=71></summary>
  <DisplayName("Gebietscode"), Description("Feld: AreaCode. Gebietscode (Balance) <caption=Gebietscode> <fielduse=edit> <prompt=Gebietscode (Balance)> <sort=71>")>
  <Display(Name:="Gebietscode", Description:="Gebietscode (Balance)", ShortName:="Gebietscode", Prompt:="Gebietscode (Balance)", AutoGenerateField:=False, AutoGenerateFilter:=False)>
  <EntityMemberMetadata(FieldName:="AreaCode", Usage:=Usage.Edit, MaxLength:=5, NoSearch:=True, NoFilter:=True, IsForeignKey:=True, PkTableName:="tblAreas", PkFieldName:="AreaCode")>
  <Editable(False)>
  <Browsable(False)>
  Public Property AreaCode As String
    Get
      Return GetRowValue(Of String)("AreaCode")
    End Get
    Set(value As String)
      ' Foreign key by area code string rather than Guid. It is written by UpdateAreaKey when
      ' IsBalance is on and cached under "AreaCodeObj". The metadata caps it at 5 characters.
      SetRowValue(Of String)("AreaCode", value, "AreaCodeObj")
    End Set
  End Property
  ''' <summary>Feld: AreaCode. Gebietscode (Balance) <caption=Gebietscode> <fielduse=edit> <prompt=Gebietscode (Balance)> <sort=71></summary>
  <DisplayName("Gebietscode"), Description("Feld: AreaCode. Gebietscode (Balance) <caption=Gebietscode> <fielduse=edit> <prompt=Gebietscode (Balance)> <sort=71>")>
  <Display(Name:="Gebietscode", Description:="Gebietscode (Balance)", ShortName:="Gebietscode", Prompt:="Gebietscode (Balance)", Order:=71, AutoGenerateField:=True, AutoGenerateFilter:=True)>
  <EntityMemberMetadata(FieldName:="AreaCode", Usage:=Usage.Edit, MaxLength:=5, NoSearch:=True, IsForeignKey:=True, PkTableName:="tblAreas", PkFieldName:="AreaCode")>
  <Editable(True)>
  <Browsable(True)>
  Public ReadOnly Property AreaCodeObj As Area
    Get
      If GetRelObject(Of Area)("AreaCodeObj") Is Nothing Then
        If Manager Is Nothing Then Return Nothing
        If Manager.Application Is Nothing Then Return Nothing
        If Manager.Application.AddressManager Is Nothing Then Return Nothing
        ' Matched on the Area's AreaCode field, the same field UpdateAreaKey searches, so both
        ' resolve the same record for a given code.
        SetRelObject("AreaCodeObj", Manager.Application.AddressManager.Areas.FindItem("AreaCode", AreaCode))
      End If
      Return GetRelObject(Of Area)("AreaCodeObj")
    End Get
  End Property
  ''' <summary>Feld: NoReplacement. True if object will not be replaced on tour <caption=Kein Wechsel> <fielduse=edit> <prompt=Kein Wechsel uaf der Tour, nur Leerung> <sort=72></summary>
  <DisplayName("Kein Wechsel"), Description("Feld: NoReplacement. True if object will not be replaced on tour <caption=Kein Wechsel> <fielduse=edit> <prompt=Kein Wechsel uaf der Tour, nur Leerung> <sort=72>")>
  <Display(Name:="Kein Wechsel", Description:="True if object will not be replaced on tour", ShortName:="Kein Wechsel", Prompt:="Kein Wechsel uaf der Tour, nur Leerung", Order:=72, AutoGenerateField:=True, AutoGenerateFilter:=True)>
  <EntityMemberMetadata(FieldName:="NoReplacement", Usage:=Usage.Edit)>
  <Editable(True)>
  <Browsable(True)>
  Public Property NoReplacement As Boolean
    Get
      Return GetRowValue(Of Boolean)("NoReplacement", False)
    End Get
    Set(value As Boolean)
      ' Flag that the item is not swapped on a tour. An empty column reads as False.
      SetRowValue(Of Boolean)("NoReplacement", value)
    End Set
  End Property
  ''' <summary>Feld: AlternateID. Alternativ ID of object <caption=Alterantiv-ID> <fielduse=edit> <prompt=Alternative Behälter ID> <sort=73></summary>
  <DisplayName("Alterantiv-ID"), Description("Feld: AlternateID. Alternativ ID of object <caption=Alterantiv-ID> <fielduse=edit> <prompt=Alternative Behälter ID> <sort=73>")>
  <Display(Name:="Alterantiv-ID", Description:="Alternativ ID of object", ShortName:="Alterantiv-ID", Prompt:="Alternative Behälter ID", Order:=73, AutoGenerateField:=True, AutoGenerateFilter:=True)>
  <EntityMemberMetadata(FieldName:="AlternateID", Usage:=Usage.Edit, MaxLength:=25)>
  <Editable(True)>
  <Browsable(True)>
  Public Property AlternateID As String
    Get
      Return GetRowValue(Of String)("AlternateID")
    End Get
    Set(value As String)
      ' Alternative ID. The metadata caps it at 25 characters, and it plays no part in sorting or
      ' validation.
      SetRowValue(Of String)("AlternateID", value)
    End Set
  End Property
  ''' <summary>Feld: AlternateIDText. Alternativ text of object <caption=Alterantivtext> <fielduse=edit> <prompt=Alternativer Behältertext> <sort=74></summary>
  <DisplayName("Alterantivtext"), Description("Feld: AlternateIDText. Alternativ text of object <caption=Alterantivtext> <fielduse=edit> <prompt=Alternativer Behältertext> <sort=74>")>
  <Display(Name:="Alterantivtext", Description:="Alternativ text of object", ShortName:="Alterantivtext", Prompt:="Alternativer Behältertext", Order:=74, AutoGenerateField:=True, AutoGenerateFilter:=True)>
  <EntityMemberMetadata(FieldName:="AlternateIDText", Usage:=Usage.Edit, MaxLength:=25)>
  <Editable(True)>
  <Browsable(True)>
  Public Property AlternateIDText As String
    Get
      Return GetRowValue(Of String)("AlternateIDText")
    End Get
    Set(value As String)
      ' Alternative text. The metadata caps it at 25 characters.
      SetRowValue(Of String)("AlternateIDText", value)
    End Set
  End Property
  ''' <summary>Feld: DateEdited. <caption=Mutationsdatum> <fielduse=view> <prompt=Aenderungsdatum> <sort=76></summary>
  <DisplayName("Mutationsdatum"), Description("Feld: DateEdited. <caption=Mutationsdatum> <fielduse=view> <prompt=Aenderungsdatum> <sort=76>")>
  <Display(Name:="Mutationsdatum", ShortName:="Mutationsdatum", Prompt:="Aenderungsdatum", Order:=76, AutoGenerateField:=True, AutoGenerateFilter:=True)>
  <EntityMemberMetadata(FieldName:="DateEdited", Usage:=Usage.View)>
  <Editable(False)>
  <Browsable(True)>
  Public ReadOnly Property DateEdited As Date
    Get
      ' Read-only change date. An empty column reads as midnight on 1 January 1900, the same value
      ' as defaultDate.
      Return GetRowValue(Of Date)("DateEdited", New Date(1900, 1, 1, 0, 0, 0))
    End Get
  End Property
  ''' <summary>Feld: UserEdited. <caption=Erfasser> <fielduse=view> <prompt=Erfasser> <sort=77></summary>
  <DisplayName("Erfasser"), Description("Feld: UserEdited. <caption=Erfasser> <fielduse=view> <prompt=Erfasser> <sort=77>")>
  <Display(Name:="Erfasser", ShortName:="Erfasser", Prompt:="Erfasser", Order:=77, AutoGenerateField:=True, AutoGenerateFilter:=True)>
  <EntityMemberMetadata(FieldName:="UserEdited", Usage:=Usage.View, MaxLength:=25)>
  <Editable(False)>
  <Browsable(True)>
  Public ReadOnly Property UserEdited As String
    Get
      ' Read-only editor name. An empty column reads as "sys".
      Return GetRowValue(Of String)("UserEdited", "sys")
    End Get
  End Property


  <Obsolete("Bitte verwenden Sie ab sofort das Property ""Manager""!" & vbCrLf & "Please use the ""Manager"" property from now on!")>
  <Browsable(False)>
  <[ReadOnly](True)>
  Public ReadOnly Property PartsManager As PartsManager
    Get
      ' Returns the same manager instance as the base Manager property. New code should use
      ' Manager, as the attribute says.
      Return MyBase.Manager
    End Get
  End Property

  <Browsable(True)>
  <[ReadOnly](True)>
  Public ReadOnly Property Myself As ObjectItem
    Get
      ' Returns the item itself, so a binding can reach the whole object through a property path.
      Return Me
    End Get
  End Property

End Class
