' Models the owners that supply addresses and the list holding them, built on the same row and
' table bases as the other address entities. Each row exposes its columns through GetRowValue and
' SetRowValue, resolves its area through the Manager's Areas list by the stored AreaCodeKey on
' first use, and creates its Addresses list on first use. The list can be bound to one Area: that
' constructor filters on the area's key and records the area as parent, and InsertItemCore then
' writes the same key onto each item inserted afterwards. As a result, rows added to an area-bound
' list match its filter. Validation accepts every row.
Imports Ixtelix.Data
Imports Gallanix.Dal, System.ComponentModel

''' <summary>
'''Tabelle: tblAddressOwners. as examples owner or supplier of the adress a.e owner like delivered through local community etc. will be used for adressimports from deflivered adresses for a business section that means a adress can be entered two times for two different billing circles
''' </summary>
<DisplayName("Adresseigentümer")>
<Description("Tabelle: tblAddressOwners. as examples owner or supplier of the adress a.e owner like delivered through local community etc." & vbTab & " will be used for adressimports from deflivered adresses for a business section that means a adress can be entered two times for two different billing circles")>
<GridEditable(False),
  EntityClassMetadata(TableName:="tblAddressOwners", DataTableName:="AddressOwners", ConflictOption:=Data.ConflictOption.OverwriteChanges, FilteringOnServer:=True)>
Public Class AddressOwner
  Inherits DataRowObject(Of AddressManager)

#Region "Overrides"

  ''' <summary>
  ''' The item display name.
  ''' </summary>
  ''' <returns>The name as string.</returns>
  Public Overrides Function ToString() As String

    ' Shows the first name only, which is an empty string when the column has no value, because of
    ' the fallback in AdrOwnerDesc1.
    Return AdrOwnerDesc1

  End Function

  Protected Overrides Function Validating() As Boolean

    ' Every row passes; unlike address types, no empty or duplicate check is made here.
    Return True

  End Function

  ''' <summary>
  ''' An owner deletes no dependent rows, and returning True lets the delete continue.
  ''' </summary>
  Protected Overrides Function DeleteReferenceData() As Boolean
    Return True
  End Function

  ''' <summary>
  ''' Nothing related is saved with an owner, and returning True lets the save continue.
  ''' </summary>
  Protected Overrides Function SaveReferenceData() As Boolean
    Return True
  End Function

#End Region

#Region "References to other objects"

  ' Tabelle Addresses
  <DisplayName("Adressen")>
  <Browsable(False)>
  Public ReadOnly Property Addresses As Addresses
    Get
      ' The Addresses list for this owner is created on first access and then served from the
      ' relation cache, so later reads return the same instance.
      If GetRelObject(Of Addresses)("Addresses") Is Nothing Then
        SetRelObject("Addresses", New Addresses(Manager, Me))
      End If
      Return GetRelObject(Of Addresses)("Addresses")
    End Get
  End Property

#End Region

#Region "Row Properties"

  <DisplayName("Key")>
  <Description("Feld: Key. <caption=Key> <fielduse=hidden> <prompt=> <sort=1>")>
  <DataAnnotations.Display(Name:="Key", ShortName:="Key", Order:=1, AutoGenerateField:=False, AutoGenerateFilter:=False)>
  <EntityMemberMetadata(FieldName:="Key", Usage:=Usage.Hidden, NoSearch:=True, NoFilter:=True, IsPrimaryKey:=True)>
  <DataAnnotations.Editable(True)>
  <Browsable(False)>
  Public ReadOnly Property Key As Guid
    Get
      ' Key has no setter here, so callers cannot change the primary key through this class.
      Return GetRowValue(Of Guid)("Key")
    End Get
  End Property

  <DisplayName("Name 1")>
  <Description("Feld: AdrOwnerDesc1. Name des Adresslieferanten (z.B. Gemeinde, Kunde, etc.) <caption=Name 1> <fielduse=mand> <prompt=Name des Eigentümers> <sort=2>")>
  <DataAnnotations.Display(Name:="Name 1", Description:="Name des Adresslieferanten (z.B. Gemeinde, Kunde, etc.)", ShortName:="Name 1", Prompt:="Name des Eigentümers", Order:=2, AutoGenerateField:=True, AutoGenerateFilter:=True)>
  <EntityMemberMetadata(FieldName:="AdrOwnerDesc1", Usage:=Usage.Mandatory, MaxLength:=40)>
  <DataAnnotations.Editable(True)>
  <DataAnnotations.Required()>
  <Browsable(True)>
  Public Property AdrOwnerDesc1 As String
    Get
      ' Falls back to an empty string when the column has no value, which ToString relies on to
      ' return a string.
      Return GetRowValue(Of String)("AdrOwnerDesc1", String.Empty)
    End Get
    Set(value As String)
      SetRowValue(Of String)("AdrOwnerDesc1", value)
    End Set
  End Property

  <DisplayName("Name 2")>
  <Description("Feld: AdrOwnerDesc2. <caption=Name 2> <fielduse=edit> <prompt=Name des Eigentümers> <sort=3>")>
  <DataAnnotations.Display(Name:="Name 2", ShortName:="Name 2", Prompt:="Name des Eigentümers", Order:=3, AutoGenerateField:=True, AutoGenerateFilter:=True)>
  <EntityMemberMetadata(FieldName:="AdrOwnerDesc2", Usage:=Usage.Edit, MaxLength:=40)>
  <DataAnnotations.Editable(True)>
  <Browsable(True)>
  Public Property AdrOwnerDesc2 As String
    Get
      ' No fallback is passed, unlike AdrOwnerDesc1.
      Return GetRowValue(Of String)("AdrOwnerDesc2")
    End Get
    Set(value As String)
      SetRowValue(Of String)("AdrOwnerDesc2", value)
    End Set
  End Property

  <DisplayName("Strasse")>
  <Description("Feld: Street. <caption=Strasse> <fielduse=edit> <prompt=Strasse eingeben> <sort=4>")>
  <DataAnnotations.Display(Name:="Strasse", ShortName:="Strasse", Prompt:="Strasse eingeben", Order:=4, AutoGenerateField:=True, AutoGenerateFilter:=True)>
  <EntityMemberMetadata(FieldName:="Street", Usage:=Usage.Edit, MaxLength:=40)>
  <DataAnnotations.Editable(True)>
  <Browsable(True)>
  Public Property Street As String
    Get
      Return GetRowValue(Of String)("Street")
    End Get
    Set(value As String)
      SetRowValue(Of String)("Street", value)
    End Set
  End Property

  <DisplayName("Postleitzahl")>
  <Description("Feld: Zipcode. <caption=Postleitzahl> <fielduse=edit> <prompt=Postleitzahl auswählen> <sort=5>")>
  <DataAnnotations.Display(Name:="Postleitzahl", ShortName:="Postleitzahl", Prompt:="Postleitzahl auswählen", Order:=5, AutoGenerateField:=True, AutoGenerateFilter:=True)>
  <EntityMemberMetadata(FieldName:="Zipcode", Usage:=Usage.Edit, MaxLength:=6)>
  <DataAnnotations.Editable(True)>
  <Browsable(True)>
  Public Property Zipcode As String
    Get
      ' The metadata caps this field at 6 characters; the setter itself does no length check.
      Return GetRowValue(Of String)("Zipcode")
    End Get
    Set(value As String)
      SetRowValue(Of String)("Zipcode", value)
    End Set
  End Property

  <DisplayName("Ortschaft")>
  <Description("Feld: Place. <caption=Ortschaft> <fielduse=edit> <prompt=Ortschaft> <sort=6>")>
  <DataAnnotations.Display(Name:="Ortschaft", ShortName:="Ortschaft", Prompt:="Ortschaft", Order:=6, AutoGenerateField:=True, AutoGenerateFilter:=True)>
  <EntityMemberMetadata(FieldName:="Place", Usage:=Usage.Edit, MaxLength:=35)>
  <DataAnnotations.Editable(True)>
  <Browsable(True)>
  Public Property Place As String
    Get
      Return GetRowValue(Of String)("Place")
    End Get
    Set(value As String)
      SetRowValue(Of String)("Place", value)
    End Set
  End Property

  <DisplayName("Kontakt")>
  <Description("Feld: Contact. Contact of the community <caption=Kontakt> <fielduse=edit> <prompt=Name des Kontaktes> <sort=7>")>
  <DataAnnotations.Display(Name:="Kontakt", Description:="Contact of the community", ShortName:="Kontakt", Prompt:="Name des Kontaktes", Order:=7, AutoGenerateField:=True, AutoGenerateFilter:=True)>
  <EntityMemberMetadata(FieldName:="Contact", Usage:=Usage.Edit, MaxLength:=35)>
  <DataAnnotations.Editable(True)>
  <Browsable(True)>
  Public Property Contact As String
    Get
      Return GetRowValue(Of String)("Contact")
    End Get
    Set(value As String)
      SetRowValue(Of String)("Contact", value)
    End Set
  End Property

  <DisplayName("Mailadresse")>
  <Description("Feld: Contactmail. <caption=Mailadresse> <fielduse=edit> <prompt=Mailadresse des Kontakts> <sort=8>")>
  <DataAnnotations.Display(Name:="Mailadresse", ShortName:="Mailadresse", Prompt:="Mailadresse des Kontakts", Order:=8, AutoGenerateField:=True, AutoGenerateFilter:=True)>
  <EntityMemberMetadata(FieldName:="Contactmail", Usage:=Usage.Edit, MaxLength:=35)>
  <DataAnnotations.Editable(True)>
  <Browsable(True)>
  Public Property Contactmail As String
    Get
      Return GetRowValue(Of String)("Contactmail")
    End Get
    Set(value As String)
      SetRowValue(Of String)("Contactmail", value)
    End Set
  End Property

  <DisplayName("Telefon")>
  <Description("Feld: Teldirect. <caption=Telefon> <fielduse=edit> <prompt=Telefon Direktwahl> <sort=9>")>
  <DataAnnotations.Display(Name:="Telefon", ShortName:="Telefon", Prompt:="Telefon Direktwahl", Order:=9, AutoGenerateField:=True, AutoGenerateFilter:=True)>
  <EntityMemberMetadata(FieldName:="Teldirect", Usage:=Usage.Edit, MaxLength:=20)>
  <DataAnnotations.Editable(True)>
  <Browsable(True)>
  Public Property Teldirect As String
    Get
      Return GetRowValue(Of String)("Teldirect")
    End Get
    Set(value As String)
      SetRowValue(Of String)("Teldirect", value)
    End Set
  End Property

  <DisplayName("Mobiltelefon")>
  <Description("Feld: Mobiledirect. <caption=Mobiltelefon> <fielduse=edit> <prompt=Mobiltelefon direkt> <sort=10>")>
  <DataAnnotations.Display(Name:="Mobiltelefon", ShortName:="Mobiltelefon", Prompt:="Mobiltelefon direkt", Order:=10, AutoGenerateField:=True, AutoGenerateFilter:=True)>
  <EntityMemberMetadata(FieldName:="Mobiledirect", Usage:=Usage.Edit, MaxLength:=25)>
  <DataAnnotations.Editable(True)>
  <Browsable(True)>
  Public Property Mobiledirect As String
    Get
      Return GetRowValue(Of String)("Mobiledirect")
    End Get
    Set(value As String)
      SetRowValue(Of String)("Mobiledirect", value)
    End Set
  End Property


  <DisplayName("Gebietscode")>
  <Description("Feld: CommunityCode. -probably not used- Gemeindecode für Kehrichtwiegung <caption=Gebietscode> <fielduse=hidden> <prompt=Gebietscode (Deister)> <sort=11>")>
  <DataAnnotations.Display(Name:="Gebietscode", Description:="-probably not used- Gemeindecode für Kehrichtwiegung", ShortName:="Gebietscode", Prompt:="Gebietscode (Deister)", Order:=11, AutoGenerateField:=False, AutoGenerateFilter:=False)>
  <EntityMemberMetadata(FieldName:="CommunityCode", Usage:=Usage.Hidden, MaxLength:=2, NoSearch:=True, NoFilter:=True)>
  <DataAnnotations.Editable(True)>
  <Browsable(True)>
  Public Property CommunityCode As String
    Get
      Return GetRowValue(Of String)("CommunityCode")
    End Get
    Set(value As String)
      SetRowValue(Of String)("CommunityCode", value)
    End Set
  End Property

  <DisplayName("Bemerkungen")>
  <Description("Feld: Notes. Bemerkungen <caption=Bemerkungen> <fielduse=edit> <prompt=Bemerkungen> <sort=12>")>
  <DataAnnotations.Display(Name:="Bemerkungen", Description:="Bemerkungen", ShortName:="Bemerkungen", Prompt:="Bemerkungen", Order:=12, AutoGenerateField:=True, AutoGenerateFilter:=True)>
  <EntityMemberMetadata(FieldName:="Notes", Usage:=Usage.Edit, MaxLength:=50)>
  <DataAnnotations.Editable(True)>
  <Browsable(True)>
  Public Property Notes As String
    Get
      Return GetRowValue(Of String)("Notes")
    End Get
    Set(value As String)
      SetRowValue(Of String)("Notes", value)
    End Set
  End Property

  ''' <summary>
  ''' The raw key is hidden from grids and auto-generation and marked not editable; AreaCode below
  ''' uses the same field name and caption with Order 13 and is the visible, editable form.
  ''' </summary>
  <DisplayName("Gebietscode")>
  <Description("Feld: AreaCodeKey. Gebietscode (Balance) <caption=Gebietscode> <fielduse=edit> <prompt=Gebietscode (Balance)> <sort=13>")>
  <DataAnnotations.Display(Name:="Gebietscode", Description:="Gebietscode (Balance)", ShortName:="Gebietscode", Prompt:="Gebietscode (Balance)", AutoGenerateField:=False, AutoGenerateFilter:=False)>
  <EntityMemberMetadata(FieldName:="AreaCodeKey", Usage:=Usage.Edit, NoSearch:=True, NoFilter:=True, IsForeignKey:=True, PkTableName:="tblAreas", PkFieldName:="Key")>
  <DataAnnotations.Editable(False)>
  <Browsable(False)>
  Public Property AreaCodeKey As Guid?
    Get
      Return GetRowValue(Of Guid?)("AreaCodeKey")
    End Get
    Set(value As Guid?)
      ' Along with the key column, the setter names the "AreaCode" relation that AreaCode reads
      ' its cached area from.
      SetRowValue(Of Guid?)("AreaCodeKey", value, "AreaCode")
    End Set
  End Property

  <DisplayName("Gebietscode")>
  <Description("Feld: AreaCodeKey. Gebietscode (Balance) <caption=Gebietscode> <fielduse=edit> <prompt=Gebietscode (Balance)> <sort=13>")>
  <DataAnnotations.Display(Name:="Gebietscode", Description:="Gebietscode (Balance)", ShortName:="Gebietscode", Prompt:="Gebietscode (Balance)", Order:=13, AutoGenerateField:=True, AutoGenerateFilter:=True)>
  <EntityMemberMetadata(FieldName:="AreaCodeKey", Usage:=Usage.Edit, NoSearch:=True, IsForeignKey:=True, PkTableName:="tblAreas", PkFieldName:="Key")>
  <DataAnnotations.Editable(True)>
  <Browsable(True)>
  Public ReadOnly Property AreaCode As Area
    Get
      ' On first access, the area is looked up in Manager.Areas by its "Key" field using
      ' AreaCodeKey, and the result goes into the relation cache.
      If GetRelObject(Of Area)("AreaCode") Is Nothing Then
        ' Without a manager nothing is cached, so a later read still performs the lookup.
        If Manager Is Nothing Then Return Nothing
        ' If FindItem finds nothing, for example when AreaCodeKey is Nothing or matches no area,
        ' the cache stays empty and the next read looks up again.
        SetRelObject("AreaCode", Manager.Areas.FindItem("Key", AreaCodeKey))
      End If
      Return GetRelObject(Of Area)("AreaCode")
    End Get
  End Property

  <DisplayName("Aenderungsdatum")>
  <Description("Feld: DateEdited. <caption=Aenderungsdatum> <fielduse=view> <prompt=Aenderungsdatum> <sort=15>")>
  <DataAnnotations.Display(Name:="Aenderungsdatum", ShortName:="Aenderungsdatum", Prompt:="Aenderungsdatum", Order:=15, AutoGenerateField:=True, AutoGenerateFilter:=True)>
  <EntityMemberMetadata(FieldName:="DateEdited", Usage:=Usage.View)>
  <DataAnnotations.Editable(False)>
  <Browsable(True)>
  Public ReadOnly Property DateEdited As DateTime
    Get
      ' The date passed here is the fallback used when no edit date has been stored for the row.
      Return GetRowValue(Of DateTime)("DateEdited", New DateTime(1900, 1, 1))
    End Get
  End Property

  <DisplayName("Erfasser")>
  <Description("Feld: UserEdited. <caption=Erfasser> <fielduse=view> <prompt=Erfasser> <sort=16>")>
  <DataAnnotations.Display(Name:="Erfasser", ShortName:="Erfasser", Prompt:="Erfasser", Order:=16, AutoGenerateField:=True, AutoGenerateFilter:=True)>
  <EntityMemberMetadata(FieldName:="UserEdited", Usage:=Usage.View, MaxLength:=25)>
  <DataAnnotations.Editable(False)>
  <Browsable(True)>
  Public ReadOnly Property UserEdited As String
    Get
      ' "sys" is the fallback when the column has no value.
      Return GetRowValue(Of String)("UserEdited", "sys")
    End Get
  End Property

#End Region

#Region "Compatibility Properties"

  <Obsolete("Bitte verwenden Sie ab sofort das Property ""Manager""!" & vbNewLine &
            "Please use the ""Manager"" property from now on!", False)>
  <Browsable(False)>
  <[ReadOnly](True)>
  Public ReadOnly Property AddressManager As AddressManager
    Get
      ' Returns the same object as Manager.
      Return Manager
    End Get
  End Property

#End Region

#Region "Common Properties"

  <Browsable(True)>
  <[ReadOnly](True)>
  Public ReadOnly Property Myself As AddressOwner
    Get
      ' Returns the row itself, so a binding can reach the whole object through a property path.
      Return Me
    End Get
  End Property

#End Region

End Class

''' <summary>
'''Tabelle: tblAddressOwners. as examples owner or supplier of the adress a.e owner like delivered through local community etc. will be used for adressimports from deflivered adresses for a business section that means a adress can be entered two times for two different billing circles
''' </summary>
<DisplayName("Adresseigentümer")>
<Description("Tabelle: tblAddressOwners. as examples owner or supplier of the adress a.e owner like delivered through local community etc." & vbTab & " will be used for adressimports from deflivered adresses for a business section that means a adress can be entered two times for two different billing circles")>
<GridEditable(False),
  EntityClassMetadata(TableName:="tblAddressOwners", DataTableName:="AddressOwners", ConflictOption:=Data.ConflictOption.OverwriteChanges, FilteringOnServer:=True)>
Public Class AddressOwners
  Inherits Table(Of AddressOwner, AddressManager)

#Region "Standard Methodes"

  Public Overloads Function ItemByPk(key As Guid) As AddressOwner

    ' An empty list returns Nothing at once; otherwise a linear scan returns the first owner whose
    ' Key matches, or Nothing.
    If Count <= 0 Then Return Nothing
    Dim resultLst = From itm As AddressOwner In Me Where Object.Equals(itm.Key, key)
    Return resultLst.FirstOrDefault
  End Function

#End Region

#Region "Constructors"

  Friend Sub New(manager As AddressManager)
    MyBase.New(manager)
  End Sub

  Friend Sub New(manager As AddressManager, noLoadData As Boolean)
    ' noLoadData is handed to the base unchanged and decides whether rows are loaded at
    ' construction.
    MyBase.New(manager, noLoadData)
  End Sub

  Friend Sub New(manager As AddressManager, filterExpression As String, sort As String)
    ' Nothing is passed as the item source, so the base builds the list from the filter expression
    ' and sort.
    MyBase.New(manager, Nothing, filterExpression, sort)
  End Sub

  Friend Sub New(manager As AddressManager, filterExpression As String)
    ' Same as the filtered constructor, but with an empty sort.
    MyBase.New(manager, Nothing, filterExpression, String.Empty)
  End Sub

  Friend Sub New(manager As AddressManager, getList As Func(Of IEnumerable(Of AddressOwner)), sort As String, sourceList As AddressOwners)
    ' The getList delegate supplies the items, and sourceList is passed with it to the base.
    MyBase.New(manager, getList, sort, sourceList)
  End Sub

  Friend Sub New(manager As AddressManager, getList As Func(Of IEnumerable(Of AddressOwner)), sourceList As AddressOwners)
    ' Same as the previous constructor, but with an empty sort.
    MyBase.New(manager, getList, String.Empty, sourceList)
  End Sub

  Friend Sub New(manager As AddressManager, area As Area)
    ' For an area whose Key is K, the filter becomes "([AreaCodeKey] = 'K')", so only that area's
    ' owners are loaded; area must not be Nothing, because its Key is read before anything else
    ' happens.
    MyBase.New(manager, Nothing, "([AreaCodeKey] = '" & area.Key.ToString() & "')", String.Empty)
    ' Records the area as parent under the "AreaCode" name, which is where the AreaCode property
    ' and InsertItemCore read it from.
    SetParentObj("AreaCode", area)
  End Sub

#End Region

#Region "References to other objects"

  '   TABELLE AREAS
  Friend ReadOnly Property AreaCode As Area
    Get
      ' Only the Area constructor in this class calls SetParentObj, so lists built through the
      ' other constructors use whatever the base returns for an unset parent.
      Return GetParentObj(Of Area)("AreaCode")
    End Get
  End Property

#End Region

#Region "Common Properties"

  <Obsolete("Bitte verwenden Sie ab sofort das Property ""Manager""!" & vbNewLine &
            "Please use the ""Manager"" property from now on!", False)>
  <Browsable(False)>
  <[ReadOnly](True)>
  Public ReadOnly Property AddressManager As AddressManager
    Get
      ' Returns the same object as Manager.
      Return Me.Manager
    End Get
  End Property

#End Region

#Region "Overrides"

  Protected Overrides Sub InsertItemCore(index As Integer, item As AddressOwner)

    ' In an area-bound list, each inserted item gets the parent area's key, overwriting any key it
    ' already had, so new rows match the list's filter; when the item is Nothing or there is no
    ' parent area, the item is left as it is.
    If item IsNot Nothing AndAlso AreaCode IsNot Nothing Then
      item.AreaCodeKey = AreaCode.Key
    End If
    ' The base insert runs after the key is written, so the item already carries its area when the
    ' base inserts it.
    MyBase.InsertItemCore(index, item)

  End Sub

#End Region

End Class
