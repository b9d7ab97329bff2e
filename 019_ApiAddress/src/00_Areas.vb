' Maps rows of the tblAreas table to Area objects and gathers them in the Areas collection, with
' both tied to an AddressManager through generic base classes. Area exposes each column as a
' property that reads and writes its row by field name through GetRowValue and SetRowValue, and
' some columns supply fallback values. Attributes on the class and properties declare captions,
' order, maximum lengths and usage for generated grids and filters. Areas passes its constructors
' through to the Table base and adds two linear lookups over the loaded items, one by primary key
' and one by area code. An Area's AddressOwners collection is built on first access and then
' cached on the row object.
Imports Gallanix.Dal
Imports System.Text
Imports System.ComponentModel
Imports System.ComponentModel.DataAnnotations
Imports Ixtelix.Common
Imports Ixtelix.Data
Imports Ixtelix.Extension.Strings
Imports Ixtelix.Extension.Numeric

''' <summary>
''' Tabelle für Adressgebiete bzw. deren Ursprung z.B. in Balance
''' </summary>
''' <remarks>
''' Tabelle für Adressgebiete bzw. deren Ursprung z.B. in Balance
''' </remarks>
<DisplayName("Adressengebiete")>
<Description("Tabelle: tblAreas. Tabelle für Adressgebiete bzw. deren Ursprung z.B. in Balance")>
<GridEditable(True)>
<EntityClassMetadata(TableName:="tblAreas", DataTableName:="Areas", ConflictOption:=ConflictOption.OverwriteChanges, FilteringOnServer:=True)>
Public Class Area
  Inherits DataRowObject(Of AddressManager)

#Region "Public members"

  ''' <summary>
  ''' Joins AreaCode and Description with " - ", so code "1C" and description "North" give "1C -
  ''' North". It uses Description, not AreaDesc. A Nothing description appends nothing, which gives
  ''' "1C - ".
  ''' </summary>
  Public Overrides Function ToString() As String
    Dim sb As New StringBuilder
    sb.Append(Me.AreaCode)
    sb.Append(" - ")
    sb.Append(Me.Description)
    Return sb.ToString
  End Function

#End Region

#Region "Private members"

  ''' <summary>
  ''' Adds no checks of its own. The flag starts as True and is returned unchanged, so every row
  ''' passes this step.
  ''' </summary>
  Protected Overrides Function Validating() As Boolean
    Dim isValid As Boolean = True

    Return isValid
  End Function

  ''' <summary>
  ''' Removes no dependent records before a delete and always reports success by returning True.
  ''' </summary>
  Protected Overrides Function DeleteReferenceData() As Boolean

    Return True

  End Function

  ''' <summary>
  ''' Writes no related records on save and always reports success.
  ''' </summary>
  Protected Overrides Function SaveReferenceData() As Boolean

    Return True

  End Function

#End Region

#Region "Relationships"
  <Browsable(False)>
  <DisplayName("Adresseigentümer")>
  Public ReadOnly Property AddressOwners() As AddressOwners
    Get
      ' Lazy creation: the first read builds an AddressOwners collection for this area with the
      ' same manager and stores it under "AddressOwners". Later reads return that cached instance.
      ' The key string in the Get, Set and return calls must stay identical, or a new collection
      ' would be created on every access.
      If Me.GetRelObject(Of AddressOwners)("AddressOwners") Is Nothing Then
        Me.SetRelObject("AddressOwners", New AddressOwners(Me.Manager, Me))
      End If
      Return Me.GetRelObject(Of AddressOwners)("AddressOwners")
    End Get
  End Property
#End Region

#Region "Columns"

  ''' <summary>Feld: Key. 
  ''' </summary>
  ''' <value>System.Guid</value>
  ''' <returns>System.Guid</returns>
  ''' <remarks>
  ''' Feld: Key. 
  ''' </remarks>
  <EntityMemberMetadata(FieldName:="Key", IsPrimaryKey:=True, NoFilter:=True, NoSearch:=True, Usage:=Usage.Hidden)> _
  <Editable(True)>
  <DataAnnotations.Display(Name:="Key", ShortName:="Key", Order:=1, AutoGenerateFilter:=False, AutoGenerateField:=False)> _
  <DisplayName("Key")>
  <Description("Feld: Key. <caption=Key> <fielduse=hidden> <prompt=> <sort=1>")>
  <Browsable(False)>
  Public ReadOnly Property [Key]() As System.Guid
    Get
      ' Primary key, read-only here. No fallback is passed, so the value comes straight from the
      ' row.
      Return Me.GetRowValue(Of System.Guid)("Key")
    End Get
  End Property

  ''' <summary>
  ''' Feld: AreaCode. Area code like 1C for Regensdorf 
  ''' </summary>
  ''' <value>String</value>
  ''' <returns>String</returns>
  ''' <remarks>
  ''' Feld: AreaCode. Area code like 1C for Regensdorf
  ''' </remarks>
  <EntityMemberMetadata(FieldName:="AreaCode", IsUnique:=True, MaxLength:=5, Usage:=Usage.Mandatory)> _
  <Editable(True)> _
  <Required()>
  <DataAnnotations.Display(Name:="Gebietscode", ShortName:="Gebietscode", Description:="Area code like 1C for Regensdorf", Prompt:="Gebietscode", Order:=2, AutoGenerateFilter:=True, AutoGenerateField:=True)> _
  <DisplayName("Gebietscode")>
  <Description("Feld: AreaCode. Area code like 1C for Regensdorf <caption=Gebietscode> <fielduse=mand> <prompt=Gebietscode> <sort=2>")>
  <Browsable(True)>
  Public Property [AreaCode]() As String
    Get
      ' Falls back to an empty string when the column holds no value, unlike AreaDesc and
      ' Description, which pass no default. The column is declared unique with at most 5
      ' characters, which is what ItemByUk's single-match lookup depends on.
      Return Me.GetRowValue(Of String)("AreaCode", "")
    End Get
    Set
      Me.SetRowValue(Of String)("AreaCode", Value)
    End Set
  End Property

  ''' <summary>
  ''' Feld: AreaDesc. Name of Area 
  ''' </summary>
  ''' <value>String</value>
  ''' <returns>String</returns>
  ''' <remarks>
  ''' Feld: AreaDesc. Name of Area
  ''' </remarks>
  <EntityMemberMetadata(FieldName:="AreaDesc", MaxLength:=50, Usage:=Usage.Edit)> _
  <Editable(True)> _
  <DataAnnotations.Display(Name:="Gebietsbezeichnung", ShortName:="Gebietsbezeichnung", Description:="Name of Area", Prompt:="Bezecihnungs des Gebietes", Order:=3, AutoGenerateFilter:=True, AutoGenerateField:=True)> _
  <DisplayName("Gebietsbezeichnung")>
  <Description("Feld: AreaDesc. Name of Area <caption=Gebietsbezeichnung> <fielduse=edit> <prompt=Bezecihnungs des Gebietes> <sort=3>")>
  <Browsable(True)>
  Public Property [AreaDesc]() As String
    Get
      ' Has no fallback argument, so an empty column yields whatever GetRowValue returns without a
      ' default.
      Return Me.GetRowValue(Of String)("AreaDesc")
    End Get
    Set
      Me.SetRowValue(Of String)("AreaDesc", Value)
    End Set
  End Property

  ''' <summary>
  ''' Feld: Description. 
  ''' </summary>
  ''' <value>String</value>
  ''' <returns>String</returns>
  ''' <remarks>
  ''' Feld: Description. 
  ''' </remarks>
  <EntityMemberMetadata(FieldName:="Description", MaxLength:=2000, Usage:=Usage.Edit)> _
  <Editable(True)> _
  <DataAnnotations.Display(Name:="Beschreibung", ShortName:="Beschreibung", Prompt:="Erläuterungen", Order:=4, AutoGenerateFilter:=True, AutoGenerateField:=True)> _
  <DisplayName("Beschreibung")>
  <Description("Feld: Description. <caption=Beschreibung> <fielduse=edit> <prompt=Erläuterungen> <sort=4>")>
  <Browsable(True)>
  Public Property [Description]() As String
    Get
      Return Me.GetRowValue(Of String)("Description")
    End Get
    Set
      Me.SetRowValue(Of String)("Description", Value)
    End Set
  End Property

  ''' <summary>
  ''' Feld: KollyAreaCode. Areacode of Kolly 
  ''' </summary>
  ''' <value>String</value>
  ''' <returns>String</returns>
  ''' <remarks>
  ''' Feld: KollyAreaCode. Areacode of Kolly
  ''' </remarks>
  <EntityMemberMetadata(FieldName:="KollyAreaCode", MaxLength:=5, Usage:=Usage.Edit)> _
  <Editable(True)> _
  <DataAnnotations.Display(Name:="Kollycode", ShortName:="Kollycode", Description:="Areacode of Kolly", Prompt:="Gebietscode von Kolly", Order:=5, AutoGenerateFilter:=True, AutoGenerateField:=True)> _
  <DisplayName("Kollycode")>
  <Description("Feld: KollyAreaCode. Areacode of Kolly <caption=Kollycode> <fielduse=edit> <prompt=Gebietscode von Kolly> <sort=5>")>
  <Browsable(True)>
  Public Property [KollyAreaCode]() As String
    Get
      Return Me.GetRowValue(Of String)("KollyAreaCode")
    End Get
    Set
      Me.SetRowValue(Of String)("KollyAreaCode", Value)
    End Set
  End Property


  ''' <summary>
  ''' Feld: DateEdited. 
  ''' </summary>
  ''' <value>System.DateTime</value>
  ''' <returns>System.DateTime</returns>
  ''' <remarks>
  ''' Feld: DateEdited. 
  ''' </remarks>
  <EntityMemberMetadata(FieldName:="DateEdited", Usage:=Usage.View)> _
  <Editable(False)>
  <Browsable(True)> _
  <DataAnnotations.Display(Name:="Aenderungsdatum", ShortName:="Aenderungsdatum", Prompt:="Aenderungsdatum", Order:=7, AutoGenerateFilter:=True, AutoGenerateField:=True)> _
  <DisplayName("Aenderungsdatum")>
  <Description("Feld: DateEdited. <caption=Aenderungsdatum> <fielduse=view> <prompt=Aenderungsdatum> <sort=7>")>
  Public ReadOnly Property [DateEdited]() As System.DateTime
    Get
      ' Read-only and marked view-only, so this class offers no setter. A missing value is
      ' replaced by the fixed fallback date built in this call, so callers never receive an unset
      ' DateTime from this property.
      Return Me.GetRowValue(Of System.DateTime)("DateEdited", New DateTime(1900, 1, 1))
    End Get
  End Property

  ''' <summary>
  ''' Feld: UserEdited. 
  ''' </summary>
  ''' <value>String</value>
  ''' <returns>String</returns>
  ''' <remarks>
  ''' Feld: UserEdited. 
  ''' </remarks>
  <EntityMemberMetadata(FieldName:="UserEdited", MaxLength:=25, Usage:=Usage.View)> _
  <Editable(False)>
  <Browsable(True)> _
  <DataAnnotations.Display(Name:="Erfasser", ShortName:="Erfasser", Prompt:="Erfasser", Order:=8, AutoGenerateFilter:=True, AutoGenerateField:=True)> _
  <DisplayName("Erfasser")>
  <Description("Feld: UserEdited. <caption=Erfasser> <fielduse=view> <prompt=Erfasser> <sort=8>")>
  Public ReadOnly Property [UserEdited]() As String
    Get
      ' Returns "sys" when the column holds no value, so callers always get a non-empty user name
      ' from this getter.
      Return Me.GetRowValue(Of String)("UserEdited", "sys")
    End Get
  End Property

#End Region

#Region "Obsoletes"
  <Browsable(False)>
  <[ReadOnly](True)>
  <Obsolete("Bitte verwenden Sie ab sofort das Property ""Manager""!" & vbCrLf & "Please use the ""Manager"" property from now on!", False)>
  Public ReadOnly Property AddressManager As AddressManager
    Get
      ' Obsolete alias that returns Manager. The False argument makes any use a compiler warning,
      ' not an error.
      Return Me.Manager
    End Get
  End Property

  <Browsable(True)>
  <[ReadOnly](True)>
  Public ReadOnly Property Myself As Area
    Get
      ' Returns this same Area instance as a browsable, read-only property.
      Return Me
    End Get
  End Property

#End Region

End Class

''' <summary>
''' Tabelle für Adressgebiete bzw. deren Ursprung z.B. in Balance
''' </summary>
''' <remarks>
''' Tabelle für Adressgebiete bzw. deren Ursprung z.B. in Balance
''' </remarks>
<DisplayName("Adressengebiete")>
<Description("Tabelle: tblAreas. Tabelle für Adressgebiete bzw. deren Ursprung z.B. in Balance")>
<GridEditable(True)>
<EntityClassMetadata(TableName:="tblAreas", DataTableName:="Areas", ConflictOption:=ConflictOption.OverwriteChanges, FilteringOnServer:=True)>
Public Class Areas
  Inherits Table(Of Area, AddressManager)

#Region "Custom code"

  ''' <summary>
  ''' Passes the manager to the Table base with no filter or sort.
  ''' </summary>
  Friend Sub New(ByVal manager As AddressManager)
    MyBase.New(manager)
  End Sub

  ''' <summary>
  ''' noLoadData is passed to the base unchanged, where it controls whether rows are fetched at
  ''' construction.
  ''' </summary>
  Friend Sub New(ByVal manager As AddressManager, ByVal noLoadData As Boolean)
    MyBase.New(manager, noLoadData)
  End Sub

  Friend Sub New(ByVal manager As AddressManager,
                 ByVal filterExpression As String,
                 ByVal sort As String)
    ' Nothing fills the base's list-delegate slot, so this collection is defined by the filter
    ' expression and sort text alone.
    MyBase.New(manager, Nothing, filterExpression, sort)
  End Sub

  Friend Sub New(ByVal manager As AddressManager,
                 ByVal filterExpression As String)
    ' Same as the filtered constructor above, with an empty sort string.
    MyBase.New(manager, Nothing, filterExpression, "")
  End Sub

  ''' <summary>
  ''' Builds the collection from a delegate that yields Area items, plus a sort and the Areas
  ''' collection the items come from.
  ''' </summary>
  Friend Sub New(manager As AddressManager, ByVal getList As Func(Of IEnumerable(Of Area)), ByVal sort As String, ByVal sourceList As Areas)
    MyBase.New(manager, getList, sort, sourceList)
  End Sub

  ''' <summary>
  ''' Same as the delegate constructor above, with an empty sort.
  ''' </summary>
  Friend Sub New(manager As AddressManager, ByVal getList As Func(Of IEnumerable(Of Area)), ByVal sourceList As Areas)
    MyBase.New(manager, getList, "", sourceList)
  End Sub
#End Region

#Region "Obsoletes"
  <Browsable(False)>
  <[ReadOnly](True)>
  <Obsolete("Bitte verwenden Sie ab sofort das Property ""Manager""!" & vbCrLf & "Please use the ""Manager"" property from now on!", False)>
  Public ReadOnly Property AddressManager As AddressManager
    Get
      ' Obsolete alias for Manager, matching the one on Area.
      Return Me.Manager
    End Get
  End Property
#End Region


  ''' <summary>
  ''' Shadows the base ItemByPk. It scans the loaded items in order and returns the first whose Key
  ''' equals the argument, or Nothing when the collection is empty or nothing matches. Object.Equals
  ''' compares the boxed Guids by value.
  ''' </summary>
  Public Shadows Function ItemByPk(key As Guid) As Area
    Return If(Me.Count > 0, Me.Where(Function(itm) Object.Equals(itm.Key, key)).FirstOrDefault, Nothing)
  End Function

  Public Function ItemByUk(areaCode As String) As Area
    ' Finds an area by its unique code through an exact, case-sensitive string comparison: "1c"
    ' does not match a stored "1C". The getter turns a missing code into "", so passing Nothing
    ' matches no row, while passing "" can match a row whose code is empty.
    Return If(Me.Count > 0, Me.Where(Function(itm) Object.Equals(itm.AreaCode, areaCode)).FirstOrDefault, Nothing)
  End Function

End Class
