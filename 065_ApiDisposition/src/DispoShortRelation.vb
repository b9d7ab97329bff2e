' Represents one row of the link table that joins an entry of DispoShorts to an entry of
' DispoShortDetails through two nullable foreign keys. The key columns are hidden. The navigation
' properties DispoShort and DispoShortDetail resolve those keys on demand through the manager's
' DispoShorts and DispoShortDetails tables and store the result under the property name. When a
' row is added to a DispoShortRelations list built for a parent, that list's InsertItemCore fills
' the matching key before handing the row to the base list, so rows added there need no key set by
' hand.
Imports System
Imports System.ComponentModel
Imports System.ComponentModel.DataAnnotations

Imports Ixtelix.Data
Imports Gallanix.Dal

#Region "Row"

<DisplayName("Table for 1:n relation for parts & objects")>
<Description("Tabelle: tblDispoShortRelations. <caption=Table for 1:n relation for parts & objects> <grid=1> <tableuse=view>")>
<GridEditable(True)>
<EntityClassMetadata(TableName:="tblDispoShortRelations", DataTableName:="DispoShortRelations", ConflictOption:=System.Data.ConflictOption.OverwriteChanges, FilteringOnServer:=True)>
Public Class DispoShortRelation
	Inherits DataRowObject(Of DispositionManager)

	#Region "Validating"

	''' <summary>
	''' A link row has no text of its own, so lists display the UserEdited value of the row.
	''' </summary>
	Public Overrides Function ToString() As String
		Return UserEdited
	End Function

	''' <summary>
	''' Accepts every row; the save and delete hooks below likewise report success without touching
	''' related data.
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

	#Region "Properties"

	<DisplayName("Key")>
	<Description("Feld: Key. <caption=Key> <fielduse=hidden> <prompt=Key> <nosearch> <nofilter> <sort=1>")>
	<Display(AutoGenerateFilter:=False, AutoGenerateField:=False, Name:="Key", Prompt:="Key", ShortName:="Key", Order:=1)>
	<EntityMemberMetadata(FieldName:="Key", IsPrimaryKey:=True, NoFilter:=True, NoSearch:=True, Usage:=Usage.Hidden)>
	<Browsable(False)>
	<Editable(True)>
	Public ReadOnly Property Key() As Guid
		Get
			' Primary key read from the row; without a setter, this class cannot change it.
			Return GetRowValue(Of Guid)("Key")
		End Get
	End Property

	<DisplayName("Rellation in Tabelle Disposhort")>
	<Description("Feld: DispoShortKey. <caption=Rellation in Tabelle Disposhort> <fielduse=hidden> <prompt=Key> <nosearch> <nofilter> <sort=2>")>
	<Display(AutoGenerateFilter:=False, AutoGenerateField:=False, Name:="Rellation in Tabelle Disposhort", Prompt:="Key", ShortName:="Rellation in Tabelle Disposhort")>
	<EntityMemberMetadata(FieldName:="DispoShortKey", IsForeignKey:=True, NoFilter:=True, NoSearch:=True, PkFieldName:="Key", PkTableName:="tblDispoShort", Usage:=Usage.Hidden)>
	<Browsable(False)>
	<Editable(False)>
	Public Property DispoShortKey() As Guid?
		Get
			Return GetRowValue(Of Guid?)("DispoShortKey")
		End Get
		Set(ByVal newValue As Guid?)
			' Passing "DispoShort" names the navigation property tied to this column.
			' DispoShortRelations.InsertItemCore calls this setter with the parent's key when its
			' list was built for a DispoShort.
			SetRowValue(Of Guid?)("DispoShortKey", newValue, "DispoShort")
		End Set
	End Property

	''' <summary>
	''' Browsable and ordered second, so grids show the linked entry where the hidden key would
	''' otherwise appear.
	''' </summary>
	<DisplayName("Rellation in Tabelle Disposhort")>
	<Description("Feld: DispoShortKey. <caption=Rellation in Tabelle Disposhort> <fielduse=hidden> <prompt=Key> <nosearch> <nofilter> <sort=2>")>
	<Display(AutoGenerateFilter:=False, AutoGenerateField:=False, Name:="Rellation in Tabelle Disposhort", Prompt:="Key", ShortName:="Rellation in Tabelle Disposhort", Order:=2)>
	<EntityMemberMetadata(FieldName:="DispoShortKey", IsForeignKey:=True, NoFilter:=True, NoSearch:=True, PkFieldName:="Key", PkTableName:="tblDispoShort", Usage:=Usage.Hidden)>
	<Browsable(True)>
	<Editable(True)>
	Public ReadOnly Property DispoShort() As DispoShort
		Get
			' Resolved through Manager.DispoShorts by Key and stored. With no manager, Nothing is
			' returned and nothing is stored. A key that matches no row stores Nothing, so each
			' later read searches again.
			If Me.GetRelObject(Of DispoShort)("DispoShort") Is Nothing Then
				If MyBase.Manager Is Nothing Then Return Nothing
				Me.SetRelObject("DispoShort", MyBase.Manager.DispoShorts.FindItem("Key", Me.DispoShortKey))
			End If
			Return Me.GetRelObject(Of DispoShort)("DispoShort")
		End Get
	End Property

	<DisplayName("Rellation in Tabelle Dispodetail")>
	<Description("Feld: DispoShortDetailKey. <caption=Rellation in Tabelle Dispodetail> <fielduse=hidden> <prompt=Key> <nosearch> <nofilter> <sort=3>")>
	<Display(AutoGenerateFilter:=False, AutoGenerateField:=False, Name:="Rellation in Tabelle Dispodetail", Prompt:="Key", ShortName:="Rellation in Tabelle Dispodetail")>
	<EntityMemberMetadata(FieldName:="DispoShortDetailKey", IsForeignKey:=True, NoFilter:=True, NoSearch:=True, PkFieldName:="Key", PkTableName:="tblDispoShortDetail", Usage:=Usage.Hidden)>
	<Browsable(False)>
	<Editable(False)>
	Public Property DispoShortDetailKey() As Guid?
		Get
			Return GetRowValue(Of Guid?)("DispoShortDetailKey")
		End Get
		Set(ByVal newValue As Guid?)
			' Same pattern as DispoShortKey; DispoShortRelations.InsertItemCore fills this key
			' when its list was built for a DispoShortDetail.
			SetRowValue(Of Guid?)("DispoShortDetailKey", newValue, "DispoShortDetail")
		End Set
	End Property

	<DisplayName("Rellation in Tabelle Dispodetail")>
	<Description("Feld: DispoShortDetailKey. <caption=Rellation in Tabelle Dispodetail> <fielduse=hidden> <prompt=Key> <nosearch> <nofilter> <sort=3>")>
	<Display(AutoGenerateFilter:=False, AutoGenerateField:=False, Name:="Rellation in Tabelle Dispodetail", Prompt:="Key", ShortName:="Rellation in Tabelle Dispodetail", Order:=3)>
	<EntityMemberMetadata(FieldName:="DispoShortDetailKey", IsForeignKey:=True, NoFilter:=True, NoSearch:=True, PkFieldName:="Key", PkTableName:="tblDispoShortDetail", Usage:=Usage.Hidden)>
	<Browsable(True)>
	<Editable(True)>
	Public ReadOnly Property DispoShortDetail() As DispoShortDetail
		Get
			' Mirrors DispoShort, looking up Manager.DispoShortDetails by Key; a stored Nothing
			' likewise causes a fresh search on the next read.
			If Me.GetRelObject(Of DispoShortDetail)("DispoShortDetail") Is Nothing Then
				If MyBase.Manager Is Nothing Then Return Nothing
				Me.SetRelObject("DispoShortDetail", MyBase.Manager.DispoShortDetails.FindItem("Key", Me.DispoShortDetailKey))
			End If
			Return Me.GetRelObject(Of DispoShortDetail)("DispoShortDetail")
		End Get
	End Property

	''' <summary>
	''' Audit columns without setters; format "g" shows short date plus short time, and UserEdited
	''' passes "sys" as its GetRowValue default.
	''' </summary>
	<DisplayName("Aenderungsdatum")>
	<Description("Feld: DateEdited. <caption=Aenderungsdatum> <fielduse=view> <prompt=Aenderungsdatum> <nosearch> <nofilter> <format=g> <sort=5>")>
	<Display(AutoGenerateFilter:=False, AutoGenerateField:=True, Name:="Aenderungsdatum", Order:=5, Prompt:="Aenderungsdatum", ShortName:="Aenderungsdatum")>
	<EntityMemberMetadata(FieldName:="DateEdited", Format:="g", NoFilter:=True, NoSearch:=True, Usage:=Usage.View)>
	<Browsable(True)>
	<Editable(False)>
	Public ReadOnly Property DateEdited() As DateTime?
		Get
			Return GetRowValue(Of DateTime?)("DateEdited")
		End Get
	End Property

	<DisplayName("Erfasser")>
	<Description("Feld: UserEdited. <caption=Erfasser> <fielduse=view> <prompt=Erfasser> <nosearch> <nofilter> <sort=6>")>
	<Display(AutoGenerateFilter:=False, AutoGenerateField:=True, Name:="Erfasser", Order:=6, Prompt:="Erfasser", ShortName:="Erfasser")>
	<EntityMemberMetadata(FieldName:="UserEdited", MaxLength:=25, NoFilter:=True, NoSearch:=True, Usage:=Usage.View)>
	<Browsable(True)>
	<Editable(False)>
	Public ReadOnly Property UserEdited() As String
		Get
			Return GetRowValue(Of String)("UserEdited", "sys")
		End Get
	End Property


	#End Region

	''' <summary>
	''' Returns the same object as Manager; the Obsolete attribute makes the compiler warn callers
	''' to switch to Manager.
	''' </summary>
	<Obsolete("Bitte verwenden Sie ab sofort das Property ""Manager""!" & vbCrLf & "Please use the ""Manager"" property from now on!")>
	<Browsable(False)>
	<[ReadOnly](True)>
	Public Shadows ReadOnly Property DispositionManager() As DispositionManager
		Get
			Return MyBase.Manager
		End Get
	End Property

	''' <summary>
	''' to intruduce an explicit accessor to the DataTable Item itself in sub classes
	''' </summary>
	''' <remarks></remarks>
	<Browsable(True)>
	<[ReadOnly](True)>
	Public Shadows ReadOnly Property Myself() As DispoShortRelation
		Get
			' Returning Me gives data bindings a typed property that yields the link row itself.
			Return Me
		End Get
	End Property

End Class

#End Region
