Imports Ixtelix.Data
Imports System.ComponentModel
Imports System.ComponentModel.DataAnnotations
Imports Api.ContainersCleaning.ContainersCleaningManager

''' <summary>Manages the strongly typed list of <see cref="TourType">type</see> objects and represents the <see cref="DataTableObject">DataAdapter</see> of the source table.</summary>
''' <remarks>The DB-table <see cref="TourTypes">tblTourTypes</see></remarks>
<DisplayName("Tourtypen"), Description("Tabelle: tblTourTypes. Types of tours like cleaning, Waste, etc.")>
<GridEditable(True)>
<EntityClassMetadata(TableName:="tblTourTypes", DataTableName:="TourTypes", ConflictOption:=System.Data.ConflictOption.OverwriteChanges, FilteringOnServer:=True)>
Public Class TourTypes
	Inherits Gallanix.Dal.Table(Of TourType, ContainersCleaningManager)

#Region "Constructors (4)"

	''' <param name="manager">The context</param>
	Friend Sub New(ByVal manager As ContainersCleaningManager)
		MyBase.New(manager)
	End Sub

	''' <param name="manager">The context</param>
	Friend Sub New(ByVal manager As ContainersCleaningManager, ByVal noLoadData As Boolean)
		MyBase.New(manager, noLoadData)
	End Sub

	''' <param name="manager">The context</param>
	Friend Sub New(ByVal manager As ContainersCleaningManager, ByVal filterExpression As String, ByVal sort As String)
		MyBase.New(manager, filterExpression:=filterExpression, sort:=sort)
	End Sub

	''' <param name="manager">The context</param>
	Friend Sub New(ByVal manager As ContainersCleaningManager, ByVal filterExpression As String)
		MyBase.New(manager, filterExpression:=filterExpression)
	End Sub


#End Region

#Region "LinqSupport (2)"

	''' <param name="manager">The context</param>
	''' <param name="getList">The function that returns the filtered source</param>
	Friend Sub New(ByVal manager As ContainersCleaningManager, ByVal getList As Func(Of IEnumerable(Of TourType)), ByVal sort As String, ByVal sourceList As TourTypes)
		MyBase.New(manager, getList, sort, sourceList)
	End Sub


	''' <param name="manager">The context</param>
	''' <param name="getList">The function that returns the filtered source</param>
	Friend Sub New(ByVal manager As ContainersCleaningManager, ByVal getList As Func(Of IEnumerable(Of TourType)), ByVal sourceList As TourTypes)
		' An empty string is passed as the sort, which gives no sort order.
		MyBase.New(manager, getList, "", sourceList)
	End Sub


#End Region


	''' <summary>
	''' Passing False makes the Obsolete attribute raise a compiler warning, not an error. It
	''' returns the same object as Manager.
	''' </summary>
	<Obsolete("Bitte verwenden Sie ab sofort das Property ""Manager""!" & vbCrLf & ("Please use the ""Manager"" property from now on!"), False)>
	<Browsable(False), [ReadOnly](True)>
	Public ReadOnly Property ContainersCleaningManager() As ContainersCleaningManager
		Get
			Return Me.Manager
		End Get
	End Property

	''' <summary>Gets the item by it's primary key.</summary>
	''' <param name="key">The primary key of type System.Guid.</param>
	''' <returns>The single item with the given primary key, or Nothing if the list is empty or holds no such item.</returns>
	Public Function ItemByPk(ByVal key As Guid) As TourType
		Dim o As TourType
		' An empty list returns Nothing at once, without running the query.
		If Me.Count <= 0 Then
			o = Nothing
		Else
			' Guid is a value type, so Object.Equals compares key values, not references. If
			' two rows share a key, the first is returned. If none match, the result is
			' Nothing.
			o = Me.Where(Function(ByVal itm As TourType) Object.Equals(itm.Key, key)).FirstOrDefault()
		End If
		Return o
	End Function

End Class

''' <summary>Represents a type of tour.</summary>
''' <remarks>The DB-table <see cref="TourTypes">tblTourTypes</see></remarks>
<DisplayName("Tourtypen"), Description("Tabelle: tblTourTypes. Types of tours like cleaning, Waste, etc.")>
<GridEditable(True)>
<EntityClassMetadata(TableName:="tblTourTypes", DataTableName:="TourTypes", ConflictOption:=System.Data.ConflictOption.OverwriteChanges, FilteringOnServer:=True)>
Public Class TourType
	Inherits DataRowObject(Of ContainersCleaningManager)

#Region "Constructors (1)"

	''' <summary>Initializes a new instance of a TourType object.</summary>
	Public Sub New()
	End Sub


#End Region

#Region "Tables (1)"

	'''<summary>Gets the tours of this tour type.</summary>
	<DisplayName("Touren")>
	<Browsable(False)>
	Public ReadOnly Property Tours() As Tours
		Get
			' The Tours list is built on first access and stored as the "Tours" relation
			' object, so later reads return that same cached instance.
			If Me.GetRelObject(Of Tours)("Tours") Is Nothing Then
				' The new list gets this row as its parent, which ties it to this tour type's
				' tours.
				Me.SetRelObject("Tours", New Tours(Me.Manager, Me))
			End If
			' Reads back through GetRelObject rather than returning the new instance, so both
			' paths go through the relation store.
			Return Me.GetRelObject(Of Tours)("Tours")
		End Get
	End Property

#End Region

#Region "Properties (1)"

	'''<summary>Gets the unique value of class of type System.Guid.</summary>
	<DisplayName("Key"),
	 Description("Feld: Key. <caption=Key> <fielduse=hidden> <prompt=> <sort=1>"),
	 Display(Name:="Key", ShortName:="Key", AutoGenerateField:=False, AutoGenerateFilter:=False, Order:=1),
	 EntityMemberMetadata(FieldName:="Key", IsPrimaryKey:=True, NoSearch:=True, NoFilter:=True, Usage:=Usage.Hidden),
	 Editable(True),
	 Browsable(False)>
	Public ReadOnly Property Key() As Guid
		Get
			' The primary key is read-only here, so it can't be set through this property.
			Return Me.GetRowValue(Of Guid)("Key")
		End Get
	End Property

#End Region

	''' <summary>
	''' The property maps to the column "TourType", limited to 25 characters.
	''' The listed types are only a description; no code here enforces them.
	''' </summary>
	<DisplayName("Tourtyp"),
		Description("Feld: TourType. Possibele types are: ""Containerreinigung"", ""Kehricht Graugut"", ""Grüngut"", ""Sperrgut"", ""Elektro"", ""Bio"", ""Others"" <caption=Tourtyp> <fielduse=edit> <prompt=Bitte erfassen Sie einen Typ der Tour...> <sort=2>"),
		Display(Name:="Tourtyp", Description:="Possibele types are: ""Containerreinigung"", ""Kehricht Graugut"", ""Grüngut"", ""Sperrgut"", ""Elektro"", ""Bio"", ""Others""", Prompt:="Bitte erfassen Sie einen Typ der Tour...", ShortName:="Tourtyp", AutoGenerateField:=True, AutoGenerateFilter:=True, Order:=2),
		EntityMemberMetadata(FieldName:="TourType", Usage:=Usage.Edit, MaxLength:=25),
		Editable(True),
		Browsable(True)>
	Public Property TourType() As String
		Get
			' No fallback value is passed here, unlike Name. ToString returns this value
			' unchanged.
			Return Me.GetRowValue(Of String)("TourType")
		End Get
		Set(ByVal value As String)
			Me.SetRowValue(Of String)("TourType", value)
		End Set
	End Property

	''' <summary>
	''' The name is mandatory through both Required and Usage.Mand, with at most 45 characters.
	''' </summary>
	<DisplayName("Name"),
		Description("Feld: Name. Name of type <caption=Name> <fielduse=mand> <prompt=Bitte gene Sie einen Namen für die Tour ein...> <sort=3>"),
		Display(Name:="Name", Description:="Name of type", ShortName:="Name", AutoGenerateField:=True, AutoGenerateFilter:=True, Prompt:="Bitte gene Sie einen Namen für die Tour ein...", Order:=3),
		EntityMemberMetadata(FieldName:="Name", Usage:=Usage.Mandatory, MaxLength:=45),
		Editable(True),
		Required(),
		Browsable(True)>
	Public Property Name() As String
		Get
			' Falls back to an empty string, so callers do not get Nothing from this getter.
			Return Me.GetRowValue(Of String)("Name", "")
		End Get
		Set(ByVal value As String)
			Me.SetRowValue(Of String)("Name", value)
		End Set
	End Property

	<DisplayName("Erfassungsdatum"), Description("Feld: DateEdited. <caption=Erfassungsdatum> <fielduse=hidden> <prompt=> <sort=5>"), Display(Name:="Erfassungsdatum", ShortName:="Erfassungsdatum", AutoGenerateField:=False, AutoGenerateFilter:=False, Order:=5), EntityMemberMetadata(FieldName:="DateEdited", NoSearch:=True, NoFilter:=True, Usage:=Usage.Hidden), Editable(True), Browsable(True)> Public ReadOnly Property DateEdited() As System.DateTime
		Get
			' The fallback date is 1900-01-01 at midnight, not DateTime.MinValue. Comparisons
			' against MinValue will not detect a missing value.
			Return Me.GetRowValue(Of Date)("DateEdited", New DateTime(1900, 1, 1, 0, 0, 0))
		End Get
	End Property

	<DisplayName("Erfasser"), Description("Feld: UserEdited. <caption=Erfasser> <fielduse=hidden> <prompt=> <sort=6>"), Display(Name:="Erfasser", ShortName:="Erfasser", AutoGenerateField:=False, AutoGenerateFilter:=False, Order:=6), EntityMemberMetadata(FieldName:="UserEdited", MaxLength:=25, NoSearch:=True, NoFilter:=True, Usage:=Usage.Hidden), Editable(True), Browsable(True)> Public ReadOnly Property UserEdited() As String
		Get
			' Falls back to "sys" when no editor is stored.
			Return Me.GetRowValue(Of String)("UserEdited", "sys")
		End Get
	End Property

	''' <summary>
	''' Returns the same object as Manager. Passing False keeps callers compiling, with a
	''' warning.
	''' </summary>
	<Obsolete("Bitte verwenden Sie ab sofort das Property ""Manager""!" & vbCrLf & ("Please use the ""Manager"" property from now on!"), False)>
	<Browsable(False), [ReadOnly](True)>
	Public ReadOnly Property ContainersCleaningManager() As ContainersCleaningManager
		Get
			Return Me.Manager
		End Get
	End Property

	''' <summary>
	''' Returns this same instance, exposed as a read-only browsable property.
	''' </summary>
	<Browsable(True), [ReadOnly](True)>
	Public ReadOnly Property Myself() As TourType
		Get
			Return Me
		End Get
	End Property

	''' <summary>Gets the value of <see cref="TourType"/></summary>
	Public Overrides Function ToString() As String
		Return Me.TourType
	End Function

	''' <summary>Is called when validating is invoked. Override this function to add/remove validation criterias.</summary>
	Protected Overrides Function Validating() As Boolean
		Return True
	End Function

	''' <summary>Override this when you need to delete any reference data before deleting this instance.</summary>
	''' <remarks>If a relation has a DeleteRule with cascade, then you don't need to delete those records.</remarks>
	Protected Overrides Function DeleteReferenceData() As Boolean
		' Returns True without deleting anything. Relations with a cascading DeleteRule need
		' no handling here.
		Return True
	End Function

	''' <summary>Override this when you need to save any reference data before saving this instance.</summary>
	Protected Overrides Function SaveReferenceData() As Boolean
		Return True
	End Function

End Class
