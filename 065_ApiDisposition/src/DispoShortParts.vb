Imports System
Imports System.Collections
Imports System.ComponentModel
Imports System.ComponentModel.DataAnnotations

Imports Ixtelix.Data
Imports Gallanix.Dal

#Region "Collection"

''' <summary>
''' Collection of tblDispoShortParts rows and the counterpart of the DispoShortPart row class.
''' Both carry the same table metadata. The grid is not editable. With OverwriteChanges, a save
''' replaces concurrent changes.
''' </summary>
<DisplayName("Kurzbezeichnung Artikel")>
<Description("Tabelle: tblDispoShortParts. Stammdatentabelle für Erfassung von Kurzbezeichnungen von Artikeln mit Relation zu effektiven Artikeln")>
<GridEditable(False)>
<EntityClassMetadata(TableName:="tblDispoShortParts", DataTableName:="DispoShortParts", ConflictOption:=System.Data.ConflictOption.OverwriteChanges, FilteringOnServer:=True)>
Public Class DispoShortParts
	Inherits Table(Of DispoShortPart, DispositionManager)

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
		' getList is Nothing here; the rows are selected by the filter expression.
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
	Friend Sub New(ByVal manager As DispositionManager, ByVal getList As Func(Of IEnumerable(Of DispoShortPart)), ByVal sort As String, ByVal sourceList As DispoShortParts)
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
	Friend Sub New(ByVal manager As DispositionManager, ByVal getList As Func(Of IEnumerable(Of DispoShortPart)), ByVal sourceList As DispoShortParts)
		MyBase.New(manager, getList, "", sourceList)
	End Sub

	<Obsolete("Bitte verwenden Sie ab sofort das Property ""Manager""!" & vbCrLf & "Please use the ""Manager"" property from now on!")>
	<Browsable(False)>
	<[ReadOnly](True)>
	Public Shadows ReadOnly Property DispositionManager() As DispositionManager
		Get
			' Obsolete alias that returns the same object as Manager.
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
	Public Function ItemByPk(ByVal key As Guid) As DispoShortPart
		' An empty collection returns Nothing right away.
		If Me.Count > 0 Then
			' The search walks the collection in order and returns the first matching Key. It
			' returns Nothing when no row matches.
			Return (From itm In Me Where Guid.Equals(itm.Key, key)).FirstOrDefault()
		Else
			Return Nothing
		End If
	End Function

End Class

#End Region
