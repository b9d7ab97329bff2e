Imports System
Imports System.Collections
Imports System.ComponentModel
Imports System.ComponentModel.DataAnnotations

Imports Ixtelix.Data
Imports Gallanix.Dal

#Region "Collection"

''' <summary>
''' Collection of tblDispoShortObjects rows, the short labels for containers. The grid is
''' read-only here. OverwriteChanges means the last save wins over concurrent edits.
''' FilteringOnServer marks filters as applied on the server.
''' </summary>
<DisplayName("Kurzbezeichnung Objekte")>
<Description("Tabelle: tblDispoShortObjects. Stammdatentabelle für Erfassung von Kurzbezeichnungen von Behältern mit Relation zu effektiven Behältern")>
<GridEditable(False)>
<EntityClassMetadata(TableName:="tblDispoShortObjects", DataTableName:="DispoShortObjects", ConflictOption:=System.Data.ConflictOption.OverwriteChanges, FilteringOnServer:=True)>
Public Class DispoShortObjects
	Inherits Table(Of DispoShortObject, DispositionManager)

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
		' No getList is passed, so the filter expression alone narrows the rows. The sort is
		' passed through unchanged.
		MyBase.New(manager, Nothing, filterExpression, sort)
	End Sub
	''' <summary>
	''' to avoid direct instance of this class
	''' </summary>
	''' <param name="manager"></param>
	''' <remarks></remarks>
	Friend Sub New(ByVal manager As DispositionManager, ByVal filterExpression As String)
		' Same as the constructor above with an empty sort.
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
	Friend Sub New(ByVal manager As DispositionManager, ByVal getList As Func(Of IEnumerable(Of DispoShortObject)), ByVal sort As String, ByVal sourceList As DispoShortObjects)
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
	Friend Sub New(ByVal manager As DispositionManager, ByVal getList As Func(Of IEnumerable(Of DispoShortObject)), ByVal sourceList As DispoShortObjects)
		MyBase.New(manager, getList, "", sourceList)
	End Sub

	<Obsolete("Bitte verwenden Sie ab sofort das Property ""Manager""!" & vbCrLf & "Please use the ""Manager"" property from now on!")>
	<Browsable(False)>
	<[ReadOnly](True)>
	Public Shadows ReadOnly Property DispositionManager() As DispositionManager
		Get
			' Obsolete alias that returns the same object as Manager. It is kept so existing
			' callers still compile.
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
	Public Function ItemByPk(ByVal key As Guid) As DispoShortObject
		' On an empty table the method returns Nothing without building a query.
		If Me.Count > 0 Then
			' Linear scan that returns the first row whose Key matches. Guids compare by
			' value, so a duplicate key would only ever yield the earlier row.
			Return (From itm In Me Where Guid.Equals(itm.Key, key)).FirstOrDefault()
		Else
			Return Nothing
		End If
	End Function


End Class

#End Region
