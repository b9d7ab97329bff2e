' Defines two link entities and their row collections, which attach addresses to categories and to
' groups. Each row holds its own Guid key, an address key and a category or group key. Row classes
' read and write columns through the DataRowObject base and turn each foreign key into an object
' on first use, searching the matching list on the shared AddressManager and caching what it
' finds. Collections can only be built inside the assembly, either with a filter or under a parent
' address, category or group. A parent narrows the load by a key filter and is then stamped into
' every row inserted into that collection.
Imports System.ComponentModel.DataAnnotations
Imports Ixtelix.Data
Imports Gallanix.Dal

''' <summary>tblAdrToAdrCat. Adresskategorie</summary>
<System.ComponentModel.DisplayName("Adress zu Kategorien"), _
 System.ComponentModel.Description("Tabelle: tblAdrToAdrCat. Adresskategorie"), _
 GridEditable(False), _
 EntityClassMetadata(TableName:="tblAdrToAdrCat", DataTableName:="AdrToAdrCat", ConflictOption:=ConflictOption.OverwriteChanges, FilteringOnServer:=True)> _
Public Class AdrToAdrCat
  Inherits DataRowObject(Of AddressManager)

#Region "Private"

#Region "Properties"

#End Region


#Region "Methods"
#End Region

#End Region

#Region "Public"

#Region "Properties"

#End Region

#Region "Methods"

  ''' <summary>Hauptfeld: Hauptfeld (dieses Feld ist die Beschreibung)</summary>
  Public Overrides Function ToString() As String
    ' The descriptive text of a link row is the last editor's name. When that column has no value,
    ' the getter's fallback of "sys" is shown instead.
    Return UserEdited
  End Function

  ''' <summary>
  ''' Only the category link is checked here; an unresolved address does not fail validation. A
  ''' False result comes with a column error recorded against AdrCatKey.
  ''' </summary>
  Protected Overrides Function Validating() As Boolean
    Dim result = True
    ' AdrCat is Nothing in three cases: the key matches no category, no manager is attached, or
    ' the key was never set. All three produce the same "cannot be empty" error.
    If AdrCat Is Nothing Then
      SetColumnError(AddressStrings.ErrorCodeCanNotBeEmpty, "AdrCatKey")
      result = False
    End If
    Return result
  End Function

  ''' <summary>
  ''' The link row owns no dependent data, so deleting it never cascades and always reports success
  ''' to the base class.
  ''' </summary>
  Protected Overrides Function DeleteReferenceData() As Boolean
    Return True
  End Function

  ''' <summary>
  ''' Nothing related is written along with the row, so saving succeeds at this step
  ''' unconditionally.
  ''' </summary>
  Protected Overrides Function SaveReferenceData() As Boolean
    Return True
  End Function

#End Region

#End Region

#Region "Fields"

  ''' <summary>Feld: Key. <caption=Key> <fielduse=hidden> <prompt=> <sort=1></summary>
  <System.ComponentModel.DisplayName("Key"), _
    System.ComponentModel.Description("Feld: Key. <caption=Key> <fielduse=hidden> <prompt=> <sort=1>"), _
    System.ComponentModel.DataAnnotations.Display(Name:="Key", ShortName:="Key", Order:=1, AutoGenerateField:=False, AutoGenerateFilter:=False), _
    EntityMemberMetadata(FieldName:="Key", Usage:=Usage.Hidden, NoSearch:=True, NoFilter:=True, IsPrimaryKey:=True), _
    System.ComponentModel.DataAnnotations.Editable(True), _
    System.ComponentModel.Browsable(False)> _
  Public ReadOnly Property Key() As System.Guid
    Get
      ' This is the primary key column, exposed read-only. Unlike DateEdited and UserEdited, no
      ' fallback is passed here, so an unset key depends on the base getter's behaviour.
      Return GetRowValue(Of System.Guid)("Key")
    End Get
  End Property

  ''' <summary>Feld: AdrKey. <caption=Adresse> <fielduse=hidden> <prompt=> <sort=2></summary>
  <System.ComponentModel.DisplayName("Adresse"), _
    System.ComponentModel.Description("Feld: AdrKey. <caption=Adresse> <fielduse=hidden> <prompt=> <sort=2>"), _
    System.ComponentModel.DataAnnotations.Display(Name:="Adresse", ShortName:="Adresse", AutoGenerateField:=False, AutoGenerateFilter:=False), _
    EntityMemberMetadata(FieldName:="AdrKey", Usage:=Usage.Hidden, NoSearch:=True, NoFilter:=True, IsForeignKey:=True, PkFieldName:="Key", PkTableName:="tblAddresses"), _
    System.ComponentModel.DataAnnotations.Editable(False), _
    System.ComponentModel.Browsable(False)> _
  Public Property AdrKey() As System.Guid
    Get
      ' This is the raw foreign key into tblAddresses. Code that needs the record itself should
      ' read Adr, which resolves this key.
      Return GetRowValue(Of System.Guid)("AdrKey")
    End Get
    Set(ByVal value As System.Guid)
      ' The third argument names the relation property "Adr", the same name that Adr uses for its
      ' cached object. This ties a key change to that cache, so the old address is not returned
      ' after the key moves.
      SetRowValue(Of System.Guid)("AdrKey", value, "Adr")
    End Set
  End Property

  ''' <summary>Re-Feld: Adresse. <caption=Adresse> <fielduse=hidden> <prompt=> <sort=2></summary>
  <System.ComponentModel.DisplayName("Adresse"), _
    System.ComponentModel.Description("Feld: AdrKey. <caption=Adresse> <fielduse=hidden> <prompt=> <sort=2>"), _
    System.ComponentModel.DataAnnotations.Display(Name:="Adresse", ShortName:="Adresse", Order:=2, AutoGenerateField:=False, AutoGenerateFilter:=False), _
    EntityMemberMetadata(FieldName:="AdrKey", Usage:=Usage.Hidden, NoSearch:=True, NoFilter:=True, IsForeignKey:=True, PkFieldName:="Key", PkTableName:="tblAddresses"), _
    System.ComponentModel.DataAnnotations.Editable(True), _
    System.ComponentModel.Browsable(True)> _
  Public ReadOnly Property Adr() As Address
    Get
      ' The related address is resolved lazily. The first read searches Manager.Addresses for a
      ' row whose Key equals AdrKey, and later reads take the cached object. If the search finds
      ' nothing, the cache stays Nothing and the next read searches again.
      If GetRelObject(Of Address)("Adr") Is Nothing Then
        ' A row that is not attached to a manager has no list to search, so it returns Nothing
        ' instead of failing.
        If Manager Is Nothing Then Return Nothing
        ' FindItem matches on the "Key" column of the address list. Whatever it returns, including
        ' Nothing, is stored under "Adr".
        SetRelObject("Adr", Manager.Addresses.FindItem("Key", AdrKey))
      End If
      ' The value is read back through the cache, not taken from the search result, so every path
      ' returns the same stored object.
      Return GetRelObject(Of Address)("Adr")
    End Get
  End Property

  ''' <summary>Feld: AdrCatKey. <caption=Kategoriecode> <fielduse=hidden> <prompt=> <sort=3></summary>
  <System.ComponentModel.DisplayName("Kategoriecode"), _
    System.ComponentModel.Description("Feld: AdrCatKey. <caption=Kategoriecode> <fielduse=hidden> <prompt=> <sort=3>"), _
    System.ComponentModel.DataAnnotations.Display(Name:="Kategoriecode", ShortName:="Kategoriecode", AutoGenerateField:=False, AutoGenerateFilter:=False), _
    EntityMemberMetadata(FieldName:="AdrCatKey", Usage:=Usage.Hidden, NoSearch:=True, NoFilter:=True, IsForeignKey:=True, PkFieldName:="Key", PkTableName:="tblAdrCategories"), _
    System.ComponentModel.DataAnnotations.Editable(False), _
    System.ComponentModel.Browsable(False)> _
  Public Property AdrCatKey() As System.Guid
    Get
      ' This is the raw foreign key into tblAdrCategories. Validating checks it indirectly through
      ' AdrCat, not by looking at this value.
      Return GetRowValue(Of System.Guid)("AdrCatKey")
    End Get
    Set(ByVal value As System.Guid)
      ' Naming "AdrCat" links this key to the cached category object, in the same way AdrKey is
      ' linked to "Adr".
      SetRowValue(Of System.Guid)("AdrCatKey", value, "AdrCat")
    End Set
  End Property

  ''' <summary>Re-Feld: Kategoriecode. <caption=Kategoriecode> <fielduse=hidden> <prompt=> <sort=3></summary>
  <System.ComponentModel.DisplayName("Kategoriecode"), _
    System.ComponentModel.Description("Feld: AdrCatKey. <caption=Kategoriecode> <fielduse=hidden> <prompt=> <sort=3>"), _
    System.ComponentModel.DataAnnotations.Display(Name:="Kategoriecode", ShortName:="Kategoriecode", Order:=3, AutoGenerateField:=False, AutoGenerateFilter:=False), _
    EntityMemberMetadata(FieldName:="AdrCatKey", Usage:=Usage.Hidden, NoSearch:=True, NoFilter:=True, IsForeignKey:=True, PkFieldName:="Key", PkTableName:="tblAdrCategories"), _
    System.ComponentModel.DataAnnotations.Editable(True), _
    System.ComponentModel.Browsable(True)> _
  Public ReadOnly Property AdrCat() As AdrCategory
    Get
      ' This resolves the category the same way Adr resolves the address, through
      ' Manager.AdrCategories. Validating depends on this getter, so any change to the lookup also
      ' changes which rows pass validation.
      If GetRelObject(Of AdrCategory)("AdrCat") Is Nothing Then
        If Manager Is Nothing Then Return Nothing
        SetRelObject("AdrCat", Manager.AdrCategories.FindItem("Key", AdrCatKey))
      End If
      Return GetRelObject(Of AdrCategory)("AdrCat")
    End Get
  End Property

  ''' <summary>Feld: DateEdited. <caption=Aenderungsdatum> <fielduse=view> <prompt=Aenderungsdatum> <sort=5></summary>
  <System.ComponentModel.DisplayName("Aenderungsdatum"), _
    System.ComponentModel.Description("Feld: DateEdited. <caption=Aenderungsdatum> <fielduse=view> <prompt=Aenderungsdatum> <sort=5>"), _
    System.ComponentModel.DataAnnotations.Display(Name:="Aenderungsdatum", ShortName:="Aenderungsdatum", Order:=5, Prompt:="Aenderungsdatum", AutoGenerateField:=True, AutoGenerateFilter:=True), _
    EntityMemberMetadata(FieldName:="DateEdited", Usage:=Usage.View), _
    System.ComponentModel.DataAnnotations.Editable(False), _
    System.ComponentModel.Browsable(True)> _
  Public ReadOnly Property DateEdited() As System.DateTime
    Get
      ' When the column has no value, the date 1 January 1900 is returned instead of
      ' DateTime.MinValue, giving views a fixed placeholder.
      Return GetRowValue(Of System.DateTime)("DateEdited", New Date(1900, 1, 1))
    End Get
  End Property

  ''' <summary>Feld: UserEdited. <caption=Erfasser> <fielduse=view> <prompt=Erfasser> <sort=6></summary>
  <System.ComponentModel.DisplayName("Erfasser"), _
    System.ComponentModel.Description("Feld: UserEdited. <caption=Erfasser> <fielduse=view> <prompt=Erfasser> <sort=6>"), _
    System.ComponentModel.DataAnnotations.Display(Name:="Erfasser", ShortName:="Erfasser", Order:=6, Prompt:="Erfasser", AutoGenerateField:=True, AutoGenerateFilter:=True), _
    EntityMemberMetadata(FieldName:="UserEdited", Usage:=Usage.View, MaxLength:=25), _
    System.ComponentModel.DataAnnotations.Editable(False), _
    System.ComponentModel.Browsable(True)> _
  Public ReadOnly Property UserEdited() As String
    Get
      ' This value is limited to 25 characters by the metadata. The "sys" fallback is also what
      ' ToString shows for a row that has never been edited.
      Return GetRowValue(Of String)("UserEdited", "sys")
    End Get
  End Property

#End Region

#Region "Manager and Table"
  ''' <summary>
  ''' This is kept only as an alias of Manager and returns the same object. The Obsolete attribute
  ''' makes every caller get a compiler warning, and Browsable(False) hides it from property grids.
  ''' </summary>
  <System.Obsolete("Bitte verwenden Sie ab sofort das Property ""Manager""!" & vbNewLine & "Please use the ""Manager"" property from now on!"), _
  System.ComponentModel.Browsable(False), System.ComponentModel.ReadOnly(True)> _
  Public ReadOnly Property AddressManager() As AddressManager
    Get
      Return Manager
    End Get
  End Property

  ''' <summary>
  ''' Returns the instance itself. Browsable(True) lets tools that list properties offer the whole
  ''' row as a value, and ReadOnly(True) marks it as not settable.
  ''' </summary>
  <System.ComponentModel.Browsable(True), System.ComponentModel.ReadOnly(True)> _
  Public ReadOnly Property Myself() As AdrToAdrCat
    Get
      Return Me
    End Get
  End Property
#End Region

End Class

''' <summary>tblAdrToAdrCat. Adresskategorie</summary>
<System.ComponentModel.DisplayName("Adress zu Kategorien"), _
 System.ComponentModel.Description("Tabelle: tblAdrToAdrCat. Adresskategorie"), _
 GridEditable(False), _
 EntityClassMetadata(TableName:="tblAdrToAdrCat", DataTableName:="AdrToAdrCat", ConflictOption:=ConflictOption.OverwriteChanges, FilteringOnServer:=True)> _
Public Class AdrToAdrCats
  Inherits Table(Of AdrToAdrCat, AddressManager)

#Region "Private"

#Region "Properties"

#End Region

#Region "Methods"
#End Region

#End Region

#Region "Public"

#Region "Properties"

#End Region

#Region "Methods"
#End Region

#End Region

#Region "Constructors"
  ''' <summary>
  ''' All constructors are Friend, so only code in this assembly can build the collection. This one
  ''' passes only the manager and leaves loading behaviour to the base class.
  ''' </summary>
  Friend Sub New(ByVal manager As AddressManager)
    MyBase.New(manager)
  End Sub

  ''' <summary>
  ''' The noLoadData flag is passed straight to the base constructor, which decides whether rows are
  ''' fetched.
  ''' </summary>
  Friend Sub New(ByVal manager As AddressManager, ByVal noLoadData As Boolean)
    MyBase.New(manager, noLoadData)
  End Sub

  ''' <summary>
  ''' The filter and sort strings are handed over with Nothing in place of a list-producing
  ''' function. Filtering is therefore left to the base class, and the class metadata marks
  ''' filtering as done on the server.
  ''' </summary>
  Friend Sub New(ByVal manager As AddressManager, ByVal filterExpression As String, ByVal sort As String)
    MyBase.New(manager, Nothing, filterExpression, sort)
  End Sub

  Friend Sub New(ByVal manager As AddressManager, ByVal filterExpression As String)
    MyBase.New(manager, Nothing, filterExpression, "")
  End Sub

  ''' <summary>
  ''' This builds the collection from a function that yields AdrToAdrCat rows, together with a
  ''' source collection passed to the base. No filter string is involved here.
  ''' </summary>
  Friend Sub New(ByVal manager As AddressManager, ByVal getList As System.Func(Of IEnumerable(Of AdrToAdrCat)), _
                 ByVal sort As String, ByVal sourceList As AdrToAdrCats)
    MyBase.New(manager, getList, sort, sourceList)
  End Sub

  ''' <summary>
  ''' This is the same as the constructor above, with an empty sort string.
  ''' </summary>
  Friend Sub New(ByVal manager As AddressManager, ByVal getList As System.Func(Of IEnumerable(Of AdrToAdrCat)), _
                 ByVal sourceList As AdrToAdrCats)
    MyBase.New(manager, getList, "", sourceList)
  End Sub

  ''' <summary>Wird verwendet, wenn eine untergeordnete Objektliste geladen wird. Erstellt eine Objektliste einer strukturierten Beziehung. Stellt das Untergeordnete dar. Das übergeordnete Element ist die Adresse.</summary>
  Friend Sub New(ByVal manager As AddressManager, ByVal address As Address)
    ' The parent's Guid is written into a filter in its default hyphenated 8-4-4-4-12 form, giving
    ' ([AdrKey] = '<that guid>'). Because address.Key is read before the base call, a Nothing
    ' address throws here.
    MyBase.New(manager, Nothing, "([AdrKey] = '" & address.Key.ToString & "')", "")
    ' The parent is stored after the base constructor has run. InsertItemCore later reads it back
    ' through Adr to stamp new rows.
    SetParentObj(Of Address)("Adr", address)
  End Sub

  ''' <summary>Wird verwendet, wenn eine untergeordnete Objektliste geladen wird. Erstellt eine Objektliste einer strukturierten Beziehung. Stellt das Untergeordnete dar. Das übergeordnete Element ist die Adresskategorie.</summary>
  Friend Sub New(ByVal manager As AddressManager, ByVal adrCategory As AdrCategory)
    ' This builds the same kind of filter as the address constructor, here on AdrCatKey, so only
    ' links for this category are selected. A Nothing category throws at adrCategory.Key.
    MyBase.New(manager, Nothing, "([AdrCatKey] = '" & adrCategory.Key.ToString & "')", "")
    ' Registers the category as parent under "AdrCat", which InsertItemCore reads through the
    ' AdrCat property.
    SetParentObj(Of AdrCategory)("AdrCat", adrCategory)
  End Sub
#End Region

#Region "Reference Data"
  ''' <summary>
  ''' Returns the parent address registered by the address constructor. In the code here only that
  ''' constructor stores one, and InsertItemCore allows it to be Nothing.
  ''' </summary>
  Friend ReadOnly Property Adr As Address
    Get
      Return GetParentObj(Of Address)("Adr")
    End Get
  End Property
  ''' <summary>
  ''' Returns the parent category registered by the category constructor, read by InsertItemCore.
  ''' </summary>
  Friend ReadOnly Property AdrCat As AdrCategory
    Get
      Return GetParentObj(Of AdrCategory)("AdrCat")
    End Get
  End Property
#End Region

#Region "Manager and Table"
  <System.Obsolete("Bitte verwenden Sie ab sofort das Property ""Manager""!" & vbNewLine & "Please use the ""Manager"" property from now on!"), _
  System.ComponentModel.Browsable(False), System.ComponentModel.ReadOnly(True)> _
  Public ReadOnly Property AddressManager() As AddressManager
    Get
      ' Returns the same object as Manager. Callers get an obsolete warning but the same result.
      Return Manager
    End Get
  End Property
#End Region

  ''' <summary>
  ''' Looks up a row by primary key among the rows already held in the collection. Nothing is
  ''' queried, so a row that was not loaded is not found.
  ''' </summary>
  Public Function ItemByPk(ByVal key As System.Guid) As AdrToAdrCat

    ' An empty collection returns Nothing at once, before the query is built.
    If Me.Count <= 0 Then Return Nothing
    ' This is a linear scan. The shared Object Equals compares the boxed Guids by value and
    ' returns the first match, or Nothing when no row has that key.
    Return (From itm In Me Where (Equals(itm.Key, key))).FirstOrDefault

  End Function

  ''' <summary>
  ''' Every insertion into a parent-bound collection runs through here. The parent's keys are copied
  ''' into the item first, so callers may add rows without setting the link to that parent.
  ''' </summary>
  Protected Overrides Sub InsertItemCore(ByVal index As Integer, ByVal item As AdrToAdrCat)

    ' For a collection built under an address, this overwrites whatever AdrKey the item carried.
    ' The assignment goes through the property setter, so the "Adr" relation name is passed as
    ' well.
    If item IsNot Nothing AndAlso Adr IsNot Nothing Then item.AdrKey = Adr.Key
    ' For a collection built under a category, AdrCatKey is forced to that category. The other key
    ' is left for the caller and is checked by Validating.
    If item IsNot Nothing AndAlso AdrCat IsNot Nothing Then item.AdrCatKey = AdrCat.Key
    ' A Nothing item is not stamped and is passed on to the base unchanged. The base decides at
    ' the given index whether to accept it.
    MyBase.InsertItemCore(index, item)

  End Sub

End Class

''' <summary>tblAdrToGroup. Gruppierung von Adressen via Groupierungscode</summary>
<System.ComponentModel.DisplayName("Adressen zu Gruppen"), _
 System.ComponentModel.Description("Tabelle: tblAdrToGroup. Gruppierung von Adressen via Groupierungscode"), _
 GridEditable(True), _
 EntityClassMetadata(TableName:="tblAdrToGroup", DataTableName:="AdrToGroup", ConflictOption:=ConflictOption.OverwriteChanges, FilteringOnServer:=True)> _
Public Class AdrToGroup
  Inherits DataRowObject(Of AddressManager)

#Region "Private"

#Region "Properties"

#End Region

#Region "Methods"
#End Region

#End Region

#Region "Public"

#Region "Properties"

#End Region

#Region "Methods"

  ''' <summary>Hauptfeld: Hauptfeld (dieses Feld ist die Beschreibung)</summary>
  Public Overrides Function ToString() As String
    ' This mirrors AdrToAdrCat: the display text is the editor's name, or "sys" when that column
    ' has no value.
    Return UserEdited
  End Function

  ''' <summary>
  ''' Only the group link is checked; a row whose AdrGrpKey does not resolve fails, with the error
  ''' recorded on that column.
  ''' </summary>
  Protected Overrides Function Validating() As Boolean
    Dim result = True
    ' This is Nothing for an unknown group key, a missing manager, or a key that was never set.
    ' All three give the same error.
    If AdrGrp Is Nothing Then
      SetColumnError(AddressStrings.ErrorCodeCanNotBeEmpty, "AdrGrpKey")
      result = False
    End If
    Return result
  End Function

  ''' <summary>
  ''' The group link row has no dependent data, so deletion always succeeds at this step.
  ''' </summary>
  Protected Overrides Function DeleteReferenceData() As Boolean
    Return True
  End Function

  ''' <summary>
  ''' There is no related data to save alongside the row, so this reports success unconditionally.
  ''' </summary>
  Protected Overrides Function SaveReferenceData() As Boolean
    Return True
  End Function

#End Region

#End Region

#Region "Fields"

  ''' <summary>Feld: Key. <caption=Key> <fielduse=hidden> <prompt=> <sort=1></summary>
  <System.ComponentModel.DisplayName("Key"), _
    System.ComponentModel.Description("Feld: Key. <caption=Key> <fielduse=hidden> <prompt=> <sort=1>"), _
    System.ComponentModel.DataAnnotations.Display(Name:="Key", ShortName:="Key", Order:=1, AutoGenerateField:=False, AutoGenerateFilter:=False), _
    EntityMemberMetadata(FieldName:="Key", Usage:=Usage.Hidden, NoSearch:=True, NoFilter:=True, IsPrimaryKey:=True), _
    System.ComponentModel.DataAnnotations.Editable(True), _
    System.ComponentModel.Browsable(False)> _
  Public ReadOnly Property Key() As System.Guid
    Get
      ' This is the primary key of the group link, read-only and with no fallback value.
      Return GetRowValue(Of System.Guid)("Key")
    End Get
  End Property

  ''' <summary>Feld: AdrKey. <caption=Adresse> <fielduse=hidden> <prompt=> <sort=2></summary>
  <System.ComponentModel.DisplayName("Adresse"), _
    System.ComponentModel.Description("Feld: AdrKey. <caption=Adresse> <fielduse=hidden> <prompt=> <sort=2>"), _
    System.ComponentModel.DataAnnotations.Display(Name:="Adresse", ShortName:="Adresse", AutoGenerateField:=False, AutoGenerateFilter:=False), _
    EntityMemberMetadata(FieldName:="AdrKey", Usage:=Usage.Hidden, NoSearch:=True, NoFilter:=True, IsForeignKey:=True, PkFieldName:="Key", PkTableName:="tblAddresses"), _
    System.ComponentModel.DataAnnotations.Editable(False), _
    System.ComponentModel.Browsable(False)> _
  Public Property AdrKey() As System.Guid
    Get
      ' This is the raw address key. Adr resolves it against the manager's address list.
      Return GetRowValue(Of System.Guid)("AdrKey")
    End Get
    Set(ByVal value As System.Guid)
      ' Passing "Adr" links this column to the cached address object that the Adr getter stores.
      SetRowValue(Of System.Guid)("AdrKey", value, "Adr")
    End Set
  End Property

  ''' <summary>Re-Feld: Adresse. <caption=Adresse> <fielduse=hidden> <prompt=> <sort=2></summary>
  <System.ComponentModel.DisplayName("Adresse"), _
    System.ComponentModel.Description("Feld: AdrKey. <caption=Adresse> <fielduse=hidden> <prompt=> <sort=2>"), _
    System.ComponentModel.DataAnnotations.Display(Name:="Adresse", ShortName:="Adresse", Order:=2, AutoGenerateField:=False, AutoGenerateFilter:=False), _
    EntityMemberMetadata(FieldName:="AdrKey", Usage:=Usage.Hidden, NoSearch:=True, NoFilter:=True, IsForeignKey:=True, PkFieldName:="Key", PkTableName:="tblAddresses"), _
    System.ComponentModel.DataAnnotations.Editable(True), _
    System.ComponentModel.Browsable(True)> _
  Public ReadOnly Property Adr() As Address
    Get
      ' This resolves the address lazily in the same way as AdrToAdrCat.Adr. A failed search
      ' leaves the cache empty, so the next read searches again.
      If GetRelObject(Of Address)("Adr") Is Nothing Then
        If Manager Is Nothing Then Return Nothing
        SetRelObject("Adr", Manager.Addresses.FindItem("Key", AdrKey))
      End If
      Return GetRelObject(Of Address)("Adr")
    End Get
  End Property

  ''' <summary>Feld: AdrGrpKey. <caption=Gruppe> <fielduse=hidden> <prompt=> <sort=3></summary>
  <System.ComponentModel.DisplayName("Gruppe"), _
    System.ComponentModel.Description("Feld: AdrGrpKey. <caption=Gruppe> <fielduse=hidden> <prompt=> <sort=3>"), _
    System.ComponentModel.DataAnnotations.Display(Name:="Gruppe", ShortName:="Gruppe", AutoGenerateField:=False, AutoGenerateFilter:=False), _
    EntityMemberMetadata(FieldName:="AdrGrpKey", Usage:=Usage.Hidden, NoSearch:=True, NoFilter:=True, IsForeignKey:=True, PkFieldName:="Key", PkTableName:="tblAdrGroups"), _
    System.ComponentModel.DataAnnotations.Editable(False), _
    System.ComponentModel.Browsable(False)> _
  Public Property AdrGrpKey() As System.Guid
    Get
      ' This is the raw key into tblAdrGroups, checked indirectly by Validating through AdrGrp.
      Return GetRowValue(Of System.Guid)("AdrGrpKey")
    End Get
    Set(ByVal value As System.Guid)
      ' The relation name "AdrGrp" must match the name used by the AdrGrp getter's cache.
      SetRowValue(Of System.Guid)("AdrGrpKey", value, "AdrGrp")
    End Set
  End Property

  ''' <summary>Re-Feld: Gruppe. <caption=Gruppe> <fielduse=hidden> <prompt=> <sort=3></summary>
  <System.ComponentModel.DisplayName("Gruppe"), _
    System.ComponentModel.Description("Feld: AdrGrpKey. <caption=Gruppe> <fielduse=hidden> <prompt=> <sort=3>"), _
    System.ComponentModel.DataAnnotations.Display(Name:="Gruppe", ShortName:="Gruppe", Order:=3, AutoGenerateField:=False, AutoGenerateFilter:=False), _
    EntityMemberMetadata(FieldName:="AdrGrpKey", Usage:=Usage.Hidden, NoSearch:=True, NoFilter:=True, IsForeignKey:=True, PkFieldName:="Key", PkTableName:="tblAdrGroups"), _
    System.ComponentModel.DataAnnotations.Editable(True), _
    System.ComponentModel.Browsable(True)> _
  Public ReadOnly Property AdrGrp() As AdrGroup
    Get
      ' The first read searches Manager.AdrGroups by "Key" and caches the result. A row without a
      ' manager returns Nothing, so it also fails Validating.
      If GetRelObject(Of AdrGroup)("AdrGrp") Is Nothing Then
        If Manager Is Nothing Then Return Nothing
        SetRelObject("AdrGrp", Manager.AdrGroups.FindItem("Key", AdrGrpKey))
      End If
      Return GetRelObject(Of AdrGroup)("AdrGrp")
    End Get
  End Property

  ''' <summary>Feld: DateEdited. <caption=Aenderungsdatum> <fielduse=view> <prompt=Aenderungsdatum> <sort=5></summary>
  <System.ComponentModel.DisplayName("Aenderungsdatum"), _
    System.ComponentModel.Description("Feld: DateEdited. <caption=Aenderungsdatum> <fielduse=view> <prompt=Aenderungsdatum> <sort=5>"), _
    System.ComponentModel.DataAnnotations.Display(Name:="Aenderungsdatum", ShortName:="Aenderungsdatum", Order:=5, Prompt:="Aenderungsdatum", AutoGenerateField:=True, AutoGenerateFilter:=True), _
    EntityMemberMetadata(FieldName:="DateEdited", Usage:=Usage.View), _
    System.ComponentModel.DataAnnotations.Editable(False), _
    System.ComponentModel.Browsable(True)> _
  Public ReadOnly Property DateEdited() As System.DateTime
    Get
      ' When the column has no value, 1 January 1900 is returned, the same placeholder as in
      ' AdrToAdrCat.
      Return GetRowValue(Of System.DateTime)("DateEdited", New Date(1900, 1, 1))
    End Get
  End Property

  ''' <summary>Feld: UserEdited. <caption=Erfasser> <fielduse=view> <prompt=Erfasser> <sort=6></summary>
  <System.ComponentModel.DisplayName("Erfasser"), _
    System.ComponentModel.Description("Feld: UserEdited. <caption=Erfasser> <fielduse=view> <prompt=Erfasser> <sort=6>"), _
    System.ComponentModel.DataAnnotations.Display(Name:="Erfasser", ShortName:="Erfasser", Order:=6, Prompt:="Erfasser", AutoGenerateField:=True, AutoGenerateFilter:=True), _
    EntityMemberMetadata(FieldName:="UserEdited", Usage:=Usage.View, MaxLength:=25), _
    System.ComponentModel.DataAnnotations.Editable(False), _
    System.ComponentModel.Browsable(True)> _
  Public ReadOnly Property UserEdited() As String
    Get
      ' This is limited to 25 characters by the metadata. "sys" is returned when the column has no
      ' value.
      Return GetRowValue(Of String)("UserEdited", "sys")
    End Get
  End Property

#End Region

#Region "Manager and Table"
  ''' <summary>
  ''' This duplicates Manager; the Obsolete attribute warns every caller at compile time.
  ''' </summary>
  <System.Obsolete("Bitte verwenden Sie ab sofort das Property ""Manager""!" & vbNewLine & "Please use the ""Manager"" property from now on!"), _
  System.ComponentModel.Browsable(False), System.ComponentModel.ReadOnly(True)> _
  Public ReadOnly Property AddressManager() As AddressManager
    Get
      Return Manager
    End Get
  End Property

  ''' <summary>
  ''' Returns the row itself. It is browsable and read-only, like AdrToAdrCat.Myself.
  ''' </summary>
  <System.ComponentModel.Browsable(True), System.ComponentModel.ReadOnly(True)> _
  Public ReadOnly Property Myself() As AdrToGroup
    Get
      Return Me
    End Get
  End Property
#End Region

End Class

''' <summary>tblAdrToGroup. Gruppierung von Adressen via Groupierungscode</summary>
<System.ComponentModel.DisplayName("Adressen zu Gruppen"), _
 System.ComponentModel.Description("Tabelle: tblAdrToGroup. Gruppierung von Adressen via Groupierungscode"), _
 GridEditable(True), _
 EntityClassMetadata(TableName:="tblAdrToGroup", DataTableName:="AdrToGroup", ConflictOption:=ConflictOption.OverwriteChanges, FilteringOnServer:=True)> _
Public Class AdrToGroups
  Inherits Table(Of AdrToGroup, AddressManager)

#Region "Private"

#Region "Properties"

#End Region

#Region "Methods"
#End Region

#End Region

#Region "Public"

#Region "Properties"

#End Region

#Region "Methods"
#End Region

#End Region

#Region "Constructors"
  ''' <summary>
  ''' This collection has the same constructor set as AdrToAdrCats. It is limited to this assembly
  ''' and delegates loading to the base class.
  ''' </summary>
  Friend Sub New(ByVal manager As AddressManager)
    MyBase.New(manager)
  End Sub

  Friend Sub New(ByVal manager As AddressManager, ByVal noLoadData As Boolean)
    MyBase.New(manager, noLoadData)
  End Sub

  ''' <summary>
  ''' The filter and sort are passed with Nothing as the list function, so the rows come from the
  ''' base class's own loading.
  ''' </summary>
  Friend Sub New(ByVal manager As AddressManager, ByVal filterExpression As String, ByVal sort As String)
    MyBase.New(manager, Nothing, filterExpression, sort)
  End Sub

  Friend Sub New(ByVal manager As AddressManager, ByVal filterExpression As String)
    MyBase.New(manager, Nothing, filterExpression, "")
  End Sub

  ''' <summary>
  ''' This builds from a supplied row function and a source collection instead of a filter.
  ''' </summary>
  Friend Sub New(ByVal manager As AddressManager, ByVal getList As System.Func(Of IEnumerable(Of AdrToGroup)), _
                 ByVal sort As String, ByVal sourceList As AdrToGroups)
    MyBase.New(manager, getList, sort, sourceList)
  End Sub

  Friend Sub New(ByVal manager As AddressManager, ByVal getList As System.Func(Of IEnumerable(Of AdrToGroup)), _
                 ByVal sourceList As AdrToGroups)
    MyBase.New(manager, getList, "", sourceList)
  End Sub

  ''' <summary>Wird verwendet, wenn eine untergeordnete Objektliste geladen wird. Erstellt eine Objektliste einer strukturierten Beziehung. Stellt das Untergeordnete dar. Das übergeordnete Element ist die Adresse.</summary>
  Friend Sub New(ByVal manager As AddressManager, ByVal address As Address)
    ' This filters group links to one address using the Guid's default string form, for example
    ' ([AdrKey] = '<that guid>'). A Nothing address throws when its Key is read.
    MyBase.New(manager, Nothing, "([AdrKey] = '" & address.Key.ToString & "')", "")
    SetParentObj(Of Address)("Adr", address)
  End Sub

  ''' <summary>Wird verwendet, wenn eine untergeordnete Objektliste geladen wird. Erstellt eine Objektliste einer strukturierten Beziehung. Stellt das Untergeordnete dar. Das übergeordnete Element ist die Adressgruppe.</summary>
  Friend Sub New(ByVal manager As AddressManager, ByVal adrGroup As AdrGroup)
    ' This filters to one group on AdrGrpKey and then registers the group as parent, so rows added
    ' later are bound to it.
    MyBase.New(manager, Nothing, "([AdrGrpKey] = '" & adrGroup.Key.ToString & "')", "")
    SetParentObj(Of AdrGroup)("AdrGrp", adrGroup)
  End Sub
#End Region

#Region "Reference Data"
  ''' <summary>
  ''' Returns the parent address that the address constructor set and InsertItemCore reads, and may
  ''' be Nothing.
  ''' </summary>
  Friend ReadOnly Property Adr As Address
    Get
      Return GetParentObj(Of Address)("Adr")
    End Get
  End Property
  ''' <summary>
  ''' Returns the parent group that the group constructor set and InsertItemCore reads.
  ''' </summary>
  Friend ReadOnly Property AdrGrp As AdrGroup
    Get
      Return GetParentObj(Of AdrGroup)("AdrGrp")
    End Get
  End Property
#End Region

#Region "Manager and Table"
  <System.Obsolete("Bitte verwenden Sie ab sofort das Property ""Manager""!" & vbNewLine & "Please use the ""Manager"" property from now on!"), _
  System.ComponentModel.Browsable(False), System.ComponentModel.ReadOnly(True)> _
  Public ReadOnly Property AddressManager() As AddressManager
    Get
      Return Manager
    End Get
  End Property
#End Region

  ''' <summary>
  ''' Finds a loaded row by primary key with a linear scan. It returns Nothing for an empty
  ''' collection or when no row has that key.
  ''' </summary>
  Public Function ItemByPk(ByVal key As System.Guid) As AdrToGroup

    If Me.Count <= 0 Then Return Nothing
    Return (From itm In Me Where (Equals(itm.Key, key))).FirstOrDefault

  End Function

  ''' <summary>
  ''' Before the base insert, copies the parent address key and the parent group key into the item.
  ''' Either key the caller set is overwritten whenever the corresponding parent exists.
  ''' </summary>
  Protected Overrides Sub InsertItemCore(ByVal index As Integer, ByVal item As AdrToGroup)

    If item IsNot Nothing AndAlso Adr IsNot Nothing Then item.AdrKey = Adr.Key
    ' Under a group-bound collection, every inserted row gets that group's key, so it passes
    ' Validating as long as the group is in the manager's list.
    If item IsNot Nothing AndAlso AdrGrp IsNot Nothing Then item.AdrGrpKey = AdrGrp.Key
    MyBase.InsertItemCore(index, item)

  End Sub

End Class
