Imports Ixtelix.Data
Imports Ixtelix.ReportServer.Dal

''' <summary>
''' Base of the report server tables: every table works through the shared ReportServerDataSet
''' and its connection. A child list (e.g. the parameters of a report) holds the rows of the
''' manager's table that belong to its parent.
''' </summary>
Public MustInherit Class ReportServerTable(Of T As {New, ReportServerRow})
    Inherits DataTableObject(Of T, ReportServerManager)

    Protected Sub New(manager As ReportServerManager, noLoadData As Boolean)
        MyBase.New(manager, Nothing, Nothing, Nothing, noLoadData, False)
    End Sub

    ''' <summary>
    ''' A child list of sourceList. The source is loaded first: loading it while the child list reads
    ''' it would fill the child list twice.
    ''' </summary>
    Protected Sub New(manager As ReportServerManager, getList As Func(Of IEnumerable(Of T)), sourceList As DataTableObject(Of T))
        MyBase.New(manager, getList, Nothing, Loaded(sourceList))
    End Sub

    Private Shared Function Loaded(list As DataTableObject(Of T)) As DataTableObject(Of T)
        If list IsNot Nothing AndAlso list.Count < 0 Then Return Nothing
        Return list
    End Function

    Protected Sub New(manager As ReportServerManager, filteredList As IEnumerable(Of T), sort As String, sourceList As DataTableObject(Of T))
        MyBase.New(manager, filteredList, sort, sourceList)
    End Sub

    Protected NotOverridable Overrides ReadOnly Property Connection As Object
        Get
            Return DataSet.Connection
        End Get
    End Property

    Protected NotOverridable Overrides ReadOnly Property DataSet As BaseDataSet
        Get
            Return ReportServerDataSet.GetInstance
        End Get
    End Property

End Class

''' <summary>
''' Base of the report server rows: texts in the manager's display language (columns named
''' prefix + D, E, F or I) and child lists that keep their parent's key on new rows.
''' </summary>
Public MustInherit Class ReportServerRow
    Inherits DataRowObject(Of ReportServerManager)

    <EntityMemberMetadata(FieldName:="Key", Usage:=Usage.Hidden, IsPrimaryKey:=True)>
    Public Property Key As Guid
        Get
            Return GetRowValue(Of Guid)("Key")
        End Get
        Set(value As Guid)
            SetRowValue("Key", value)
        End Set
    End Property

    ''' <summary>The text in the display language, the German one when that is empty.</summary>
    Protected Function GetLangText(prefix As String) As String
        Dim lang As Char = If(Manager Is Nothing, "D"c, Manager.DisplayLanguage)
        Dim text As String = GetRowValue(Of String)(prefix & lang)
        If String.IsNullOrEmpty(text) Then text = GetRowValue(Of String)(prefix & "D")
        Return text
    End Function

    Protected Sub SetLangText(prefix As String, value As String)
        SetRowValue(prefix & If(Manager Is Nothing, "D"c, Manager.DisplayLanguage), value)
    End Sub

    ''' <summary>
    ''' The cached child list of the given name: the rows of the source table that select
    ''' takes; a row added to it gets the parent's key through setParentKey.
    ''' </summary>
    Protected Function GetChildList(Of TList As {ReportServerTable(Of TItem)}, TItem As {New, ReportServerRow})(name As String, create As Func(Of TList), setParentKey As Action(Of TItem)) As TList
        Dim list As TList = GetRelObject(Of TList)(name)
        If list Is Nothing Then
            list = create()
            AddHandler list.AddingNew, Sub(sender, e)
                                           Dim item As New TItem
                                           setParentKey(item)
                                           e.NewObject = item
                                       End Sub
            SetRelObject(name, list)
        End If
        Return list
    End Function

    ''' <summary>Saves the child lists (and related rows) that were read.</summary>
    Protected Function SaveChildLists(ParamArray names() As String) As Boolean
        For Each name In names
            Dim related As Object = GetRelObject(name)
            If TypeOf related Is IDataTableObject AndAlso Not DirectCast(related, IDataTableObject).Save(False) Then Return False
            If TypeOf related Is IDataRowObject AndAlso Not DirectCast(related, IDataRowObject).Save(False) Then Return False
        Next
        Return True
    End Function

    ''' <summary>Deletes every row of the given child lists.</summary>
    Protected Shared Function DeleteChildLists(ParamArray lists() As IDataTableObject) As Boolean
        For Each list In lists
            For Each item As IDataRowObject In list.Cast(Of IDataRowObject).ToList()
                item.Delete()
            Next
            If Not list.Save(False) Then Return False
        Next
        Return True
    End Function

    Protected Overrides Function Validating() As Boolean
        Return True
    End Function

    Protected Overrides Function SaveReferenceData() As Boolean
        Return True
    End Function

    Protected Overrides Function DeleteReferenceData() As Boolean
        Return True
    End Function

End Class
