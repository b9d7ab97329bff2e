' Defines the table of price list types and its row class, both backed by tblPriceListTypes. The
' PriceListTypes collection is built only by friend code, through constructors that forward to the
' generic Table base: unfiltered, without loading data, filtered with an optional sort, or from a
' getList delegate with a source list. Each PriceListType row reads its columns through
' GetRowValue and lazily creates a PriceLists collection of the price lists that belong to it.
' PriceList rows find their type through Manager.PriceListTypes, so this table is the lookup
' target for their PListType relation.
Imports System.ComponentModel
Imports System.ComponentModel.DataAnnotations
Imports Ixtelix.Data
Imports Gallanix.Dal


''' <summary>
''' Tabelle: tblPriceListTypes.
''' Type of possible pricelists, like Pricelist for Artikels, Andockgebüheren, Montagegebühren, etc.
''' otjer ones as well as region by zip, etc.
''' 
''' This table has som fix pricelistcodes which cannot be delete and will beloaded by the system
''' Normal pricelists for artikel as exampole can be freely defined  
''' Used in browse fpr defining pricelists
''' A=Article (Parts)
''' B=Objects (ObjectItems)
''' D=Andockgebühren (ObjectItems)
''' R=Reinigungsgebühren (ObjectItems)
''' K=Kerhrichtgebühren (WasteType)
''' 
''' </summary>
<DisplayName("Preislistentypen")>
<Description("Tabelle: tblPriceListTypes. Type of possible pricelists, like Pricelist for Artikels, Andockgebüheren, Montagegebühren, etc." & vbTab & " otjer ones as well as region by zip, etc. This table has som fix pricelistcodes which cannot be delete and will beloaded by the system Normal pricelists for artikel as exampole can be freely defined   Used in browse fpr defining pricelists  A=Article (Parts) B=Objects (ObjectItems) D=Andockgebühren (ObjectItems) R=Reinigungsgebühren (ObjectItems) K=Kerhrichtgebühren (WasteType)")>
<EntityClassMetadataAttribute(TableName:="tblPriceListTypes", DataTableName:="PriceListTypes", ConflictOption:=System.Data.ConflictOption.OverwriteChanges, FilteringOnServer:=True)>
<GridEditableAttribute(True)>
Public Class PriceListTypes
  Inherits Table(Of PriceListType, PricingManager)

  ''' <summary>
  ''' Creates the table with the base class's default loading behaviour for the given Manager.
  ''' </summary>
  Friend Sub New(manager As PricingManager)
    MyBase.New(manager)
  End Sub

  ''' <summary>
  ''' Passes noLoadData to the base class to control whether rows are loaded at construction.
  ''' </summary>
  Friend Sub New(manager As PricingManager, noLoadData As Boolean)
    MyBase.New(manager, noLoadData)
  End Sub

  ''' <summary>
  ''' Passes Nothing as the base's second argument, then the filter and sort.
  ''' </summary>
  Friend Sub New(manager As PricingManager, filterExpression As String, sort As String)
    MyBase.New(manager, Nothing, filterExpression, sort)
  End Sub

  ''' <summary>
  ''' Same as the filtered overload but with an empty sort string.
  ''' </summary>
  Friend Sub New(manager As PricingManager, filterExpression As String)
    MyBase.New(manager, Nothing, filterExpression, "")
  End Sub

  ''' <summary>
  ''' Builds the table from a getList delegate together with a source list of the same type,
  ''' forwarding the sort.
  ''' </summary>
  Friend Sub New(manager As PricingManager, getList As Func(Of IEnumerable(Of PriceListType)), sort As String, sourceList As PriceListTypes)
    MyBase.New(manager, getList, sort, sourceList)
  End Sub

  ''' <summary>
  ''' Same as the getList overload above but with an empty sort string.
  ''' </summary>
  Friend Sub New(manager As PricingManager, getList As Func(Of IEnumerable(Of PriceListType)), sourceList As PriceListTypes)
    MyBase.New(manager, getList, "", sourceList)
  End Sub

  ''' <summary>
  ''' Bitte verwenden Sie ab sofort das Property "Manager"!
  ''' Please use the "Manager" property from now on!
  ''' </summary>
  <Browsable(False)>
  <[ReadOnly](True)>
  <Obsolete("Bitte verwenden Sie ab sofort das Property ""Manager""!" & vbCrLf & "Please use the ""Manager"" property from now on!")>
  Public ReadOnly Property PricingManager As PricingManager
    Get
      ' Returns the same object as Manager.
      Return Manager
    End Get
  End Property

  ''' <summary>
  ''' Returns the type whose Key equals the given Guid, or Nothing when there is no match.
  ''' </summary>
  Public Function ItemByPk(key As Guid) As PriceListType
    ' An empty table returns Nothing without running the query. Object.Equals compares the boxed
    ' Guids by value, and with duplicate keys the first match in enumeration order wins.
    Return If(Count <= 0, Nothing, Where(Function(itm) Object.Equals(itm.Key, key)).FirstOrDefault)
  End Function

End Class


''' <summary>
''' Row object for a single price list type. It holds a type code, a description and a system flag,
''' and gives access to the price lists that use this type. Its overrides accept every state and do
''' no related work on save or delete.
''' </summary>
<DisplayName("Preislistentypen")>
<Description("Tabelle: tblPriceListTypes. Type of possible pricelists, like Pricelist for Artikels, Andockgebüheren, Montagegebühren, etc." & vbTab & " otjer ones as well as region by zip, etc. This table has som fix pricelistcodes which cannot be delete and will beloaded by the system Normal pricelists for artikel as exampole can be freely defined   Used in browse fpr defining pricelists  A=Article (Parts) B=Objects (ObjectItems) D=Andockgebühren (ObjectItems) R=Reinigungsgebühren (ObjectItems) K=Kerhrichtgebühren (WasteType)")>
<EntityClassMetadataAttribute(TableName:="tblPriceListTypes", DataTableName:="PriceListTypes", ConflictOption:=System.Data.ConflictOption.OverwriteChanges, FilteringOnServer:=True)>
<GridEditableAttribute(True)>
Public Class PriceListType
  Inherits DataRowObject(Of PricingManager)

  Public Sub New()
  End Sub

#Region "Klassenzugriff"
  ''' <summary>
  ''' Preislisten
  ''' </summary>
  <DisplayName("Preislisten")>
  <Browsable(False)>
  Public ReadOnly Property PriceLists As PriceLists
    Get
      ' Creates the PriceLists collection on first access, bound to this Manager and this type,
      ' and caches it as a relation object so later reads share one instance.
      If GetRelObject(Of PriceLists)("PriceLists") Is Nothing Then SetRelObject("PriceLists", New PriceLists(Manager, Me))
      Return GetRelObject(Of PriceLists)("PriceLists")
    End Get
  End Property
#End Region


#Region "Field Properties"

  <DisplayName("Key")>
  <Description("Feld: Key. <caption=Key> <fielduse=hidden> <prompt=> <sort=1>")>
  <Display(Name:="Key",
            ShortName:="Key",
            Order:=1,
            AutoGenerateField:=False,
            AutoGenerateFilter:=False)>
  <EntityMemberMetadataAttribute(FieldName:="Key",
           Usage:=Usage.Hidden,
           NoSearch:=True,
           NoFilter:=True,
           IsPrimaryKey:=True)>
  <Editable(True)>
  <Browsable(False)>
  Public ReadOnly Property Key As Guid
    Get
      ' Primary key; PriceList.PListTypeKey refers to this value.
      Return GetRowValue(Of Guid)("Key")
    End Get
  End Property

  ''' <summary>
  ''' Feld: TypeCode
  ''' Code of Pricelist
  ''' A=Article; B=Objects; D=Andockgebühren; R=Reinigungsgebühren K=Kerhrichtgebühren
  ''' <caption=Preislistentyp>
  ''' <fielduse=mand>
  ''' <prompt=Type der Preisliste>
  ''' <sort=2>
  ''' </summary>
  <DisplayName("Preislistentyp")>
  <Description("Feld: TypeCode. Code of Pricelist A=Article; B=Objects; D=Andockgebühren; R=Reinigungsgebühren K=Kerhrichtgebühren <caption=Preislistentyp> <fielduse=mand> <prompt=Type der Preisliste> <sort=2>")>
  <Display(Name:="Preislistentyp",
           Description:="Code of Pricelist A=Article; B=Objects; D=Andockgebühren; R=Reinigungsgebühren K=Kerhrichtgebühren",
           ShortName:="Preislistentyp",
           Prompt:="Type der Preisliste",
           Order:=2,
           AutoGenerateField:=True,
           AutoGenerateFilter:=True)>
  <EntityMemberMetadataAttribute(FieldName:="TypeCode",
           Usage:=Usage.Mandatory,
           MaxLength:=25)>
  <Editable(True)>
  <Required>
  <Browsable(True)>
  Public Property TypeCode As String
    Get
      ' Short code of the type; the column allows up to 25 characters.
      Return GetRowValue(Of String)("TypeCode")
    End Get
    Set(ByVal value As String)
      SetRowValue(Of String)("TypeCode", value)
    End Set
  End Property

  ''' <summary>
  ''' Feld: Description
  ''' <caption=Beschreibung>
  ''' <fielduse=edit>
  ''' <prompt=Beschreibung>
  ''' <sort=3>
  ''' </summary>
  <DisplayName("Beschreibung")>
  <Description("Feld: Description. <caption=Beschreibung> <fielduse=edit> <prompt=Beschreibung> <sort=3>")>
  <Display(Name:="Beschreibung",
            ShortName:="Beschreibung",
            Prompt:="Beschreibung",
            Order:=3,
            AutoGenerateField:=True,
            AutoGenerateFilter:=True)>
  <EntityMemberMetadataAttribute(FieldName:="Description",
           Usage:=Usage.Edit,
           MaxLength:=1000)>
  <Editable(True)>
  <Browsable(True)>
  Public Property Description As String
    Get
      ' Free-text description, up to 1000 characters; ToString appends it after the code.
      Return GetRowValue(Of String)("Description")
    End Get
    Set(ByVal value As String)
      SetRowValue(Of String)("Description", value)
    End Set
  End Property

  ''' <summary>
  ''' Feld: IsSystemType
  ''' This is a systemtype Pricelisttype which cannot be changed
  ''' <caption=Systempreisliste>
  ''' <fielduse=view>
  ''' <prompt is 1 wenn systempreisliste=>
  ''' <sort=4>
  ''' </summary>
  <DisplayName("Systempreisliste")>
  <Description("Feld: IsSystemType. This is a systemtype Pricelisttype which cannot be changed <caption=Systempreisliste> <fielduse=view> <prompt is 1 wenn systempreisliste=> <sort=4>")>
  <Display(Name:="Systempreisliste",
            Description:="This is a systemtype Pricelisttype which cannot be changed",
            ShortName:="Systempreisliste",
            Order:=4,
            AutoGenerateField:=True,
            AutoGenerateFilter:=True)>
  <EntityMemberMetadataAttribute(FieldName:="IsSystemType", Usage:=Usage.View)>
  <Editable(False)>
  <Browsable(True)>
  Public Property IsSystemType As Boolean
    Get
      ' An empty column reads as False. The attributes mark the field view-only for the UI, but
      ' the setter stays available to code.
      Return GetRowValue(Of Boolean)("IsSystemType", False)
    End Get
    Set(ByVal value As Boolean)
      SetRowValue(Of Boolean)("IsSystemType", value)
    End Set
  End Property

  ''' <summary>
  ''' Feld: DateEdited
  ''' <caption=Aenderungsdatum>
  ''' <fielduse=view>
  ''' <prompt=Aenderungsdatum>
  ''' <sort=6>
  ''' </summary>
  <DisplayName("Aenderungsdatum")>
  <Description("Feld: DateEdited. <caption=Aenderungsdatum> <fielduse=view> <prompt=Aenderungsdatum> <sort=6>")>
  <Display(Name:="Aenderungsdatum",
            ShortName:="Aenderungsdatum",
            Prompt:="Aenderungsdatum",
            Order:=6,
            AutoGenerateField:=True,
            AutoGenerateFilter:=True)>
  <EntityMemberMetadataAttribute(FieldName:="DateEdited", Usage:=Usage.View)>
  <Editable(False)>
  <Browsable(True)>
  Public ReadOnly Property DateEdited As DateTime
    Get
      ' An empty column reads as 1900-01-01 midnight.
      Return GetRowValue(Of DateTime)("DateEdited", New DateTime(1900, 1, 1, 0, 0, 0))
    End Get
  End Property

  ''' <summary>
  ''' Feld: UserEdited
  ''' <caption=Erfasser>
  ''' <fielduse=view>
  ''' <prompt=Erfasser>
  ''' <sort=7>
  ''' </summary>
  <DisplayName("Erfasser")>
  <Description("Feld: UserEdited. <caption=Erfasser> <fielduse=view> <prompt=Erfasser> <sort=7>")>
  <Display(Name:="Erfasser",
            ShortName:="Erfasser",
            Prompt:="Erfasser",
            Order:=7,
            AutoGenerateField:=True,
            AutoGenerateFilter:=True)>
  <EntityMemberMetadataAttribute(FieldName:="UserEdited",
           Usage:=Usage.View,
           MaxLength:=25)>
  <Editable(False)>
  <Browsable(True)>
  Public ReadOnly Property UserEdited As String
    Get
      ' An empty column reads as "sys".
      Return GetRowValue(Of String)("UserEdited", "sys")
    End Get
  End Property

#End Region 'Field Properties

#Region "View Properties"

  ''' <summary>
  ''' Bitte verwenden Sie ab sofort das Property "Manager"!
  ''' Please use the "Manager" property from now on!
  ''' </summary>
  <Browsable(False)>
  <[ReadOnly](True)>
  <Obsolete("Bitte verwenden Sie ab sofort das Property ""Manager""!" & vbCrLf & "Please use the ""Manager"" property from now on!")>
  Public ReadOnly Property PricingManager As PricingManager
    Get
      ' Returns the same object as Manager.
      Return Manager
    End Get
  End Property

  <Browsable(True)>
  <[ReadOnly](True)>
  Public ReadOnly Property Myself As PriceListType
    Get
      ' Returns the row object itself, exposed as a browsable, read-only property.
      Return Me
    End Get
  End Property

  Public Overrides Function ToString() As String
    ' Starts with the code. For example, code "A" with description "Article" gives "A - Article",
    ' and code "A" with no description gives just "A".
    Dim ret = TypeCode
    ' The separator is added only when both parts contain non-blank text; this uses And, so both
    ' checks always run.
    If Not String.IsNullOrWhiteSpace(TypeCode) And Not String.IsNullOrWhiteSpace(Description) Then ret &= " - "
    ' Appending a Nothing description adds nothing, and when both parts are Nothing the result is
    ' an empty string.
    ret &= Description
    Return ret

  End Function

#End Region 'View Properties

#Region "DataRowObjectOverrides"
  ''' <summary>
  ''' Accepts every state; no check runs here.
  ''' </summary>
  Protected Overrides Function Validating() As Boolean
    Return True
  End Function

  ''' <summary>
  ''' Deleting a type removes nothing else here; the price lists in PriceLists are not touched.
  ''' </summary>
  Protected Overrides Function DeleteReferenceData() As Boolean
    Return True
  End Function

  ''' <summary>
  ''' No related data is written on save, and success is always reported.
  ''' </summary>
  Protected Overrides Function SaveReferenceData() As Boolean
    Return True
  End Function
#End Region

End Class
