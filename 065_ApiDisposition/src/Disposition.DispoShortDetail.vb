' Maps rows of tblDispoShortDetail to DispoShortDetail objects and groups them in the
' DispoShortDetails collection, both built on the Gallanix.Dal row and table base classes. Each
' row holds a mandatory type code, a text and an amount, plus optional foreign keys to a
' DispoShort, a DispoShortPart and a DispoShortObject. Each key has a hidden Guid property for the
' column and a visible property that looks up and caches the related object through the Manager. A
' collection is either loaded with a plain filter or built for one parent, in which case it
' filters on that parent's key and remembers the parent. InsertItemCore then writes the parent's
' key into every inserted item before the base insert, so new children stay linked.
Imports System.ComponentModel
Imports System.ComponentModel.DataAnnotations
Imports Gallanix.Dal
Imports Ixtelix.Data

''' <summary>
''' Binds the class to table tblDispoShortDetail and data table DispoShortDetail.
''' ConflictOption.OverwriteChanges is the System.Data option under which ADO.NET updates match rows
''' by key alone, so the last write wins; the collection class below carries the same metadata.
''' </summary>
<DisplayName("Behälter und/oder Artikel"), Description("Tabelle: tblDispoShortDetail. Table storing details of disposhort if there are more then one record selected either in objects or parts"), GridEditable(True), EntityClassMetadata(TableName:="tblDispoShortDetail", DataTableName:="DispoShortDetail", ConflictOption:=ConflictOption.OverwriteChanges, FilteringOnServer:=True)>
Public Class DispoShortDetail
	Inherits DataRowObject(Of DispositionManager)

	''' <summary>
	''' EntryText has no default in its getter, yet this returns "" for a row whose text
	''' column is null.
	''' </summary>
	Public Overrides Function ToString() As String
		Return Me.EntryText
	End Function

	''' <summary>
	''' Returns True without checking anything, so Required and MaxLength on the fields are the only
	''' rules declared for this row here.
	''' </summary>
	Protected Overrides Function Validating() As Boolean
		Return True
	End Function

	''' <summary>
	''' Does no extra work around a delete and reports success, so deleting a detail does not touch
	''' its DispoShortRelations here.
	''' </summary>
	Protected Overrides Function DeleteReferenceData() As Boolean
		Return True
	End Function

	''' <summary>
	''' Saves no related data; child DispoShortRelations rows are not written as part of this row's
	''' save.
	''' </summary>
	Protected Overrides Function SaveReferenceData() As Boolean
		Return True
	End Function

#Region "Relations"


	<DisplayName("Table for 1:n relation for parts & objects"), Browsable(False)> _
	Public ReadOnly Property DispoShortRelations As DispoShortRelations
		Get
			' Creates the child collection on first access and caches it under
			' "DispoShortRelations", so later reads return the same instance and its pending
			' changes; passing Me makes this row its parent.
			If GetRelObject(Of DispoShortRelations)("DispoShortRelations") Is Nothing Then SetRelObject("DispoShortRelations", New DispoShortRelations(Manager, Me))
			Return GetRelObject(Of DispoShortRelations)("DispoShortRelations")
		End Get
	End Property

#End Region

#Region "Fields"


	<DisplayName("Key"), Display(Name:="Key", ShortName:="Key", Prompt:="Key", Order:=1, AutoGenerateField:=False, AutoGenerateFilter:=False), EntityMemberMetadata(FieldName:="Key", Usage:=Usage.Hidden, NoSearch:=True, NoFilter:=True, IsPrimaryKey:=True), Description("Feld: Key. <caption=Key> <fielduse=hidden> <prompt=Key> <nosearch> <nofilter> <sort=1>"), Editable(True), Browsable(False)>
	Public ReadOnly Property Key As Guid
		Get
			' Read-only and non-nullable: the primary key is never set through this class.
			Return GetRowValue(Of Guid)("Key")
		End Get
	End Property

	''' <summary>
	''' This property and DispoShort below map the same DispoShortKey column; this one holds the raw
	''' key and is hidden (Browsable and AutoGenerateField False), the other is the visible column
	''' at Order 2.
	''' </summary>
	<DisplayName("Relation"), Display(Name:="Relation", Description:="relation to disposhort", ShortName:="Relation", Prompt:="Relation zu tbl DispoShort", AutoGenerateField:=False, AutoGenerateFilter:=False), EntityMemberMetadata(FieldName:="DispoShortKey", Usage:=Usage.Edit, NoSearch:=True, NoFilter:=True, IsForeignKey:=True, PkTableName:="tblDispoShort", PkFieldName:="Key"), Description("Feld: DispoShortKey. relation to disposhort <caption=Relation> <fielduse=edit> <prompt=Relation zu tbl DispoShort> <sort=2>"), Editable(False), Browsable(False)>
	Public Property DispoShortKey As Guid?
		Get
			Return GetRowValue(Of Guid?)("DispoShortKey")
		End Get
		Set(value As Guid?)
			' The third argument is the same name the DispoShort property uses with GetRelObject
			' and SetRelObject, tying the key to that cached object.
			SetRowValue(Of Guid?)("DispoShortKey", value, "DispoShort")
		End Set
	End Property


	<DisplayName("Relation"), Display(Name:="Relation", Description:="relation to disposhort", ShortName:="Relation", Prompt:="Relation zu tbl DispoShort", Order:=2, AutoGenerateField:=True, AutoGenerateFilter:=True), EntityMemberMetadata(FieldName:="DispoShortKey", Usage:=Usage.Edit, NoSearch:=True, IsForeignKey:=True, PkTableName:="tblDispoShort", PkFieldName:="Key"), Description("Feld: DispoShortKey. relation to disposhort <caption=Relation> <fielduse=edit> <prompt=Relation zu tbl DispoShort> <sort=2>"), Editable(True), Browsable(True)>
	Public ReadOnly Property DispoShort As DispoShort
		Get
			' Single-line nested If: with nothing cached and no Manager it returns Nothing and
			' caches nothing; otherwise it searches Manager.DispoShorts by Key. If that search
			' yields Nothing, for instance because DispoShortKey is null, the cache stays empty
			' and the search runs again on the next read.
			If GetRelObject(Of DispoShort)("DispoShort") Is Nothing Then If Manager Is Nothing Then Return Nothing Else SetRelObject("DispoShort", Manager.DispoShorts.FindItem("Key", Me.DispoShortKey))
			Return GetRelObject(Of DispoShort)("DispoShort")
		End Get
	End Property


	''' <summary>
	''' The prompt defines the codes: 1 for a container (Behälter), 2 for an article (Artikel). The
	''' type is nullable, but Required and Usage.Mandatory mark it as needed before saving.
	''' </summary>
	<DisplayName("EntryTypeKey"), Display(Prompt:="Eintragstyp (1=Behälter;2=Artikel)", Order:=3, AutoGenerateField:=True, AutoGenerateFilter:=False), EntityMemberMetadata(FieldName:="EntryTypeKey", Usage:=Usage.Mandatory, NoSearch:=True, NoFilter:=True), Description("Feld: EntryTypeKey. <caption=> <fielduse=mand> <prompt=Eintragstyp (1=Behälter;2=Artikel)> <nosearch> <nofilter> <sort=3>"), Editable(True), [Required], Browsable(True)>
	Public Property EntryTypeKey As Integer?
		Get
			Return GetRowValue(Of Integer?)("EntryTypeKey")
		End Get
		Set(value As Integer?)
			SetRowValue(Of Integer?)("EntryTypeKey", value)
		End Set
	End Property


	''' <summary>
	''' Mandatory text of at most 50 characters; the getter passes no default, unlike UserEdited.
	''' </summary>
	<DisplayName("Beschreibung"), Display(Name:="Beschreibung", Description:="either copied from tblshortobject or ...parts", ShortName:="Beschreibung", Prompt:="Beschreibung von Basisdatentabelle", Order:=4, AutoGenerateField:=True, AutoGenerateFilter:=True), Description("Feld: EntryText. either copied from tblshortobject or ...parts <caption=Beschreibung> <fielduse=mand> <prompt=Beschreibung von Basisdatentabelle> <sort=4>"), Editable(True), [Required], Browsable(True), EntityMemberMetadata(FieldName:="EntryText", Usage:=Usage.Mandatory, MaxLength:=50)>
	Public Property EntryText As String
		Get
			Return GetRowValue(Of String)("EntryText")
		End Get
		Set(value As String)
			SetRowValue(Of String)("EntryText", value)
		End Set
	End Property

	<DisplayName("Relation"), Display(Name:="Relation", Description:="copied from tbl shortparts", ShortName:="Relation", Prompt:="Reelation zu Artikel", AutoGenerateField:=False, AutoGenerateFilter:=False), EntityMemberMetadata(FieldName:="DispoShortPartKey", Usage:=Usage.Edit, NoSearch:=True, NoFilter:=True, IsForeignKey:=True, PkTableName:="tblDispoShortParts", PkFieldName:="Key"), Description("Feld: DispoShortPartKey. copied from tbl shortparts <caption=Relation> <fielduse=edit> <prompt=Reelation zu Artikel> <sort=5>"), Editable(False), Browsable(False)>
	Public Property DispoShortPartKey As Guid?
		Get
			Return GetRowValue(Of Guid?)("DispoShortPartKey")
		End Get
		Set(value As Guid?)
			' Same pattern as DispoShortKey: the name "DispoShortPart" links this key to the
			' cached object of the DispoShortPart property.
			SetRowValue(Of Guid?)("DispoShortPartKey", value, "DispoShortPart")
		End Set
	End Property


	<DisplayName("Relation"), Display(Name:="Relation", Description:="copied from tbl shortparts", ShortName:="Relation", Prompt:="Reelation zu Artikel", Order:=5, AutoGenerateField:=True, AutoGenerateFilter:=True), EntityMemberMetadata(FieldName:="DispoShortPartKey", Usage:=Usage.Edit, NoSearch:=True, IsForeignKey:=True, PkTableName:="tblDispoShortParts", PkFieldName:="Key"), Description("Feld: DispoShortPartKey. copied from tbl shortparts <caption=Relation> <fielduse=edit> <prompt=Reelation zu Artikel> <sort=5>"), Editable(True), Browsable(True)>
	Public ReadOnly Property DispoShortPart As DispoShortPart
		Get
			' Looks up Manager.DispoShortParts by Key the same way as DispoShort; a missing
			' Manager returns Nothing and a failed lookup is retried on every read.
			If GetRelObject(Of DispoShortPart)("DispoShortPart") Is Nothing Then If Manager Is Nothing Then Return Nothing Else SetRelObject("DispoShortPart", Manager.DispoShortParts.FindItem("Key", Me.DispoShortPartKey))
			Return GetRelObject(Of DispoShortPart)("DispoShortPart")
		End Get
	End Property

	<DisplayName("Relation"), Display(Name:="Relation", Description:="copied from tbl shortobject", ShortName:="Relation", Prompt:="Reelation zu Behälter", AutoGenerateField:=False, AutoGenerateFilter:=False), EntityMemberMetadata(FieldName:="DispoShortObjectKey", Usage:=Usage.Edit, NoSearch:=True, NoFilter:=True, IsForeignKey:=True, PkTableName:="tblDispoShortObjects", PkFieldName:="Key"), Description("Feld: DispoShortObjectKey. copied from tbl shortobject <caption=Relation> <fielduse=edit> <prompt=Reelation zu Behälter> <sort=6>"), Editable(False), Browsable(False)>
	Public Property DispoShortObjectKey As Guid?
		Get
			Return GetRowValue(Of Guid?)("DispoShortObjectKey")
		End Get
		Set(value As Guid?)
			' The name "DispoShortObject" links this key to the cached object of the
			' DispoShortObject property.
			SetRowValue(Of Guid?)("DispoShortObjectKey", value, "DispoShortObject")
		End Set
	End Property


	<DisplayName("Relation"), Display(Name:="Relation", Description:="copied from tbl shortobject", ShortName:="Relation", Prompt:="Reelation zu Behälter", Order:=6, AutoGenerateField:=True, AutoGenerateFilter:=True), EntityMemberMetadata(FieldName:="DispoShortObjectKey", Usage:=Usage.Edit, NoSearch:=True, IsForeignKey:=True, PkTableName:="tblDispoShortObjects", PkFieldName:="Key"), Description("Feld: DispoShortObjectKey. copied from tbl shortobject <caption=Relation> <fielduse=edit> <prompt=Reelation zu Behälter> <sort=6>"), Editable(True), Browsable(True)>
	Public ReadOnly Property DispoShortObject As DispoShortObject
		Get
			' Looks up Manager.DispoShortObjects by Key; same caching and retry behaviour as
			' DispoShort.
			If GetRelObject(Of DispoShortObject)("DispoShortObject") Is Nothing Then If Manager Is Nothing Then Return Nothing Else SetRelObject("DispoShortObject", Manager.DispoShortObjects.FindItem("Key", Me.DispoShortObjectKey))
			Return GetRelObject(Of DispoShortObject)("DispoShortObject")
		End Get
	End Property


	''' <summary>
	''' Nullable Integer with no getter default, so a null column reads as Nothing even though the
	''' field is Required.
	''' </summary>
	<DisplayName("Anzahl"), Display(Name:="Anzahl", Description:="Amount default is one", ShortName:="Anzahl", Prompt:="Anzahl", Order:=7, AutoGenerateField:=True, AutoGenerateFilter:=True), Description("Feld: Amount. Amount default is one <caption=Anzahl> <fielduse=mand> <prompt=Anzahl> <sort=7>"), Editable(True), [Required], Browsable(True), EntityMemberMetadata(FieldName:="Amount", Usage:=Usage.Mandatory)>
	Public Property Amount As Integer?
		Get
			Return GetRowValue(Of Integer?)("Amount")
		End Get
		Set(value As Integer?)
			SetRowValue(Of Integer?)("Amount", value)
		End Set
	End Property

	''' <summary>
	''' View-only and nullable; the "g" format shows a short date with short time.
	''' </summary>
	<DisplayName("Aenderungsdatum"), Display(Name:="Aenderungsdatum", ShortName:="Aenderungsdatum", Prompt:="Aenderungsdatum", Order:=9, AutoGenerateField:=True, AutoGenerateFilter:=False), EntityMemberMetadata(FieldName:="DateEdited", Usage:=Usage.View, Format:="g", NoSearch:=True, NoFilter:=True), Description("Feld: DateEdited. <caption=Aenderungsdatum> <fielduse=view> <prompt=Aenderungsdatum> <nosearch> <nofilter> <format=g> <sort=9>"), Editable(False), Browsable(True)>
	Public ReadOnly Property DateEdited As DateTime?
		Get
			Return GetRowValue(Of DateTime?)("DateEdited")
		End Get
	End Property

	<DisplayName("Erfasser"), Display(Name:="Erfasser", ShortName:="Erfasser", Prompt:="Erfasser", Order:=10, AutoGenerateField:=True, AutoGenerateFilter:=False), EntityMemberMetadata(FieldName:="UserEdited", Usage:=Usage.View, MaxLength:=25, NoSearch:=True, NoFilter:=True), Description("Feld: UserEdited. <caption=Erfasser> <fielduse=view> <prompt=Erfasser> <nosearch> <nofilter> <sort=10>"), Editable(False), Browsable(True)>
	Public ReadOnly Property UserEdited As String
		Get
			' A null column reads as "sys".
			Return GetRowValue(Of String)("UserEdited", "sys")
		End Get
	End Property

#End Region

#Region "Obsolete - for VBScript compatibility"

	<Obsolete("Bitte verwenden Sie ab sofort das Property ""Manager""!" & vbCrLf & "Please use the ""Manager"" property from now on!"), Browsable(False), [ReadOnly](True)>
	Public Overloads ReadOnly Property DispositionManager As DispositionManager
		Get
			' Returns the same object as Manager; kept only as an older name for it.
			Return Manager
		End Get
	End Property
#End Region

#Region "Custom code goes here..."

	<Browsable(True), [ReadOnly](True)>
	Public ReadOnly Property Myself() As DispoShortDetail
		Get
			' Returns the row itself, so a binding or grid column can reach the whole object
			' through a property.
			Return Me
		End Get
	End Property
#End Region

End Class


#Region "Class DispoShortDetails"

''' <summary>
''' A collection of DispoShortDetail rows tied to a DispositionManager; the constructors are Friend,
''' so instances come from this assembly, mostly through the parent-bound constructors below.
''' </summary>
<DisplayName("Behälter und/oder Artikel"), Description("Tabelle: tblDispoShortDetail. Table storing details of disposhort if there are more then one record selected either in objects or parts"), GridEditable(True), EntityClassMetadata(TableName:="tblDispoShortDetail", DataTableName:="DispoShortDetail", ConflictOption:=ConflictOption.OverwriteChanges, FilteringOnServer:=True)>
Public Class DispoShortDetails
	Inherits Gallanix.Dal.Table(Of DispoShortDetail, DispositionManager)

	Friend Sub New(manager As DispositionManager)
		MyBase.New(manager)
	End Sub

	Friend Sub New(manager As DispositionManager, noLoadData As Boolean)
		MyBase.New(manager, noLoadData)
	End Sub

	Friend Sub New(manager As DispositionManager, filterExpression As String, sort As String)
		' Nothing is passed for the list delegate, so rows are selected only by the filter
		' expression and ordered by sort.
		MyBase.New(manager, Nothing, filterExpression, sort)
	End Sub

	Friend Sub New(manager As DispositionManager, filterExpression As String)
		' Same as the previous constructor with an empty sort string.
		MyBase.New(manager, Nothing, filterExpression, "")
	End Sub

	Friend Sub New(manager As DispositionManager, getList As Func(Of IEnumerable(Of DispoShortDetail)), sort As String, sourceList As DispoShortDetails)
		' Builds the collection from getList instead of a filter, with sourceList passed on to the
		' base table.
		MyBase.New(manager, getList, sort, sourceList)
	End Sub

	Friend Sub New(manager As DispositionManager, getList As Func(Of IEnumerable(Of DispoShortDetail)), sourceList As DispoShortDetails)
		MyBase.New(manager, getList, "", sourceList)
	End Sub

#Region "Relations"

	Friend Sub New(manager As DispositionManager, dispoShort As DispoShort)
		' Filters on the parent's key, e.g. a key "aaaa…" gives "([DispoShortKey] = 'aaaa…')";
		' dispoShort must not be Nothing or reading .Key throws. SetParentObj records the parent
		' for InsertItemCore.
		MyBase.New(manager, Nothing, "([DispoShortKey] = '" & dispoShort.Key.ToString() & "')", "")
		SetParentObj(Of DispoShort)("DispoShort", dispoShort)
	End Sub


	Friend Sub New(manager As DispositionManager, dispoShortObject As DispoShortObject)
		' Same as the DispoShort constructor, filtering on DispoShortObjectKey and recording the
		' object parent.
		MyBase.New(manager, Nothing, "([DispoShortObjectKey] = '" & dispoShortObject.Key.ToString() & "')", "")
		SetParentObj(Of DispoShortObject)("DispoShortObject", dispoShortObject)
	End Sub


	Friend Sub New(manager As DispositionManager, dispoShortPart As DispoShortPart)
		' Same again for DispoShortPartKey and the part parent.
		MyBase.New(manager, Nothing, "([DispoShortPartKey] = '" & dispoShortPart.Key.ToString() & "')", "")
		SetParentObj(Of DispoShortPart)("DispoShortPart", dispoShortPart)
	End Sub

	Friend ReadOnly Property DispoShort As DispoShort
		Get
			' Returns the parent stored by the DispoShort constructor; InsertItemCore reads it to
			' stamp DispoShortKey.
			Return GetParentObj(Of DispoShort)("DispoShort")
		End Get
	End Property


	Friend ReadOnly Property DispoShortObject As DispoShortObject
		Get
			Return GetParentObj(Of DispoShortObject)("DispoShortObject")
		End Get
	End Property


	Friend ReadOnly Property DispoShortPart As DispoShortPart
		Get
			Return GetParentObj(Of DispoShortPart)("DispoShortPart")
		End Get
	End Property


#End Region

#Region "Obsolete - for VBScript compatibility"

	<Obsolete("Bitte verwenden Sie ab sofort das Property ""Manager""!" & vbCrLf & "Please use the ""Manager"" property from now on!"), Browsable(False), [ReadOnly](True)>
	Public Overloads ReadOnly Property DispositionManager As DispositionManager
		Get
			Return Manager
		End Get
	End Property
#End Region

#Region "Custom code goes here..."

	Public Function ItemByPk(ByVal key As Guid) As DispoShortDetail
		' Linear scan comparing each Key through Object.Equals; returns the first match, and
		' Nothing when the collection is empty or no key matches.
		Return If(Me.Count <= 0, Nothing, Me.Where(Function(itm) Object.Equals(itm.Key, key)).FirstOrDefault())
	End Function

	''' <summary>
	''' Stamps the foreign key of each parent that was set before handing the item to the base
	''' insert, so a new child is saved already linked; keys with no parent are left as they are.
	''' </summary>
	Protected Overrides Sub InsertItemCore(ByVal index As Integer, ByVal item As DispoShortDetail)
		' A Nothing item skips the stamping and is passed to the base insert unchanged.
		If Not item Is Nothing Then
			If Not Me.DispoShort Is Nothing Then item.DispoShortKey = Me.DispoShort.Key
			If Not Me.DispoShortObject Is Nothing Then item.DispoShortObjectKey = Me.DispoShortObject.Key
			If Not Me.DispoShortPart Is Nothing Then item.DispoShortPartKey = Me.DispoShortPart.Key
		End If
		MyBase.InsertItemCore(index, item)
	End Sub

#End Region

End Class

#End Region
