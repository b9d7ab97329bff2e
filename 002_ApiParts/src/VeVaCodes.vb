Imports System.ComponentModel
Imports System.Data
Imports Ixtelix.Data
Imports Gallanix.Dal

''' <summary>
''' VeVa-Code according to ESTV
''' </summary>
<DisplayName("VEVA-Codes")>
<Description("Tabelle: tblVeVaCodes. Coding table for VeVa Codes")>
<GridEditable(False)>
<EntityClassMetadata(TableName:="tblVeVaCodes", DataTableName:="VeVaCodes", ConflictOption:=ConflictOption.OverwriteChanges, FilteringOnServer:=True, DefaultSort:="Code")>
Public Class VeVaCodes
	Inherits Table(Of VeVaCode, PartsManager)


	''' <summary>
	''' Konstruktor der abgeleiteten Klasse
	''' </summary>
	''' <param name="manager">Parent container zu welchem die Collection als kindobjekt gehört.</param>
	Friend Sub New(manager As PartsManager)
		MyBase.New(manager)
	End Sub

	''' <summary>
	''' Konstruktor der abgeleiteten Klasse
	''' </summary>
	''' <param name="manager"></param>
	''' <param name="noLoadData"></param>
	Friend Sub New(manager As PartsManager, noLoadData As Boolean)
		MyBase.New(manager, noLoadData)
	End Sub

	''' <summary>
	''' Raw Constructor / Konstruktor des abgeleiteten Objektes
	''' </summary>
	''' <param name="manager">Data manager that contains the concrete collection / Datenverwaltung, welche die konkrete Liste beinhaltet</param>
	''' <param name="filterExpression">Filter als parameterisierte SQL-Where oder LINQ-Lambda Anweisung<code>
	''' SQL:  'Where itm."Key" = @key'
	''' LINQ: '(Function(itm) itm.Key = @key)'</code></param>
	''' <param name="sort"></param>
	Friend Sub New(manager As PartsManager, filterExpression As String, sort As String)
		' The sort is passed on as given; an explicit value replaces the Code ordering used by
		' the other constructors.
		MyBase.New(manager, Nothing, filterExpression, sort)
	End Sub

	''' <summary>
	''' Raw Constructor / Konstruktor des abgeleiteten Objektes
	''' </summary>
	''' <param name="manager">Data manager that contains the concrete collection / Datenverwaltung, welche die konkrete Liste beinhaltet</param>
	''' <param name="filterExpression">Filter als parameterisierte SQL-Where oder LINQ-Lambda Anweisung<code>
	''' SQL:  'Where itm."Key" = @key'
	''' LINQ: '(Function(itm) itm.Key = @key)'</code></param>
	Friend Sub New(manager As PartsManager, filterExpression As String)
		' Without a sort argument the list is ordered by Code, matching DefaultSort in the
		' class metadata.
		MyBase.New(manager, Nothing, filterExpression, "Code")
	End Sub

	''' <summary>
	''' Konstruktor/Constructor der abgeleiteten Klasse
	''' </summary>
	''' <param name="manager">Parent container zu welchem die Collection als kindobjekt gehört.</param>
	''' <param name="getList">Function which returns a IEnumerable(Of Item)</param>
	''' <param name="sort">Sortfield name optional followed by <c>{ ASC | DESC }</c></param>
	''' <param name="sourceList">The source list. From this list the load was derived</param>
	Friend Sub New(manager As PartsManager, getList As Func(Of IEnumerable(Of VeVaCode)), sort As String, sourceList As VeVaCodes)
		MyBase.New(manager, getList, sort, sourceList)
	End Sub

	''' <summary>
	''' Konstruktor/Constructor der abgeleiteten Klasse
	''' </summary>
	''' <param name="manager">Parent container zu welchem die Collection als kindobjekt gehört.</param>
	''' <param name="getList">Function which returns a enumerable list of items</param>
	''' <param name="sourceList">The source list. From this list the load was derived</param>
	Friend Sub New(manager As PartsManager, getList As Func(Of IEnumerable(Of VeVaCode)), sourceList As VeVaCodes)
		' Ordered by Code here too, so lists derived from a source list keep the same order as
		' the full table.
		MyBase.New(manager, getList, "Code", sourceList)
	End Sub

	''' <summary>
	'''   Property returns parent datamanager object
	''' </summary>
	''' <value>Reference of the parent datamanager object</value>
	''' <returns>Instance of datamanager object; Type: <see cref="PartsManager" /></returns>
	''' <remarks></remarks>
	<Obsolete("Bitte verwenden Sie ab sofort das Property ""Manager""!" & vbCrLf &
		"Please use the ""Manager"" property from now on!")>
	<System.ComponentModel.ReadOnly(True)>
	<Browsable(False)>
	Public ReadOnly Property PartsManager As PartsManager
		Get
			Return MyBase.Manager
		End Get
	End Property

	''' <summary>
	''' Item By Primary Key
	''' </summary>
	''' <param name="key">Primary Key - Type: Guid </param>
	''' <returns>If the requisted item was found, then returns the instance. 
	''' Otherwise a NULL will be returned</returns> 
	Public Shadows Function ItemByPk(key As Guid) As VeVaCode
		' An empty collection returns Nothing at once; the result is the same one the scan
		' below would give.
		If Me.Count <= 0 Then Return Nothing
		Return (From itm As VeVaCode In Me Where Object.Equals(itm.Key, key)).FirstOrDefault()
	End Function


	''' <summary>
	'''    Entity item by Unique Key
	''' </summary>
	''' <param name="code">Part of the unique key that respesents this item. Type: <see cref="System.String" /></param>
	''' <returns>If the requisted item was found, then returns the instance. Otherwise 
	'''  a NULL will be returned. Type <see cref="VeVaCode" />.</returns>
	''' <remarks></remarks>
	Public Shadows Function ItemByUk(code As String) As VeVaCode
		If Me.Count <= 0 Then Return Nothing
		' Object.Equals needs both the same type and the same value; for two strings that is
		' an exact, case-sensitive match, so "a1" does not find "A1". If codes repeat, the
		' first item in the current order (by Code unless another sort was given) wins.
		Return (From itm As VeVaCode In Me Where Object.Equals(itm.Code, code)).FirstOrDefault()
	End Function

End Class
