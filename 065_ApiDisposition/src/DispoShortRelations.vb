Imports System
Imports System.Collections
Imports System.ComponentModel
Imports System.ComponentModel.DataAnnotations

Imports Ixtelix.Data
Imports Gallanix.Dal

#Region "Collection"

''' <summary>
''' Collection of tblDispoShortRelations, the 1:n link between DispoShort and DispoShortDetail.
''' Unlike the short-label tables, its grid is editable.
''' </summary>
<DisplayName("Table for 1:n relation for parts & objects")>
<Description("Tabelle: tblDispoShortRelations. <caption=Table for 1:n relation for parts & objects> <grid=1> <tableuse=view>")>
<GridEditable(True)>
<EntityClassMetadata(TableName:="tblDispoShortRelations", DataTableName:="DispoShortRelations", ConflictOption:=System.Data.ConflictOption.OverwriteChanges, FilteringOnServer:=True)>
Public Class DispoShortRelations
	Inherits Table(Of DispoShortRelation, DispositionManager)

	''' <summary>
	''' to avoid direct instance of this class
	''' </summary>
	''' <param name="manager"></param>
	''' <remarks></remarks>
	Friend Sub New(ByVal manager As DispositionManager)
		MyBase.New(manager)
	End Sub
	''' <summary>
	''' to avoid direct instance of this class
	''' </summary>
	''' <param name="manager"></param>
	''' <remarks></remarks>
	Friend Sub New(ByVal manager As DispositionManager, ByVal noLoadData As Boolean)
		MyBase.New(manager, noLoadData)
	End Sub
	''' <summary>
	''' to avoid direct instance of this class
	''' </summary>
	''' <param name="manager"></param>
	''' <remarks></remarks>
	Friend Sub New(ByVal manager As DispositionManager, ByVal filterExpression As String, ByVal sort As String)
		MyBase.New(manager, Nothing, filterExpression, sort)
	End Sub
	''' <summary>
	''' to avoid direct instance of this class
	''' </summary>
	''' <param name="manager"></param>
	''' <remarks></remarks>
	Friend Sub New(ByVal manager As DispositionManager, ByVal filterExpression As String)
		MyBase.New(manager, Nothing, filterExpression, "")
	End Sub

	''' <summary>
	''' if parent is null then not bound DataTableObject is created (common table)
	'''	 else OneToMany related DataTableObject is created (detail table)
	''' </summary>
	''' <param name="manager">the related DispositionManager instance</param>
	''' <param name="getList"></param>
	''' <param name="sort"></param>
	''' <param name="sourceList"></param>
	''' <remarks></remarks>
	Friend Sub New(ByVal manager As DispositionManager, ByVal getList As Func(Of IEnumerable(Of DispoShortRelation)), ByVal sort As String, ByVal sourceList As DispoShortRelations)
		MyBase.New(manager, getList, sort, sourceList)
	End Sub
	''' <summary>
	''' if parent is null then not bound DataTableObject is created (common table)
	'''	 else OneToMany related DataTableObject is created (detail table)
	''' </summary>
	''' <param name="manager">the related DispositionManager instance</param>
	''' <param name="getList"></param>
	''' <param name="sourceList"></param>
	''' <remarks></remarks>
	Friend Sub New(ByVal manager As DispositionManager, ByVal getList As Func(Of IEnumerable(Of DispoShortRelation)), ByVal sourceList As DispoShortRelations)
		MyBase.New(manager, getList, "", sourceList)
	End Sub

	''' <summary>
	''' to avoid direct instance of this class - for internal use only
	''' </summary>
	''' <param name="manager"></param>
	''' <param name="DispoShort"></param>
	''' <remarks></remarks>
	Friend Sub New(ByVal manager As DispositionManager, ByVal dispoShort As DispoShort)
		' dispoShort must not be Nothing; its Key is read before the base constructor runs. A
		' Guid prints as 36 hex digits and hyphens, so the quoted value cannot break the
		' filter string.
		MyBase.New(manager, Nothing, "([DispoShortKey] = '" + dispoShort.Key.ToString() + "')", "")
		' save the parent object for later use will get children from server
		MyBase.SetParentObj("DispoShort", dispoShort)
	End Sub
	''' <summary>
	''' to avoid direct instance of this class - for internal use only
	''' </summary>
	''' <param name="manager"></param>
	''' <param name="DispoShortDetail"></param>
	''' <remarks></remarks>
	Friend Sub New(ByVal manager As DispositionManager, ByVal dispoShortDetail As DispoShortDetail)
		' Same pattern as the DispoShort constructor, filtering on DispoShortDetailKey
		' instead. dispoShortDetail must not be Nothing.
		MyBase.New(manager, Nothing, "([DispoShortDetailKey] = '" + dispoShortDetail.Key.ToString() + "')", "")
		' save the parent object for later use will get children from server
		MyBase.SetParentObj("DispoShortDetail", dispoShortDetail)
	End Sub

	''' <summary>
	''' Return OneToMany detail item parent DispoShort DataTableObject
	''' </summary>
	''' <value></value>
	''' <remarks></remarks>
	Friend ReadOnly Property DispoShort() As DispoShort
		Get
			' Nothing unless this table was built with the DispoShort constructor.
			Return MyBase.GetParentObj(Of DispoShort)("DispoShort")
		End Get
	End Property
	''' <summary>
	''' Return OneToMany detail item parent DispoShortDetail DataTableObject
	''' </summary>
	''' <value></value>
	''' <remarks></remarks>
	Friend ReadOnly Property DispoShortDetail() As DispoShortDetail
		Get
			' Nothing unless this table was built with the DispoShortDetail constructor.
			Return MyBase.GetParentObj(Of DispoShortDetail)("DispoShortDetail")
		End Get
	End Property

	<Obsolete("Bitte verwenden Sie ab sofort das Property ""Manager""!" & vbCrLf & "Please use the ""Manager"" property from now on!")>
	<Browsable(False)>
	<[ReadOnly](True)>
	Public Shadows ReadOnly Property DispositionManager() As DispositionManager
		Get
			Return MyBase.Manager
		End Get
	End Property


	''' <summary>
	''' Searching in all children items
	''' </summary>
	''' <param name="key"></param>
	''' <returns>
	''' the search result item or
	''' Nothing(or null) when not found
	''' </returns>
	''' <remarks></remarks>
	Public Function ItemByPk(ByVal key As Guid) As DispoShortRelation
		' An empty table returns Nothing without running the query.
		If Me.Count > 0 Then
			' The first row whose Key matches by Guid value is returned.
			Return (From itm In Me Where Guid.Equals(itm.Key, key)).FirstOrDefault()
		Else
			Return Nothing
		End If
	End Function

	''' <summary>
	''' overriding to automatically set necessary foreign key properties
	''' </summary>
	''' <param name="index"></param>
	''' <param name="item"></param>
	''' <remarks></remarks>
	Protected Overrides Sub InsertItemCore(ByVal index As Integer, ByVal item As DispoShortRelation)
		' set master detail key properties
		If item IsNot Nothing Then
			' Keys are stamped before the base insert, so the row joins the table already
			' linked to its parent. A table without a parent leaves the item's keys as they
			' were given.
			If Me.DispoShort IsNot Nothing Then
				item.DispoShortKey = Me.DispoShort.Key
			End If
			' At most one parent is set by any constructor shown, so only one of these two
			' branches applies.
			If Me.DispoShortDetail IsNot Nothing Then
				item.DispoShortDetailKey = Me.DispoShortDetail.Key
			End If
		End If

		' call base method
		MyBase.InsertItemCore(index, item)
	End Sub

End Class

#End Region
