' Models pricing schemes and their detail rows as row-backed entity objects, plus a typed
' collection for the details. A PricingBase exposes its details through a PricingBaseDets
' collection that is created on first use, filtered on the scheme's Key, and stamps that key onto
' every row inserted into it. Each PricingBaseDet looks up its scheme and pricing type by key in
' the manager's PricingBases and PricingTypes lists and caches them as related objects. Class and
' property attributes carry table and field names, captions, sort order and usage for the data
' layer and generated UI.
Imports System.ComponentModel
Imports System.ComponentModel.DataAnnotations

Imports Ixtelix.Data
Imports Gallanix.Dal
Imports Api.Common


#Region "PricingBase"
''' <summary>
''' Table of different Pricing schemes or Pricingorders
''' Tabelle: tblPricingBase
''' </summary>
<Description("Tabelle: tblPricingBase. Table of different Pricing schemes or Pricingorders"),
 DisplayName("Preisschema"),
 GridEditable(True),
 EntityClassMetadata(TableName:="tblPricingBase", DataTableName:="PricingBase", ConflictOption:=ConflictOption.OverwriteChanges, FilteringOnServer:=True)>
Public Class PricingBase
  Inherits DataRowObject(Of PricingManager)

#Region "Relationships"
  ''' <summary>
  ''' Related Objects
  ''' </summary>
  <DisplayName("Presidetailtypen"), Browsable(False)>
  Friend ReadOnly Property PricingBaseDets As PricingBaseDets
    Get
      ' The detail collection is built only when nothing is stored under "PricingBaseDets". The
      ' constructor used here takes this scheme, so the collection filters on this Key and writes
      ' it into PriceBaseKey of each row inserted through it. Later reads return the stored
      ' instance instead of building a new filtered list.
      If Me.GetRelObject(Of PricingBaseDets)("PricingBaseDets") Is Nothing Then
        Me.SetRelObject("PricingBaseDets", New PricingBaseDets(Me.Manager, Me))
      End If
      ' Reads back through GetRelObject instead of returning the new instance directly, so there
      ' is one return path whether the collection was just created or already stored.
      Return Me.GetRelObject(Of PricingBaseDets)("PricingBaseDets")
    End Get
  End Property
#End Region

  ''' <summary>
  ''' Feld: Key
  ''' </summary>
  <Description("Feld: Key. <caption=Key> <fielduse=hidden> <prompt=> <sort=1>"), DisplayName("Key"),
   Editable(True), Browsable(False),
   EntityMemberMetadata(FieldName:="Key", Usage:=Usage.Hidden, NoSearch:=True, NoFilter:=True, IsPrimaryKey:=True),
   Display(Order:=1, AutoGenerateField:=False, AutoGenerateFilter:=False, Name:="Key", ShortName:="Key")>
  Public ReadOnly Property Key As Guid
    Get
      ' This primary key has no setter here. PricingBaseDets builds its filter from it and copies
      ' it into each inserted detail row's PriceBaseKey.
      Return Me.GetRowValue(Of Guid)(NameOf(Key))
    End Get
  End Property

  ''' <summary>
  ''' Feld: SchemeNr
  ''' </summary>
  <Description("Feld: SchemeNr. <caption=Preisschema-Nr.> <fielduse=mand> <prompt=Nr. des Preisschemas> <sort=2>"), DisplayName("Preisschema-Nr."),
   Editable(True), Required, Browsable(True),
   EntityMemberMetadata(FieldName:="SchemeNr", Usage:=Usage.Mandatory),
   Display(Order:=2, AutoGenerateField:=True, AutoGenerateFilter:=True, Prompt:="Nr. des Preisschemas", Name:="Preisschema-Nr.", ShortName:="Preisschema-Nr.")>
  Public Property SchemeNr As Integer
    Get
      ' Passes 0 as the fallback argument to GetRowValue, matching the Integer type of this
      ' mandatory field.
      Return Me.GetRowValue(Of Integer)(NameOf(SchemeNr), 0)
    End Get
    Set(value As Integer)
      Me.SetRowValue(Of Integer)(NameOf(SchemeNr), value)
    End Set
  End Property

  ''' <summary>
  ''' Feld: Scheme
  ''' </summary>
  <Description("Feld: Scheme. <caption=Preisschemaname> <fielduse=edit> <prompt=Name des Preisschemas> <sort=3>"), DisplayName("Preisschemaname"),
   Editable(True), Browsable(True),
   EntityMemberMetadata(FieldName:="Scheme", Usage:=Usage.Edit, MaxLength:=25),
   Display(Order:=3, AutoGenerateField:=True, AutoGenerateFilter:=True, Prompt:="Name des Preisschemas", Name:="Preisschemaname", ShortName:="Preisschemaname")>
  Public Property Scheme As String
    Get
      ' The metadata limits this field to 25 characters. The setter below passes the value on as
      ' given, and ToString returns this value as the display text.
      Return Me.GetRowValue(Of String)(NameOf(Scheme))
    End Get
    Set(value As String)
      Me.SetRowValue(Of String)(NameOf(Scheme), value)
    End Set
  End Property

  ''' <summary>
  ''' Feld: IsDefault - Flag for the standard scheme, can always only be one !!!
  ''' </summary>
  <Description("Feld: IsDefault. Flag for the standard scheme, can always only be one !!! <caption=Standardschema> <fielduse=edit> <prompt=Standardschema> <sort=4>"), DisplayName("Standardschema"),
   Editable(True), Browsable(True),
   EntityMemberMetadata(FieldName:="IsDefault", Usage:=Usage.Edit),
   Display(Order:=4, AutoGenerateField:=True, AutoGenerateFilter:=True, Prompt:="Standardschema", ShortName:="Standardschema", Name:="Standardschema", Description:="Flag for the standard scheme, can always only be one !!!")>
  Public Property IsDefault As Boolean
    Get
      Return Me.GetRowValue(Of Boolean)(NameOf(IsDefault), False)
    End Get
    Set(value As Boolean)
      Me.SetRowValue(Of Boolean)(NameOf(IsDefault), value)
    End Set
  End Property

  ''' <summary>
  ''' Feld: DateEdited
  ''' </summary>
  <Description("Feld: DateEdited. <caption=Aenderungsdatum> <fielduse=view> <prompt=Aenderungsdatum> <sort=6>"), DisplayName("Aenderungsdatum"),
   Editable(False), Browsable(True),
   EntityMemberMetadata(FieldName:="DateEdited", Usage:=Usage.View),
   Display(Order:=6, AutoGenerateField:=True, AutoGenerateFilter:=True, ShortName:="Aenderungsdatum", Name:="Aenderungsdatum", Prompt:="Aenderungsdatum")>
  Public ReadOnly Property DateEdited As DateTime
    Get
      ' DateEdited is a view-only field with no setter in this class, so nothing here writes it. A
      ' fixed early date is passed as the fallback argument.
      Return Me.GetRowValue(Of DateTime)("DateEdited", New DateTime(1900, 1, 1))
    End Get
  End Property

  ''' <summary>
  ''' Feld: UserEdited
  ''' </summary>
  <Description("Feld: UserEdited. <caption=Erfasser> <fielduse=view> <prompt=Erfasser> <sort=7>"), DisplayName("Erfasser"),
   Editable(False), Browsable(True),
   EntityMemberMetadata(FieldName:="UserEdited", Usage:=Usage.View, MaxLength:=25),
   Display(Order:=7, AutoGenerateField:=True, AutoGenerateFilter:=True, Name:="Erfasser", ShortName:="Erfasser", Prompt:="Erfasser")>
  Public ReadOnly Property UserEdited As String
    Get
      ' UserEdited is view-only with "sys" as the fallback argument. The detail class returns its
      ' own copy of this field from ToString.
      Return Me.GetRowValue(Of String)("UserEdited", "sys")
    End Get
  End Property

  ''' <summary>
  ''' Reference to the Manager
  ''' </summary>
  <Obsolete("Bitte verwenden Sie ab sofort das Property ""Manager""!" & vbCrLf &
            "Please use the ""Manager"" property from now on!", False),
   Browsable(False), [ReadOnly](True)>
  Public ReadOnly Property PricingManager() As PricingManager
    Get
      ' Returns the same object as Manager. The Obsolete attribute with False makes callers get a
      ' compiler warning, not an error.
      Return Me.Manager
    End Get
  End Property

  ''' <summary>
  ''' Exposes the instance itself as a browsable, read-only property. Its ToString gives the scheme
  ''' name.
  ''' </summary>
  <Browsable(True), [ReadOnly](True)>
  Public ReadOnly Property Myself As PricingBase
    Get
      Return Me
    End Get
  End Property

  Public Overrides Function ToString() As String
    ' The display text is the scheme name, which is "" when the field is unset.
    Return Scheme
  End Function


#Region "Validation"
  ''' <summary>
  ''' All three overrides return True unconditionally, so no extra checks or reference-data work run
  ''' when a scheme is validated, saved or deleted.
  ''' </summary>
  Protected Overrides Function Validating() As Boolean
    Return True
  End Function

  ''' <summary>
  ''' Returns True without touching related rows. The detail rows in PricingBaseDets are not removed
  ''' or changed by this hook.
  ''' </summary>
  Protected Overrides Function DeleteReferenceData() As Boolean
    Return True
  End Function

  Protected Overrides Function SaveReferenceData() As Boolean
    Return True
  End Function

#End Region

End Class

#End Region

#Region "PricingBaseDets"
''' <summary>
''' Detail table of pricing base
''' Tabelle: tblPricingBaseDet
''' </summary>
<Description("Tabelle: tblPricingBaseDet. Detail table of pricing base"), DisplayName("Presidetailtypen"),
 GridEditable(True), EntityClassMetadata(TableName:="tblPricingBaseDet", DataTableName:="PricingBaseDet", ConflictOption:=ConflictOption.OverwriteChanges, FilteringOnServer:=True)>
Friend Class PricingBaseDets
  Inherits Table(Of PricingBaseDet, PricingManager)

#Region "Constructors"
  ''' <summary>
  ''' Every constructor is Friend and forwards to the Table base. The filter and sort variants pass
  ''' Nothing where a list source could go.
  ''' </summary>
  Friend Sub New(ByVal manager As PricingManager)
    MyBase.New(manager)

  End Sub
  Friend Sub New(ByVal manager As PricingManager, ByVal noLoadData As Boolean)
    MyBase.New(manager, noLoadData)
  End Sub
  ''' <summary>
  ''' filterExpression and sort go straight to the base. The single-argument overload below differs
  ''' only by passing "" as the sort.
  ''' </summary>
  Friend Sub New(ByVal manager As PricingManager, ByVal filterExpression As String, ByVal sort As String)
    MyBase.New(manager, Nothing, filterExpression, sort)
  End Sub
  Friend Sub New(ByVal manager As PricingManager, ByVal filterExpression As String)
    MyBase.New(manager, Nothing, filterExpression, "")
  End Sub
  ''' <summary>
  ''' These overloads take their rows from getList, with sourceList passed along as the collection
  ''' they come from. The shorter overload passes "" as the sort.
  ''' </summary>
  Friend Sub New(ByVal manager As PricingManager, ByVal getList As Func(Of IEnumerable(Of PricingBaseDet)), ByVal sort As String, ByVal sourceList As PricingBaseDets)
    MyBase.New(manager, getList, sort, sourceList)
  End Sub
  Friend Sub New(ByVal manager As PricingManager, ByVal getList As Func(Of IEnumerable(Of PricingBaseDet)), ByVal sourceList As PricingBaseDets)
    MyBase.New(manager, getList, "", sourceList)
  End Sub

  ''' <summary>
  ''' constructor for related table-object
  ''' </summary>
  Friend Sub New(ByVal manager As PricingManager, ByVal pricingBase As PricingBase)
    ' Builds a filter of the form ([PriceBaseKey] = '...'), with the scheme's Key in its default
    ' hyphenated Guid text between the quotes. pricingBase must not be Nothing, because its Key is
    ' read before anything else.
    MyBase.New(manager, Nothing, "([PriceBaseKey] = '" & pricingBase.Key.ToString & "')", "")

    ' This is the only place in the shown code that stores a "PriceBase" parent. That stored
    ' parent is what makes PriceBase non-Nothing, and InsertItemCore relies on it to stamp keys.
    Me.SetParentObj("PriceBase", pricingBase)
  End Sub

  ''' <summary>
  ''' constructor for related table-object
  ''' </summary>
  Friend Sub New(ByVal manager As PricingManager, ByVal pricingType As PricingType)
    ' Same pattern for a pricing type. A collection built this way has PriceType set and PriceBase
    ' Nothing, so inserted rows get only their PriceTypeKey overwritten.
    MyBase.New(manager, Nothing, "([PriceTypeKey] = '" & pricingType.Key.ToString & "')", "")

    Me.SetParentObj("PriceType", pricingType)
  End Sub

#End Region

#Region "Parent Objects"
  ''' <summary>
  ''' Object from which the related Object is retrieved (readonly)
  ''' </summary>
  Friend ReadOnly Property PriceBase As PricingBase
    Get
      ' Returns the scheme stored by the PricingBase constructor. It is Nothing for collections
      ' built by any other constructor.
      Return Me.GetParentObj(Of PricingBase)("PriceBase")
    End Get
  End Property

  ''' <summary>
  ''' Object from which the related Object is retrieved (readonly)
  ''' </summary>
  Friend ReadOnly Property PriceType As PricingType
    Get
      ' Returns the pricing type stored by the PricingType constructor. It is Nothing for
      ' collections built by any other constructor.
      Return Me.GetParentObj(Of PricingType)("PriceType")
    End Get
  End Property

#End Region

  ''' <summary>
  ''' Reference to the Manager
  ''' </summary>
  <Obsolete("Bitte verwenden Sie ab sofort das Property ""Manager""!" & vbCrLf &
            "Please use the ""Manager"" property from now on!", False),
   Browsable(False), [ReadOnly](True)>
  Public ReadOnly Property PricingManager() As PricingManager
    Get
      ' Another obsolete alias for Manager, kept as a compile-time warning rather than an error.
      Return Me.Manager
    End Get
  End Property

  ''' <summary>
  ''' An empty collection returns Nothing without enumerating. Otherwise a linear scan returns the
  ''' first row whose Key equals the argument, or Nothing if none matches. With duplicate keys, the
  ''' first in enumeration order wins.
  ''' </summary>
  Public Function ItemByPk(ByVal key As Guid) As PricingBaseDet
    Return If(Me.Count <= 0, Nothing, Me.Where(Function(itm) itm.Key.Equals(key)).FirstOrDefault)
  End Function

  ''' <summary>
  ''' Overwrites the item's foreign keys with the parent keys before the base insert, so a row added
  ''' to a scheme's list belongs to that scheme whatever key it carried. Example: in a list built
  ''' from scheme K, a row holding another scheme's key is inserted with PriceBaseKey K, while its
  ''' PriceTypeKey stays as it was. A Nothing item skips the stamping and goes to the base
  ''' unchanged.
  ''' </summary>
  Protected Overrides Sub InsertItemCore(ByVal index As Integer, ByVal item As PricingBaseDet)
    If item IsNot Nothing Then
      If PriceBase IsNot Nothing Then
        item.PriceBaseKey = PriceBase.Key
      End If
      If PriceType IsNot Nothing Then
        item.PriceTypeKey = PriceType.Key
      End If
    End If
    ' The base insert runs after the keys are set, so the item is already stamped when it is
    ' added.
    MyBase.InsertItemCore(index, item)
  End Sub


End Class

#End Region

#Region "PricingBaseDet"
''' <summary>
''' Detail table of pricing base
''' Tabelle: tblPricingBaseDet
''' </summary>
<Description("Tabelle: tblPricingBaseDet. Detail table of pricing base"), DisplayName("Presidetailtypen"),
 GridEditable(True), EntityClassMetadata(TableName:="tblPricingBaseDet", DataTableName:="PricingBaseDet", ConflictOption:=ConflictOption.OverwriteChanges, FilteringOnServer:=True)>
Friend Class PricingBaseDet
  Inherits DataRowObject(Of PricingManager)

#Region "constructors"
  ''' <summary>
  ''' The parameterless constructor only calls the base. Rows are normally filled through the
  ''' row-value accessors and get their keys from the collection they are inserted into.
  ''' </summary>
  Public Sub New()
    MyBase.New()

  End Sub

#End Region

  ''' <summary>
  ''' Feld: Key
  ''' </summary>
  <Description("Feld: Key. <caption=Key> <fielduse=hidden> <prompt=> <sort=1>"), DisplayName("Key"),
   Editable(True), Browsable(False),
   EntityMemberMetadata(FieldName:="Key", Usage:=Usage.Hidden, NoSearch:=True, NoFilter:=True, IsPrimaryKey:=True),
   Display(Order:=1, AutoGenerateField:=False, AutoGenerateFilter:=False, Name:="Key", ShortName:="Key")>
  Public ReadOnly Property Key As Guid
    Get
      ' This primary key has no setter here. ItemByPk in PricingBaseDets matches on it.
      Return Me.GetRowValue(Of Guid)(NameOf(Key))
    End Get
  End Property

  ''' <summary>
  ''' Feld: PriceBaseKey (hidden)
  ''' </summary>
  <Description("Feld: PriceBaseKey. key to tblpricingbase <caption=Preisbasis> <fielduse=hidden> <prompt=Preisbasis> <sort=2>"), DisplayName("Preisbasis"),
  Editable(False), Browsable(False),
  EntityMemberMetadata(FieldName:="PriceBaseKey", Usage:=Usage.Hidden, NoSearch:=True, NoFilter:=True, IsForeignKey:=True, PkTableName:="tblPricingBase", PkFieldName:="Key"),
  Display(AutoGenerateField:=False, AutoGenerateFilter:=False, Prompt:="Preisbasis", ShortName:="Preisbasis", Name:="Preisbasis", Description:="key to tblpricingbase")>
  Public Property PriceBaseKey() As Guid
    Get
      Return Me.GetRowValue(Of Guid)(NameOf(PriceBaseKey))
    End Get
    Set(value As Guid)
      ' Passes NameOf(PriceBase) along with the value. That is the same name the PriceBase getter
      ' caches its looked-up scheme under, which ties this key field to that related object.
      Me.SetRowValue(Of Guid)(NameOf(PriceBaseKey), value, NameOf(PriceBase))
    End Set
  End Property

  ''' <summary>
  ''' Feld: PriceBaseKey
  ''' </summary>
  <Description("Feld: PriceBaseKey. key to tblpricingbase <caption=Preisbasis> <fielduse=hidden> <prompt=Preisbasis> <sort=2>"), DisplayName("Preisbasis"),
  Editable(True), Browsable(True),
  EntityMemberMetadata(FieldName:="PriceBaseKey", Usage:=Usage.Hidden, NoSearch:=True, NoFilter:=True, IsForeignKey:=True, PkTableName:="tblPricingBase", PkFieldName:="Key"),
  Display(Order:=2, AutoGenerateField:=False, AutoGenerateFilter:=False, Prompt:="Preisbasis", ShortName:="Preisbasis", Name:="Preisbasis", Description:="key to tblpricingbase")>
  Public ReadOnly Property PriceBase() As PricingBase
    Get
      ' The scheme is looked up lazily. When nothing is cached, Manager.PricingBases is searched
      ' on the "Key" field for PriceBaseKey, and the result is stored under the PriceBase name. A
      ' lookup that finds nothing leaves this check true, so the next read searches again.
      If Me.GetRelObject(Of PricingBase)(NameOf(PriceBase)) Is Nothing Then
        ' Without a manager there is no list to search. Nothing is returned and nothing is cached,
        ' so a later read retries the lookup.
        If Me.Manager Is Nothing Then
          Return Nothing
        End If
        Me.SetRelObject(NameOf(PriceBase), Me.Manager.PricingBases.FindItem("Key", PriceBaseKey))
      End If
      Return Me.GetRelObject(Of PricingBase)(NameOf(PriceBase))
    End Get
  End Property

  ''' <summary>
  ''' Feld: PriceTypeKey (hidden)
  ''' </summary>
  <Description("Feld: PriceTypeKey. key to tblpricingtypes  sort=3 <caption=Preistyp> <fielduse=hidden> <prompt=Preistyp> <sort=3>"), DisplayName("Preistyp"),
  Editable(False), Browsable(False),
  EntityMemberMetadata(FieldName:="PriceTypeKey", Usage:=Usage.Hidden, NoSearch:=True, NoFilter:=True, IsForeignKey:=True, PkTableName:="tblPricingTypes", PkFieldName:="Key"),
  Display(AutoGenerateField:=False, AutoGenerateFilter:=False, Prompt:="Preistyp", ShortName:="Preistyp", Name:="Preistyp", Description:="key to tblpricingtypes sort=3")>
  Public Property PriceTypeKey() As Guid
    Get
      Return Me.GetRowValue(Of Guid)(NameOf(PriceTypeKey))
    End Get
    Set(value As Guid)
      ' Passes NameOf(PriceType), the name the PriceType getter caches its looked-up type under.
      ' This mirrors the PriceBaseKey setter.
      Me.SetRowValue(Of Guid)(NameOf(PriceTypeKey), value, NameOf(PriceType))
    End Set
  End Property

  ''' <summary>
  ''' Feld: PriceTypeKey
  ''' </summary>
  <Description("Feld: PriceTypeKey. key to tblpricingtypes  sort=3 <caption=Preistyp> <fielduse=hidden> <prompt=Preistyp> <sort=3>"), DisplayName("Preistyp"),
  Editable(True), Browsable(True),
  EntityMemberMetadata(FieldName:="PriceTypeKey", Usage:=Usage.Hidden, NoSearch:=True, NoFilter:=True, IsForeignKey:=True, PkTableName:="tblPricingTypes", PkFieldName:="Key"),
  Display(Order:=3, AutoGenerateField:=False, AutoGenerateFilter:=False, Prompt:="Preistyp", ShortName:="Preistyp", Name:="Preistyp", Description:="key to tblpricingtypes sort=3")>
  Public ReadOnly Property PriceType() As PricingType
    Get
      ' Same lazy lookup as PriceBase, but against Manager.PricingTypes with PriceTypeKey. It
      ' returns Nothing without caching when there is no manager.
      If Me.GetRelObject(Of PricingType)(NameOf(PriceType)) Is Nothing Then
        If Me.Manager Is Nothing Then
          Return Nothing
        End If
        Me.SetRelObject(NameOf(PriceType), Me.Manager.PricingTypes.FindItem("Key", PriceTypeKey))
      End If
      Return Me.GetRelObject(Of PricingType)(NameOf(PriceType))
    End Get
  End Property

  ''' <summary>
  ''' Feld: DateEdited
  ''' </summary>
  <Description("Feld: DateEdited. <caption=Aenderungsdatum> <fielduse=view> <prompt=Aenderungsdatum> <sort=5>"), DisplayName("Aenderungsdatum"),
  Editable(False), Browsable(True),
  EntityMemberMetadata(FieldName:="DateEdited", Usage:=Usage.View),
  Display(Order:=5, AutoGenerateField:=True, AutoGenerateFilter:=True, Prompt:="Aenderungsdatum", ShortName:="Aenderungsdatum", Name:="Aenderungsdatum")>
  Public ReadOnly Property DateEdited As DateTime
    Get
      ' DateEdited is a view-only field with no setter here. A fixed early date is passed as the
      ' fallback argument.
      Return Me.GetRowValue(Of DateTime)("DateEdited", New DateTime(1900, 1, 1))
    End Get
  End Property

  ''' <summary>
  ''' Feld: UserEdited
  ''' </summary>
  <Description("Feld: UserEdited. <caption=Erfasser> <fielduse=view> <prompt=Erfasser> <sort=6>"), DisplayName("Erfasser"),
  Editable(False), Browsable(True),
  EntityMemberMetadata(FieldName:="UserEdited", Usage:=Usage.View, MaxLength:=25),
  Display(Order:=6, AutoGenerateField:=True, AutoGenerateFilter:=True, Prompt:="Erfasser", ShortName:="Erfasser", Name:="Erfasser")>
  Public ReadOnly Property UserEdited As String
    Get
      ' UserEdited is view-only with "sys" as the fallback argument, and ToString below returns
      ' this value.
      Return Me.GetRowValue(Of String)("UserEdited", "sys")
    End Get
  End Property

  ''' <summary>
  ''' Reference to the Manager
  ''' </summary>
  <Obsolete("Bitte verwenden Sie ab sofort das Property ""Manager""!" & vbCrLf &
            "Please use the ""Manager"" property from now on!", False),
   Browsable(False), [ReadOnly](True)>
  Public ReadOnly Property PricingManager() As PricingManager
    Get
      ' Returns the same object as Manager. The Obsolete attribute with False yields only a
      ' compiler warning.
      Return Me.Manager
    End Get
  End Property

  ''' <summary>
  ''' Exposes the row itself as a browsable, read-only property. Its display text comes from
  ''' ToString, which is the editing user.
  ''' </summary>
  <Browsable(True), [ReadOnly](True)>
  Public ReadOnly Property Myself As PricingBaseDet
    Get
      Return Me
    End Get
  End Property

  ''' <summary>
  ''' A detail row displays as the value of UserEdited rather than its key, scheme or type.
  ''' </summary>
  Public Overrides Function ToString() As String
    Return UserEdited
  End Function


#Region "Validation"
  ''' <summary>
  ''' All three overrides return True unconditionally, so detail rows pass validation, save and
  ''' delete with no extra checks or reference-data work.
  ''' </summary>
  Protected Overrides Function Validating() As Boolean
    Return True
  End Function

  Protected Overrides Function DeleteReferenceData() As Boolean
    Return True
  End Function

  Protected Overrides Function SaveReferenceData() As Boolean
    Return True
  End Function

#End Region


End Class

#End Region
