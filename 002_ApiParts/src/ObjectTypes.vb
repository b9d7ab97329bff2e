' Declares three data-row entities, ObjectType, ObjectUse and OrderType, and the table collections
' ObjectTypes and ObjectUses that hold the first two. Every entity property is a thin wrapper that
' reads or writes one named column through GetRowValue and SetRowValue. The attributes carry the
' column name, maximum length, usage, caption and display order. ObjectType and ObjectUse each
' build their ObjectItems child collection on first access and keep it under a relation name. The
' collections find items by their Guid Key, forward every constructor option to the Table base
' class, and repeat the table attributes of their entity.
Option Explicit On
Option Infer Off
Option Strict On

Imports reg = System.Text.RegularExpressions
Imports ComponentModel = System.ComponentModel
Imports Ixtelix
Imports System.ComponentModel
#Region " Imports "
Imports System.ComponentModel.DataAnnotations
Imports Gallanix.Dal
#End Region

#Region " ObjectTypes "

<Global.System.ComponentModel.DisplayName("Behältertypen")>
<Global.System.ComponentModel.Description("Tabelle: tblObjectTypes. Definitions like Mulde 10m3, Presscontainer 30t, Bio250Gruen, etc.")>
<Global.Ixtelix.Data.GridEditableAttribute(True)>
<Global.Ixtelix.Data.EntityClassMetadataAttribute(TableName:="tblObjectTypes", DataTableName:="ObjectTypes", ConflictOption:=Global.System.Data.ConflictOption.OverwriteChanges, FilteringOnServer:=True)>
Partial Public Class ObjectType
     Inherits Global.Ixtelix.Data.DataRowObject(Of PartsManager)
     Implements IComparable, IComparable(Of ObjectType)

#Region " Constructors "
     Public Sub New()

     End Sub

#End Region

#Region "ChildObjects"

     ''' <summary>
     ''' Built lazily: the first read creates an ObjectItems for this manager and this ObjectType
     ''' and stores it under the relation name "ObjectItems", and later reads return the stored
     ''' instance. The same string is used to check, store and read, so changing only one of them
     ''' would make every access build a new collection.
     ''' </summary>
     <ComponentModel.DisplayName("Behälter")>
     <ComponentModel.Browsable(False)>
     Public ReadOnly Property ObjectItems() As ObjectItems
          Get
               If Me.GetRelObject(Of ObjectItems)("ObjectItems") Is Nothing Then
                    Me.SetRelObject("ObjectItems", New ObjectItems(Manager, Me))
               End If
               Return Me.GetRelObject(Of ObjectItems)("ObjectItems")
          End Get
     End Property
#End Region

#Region "KeyProperty "

     ''' <summary>
     ''' Primary key read straight from the Key column, with no setter, so it cannot be assigned
     ''' through this class. Find, ItemByPk and CompareTo all match or order on this value. The
     ''' metadata hides it and excludes it from search and filter.
     ''' </summary>
     <Global.System.ComponentModel.DisplayName("Key")> _
     <Global.System.ComponentModel.Description("Feld: Key. <caption=Key> <fielduse=hidden> <prompt=Key> <sort=1>")> _
     <Display(Name:="Key", ShortName:="Key", Prompt:="Key", Order:=1, AutoGenerateField:=False, AutoGenerateFilter:=False)> _
     <Global.Ixtelix.Data.EntityMemberMetadataAttribute(FieldName:="Key", Usage:=Global.Ixtelix.Data.Usage.Hidden, NoSearch:=True, NoFilter:=True, IsPrimaryKey:=True)> _
     <Editable(True)> _
     <Browsable(False)> _
     Public ReadOnly Property Key() As System.Guid
          Get
               Return Me.GetRowValue(Of System.Guid)("Key")
          End Get
     End Property


#End Region
#Region "Attributes"

     ''' <summary>
     ''' Type label read with "" as an extra argument to GetRowValue, which the description fields
     ''' do not pass. ToString and CompareTo both read it, and CompareTo treats a whitespace-only
     ''' value as blank. The 25-character limit exists only in the metadata; the setter stores the
     ''' value as given.
     ''' </summary>
     <Global.System.ComponentModel.DisplayName("Behältertyp")> _
     <Global.System.ComponentModel.Description("Feld: DesType. Descrption like m3 Mulde, 30m3 Presscontainer, Bio250G, etc. <caption=Behältertyp> <fielduse=edit> <prompt=Typ des behälters> <sort=2>")> _
     <Display(Name:="Behältertyp", Description:="Descrption like m3 Mulde, 30m3 Presscontainer, Bio250G, etc.", ShortName:="Behältertyp", Prompt:="Typ des behälters", Order:=2, AutoGenerateField:=True, AutoGenerateFilter:=True)> _
     <Global.Ixtelix.Data.EntityMemberMetadataAttribute(FieldName:="DesType", Usage:=Global.Ixtelix.Data.Usage.Edit, MaxLength:=25)> _
     <Editable(True)> _
     <Browsable(True)> _
     Public Property DesType() As String
          Get
               Return Me.GetRowValue(Of String)("DesType", "")
          End Get
          Set(value As String)
               Me.SetRowValue(Of String)("DesType", value)
          End Set
     End Property

     ''' <summary>
     ''' Free-text description with a 500-character limit in the metadata. ToString appends it only
     ''' when it contains non-whitespace text.
     ''' </summary>
     <Global.System.ComponentModel.DisplayName("Behälterbeschreibung")> _
     <Global.System.ComponentModel.Description("Feld: Desc. Bio Grün am Strassenrand, etc. <caption=Behälterbeschreibung> <fielduse=edit> <prompt=Beschreibung des Behälters> <sort=3>")> _
     <Display(Name:="Behälterbeschreibung", Description:="Bio Grün am Strassenrand, etc.", ShortName:="Behälterbeschreibung", Prompt:="Beschreibung des Behälters", Order:=3, AutoGenerateField:=True, AutoGenerateFilter:=True)> _
     <Global.Ixtelix.Data.EntityMemberMetadataAttribute(FieldName:="Desc", Usage:=Global.Ixtelix.Data.Usage.Edit, MaxLength:=500)> _
     <Editable(True)> _
     <Browsable(True)> _
     Public Property Desc() As String
          Get
               Return Me.GetRowValue(Of String)("Desc")
          End Get
          Set(value As String)
               Me.SetRowValue(Of String)("Desc", value)
          End Set
     End Property

     ''' <summary>
     ''' DescF, DescI and DescE repeat the Desc pattern, each with its own column and the same
     ''' 500-character limit, at display orders 4, 5 and 6. None of them takes part in ToString or
     ''' in sorting.
     ''' </summary>
     <Global.System.ComponentModel.DisplayName("Behälterbeschreibung F")> _
    <Global.System.ComponentModel.Description("Feld: DescF. Bio Grün am Strassenrand, etc. <caption=Behälterbeschreibung F> <fielduse=edit> <prompt=Beschreibung des Behälters> <sort=4>")> _
    <Display(Name:="Behälterbeschreibung F", Description:="Bio Grün am Strassenrand, etc.", ShortName:="Behälterbeschreibung F", Prompt:="Beschreibung des Behälters", Order:=4, AutoGenerateField:=True, AutoGenerateFilter:=True)> _
    <Global.Ixtelix.Data.EntityMemberMetadataAttribute(FieldName:="DescF", Usage:=Global.Ixtelix.Data.Usage.Edit, MaxLength:=500)> _
    <Editable(True)> _
    <Browsable(True)> _
    Public Property DescF() As String
          Get
               Return Me.GetRowValue(Of String)("DescF")
          End Get
          Set(value As String)
               Me.SetRowValue(Of String)("DescF", value)
          End Set
     End Property

     ''' <summary>
     ''' Bound to the DescI column; apart from the column, caption and display order 5, it matches
     ''' DescF.
     ''' </summary>
     <Global.System.ComponentModel.DisplayName("Behälterbeschreibung I")> _
    <Global.System.ComponentModel.Description("Feld: DescI. Bio Grün am Strassenrand, etc. <caption=Behälterbeschreibung I> <fielduse=edit> <prompt=Beschreibung des Behälters> <sort=5>")> _
    <Display(Name:="Behälterbeschreibung I", Description:="Bio Grün am Strassenrand, etc.", ShortName:="Behälterbeschreibung I", Prompt:="Beschreibung des Behälters", Order:=5, AutoGenerateField:=True, AutoGenerateFilter:=True)> _
    <Global.Ixtelix.Data.EntityMemberMetadataAttribute(FieldName:="DescI", Usage:=Global.Ixtelix.Data.Usage.Edit, MaxLength:=500)> _
    <Editable(True)> _
    <Browsable(True)> _
    Public Property DescI() As String
          Get
               Return Me.GetRowValue(Of String)("DescI")
          End Get
          Set(value As String)
               Me.SetRowValue(Of String)("DescI", value)
          End Set
     End Property

     ''' <summary>
     ''' Bound to the DescE column with display order 6, the last of the description variants.
     ''' </summary>
     <Global.System.ComponentModel.DisplayName("Behälterbeschreibung E")> _
    <Global.System.ComponentModel.Description("Feld: DescE. Bio Grün am Strassenrand, etc. <caption=Behälterbeschreibung E> <fielduse=edit> <prompt=Beschreibung des Behälters> <sort=6>")> _
    <Display(Name:="Behälterbeschreibung E", Description:="Bio Grün am Strassenrand, etc.", ShortName:="Behälterbeschreibung E", Prompt:="Beschreibung des Behälters", Order:=6, AutoGenerateField:=True, AutoGenerateFilter:=True)> _
    <Global.Ixtelix.Data.EntityMemberMetadataAttribute(FieldName:="DescE", Usage:=Global.Ixtelix.Data.Usage.Edit, MaxLength:=500)> _
    <Editable(True)> _
    <Browsable(True)> _
    Public Property DescE() As String
          Get
               Return Me.GetRowValue(Of String)("DescE")
          End Get
          Set(value As String)
               Me.SetRowValue(Of String)("DescE", value)
          End Set
     End Property

     ''' <summary>
     ''' Remarks column with the largest limit in this class, 2000 characters; no other code in
     ''' these classes reads it.
     ''' </summary>
     <Global.System.ComponentModel.DisplayName("Bemerkungen")> _
     <Global.System.ComponentModel.Description("Feld: Notes. Possible comments <caption=Bemerkungen> <fielduse=edit> <prompt=Bemerkungen> <sort=7>")> _
     <Display(Name:="Bemerkungen", Description:="Possible comments", ShortName:="Bemerkungen", Prompt:="Bemerkungen", Order:=7, AutoGenerateField:=True, AutoGenerateFilter:=True)> _
     <Global.Ixtelix.Data.EntityMemberMetadataAttribute(FieldName:="Notes", Usage:=Global.Ixtelix.Data.Usage.Edit, MaxLength:=2000)> _
     <Editable(True)> _
     <Browsable(True)> _
     Public Property Notes() As String
          Get
               Return Me.GetRowValue(Of String)("Notes")
          End Get
          Set(value As String)
               Me.SetRowValue(Of String)("Notes", value)
          End Set
     End Property

     ''' <summary>
     ''' A nullable Integer, so a row can hold no value. Neither the getter nor the setter checks a
     ''' range, and the metadata sets no maximum.
     ''' </summary>
     <Global.System.ComponentModel.DisplayName("ID Grösse")> _
     <Global.System.ComponentModel.Description("Feld: IDType. Used from Balance for ID Typ big or small for pricing <caption=ID Grösse> <fielduse=edit> <prompt=Chipgrösse für Verrechnung> <sort=8>")> _
     <Display(Name:="ID Grösse", Description:="Used from Balance for ID Typ big or small for pricing", ShortName:="ID Grösse", Prompt:="Chipgrösse für Verrechnung", Order:=8, AutoGenerateField:=True, AutoGenerateFilter:=True)> _
     <Global.Ixtelix.Data.EntityMemberMetadataAttribute(FieldName:="IDType", Usage:=Global.Ixtelix.Data.Usage.Edit)> _
     <Editable(True)> _
     <Browsable(True)> _
     Public Property IDType() As Integer?
          Get
               Return Me.GetRowValue(Of Integer?)("IDType")
          End Get
          Set(value As Integer?)
               Me.SetRowValue(Of Integer?)("IDType", value)
          End Set
     End Property

#Region " Changecontrol "

     ''' <summary>
     ''' Read-only here because there is no setter; GetRowValue receives 1 January 1900 as an extra
     ''' argument. The metadata hides the field and excludes it from search and filter.
     ''' </summary>
     <Global.System.ComponentModel.DisplayName("Mutationsdatum")> _
     <Global.System.ComponentModel.Description("Feld: DateEdited. <caption=Mutationsdatum> <fielduse=hidden> <prompt=> <sort=10>")> _
     <Display(Name:="Mutationsdatum", ShortName:="Mutationsdatum", Order:=10, AutoGenerateField:=False, AutoGenerateFilter:=False)> _
     <Global.Ixtelix.Data.EntityMemberMetadataAttribute(FieldName:="DateEdited", Usage:=Global.Ixtelix.Data.Usage.Hidden, NoSearch:=True, NoFilter:=True)> _
     <Editable(True)> _
     <Browsable(True)> _
     Public ReadOnly Property DateEdited() As DateTime
          Get
               Return GetRowValue(Of DateTime)("DateEdited", New DateTime(1900, 1, 1))
          End Get
     End Property

     ''' <summary>
     ''' Read-only like DateEdited, with "sys" passed as the extra argument to GetRowValue and a
     ''' 25-character limit in the metadata.
     ''' </summary>
     <Global.System.ComponentModel.DisplayName("Erfasser")> _
     <Global.System.ComponentModel.Description("Feld: UserEdited. <caption=Erfasser> <fielduse=hidden> <prompt=Erfasser> <sort=11>")> _
     <Display(Name:="Erfasser", ShortName:="Erfasser", Prompt:="Erfasser", Order:=11, AutoGenerateField:=False, AutoGenerateFilter:=False)> _
     <Global.Ixtelix.Data.EntityMemberMetadataAttribute(FieldName:="UserEdited", Usage:=Global.Ixtelix.Data.Usage.Hidden, MaxLength:=25, NoSearch:=True, NoFilter:=True)> _
     <Editable(True)> _
     <Browsable(True)> _
     Public ReadOnly Property UserEdited() As String
          Get
               Return GetRowValue(Of String)("UserEdited", "sys")
          End Get
     End Property
#End Region

#End Region

#Region "Reference to Manager"
     ''' <summary>
     ''' Returns the same object as Manager; the Obsolete attribute makes the compiler warn any
     ''' caller that still uses this name.
     ''' </summary>
     <System.ComponentModel.Browsable(False)>
     <System.ComponentModel.ReadOnly(True)>
     <System.Obsolete("Bitte verwenden Sie ab sofort das Property " & ControlChars.Quote & "Manager" & ControlChars.Quote & "!" & ControlChars.NewLine &
                      "Please use the " & ControlChars.Quote & "Manager" & ControlChars.Quote & " property from now on!")>
     Public ReadOnly Property PartsManager As PartsManager
          Get
               Return Manager
          End Get
     End Property
#End Region
     ''' <summary>
     ''' Returns the instance itself, so a binding that works only through property names can reach
     ''' the whole ObjectType.
     ''' </summary>
     <Browsable(True)> _
     <[ReadOnly](True)> _
     Public ReadOnly Property Myself As ObjectType
          Get
               Return Me
          End Get
     End Property


End Class

''' <summary>
''' Collection of ObjectType rows built on the Table base class; its class attributes repeat the
''' table name, data table name and conflict option of ObjectType word for word.
''' </summary>
<Global.System.ComponentModel.DisplayName("Behältertypen")>
<Global.System.ComponentModel.Description("Tabelle: tblObjectTypes. Definitions like Mulde 10m3, Presscontainer 30t, Bio250Gruen, etc.")>
<Global.Ixtelix.Data.GridEditableAttribute(True)>
<Global.Ixtelix.Data.EntityClassMetadataAttribute(TableName:="tblObjectTypes", DataTableName:="ObjectTypes", ConflictOption:=Global.System.Data.ConflictOption.OverwriteChanges, FilteringOnServer:=True)>
Public Class ObjectTypes
     Inherits Gallanix.Dal.Table(Of ObjectType, PartsManager)

#Region " Find "
     ''' <summary>
     ''' Linear scan that returns the first item whose Key equals key, or Nothing when no item
     ''' matches or the table is empty. With duplicate keys, the earliest item in enumeration order
     ''' wins.
     ''' </summary>
     Public Function Find(ByVal key As System.Guid) As ObjectType
          Return Enumerable.FirstOrDefault(Enumerable.Where(Of ObjectType)(Me,
                                                                           Function(itm As ObjectType) itm.Key = key))
     End Function
#End Region

#Region " Constructors "
     ''' <summary>
     ''' Manager-only form, forwarded to the matching base constructor.
     ''' </summary>
     Friend Sub New(ByVal manager As PartsManager)
          MyBase.New(manager)
     End Sub

     ''' <summary>
     ''' Passes noLoadData unchanged to the base constructor of the same shape.
     ''' </summary>
     Friend Sub New(manager As PartsManager, noLoadData As Boolean)
          MyBase.New(manager, noLoadData)
     End Sub

     ''' <summary>
     ''' The DirectCast gives Nothing the type Object(), so the compiler binds to the base overload
     ''' whose second parameter is an Object array, followed by the filter and sort strings.
     ''' </summary>
     Friend Sub New(manager As PartsManager, filterExpression As String, sort As String)
          MyBase.New(manager, DirectCast(Nothing, Object()), filterExpression, sort)
     End Sub

     ''' <summary>
     ''' Same as the overload above, but with an empty sort string.
     ''' </summary>
     Friend Sub New(manager As PartsManager, filterExpression As String)
          MyBase.New(manager, DirectCast(Nothing, Object()), filterExpression, "")
     End Sub


     ''' <summary>
     ''' Builds the table from a delegate that yields ObjectType items, together with a sort string
     ''' and a source ObjectTypes list, all handed to the base as they are.
     ''' </summary>
     Friend Sub New(manager As PartsManager, getList As Func(Of IEnumerable(Of ObjectType)), sort As String, sourceList As ObjectTypes)
          MyBase.New(manager, getList, sort, sourceList)
     End Sub

     ''' <summary>
     ''' Delegate-based form with an empty sort string.
     ''' </summary>
     Friend Sub New(manager As PartsManager, getList As Func(Of IEnumerable(Of ObjectType)), sourceList As ObjectTypes)
          MyBase.New(manager, getList, "", sourceList)
     End Sub

#End Region

#Region "Reference to Manager"
     ''' <summary>
     ''' Obsolete alias for Me.Manager on the collection, mirroring the alias on the entity.
     ''' </summary>
     <System.ComponentModel.Browsable(False)>
     <System.ComponentModel.ReadOnly(True)>
     <System.Obsolete("Bitte verwenden Sie ab sofort das Property " & ControlChars.Quote & "Manager" & ControlChars.Quote & "!" & ControlChars.NewLine &
                      "Please use the " & ControlChars.Quote & "Manager" & ControlChars.Quote & " property from now on!")>
     Public ReadOnly Property PartsManager As PartsManager
          Get
               Return Me.Manager
          End Get
     End Property
#End Region

#Region " ItemByPk "
     ''' <summary>
     ''' Gets the object by the primary key.
     ''' </summary>
     ''' <param name="key"></param>
     ''' <returns></returns>
     ''' <remarks></remarks>
     Public Function ItemByPk(ByVal key As System.Guid) As ObjectType
          ' The Count guard makes an empty table return Nothing straight away. Otherwise it
          ' returns the first item whose Key equals key, using Object.Equals on the boxed Guids,
          ' which compares their values, or Nothing if no item matches.
          Return If(Me.Count > 0, _
                    System.Linq.Enumerable.FirstOrDefault(System.Linq.Enumerable.Where(Me, Function(itm) Object.Equals(itm.Key, key))), _
                    Nothing)
     End Function

#End Region


End Class

#End Region

#Region " ObjectUse "

<Global.System.ComponentModel.DisplayName("Behältergebrauch")> _
<Global.System.ComponentModel.Description("Tabelle: tblObjectUse. Table to define for what the object is used like Balance, Muldenleerung, Containerreinigung, etc. Reason is mainly to be able to select in list for the appropriate module")> _
<Global.Ixtelix.Data.GridEditableAttribute(True)> _
<Global.Ixtelix.Data.EntityClassMetadataAttribute(TableName:="tblObjectUse", DataTableName:="ObjectUse", ConflictOption:=Global.System.Data.ConflictOption.OverwriteChanges, FilteringOnServer:=True)> _
Partial Public Class ObjectUse
     Inherits Global.Ixtelix.Data.DataRowObject(Of PartsManager)

#Region " Constructors "
     Public Sub New()
     End Sub

#End Region

#Region "ChildObjects"

     ''' <summary>
     ''' Created lazily like ObjectType.ObjectItems and under the same relation name, but the
     ''' collection is constructed with this ObjectUse as its owner.
     ''' </summary>
     <ComponentModel.DisplayName("Behälter")>
     <ComponentModel.Browsable(False)>
     Public ReadOnly Property ObjectItems() As ObjectItems
          Get
               If Me.GetRelObject(Of ObjectItems)("ObjectItems") Is Nothing Then
                    Me.SetRelObject("ObjectItems", New ObjectItems(Manager, Me))
               End If
               Return Me.GetRelObject(Of ObjectItems)("ObjectItems")
          End Get
     End Property
#End Region

#Region "KeyProperty "

     ''' <summary>
     ''' Primary key of the use row: read-only, hidden from search and filter, and matched by
     ''' ObjectUses.ItemByPk.
     ''' </summary>
     <Global.System.ComponentModel.DisplayName("Key")> _
     <Global.System.ComponentModel.Description("Feld: Key. <caption=Key> <fielduse=hidden> <prompt=> <sort=1>")> _
     <Display(Name:="Key", ShortName:="Key", Order:=1, AutoGenerateField:=False, AutoGenerateFilter:=False)> _
     <Global.Ixtelix.Data.EntityMemberMetadataAttribute(FieldName:="Key", Usage:=Global.Ixtelix.Data.Usage.Hidden, NoSearch:=True, NoFilter:=True, IsPrimaryKey:=True)> _
     <Editable(True)> _
     <Browsable(False)> _
     Public ReadOnly Property Key() As System.Guid
          Get
               Return Me.GetRowValue(Of System.Guid)("Key")
          End Get
     End Property


#End Region

#Region "Attributes"

     ''' <summary>
     ''' Short code with a 10-character metadata limit, read with "" as an extra argument. ToString
     ''' returns it unchanged, so it is the text shown for an ObjectUse.
     ''' </summary>
     <Global.System.ComponentModel.DisplayName("Code")> _
     <Global.System.ComponentModel.Description("Feld: UseCode. <caption=Code> <fielduse=edit> <promptkurzbezeichnung=> <sort=2>")> _
     <Display(Name:="Code", ShortName:="Code", Order:=2, AutoGenerateField:=True, AutoGenerateFilter:=True)> _
     <Global.Ixtelix.Data.EntityMemberMetadataAttribute(FieldName:="UseCode", Usage:=Global.Ixtelix.Data.Usage.Edit, MaxLength:=10)> _
     <Editable(True)> _
     <Browsable(True)> _
     Public Property UseCode() As String
          Get
               Return Me.GetRowValue(Of String)("UseCode", "")
          End Get
          Set(value As String)
               Me.SetRowValue(Of String)("UseCode", value)
          End Set
     End Property


     ''' <summary>
     ''' Longer use description, limited to 250 characters in the metadata; ToString does not
     ''' include it.
     ''' </summary>
     <Global.System.ComponentModel.DisplayName("Beschreibung")> _
     <Global.System.ComponentModel.Description("Feld: UseDesc. <caption=Beschreibung> <fielduse=edit> <prompt=Gebrauchsbeschreibung> <sort=3>")> _
     <Display(Name:="Beschreibung", ShortName:="Beschreibung", Prompt:="Gebrauchsbeschreibung", Order:=3, AutoGenerateField:=True, AutoGenerateFilter:=True)> _
     <Global.Ixtelix.Data.EntityMemberMetadataAttribute(FieldName:="UseDesc", Usage:=Global.Ixtelix.Data.Usage.Edit, MaxLength:=250)> _
     <Editable(True)> _
     <Browsable(True)> _
     Public Property UseDesc() As String
          Get
               Return Me.GetRowValue(Of String)("UseDesc")
          End Get
          Set(value As String)
               Me.SetRowValue(Of String)("UseDesc", value)
          End Set
     End Property


#Region " Changecontrol "

     ''' <summary>
     ''' Unlike ObjectType.DateEdited, this one is marked View and not editable, with
     ''' AutoGenerateField on, so the metadata asks for it to be shown but not changed. The getter
     ''' still passes 1 January 1900 as an extra argument.
     ''' </summary>
     <Global.System.ComponentModel.DisplayName("Aenderungsdatum")> _
     <Global.System.ComponentModel.Description("Feld: DateEdited. <caption=Aenderungsdatum> <fielduse=view> <prompt=Aenderungsdatum> <sort=5>")> _
     <Display(Name:="Aenderungsdatum", ShortName:="Aenderungsdatum", Prompt:="Aenderungsdatum", Order:=5, AutoGenerateField:=True, AutoGenerateFilter:=True)> _
     <Global.Ixtelix.Data.EntityMemberMetadataAttribute(FieldName:="DateEdited", Usage:=Global.Ixtelix.Data.Usage.View)> _
     <Editable(False)> _
     <Browsable(True)> _
     Public ReadOnly Property DateEdited() As DateTime
          Get
               Return GetRowValue(Of DateTime)("DateEdited", New DateTime(1900, 1, 1))
          End Get
     End Property


     ''' <summary>
     ''' View-only editor name, read with "sys" as the extra argument and limited to 25 characters
     ''' in the metadata.
     ''' </summary>
     <Global.System.ComponentModel.DisplayName("Erfasser")> _
     <Global.System.ComponentModel.Description("Feld: UserEdited. <caption=Erfasser> <fielduse=view> <prompt=Erfasser> <sort=6>")> _
     <Display(Name:="Erfasser", ShortName:="Erfasser", Prompt:="Erfasser", Order:=6, AutoGenerateField:=True, AutoGenerateFilter:=True)> _
     <Global.Ixtelix.Data.EntityMemberMetadataAttribute(FieldName:="UserEdited", Usage:=Global.Ixtelix.Data.Usage.View, MaxLength:=25)> _
     <Editable(False)> _
     <Browsable(True)> _
     Public ReadOnly Property UserEdited() As String
          Get
               Return GetRowValue(Of String)("UserEdited", "sys")
          End Get
     End Property

#End Region

#End Region

#Region "Reference to Manager"
     ''' <summary>
     ''' Obsolete alias for Manager; the attribute makes the compiler warn callers.
     ''' </summary>
     <System.ComponentModel.Browsable(False)>
     <System.ComponentModel.ReadOnly(True)>
     <System.Obsolete("Bitte verwenden Sie ab sofort das Property " & ControlChars.Quote & "Manager" & ControlChars.Quote & "!" & ControlChars.NewLine &
                      "Please use the " & ControlChars.Quote & "Manager" & ControlChars.Quote & " property from now on!")>
     Public ReadOnly Property PartsManager As PartsManager
          Get
               Return Manager
          End Get
     End Property
#End Region
     ''' <summary>
     ''' Exposes this ObjectUse itself as a read-only property.
     ''' </summary>
     <Browsable(True)> _
     <[ReadOnly](True)> _
   Public ReadOnly Property Myself As ObjectUse
          Get
               Return Me
          End Get
     End Property

End Class

''' <summary>
''' Collection of ObjectUse rows; its attributes repeat those of ObjectUse, and its constructors
''' follow the same pattern as those of ObjectTypes.
''' </summary>
<Global.System.ComponentModel.DisplayName("Behältergebrauch")> _
<Global.System.ComponentModel.Description("Tabelle: tblObjectUse. Table to define for what the object is used like Balance, Muldenleerung, Containerreinigung, etc. Reason is mainly to be able to select in list for the appropriate module")> _
<Global.Ixtelix.Data.GridEditableAttribute(True)> _
<Global.Ixtelix.Data.EntityClassMetadataAttribute(TableName:="tblObjectUse", DataTableName:="ObjectUse", ConflictOption:=Global.System.Data.ConflictOption.OverwriteChanges, FilteringOnServer:=True)> _
Public Class ObjectUses
     Inherits Gallanix.Dal.Table(Of ObjectUse, PartsManager)

#Region " Constructors "
     ''' <summary>
     ''' Manager-only form, forwarded to the matching base constructor.
     ''' </summary>
     Friend Sub New(ByVal manager As PartsManager)
          MyBase.New(manager)
     End Sub

     ''' <summary>
     ''' Passes noLoadData through unchanged.
     ''' </summary>
     Friend Sub New(manager As PartsManager, noLoadData As Boolean)
          MyBase.New(manager, noLoadData)
     End Sub

     ''' <summary>
     ''' DirectCast(Nothing, Object()) fixes which base overload is called, as in ObjectTypes.
     ''' </summary>
     Friend Sub New(manager As PartsManager, filterExpression As String, sort As String)
          MyBase.New(manager, DirectCast(Nothing, Object()), filterExpression, sort)
     End Sub

     Friend Sub New(manager As PartsManager, filterExpression As String)
          MyBase.New(manager, DirectCast(Nothing, Object()), filterExpression, "")
     End Sub

     ''' <summary>
     ''' getList, sort and sourceList are handed to the base unchanged; the overload below passes an
     ''' empty sort instead.
     ''' </summary>
     Friend Sub New(manager As PartsManager, getList As Func(Of IEnumerable(Of ObjectUse)), sort As String, sourceList As ObjectUses)
          MyBase.New(manager, getList, sort, sourceList)
     End Sub

     Friend Sub New(manager As PartsManager, getList As Func(Of IEnumerable(Of ObjectUse)), sourceList As ObjectUses)
          MyBase.New(manager, getList, "", sourceList)
     End Sub

#End Region

#Region "Reference to Manager"
     <System.ComponentModel.Browsable(False)>
     <System.ComponentModel.ReadOnly(True)>
     <System.Obsolete("Bitte verwenden Sie ab sofort das Property " & ControlChars.Quote & "Manager" & ControlChars.Quote & "!" & ControlChars.NewLine &
                      "Please use the " & ControlChars.Quote & "Manager" & ControlChars.Quote & " property from now on!")>
     Public ReadOnly Property PartsManager As PartsManager
          Get
               Return Me.Manager
          End Get
     End Property
#End Region

#Region " ItemByPk "
     ''' <summary>
     ''' Gets the object by the primary key.
     ''' </summary>
     ''' <param name="key"></param>
     ''' <returns></returns>
     ''' <remarks></remarks>
     Public Function ItemByPk(ByVal key As System.Guid) As ObjectUse
          ' After the Count guard, returns the first item whose Key matches by Object.Equals. It
          ' returns Nothing for an empty table or when no key matches. With duplicate keys, the
          ' first item in enumeration order is returned.
          Return If(Me.Count > 0, _
                    System.Linq.Enumerable.FirstOrDefault(System.Linq.Enumerable.Where(Me, Function(itm) Object.Equals(itm.Key, key))), _
                    Nothing)
     End Function

#End Region


End Class

#End Region

#Region " OrderTypes "

<Global.System.ComponentModel.DisplayName("Ordertypen")> _
<Global.System.ComponentModel.Description("Tabelle: tblOrderTypes. table of basedata of ordertype to be used on several places")> _
<Global.Ixtelix.Data.GridEditableAttribute(True)> _
<Global.Ixtelix.Data.EntityClassMetadataAttribute(TableName:="tblOrderTypes", DataTableName:="OrderTypes", ConflictOption:=Global.System.Data.ConflictOption.OverwriteChanges, FilteringOnServer:=True)> _
Partial Public Class OrderType
     Inherits Global.Ixtelix.Data.DataRowObject(Of PartsManager)


#Region " Constructors "
     Public Sub New()
     End Sub

#End Region

#Region "KeyProperty "

     ''' <summary>
     ''' Primary key of the order type: read-only and hidden from search and filter.
     ''' </summary>
     <Global.System.ComponentModel.DisplayName("Key")> _
     <Global.System.ComponentModel.Description("Feld: Key. <caption=Key> <fielduse=hidden> <prompt=> <sort=1>")> _
     <Display(Name:="Key", ShortName:="Key", Order:=1, AutoGenerateField:=False, AutoGenerateFilter:=False)> _
     <Global.Ixtelix.Data.EntityMemberMetadataAttribute(FieldName:="Key", Usage:=Global.Ixtelix.Data.Usage.Hidden, NoSearch:=True, NoFilter:=True, IsPrimaryKey:=True)> _
     <Editable(True)> _
     <Browsable(False)> _
     Public ReadOnly Property Key() As System.Guid
          Get
               Return Me.GetRowValue(Of System.Guid)("Key")
          End Get
     End Property

#End Region

#Region "Attributes"

     ''' <summary>
     ''' Marked both Usage.Mandatory and Required, with a 35-character limit. The Validating
     ''' override returns True, so this class does not check the value itself; any enforcement comes
     ''' from code that reads these attributes. ToString returns this value.
     ''' </summary>
     <Global.System.ComponentModel.DisplayName("Bestelltypus")> _
     <Global.System.ComponentModel.Description("Feld: Name. Name of ordertype <caption=Bestelltypus> <fielduse=mand> <prompt=Name des Bestelltyps> <sort=2>")> _
     <Display(Name:="Bestelltypus", Description:="Name of ordertype", ShortName:="Bestelltypus", Prompt:="Name des Bestelltyps", Order:=2, AutoGenerateField:=True, AutoGenerateFilter:=True)> _
     <Global.Ixtelix.Data.EntityMemberMetadataAttribute(FieldName:="Name", Usage:=Global.Ixtelix.Data.Usage.Mandatory, MaxLength:=35)> _
     <Editable(True)> _
     <System.ComponentModel.DataAnnotations.Required()>
     <Browsable(True)> _
     Public Property Name() As String
          Get
               Return Me.GetRowValue(Of String)("Name")
          End Get
          Set(value As String)
               Me.SetRowValue(Of String)("Name", value)
          End Set
     End Property

     ''' <summary>
     ''' Notes or description with a 255-character metadata limit, read with no extra argument.
     ''' </summary>
     <Global.System.ComponentModel.DisplayName("Beschreibung")> _
     <Global.System.ComponentModel.Description("Feld: Desc. Description oif ordertype <caption=Beschreibung> <fielduse=edit> <prompt=Notizen / Beschreibung> <sort=3>")> _
     <Display(Name:="Beschreibung", Description:="Description oif ordertype", ShortName:="Beschreibung", Prompt:="Notizen / Beschreibung", Order:=3, AutoGenerateField:=True, AutoGenerateFilter:=True)> _
     <Global.Ixtelix.Data.EntityMemberMetadataAttribute(FieldName:="Desc", Usage:=Global.Ixtelix.Data.Usage.Edit, MaxLength:=255)> _
     <Editable(True)> _
     <Browsable(True)> _
     Public Property Desc() As String
          Get
               Return Me.GetRowValue(Of String)("Desc")
          End Get
          Set(value As String)
               Me.SetRowValue(Of String)("Desc", value)
          End Set
     End Property


     ''' <summary>
     ''' Active flag read with True as the extra argument to GetRowValue; it is the only Boolean
     ''' field in this file.
     ''' </summary>
     <Global.System.ComponentModel.DisplayName("Aktiv")> _
     <Global.System.ComponentModel.Description("Feld: IsActiv. <caption=Aktiv> <fielduse=edit> <prompt=Bestelltypus aktiv> <sort=4>")> _
     <Display(Name:="Aktiv", ShortName:="Aktiv", Prompt:="Bestelltypus aktiv", Order:=4, AutoGenerateField:=True, AutoGenerateFilter:=True)> _
     <Global.Ixtelix.Data.EntityMemberMetadataAttribute(FieldName:="IsActiv", Usage:=Global.Ixtelix.Data.Usage.Edit)> _
     <Editable(True)> _
     <Browsable(True)> _
     Public Property IsActiv() As Boolean
          Get
               Return Me.GetRowValue(Of Boolean)("IsActiv", True)
          End Get
          Set(value As Boolean)
               Me.SetRowValue(Of Boolean)("IsActiv", value)
          End Set
     End Property


#Region " Changecontrol "

     ''' <summary>
     ''' Unlike the other two DateEdited properties, this one is a nullable DateTime read with no
     ''' extra argument, so callers have to check HasValue before using it.
     ''' </summary>
     <Global.System.ComponentModel.DisplayName("Aenderungsdatum")> _
     <Global.System.ComponentModel.Description("Feld: DateEdited. <caption=Aenderungsdatum> <fielduse=view> <prompt=Aenderungsdatum> <sort=6>")> _
     <Display(Name:="Aenderungsdatum", ShortName:="Aenderungsdatum", Prompt:="Aenderungsdatum", Order:=6, AutoGenerateField:=True, AutoGenerateFilter:=True)> _
     <Global.Ixtelix.Data.EntityMemberMetadataAttribute(FieldName:="DateEdited", Usage:=Global.Ixtelix.Data.Usage.View)> _
     <Editable(False)> _
     <Browsable(True)> _
     Public ReadOnly Property DateEdited() As Global.System.Nullable(Of DateTime)
          Get
               Return Me.GetRowValue(Of Global.System.Nullable(Of DateTime))("DateEdited")
          End Get
     End Property

     ''' <summary>
     ''' Read-only editor name, with "sys" as the extra argument and a 25-character metadata limit.
     ''' </summary>
     <Global.System.ComponentModel.DisplayName("Erfasser")> _
     <Global.System.ComponentModel.Description("Feld: UserEdited. <caption=Erfasser> <fielduse=view> <prompt=Erfasser> <sort=7>")> _
     <Display(Name:="Erfasser", ShortName:="Erfasser", Prompt:="Erfasser", Order:=7, AutoGenerateField:=True, AutoGenerateFilter:=True)> _
     <Global.Ixtelix.Data.EntityMemberMetadataAttribute(FieldName:="UserEdited", Usage:=Global.Ixtelix.Data.Usage.View, MaxLength:=25)> _
     <Editable(False)> _
     <Browsable(True)> _
     Public ReadOnly Property UserEdited() As String
          Get
               Return Me.GetRowValue(Of String)("UserEdited", "sys")
          End Get
     End Property

#End Region

#End Region


#Region "Reference to Manager"
     ''' <summary>
     ''' Obsolete alias for Manager, as on the other two entities.
     ''' </summary>
     <System.ComponentModel.Browsable(False)>
     <System.ComponentModel.ReadOnly(True)>
     <System.Obsolete("Bitte verwenden Sie ab sofort das Property " & ControlChars.Quote & "Manager" & ControlChars.Quote & "!" & ControlChars.NewLine &
                      "Please use the " & ControlChars.Quote & "Manager" & ControlChars.Quote & " property from now on!")>
     Public ReadOnly Property PartsManager As PartsManager
          Get
               Return Manager
          End Get
     End Property
#End Region
     ''' <summary>
     ''' Returns this OrderType itself, read-only.
     ''' </summary>
     <Browsable(True)> _
     <[ReadOnly](True)> _
   Public ReadOnly Property Myself As OrderType
          Get
               Return Me
          End Get
     End Property

End Class

#End Region
