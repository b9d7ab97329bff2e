Imports Ixtelix.Data
Imports Gallanix.Dal
Imports System.ComponentModel
Imports System.ComponentModel.DataAnnotations

'''<summary>
'''Tabelle: tblBrowserdefinitions. Table for keeping the filds shown/hidden in the different browsers
'''</summary>
<DisplayName("Browserdefinitions"),
	Description("Tabelle: tblBrowserdefinitions. Table for keeping the filds shown/hidden in the different browsers"),
	Ixtelix.Data.GridEditable(True),
	EntityClassMetadata(TableName:="tblBrowserdefinitions", DataTableName:="Browserdefinitions", ConflictOption:=ConflictOption.OverwriteChanges, FilteringOnServer:=True)>
Public Class Browserdefinitions
	Inherits Table(Of Browserdefinition, AppSettingsManager)

	''' <summary>Use it to create a "main collection". Objects created by this table are assigned to the AppSettingsManager of the "main collection". This constructor is used implicitly in "main collections".</summary>
	Friend Sub New(ByVal manager As AppSettingsManager)
		' Main collection: entities created through it are assigned to this manager.
		MyBase.New(manager)
	End Sub

	''' <summary>Use it to create a filebased collection.</summary>
	Friend Sub New(ByVal manager As AppSettingsManager, ByVal noLoadData As Boolean)
		' noLoadData is passed to the base table unchanged.
		MyBase.New(manager, noLoadData)
	End Sub

	''' <summary>Use it to create a collection with a filter expression and a sort parameter. If the filter expression is not set, this collection contains all entities.</summary>
	''' <remarks>If set, the collection contains all entities complying with the filter expression. The result is sorted as specified in the sort parameter.</remarks>
	Friend Sub New(ByVal manager As AppSettingsManager, ByVal filterExpression As String, ByVal sort As String)
		' No getList is passed, so the rows come from the filter and sort rather than from a
		' source list.
		MyBase.New(manager, Nothing, filterExpression, sort)
	End Sub

	''' <summary>Use it to create a collection with a filter expression. If the filter expression is not set, this collection contains all entities.</summary>
	''' <remarks>If set, the collection contains all entities complying with the filter expression.</remarks>
	Friend Sub New(ByVal manager As AppSettingsManager, ByVal filterExpression As String)
		' Same as the filtered constructor with an empty sort.
		MyBase.New(manager, Nothing, filterExpression, "")
	End Sub

	''' <summary>Use it to create a "subcollection" based on its "main collection".</summary>
	''' <remarks>Te collection contains all entities complying with the "main collection".</remarks>
	Friend Sub New(ByVal manager As AppSettingsManager, ByVal getList As Func(Of IEnumerable(Of Browserdefinition)), ByVal sort As String, ByVal sourceList As Browserdefinitions)
		' Subcollection: getList supplies the items drawn from sourceList.
		MyBase.New(manager, getList, sort, sourceList)
	End Sub

	''' <summary>Use it to create a "subcollection" based on its "main collection".</summary>
	''' <remarks>Te collection contains all entities complying with the "main collection".</remarks>
	Friend Sub New(ByVal manager As AppSettingsManager, ByVal getList As Func(Of IEnumerable(Of Browserdefinition)), ByVal sourceList As Browserdefinitions)
		' Same as the subcollection constructor with an empty sort.
		MyBase.New(manager, getList, "", sourceList)
	End Sub

	''' <summary>
	''' Provides access to the <see cref="AppSettingsManager"/> that contains this instance.
	''' </summary>
	<Obsolete("Bitte verwenden Sie ab sofort das Property ""Manager""!" & vbCrLf & "Please use the ""Manager"" property from now on!", False), Browsable(False), [ReadOnly](True)>
	Public Overloads ReadOnly Property AppSettingsManager() As AppSettingsManager
		Get
			Return Manager
		End Get
	End Property

	''' <summary>
	''' Returns the entity with primary key values matching the given value.
	''' </summary>
	''' <param name="key">One expression of type Guid).</param>
	Public Function ItemByPk(ByVal key As Guid) As Browserdefinition

		' An empty collection returns Nothing early. Otherwise this is a linear scan that returns
		' the first matching key, or Nothing when no key matches.
		If Count <= 0 Then Return Nothing
		Return (From itm In Me
						Where itm.Key.Equals(key)).FirstOrDefault()

	End Function

End Class
