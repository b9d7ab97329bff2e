' Represents one row of the short-part table as a bindable object. Persisted columns are read and
' written through GetRowValue and SetRowValue on the underlying row. IsItemSelected and ItemAmount
' live only in private fields of this instance and raise property-change notifications. Two
' related objects, the child DispoShortDetails list and the referenced part, are built on first
' access and kept in the base class's related-object slots under the names "DispoShortDetails" and
' "Part". The attributes drive grid and editor generation: column order, captions, visibility and
' which fields are mandatory.
Imports System
Imports System.ComponentModel
Imports System.ComponentModel.DataAnnotations

Imports Ixtelix.Data
Imports Gallanix.Dal

Imports Api.Common

#Region "Row"

<DisplayName("Kurzbezeichnung Artikel")>
<Description("Tabelle: tblDispoShortParts. Stammdatentabelle für Erfassung von Kurzbezeichnungen von Artikeln mit Relation zu effektiven Artikeln")>
<GridEditable(False)>
<EntityClassMetadata(TableName:="tblDispoShortParts", DataTableName:="DispoShortParts", ConflictOption:=System.Data.ConflictOption.OverwriteChanges, FilteringOnServer:=True)>
Public Class DispoShortPart
	Inherits DataRowObject(Of DispositionManager)

	#Region "Properties"

	''' <summary>
	''' Selection flag held only in memory; it is never read from or written to the row, so it
	''' exists only for the lifetime of this instance.
	''' </summary>
	Private _IsItemSelected As Boolean
	Public Property IsItemSelected() As Boolean
		Get
			Return _IsItemSelected
		End Get
		Set(ByVal newValue As Boolean)
			' Notifying only on a real change keeps bound views from refreshing needlessly;
			' setting the same value twice raises one notification, not two.
			If Not Object.Equals(newValue, _IsItemSelected) Then
				_IsItemSelected = newValue
				Me.OnPropertyChanged("IsItemSelected")
			End If
		End Set
	End Property

	''' <summary>
	''' Starts at 1 for every new instance and, like IsItemSelected, lives outside the row; it is
	''' separate from the persisted Amount column.
	''' </summary>
	Private _ItemAmount As Integer = 1
	Public Property ItemAmount() As Integer
		Get
			Return _ItemAmount
		End Get
		Set(ByVal newValue As Integer)
			If Not Object.Equals(newValue, _ItemAmount) Then
				_ItemAmount = newValue
				Me.OnPropertyChanged("ItemAmount")
			End If
		End Set
	End Property

	#End Region

	#Region "Validating"

	''' <summary>
	''' Lists and combo boxes that call ToString show the short text of the row.
	''' </summary>
	Public Overrides Function ToString() As String
		Return Text
	End Function

	''' <summary>
	''' Always accepts the row; the only constraints declared in this class are the Required and
	''' MaxLength attributes on the properties.
	''' </summary>
	Protected Overrides Function Validating() As Boolean
		Return True
	End Function

	''' <summary>
	''' Both the delete and save hooks report success without acting, so this class does nothing
	''' with dependent data such as the child DispoShortDetails.
	''' </summary>
	Protected Overrides Function DeleteReferenceData() As Boolean
		Return True
	End Function

	Protected Overrides Function SaveReferenceData() As Boolean
		Return True
	End Function

	#End Region

	#Region "Properties"

	<DisplayName("Behälter und/oder Artikel")>
	<Browsable(False)>
	Public ReadOnly Property DispoShortDetails() As DispoShortDetails
		Get
			' The detail list is created on first read with this row as its parent and stored
			' under "DispoShortDetails"; later reads return that same instance, so bindings to it
			' stay attached.
			If Me.GetRelObject(Of DispoShortDetails)("DispoShortDetails") Is Nothing Then
				' create new one related detail DataTableObject instance
				Me.SetRelObject("DispoShortDetails", New DispoShortDetails(MyBase.Manager, Me))
			End If
			Return Me.GetRelObject(Of DispoShortDetails)("DispoShortDetails")
		End Get
	End Property

	<DisplayName("Key")>
	<Description("Feld: Key. Key <caption=Key> <fielduse=hidden> <prompt=Key> <nosearch> <nofilter> <sort=1>")>
	<Display(AutoGenerateField:=False, AutoGenerateFilter:=False, Description:="Key", Name:="Key", Order:=1, Prompt:="Key", ShortName:="Key")>
	<EntityMemberMetadata(FieldName:="Key", IsPrimaryKey:=True, NoFilter:=True, NoSearch:=True, Usage:=Usage.Hidden)>
	<Browsable(False)>
	<Editable(True)>
	Public ReadOnly Property Key() As Guid
		Get
			' Primary key read straight from the row; there is no setter, so this class never
			' changes the key.
			Return GetRowValue(Of Guid)("Key")
		End Get
	End Property

	<DisplayName("Kurzbeschreibung")>
	<Description("Feld: Text. Short text of parts <caption=Kurzbeschreibung> <fielduse=mand> <prompt=Kurzbeschreibung> <sort=2>")>
	<Display(AutoGenerateFilter:=True, AutoGenerateField:=True, Description:="Short text of parts", Name:="Kurzbeschreibung", Order:=2, Prompt:="Kurzbeschreibung", ShortName:="Kurzbeschreibung")>
	<Required()>
	<EntityMemberMetadata(FieldName:="Text", MaxLength:=50, Usage:=Usage.Mandatory)>
	<Browsable(True)>
	<Editable(True)>
	Public Property Text() As String
		Get
			Return GetRowValue(Of String)("Text")
		End Get
		Set(ByVal newValue As String)
			SetRowValue("Text", newValue)
		End Set
	End Property

	<DisplayName("Einzelobjekt")>
	<Description("Feld: IsSingle. <caption=Einzelobjekt> <fielduse=mand> <prompt=Einzelobjekt versus mehreren Objekten> <sort=3>")>
	<Display(AutoGenerateFilter:=True, AutoGenerateField:=True, Name:="Einzelobjekt", Prompt:="Einzelobjekt versus mehreren Objekten", ShortName:="Einzelobjekt", Order:=3)>
	<Required()>
	<EntityMemberMetadata(FieldName:="IsSingle", Usage:=Usage.Mandatory)>
	<Browsable(True)>
	<Editable(True)>
	Public Property IsSingle() As Boolean
		Get
			Return GetRowValue(Of Boolean)("IsSingle", False)
		End Get
		Set(ByVal newValue As Boolean)
			SetRowValue("IsSingle", newValue)
		End Set
	End Property

	''' <summary>
	''' Hidden raw foreign key into tblParts; grids show the Part property at order 4 instead, which
	''' maps the same column.
	''' </summary>
	<DisplayName("Artikel")>
	<Description("Feld: PartKey. <caption=Artikel> <fielduse=edit> <prompt=dazugehörender Artikel (optional)> <sort=4>")>
	<Display(AutoGenerateFilter:=False, AutoGenerateField:=False, Name:="Artikel", Prompt:="dazugehörender Artikel (optional)", ShortName:="Artikel")>
	<EntityMemberMetadata(FieldName:="PartKey", IsForeignKey:=True, NoFilter:=True, NoSearch:=True, PkFieldName:="Key", PkTableName:="tblParts", Usage:=Usage.Edit)>
	<Browsable(False)>
	<Editable(False)>
	Public Property PartKey() As Guid?
		Get
			Return GetRowValue(Of Guid?)("PartKey")
		End Get
		Set(ByVal newValue As Guid?)
			' The third argument names the related property, tying this key column to the Part
			' navigation property below.
			SetRowValue(Of Guid?)("PartKey", newValue, "Part")
		End Set
	End Property

	<DisplayName("Artikel")>
	<Description("Feld: PartKey. <caption=Artikel> <fielduse=edit> <prompt=dazugehörender Artikel (optional)> <sort=4>")>
	<Display(AutoGenerateFilter:=True, AutoGenerateField:=True, Name:="Artikel", Prompt:="dazugehörender Artikel (optional)", ShortName:="Artikel", Order:=4)>
	<EntityMemberMetadata(FieldName:="PartKey", IsForeignKey:=True, NoSearch:=True, PkFieldName:="Key", PkTableName:="tblParts", Usage:=Usage.Edit)>
	<Browsable(True)>
	<Editable(True)>
	Public ReadOnly Property Part() As DataRowObject
		Get
			' Looks the part up through the application's PartsManager and stores it under "Part".
			' If the manager, the application or the PartsManager is missing, Nothing is returned
			' and nothing is stored, so the next read tries again. A lookup that finds no row also
			' stores Nothing, so it repeats on each read.
			If Me.GetRelObject(Of Ixtelix.Data.DataRowObject)("Part") Is Nothing Then
				If MyBase.Manager Is Nothing Then Return Nothing
				If MyBase.Manager.Application Is Nothing Then Return Nothing
				If MyBase.Manager.Application.PartsManager Is Nothing Then Return Nothing
				Me.SetRelObject("Part", MyBase.Manager.Application.PartsManager.Parts.FindItem("Key", Me.PartKey))
			End If
			Return Me.GetRelObject(Of Ixtelix.Data.DataRowObject)("Part")
		End Get
	End Property

	<DisplayName("Anzahl")>
	<Description("Feld: Amount. Amount of parts min. 1 <caption=Anzahl> <fielduse=mand> <prompt=Anzahl (min. 1)> <sort=5>")>
	<Display(AutoGenerateFilter:=True, AutoGenerateField:=True, Description:="Amount of parts min. 1", Name:="Anzahl", Order:=5, Prompt:="Anzahl (min. 1)", ShortName:="Anzahl")>
	<Required()>
	<EntityMemberMetadata(FieldName:="Amount", Usage:=Usage.Mandatory)>
	<Browsable(True)>
	<Editable(True)>
	Public Property Amount() As Single
		Get
			' Persisted quantity, distinct from the in-memory ItemAmount; 0 is passed to
			' GetRowValue as the default for this column.
			Return GetRowValue(Of Single)("Amount", 0)
		End Get
		Set(ByVal newValue As Single)
			SetRowValue("Amount", newValue)
		End Set
	End Property

	''' <summary>
	''' DateEdited and UserEdited have no setters, so this class only displays them; format "g"
	''' renders short date plus short time.
	''' </summary>
	<DisplayName("Aenderungsdatum")>
	<Description("Feld: DateEdited. <caption=Aenderungsdatum> <fielduse=view> <prompt=Aenderungsdatum> <nosearch> <nofilter> <format=g> <sort=7>")>
	<Display(AutoGenerateFilter:=False, AutoGenerateField:=True, Name:="Aenderungsdatum", Order:=7, Prompt:="Aenderungsdatum", ShortName:="Aenderungsdatum")>
	<EntityMemberMetadata(FieldName:="DateEdited", Format:="g", NoFilter:=True, NoSearch:=True, Usage:=Usage.View)>
	<Browsable(True)>
	<Editable(False)>
	Public ReadOnly Property DateEdited() As DateTime?
		Get
			Return GetRowValue(Of DateTime?)("DateEdited")
		End Get
	End Property

	<DisplayName("Erfasser")>
	<Description("Feld: UserEdited. <caption=Erfasser> <fielduse=view> <prompt=Erfasser> <nosearch> <nofilter> <sort=8>")>
	<Display(AutoGenerateFilter:=False, AutoGenerateField:=True, Name:="Erfasser", Order:=8, Prompt:="Erfasser", ShortName:="Erfasser")>
	<EntityMemberMetadata(FieldName:="UserEdited", MaxLength:=25, NoFilter:=True, NoSearch:=True, Usage:=Usage.View)>
	<Browsable(True)>
	<Editable(False)>
	Public ReadOnly Property UserEdited() As String
		Get
			' "sys" is passed to GetRowValue as the default value for this column.
			Return GetRowValue(Of String)("UserEdited", "sys")
		End Get
	End Property


	''' <summary>
	''' Returns the same object as Manager; Shadows hides any base member of this name, and Obsolete
	''' makes the compiler warn callers to use Manager.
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
	Public Shadows ReadOnly Property Myself() As DispoShortPart
		Get
			' Returning Me gives data bindings a typed property that yields the row object itself.
			Return Me
		End Get
	End Property

	#End Region

End Class

#End Region
