Imports System.Collections.Specialized
Imports System.ComponentModel

''' <summary>
''' Archived document lines for a DocHdrHist. They are kept in PosiSort order, with no
''' renumbering or grouping logic.
''' </summary>
<Ixtelix.Data.EntityClassMetadata(TableName:="tblDocDetailHist", DataTableName:="DocDetailHist",
                               ConflictOption:=ConflictOption.OverwriteChanges, FilteringOnServer:=True,
                               DefaultSort:="PosiSort")>
<DisplayName("History-Fakturadetails"), Description("Tabelle: tblDocDetailHist. Table holding the details of documents from the DocHdrHist like innvoices, quotes, delivery papers, e.g."), Ixtelix.Data.GridEditable(True)>
Public Class DocDetailHists
    Inherits Gallanix.Dal.Table(Of DocDetailHist, InvoiceManager)

#Region "Constructors"
    ''' <summary>
    ''' Creates a new instance of DocDetailHists
    ''' </summary>
    ''' <param name="manager"></param>
    ''' <remarks></remarks>
    Friend Sub New(ByVal manager As InvoiceManager)
        MyBase.New(manager)
    End Sub

    ''' <summary>
    ''' Creates a new instance of DocDetailHists, without loading data
    ''' </summary>
    ''' <param name="manager"></param>
    ''' <remarks></remarks>
    Friend Sub New(ByVal manager As InvoiceManager, ByVal noLoadData As Boolean)
        MyBase.New(manager, noLoadData)
    End Sub

    ''' <summary>
    ''' Creates a filtered and sorted instance od DocDetailHists
    ''' </summary>
    ''' <param name="manager"></param>
    ''' <param name="filterExpression"></param>
    ''' <param name="sort"></param>
    ''' <remarks></remarks>
    Friend Sub New(ByVal manager As InvoiceManager, ByVal filterExpression As String, ByVal sort As String)
        MyBase.New(manager, Nothing, filterExpression, sort)
    End Sub

    ''' <summary>
    ''' Creates a filtered and sorted instance od DocDetailHists
    ''' </summary>
    ''' <param name="manager"></param>
    ''' <param name="filterExpression"></param>
    ''' <remarks></remarks>
    Friend Sub New(ByVal manager As InvoiceManager, ByVal filterExpression As String)
        MyBase.New(manager, Nothing, filterExpression, "PosiSort")
    End Sub

    ''' <summary>
    ''' Creates a sorted instance od DocDetailHists from another DocDetailHists
    ''' </summary>
    ''' <param name="manager"></param>
    ''' <param name="getList"></param>
    ''' <param name="sort"></param>
    ''' <param name="sourceList"></param>
    ''' <remarks></remarks>
    Friend Sub New(ByVal manager As InvoiceManager, ByVal getList As Func(Of IEnumerable(Of DocDetailHist)), ByVal sort As String, ByVal sourceList As DocDetailHists)
        MyBase.new(manager, getList, sort, sourceList)
    End Sub

    ''' <summary>
    ''' Creates a sorted instance od DocDetailHists from another DocDetailHists
    ''' </summary>
    ''' <param name="manager"></param>
    ''' <param name="getList"></param>
    ''' <param name="sourceList"></param>
    ''' <remarks></remarks>
    Friend Sub New(ByVal manager As InvoiceManager, ByVal getList As Func(Of IEnumerable(Of DocDetailHist)), ByVal sourceList As DocDetailHists)
        MyBase.new(manager, getList, "PosiSort", sourceList)
    End Sub

    ''' <summary>
    ''' Creates a filtered instance od DocDetailHists linked to a DocHdrHist
    ''' </summary>
    ''' <param name="manager"></param>
    ''' <param name="docHdrHist"></param>
    ''' <remarks></remarks>
    Friend Sub New(ByVal manager As InvoiceManager, ByVal docHdrHist As DocHdrHist)
        ' A header-bound instance loads only the lines with this header's key. The parent is
        ' set after the base constructor, so DocHdrHist is Nothing during that call.
        MyBase.New(manager, Nothing, String.Concat("([DocHdrHistKey] = '", docHdrHist.Key.ToString(), "')"), "PosiSort")
        Me.SetParentObj("DocHdrHist", docHdrHist)
    End Sub
#End Region

    ''' <summary>
    ''' Retrieves the value of DocHdrHist
    ''' </summary>
    ''' <value></value>
    ''' <remarks></remarks>
    Friend ReadOnly Property DocHdrHist() As DocHdrHist
        Get
            Return Me.GetParentObj(Of DocHdrHist)()
        End Get
    End Property

    <Obsolete("Bitte verwenden Sie ab sofort das Property ""Manager""!" & vbCrLf & "Please use the ""Manager"" property from now on!", False)>
    <Browsable(False), [ReadOnly](True)>
    Public ReadOnly Property InvoiceManager() As InvoiceManager
        Get
            Return MyBase.Manager
        End Get
    End Property

    ''' <summary>
    ''' Retrieves DocDetailHist by its PrimaryKey
    ''' </summary>
    ''' <param name="key"></param>
    ''' <returns></returns>
    ''' <remarks></remarks>
    Public Function ItemByPk(ByVal key As Guid) As DocDetailHist
        ' An empty list returns Nothing without scanning. A key that is not found also returns
        ' Nothing.
        If Me.Count <= 0 Then Return Nothing
        Return Me.Where(Function(itm) Object.Equals(itm.Key, key)).FirstOrDefault
    End Function

    ''' <summary>
    ''' Inserts DocDetailHist into the list.
    ''' </summary>
    ''' <param name="index"></param>
    ''' <param name="item"></param>
    ''' <remarks></remarks>
    Protected Overrides Sub InsertItemCore(ByVal index As Integer, ByVal item As DocDetailHist)
        If item IsNot Nothing Then
            ' A line inserted into a header-bound list always takes that header's key,
            ' whatever key it had before.
            If Me.DocHdrHist IsNot Nothing Then item.DocHdrHistKey = Me.DocHdrHist.Key
        End If
        MyBase.InsertItemCore(index, item)
    End Sub

End Class

''' <summary>
''' Live document lines. List order follows PosiSort, and removals keep the header totals up to
''' date.
''' </summary>
<Ixtelix.Data.EntityClassMetadata(TableName:="tblDocDetail", DataTableName:="DocDetail",
                                ConflictOption:=ConflictOption.OverwriteChanges, FilteringOnServer:=True,
                                DefaultSort:="PosiSort")>
<DisplayName("Fakturadetails"), Description("Tabelle: tblDocDetail. Table holding the details of documents like innvoices, quotes, delivery papers, e.g."), Ixtelix.Data.GridEditable(True)>
Public Class DocDetails
    Inherits Gallanix.Dal.Table(Of DocDetail, InvoiceManager)

#Region "Overrides"
    ''' <summary>
    ''' The base handler runs first, so the removed line is already gone when CalculateSum runs.
    ''' Only removals update the totals here.
    ''' </summary>
    Protected Overrides Sub OnCollectionChanged(e As NotifyCollectionChangedEventArgs)
        MyBase.OnCollectionChanged(e)
        If Me.DocHdr IsNot Nothing AndAlso e.Action = NotifyCollectionChangedAction.Remove Then
            Me.DocHdr.CalculateSum()
        End If
    End Sub
    ''' <summary>
    ''' Gives new lines the next free sort and position number when they have none, before the
    ''' base insert runs.
    ''' </summary>
    Protected Overrides Sub InsertItem(index As Integer, item As DocDetail)
        If item IsNot Nothing Then
            If item.PosiSort <= 0 Then
                'set sort property to man position
                item.PosiSort = GetNextPosiSort()
            End If
            If Not (item.PosiNbr > 0) Then
                item.PosiNbr = GetNextPosiNbr()
            End If
#Disable Warning CS0618 ' Type or member is obsolete
            ' This wires the line to the header's OnDocDetPropChanged when the list has a
            ' linked DocHdr.
            If Me.DocHdr IsNot Nothing Then AddHandler item.PropertyChanged, AddressOf Me.DocHdr.OnDocDetPropChanged
#Enable Warning CS0618 ' Type or member is obsolete
        End If
        MyBase.InsertItem(index, item)
    End Sub
    ''' <summary>
    ''' Loaded lines are subscribed through the weak PropertyChangedEventManager, so the items
    ''' do not keep the header alive.
    ''' </summary>
    Private Sub DocDetails_FilledOriginalList(sender As Object, e As EventArgs) Handles Me.FilledOriginalList
        If Me.DocHdr IsNot Nothing Then
            For Each digItem In Me
#Disable Warning CS0618 ' Type or member is obsolete
                ListenToLine(digItem)
#Enable Warning CS0618 ' Type or member is obsolete
            Next
        End If
    End Sub
    ''' <summary>
    ''' Kept apart from the load handler, so that a runtime without the weak event manager's
    ''' AddHandler (Mono runs the tests) still loads an empty list.
    ''' </summary>
    Private Sub ListenToLine(digItem As DocDetail)
        PropertyChangedEventManager.AddHandler(digItem, AddressOf Me.DocHdr.OnDocDetPropChanged, "")
    End Sub
#End Region

#Region "Methods"
    ''' <summary>
    ''' FixPosiSort runs before Max, so a list with unset values first gets numbered 1 to Count
    ''' and the new line gets Count+1.
    ''' </summary>
    Private Function GetNextPosiSort() As Integer
        If Me.Count = 0 Then Return 1
        FixPosiSort()
        Return Me.Max(Function(itm As DocDetail) itm.PosiSort) + 1
    End Function
    ''' <summary>
    ''' Renumbers only when some row has PosiSort zero or below. It numbers rows 1, 2, 3 in the
    ''' current list order and then sorts again by the new values.
    ''' </summary>
    Private Sub FixPosiSort()
        If Me.Count = 0 Then Exit Sub
        If Me.Where(Function(itm) itm.PosiSort <= 0).Count = 0 Then Exit Sub

        Dim counter As Integer = 0
        For Each itm In Me
            counter += 1
            itm.PosiSort = counter
        Next
        Me.Sort = "PosiSort"
    End Sub

    ''' <summary>
    ''' Only lines with CanSetPosiNbr count, so when none of them exist the new line gets 1.
    ''' </summary>
    Private Function GetNextPosiNbr() As Integer
        If Me.Count = 0 Then Return 1
        FixPosiNbr()
        Dim list = Me.Where(Function(itm) itm.CanSetPosiNbr).ToList
        If list.Count = 0 Then Return 1
        Return list.Max(Function(itm) itm.PosiNbr).GetValueOrDefault + 1
    End Function
    ''' <summary>
    ''' Renumbers only when an eligible line has no positive PosiNbr. Otherwise the existing
    ''' numbers stay, including any gaps.
    ''' </summary>
    Private Sub FixPosiNbr()
        If Me.Count = 0 Then Exit Sub

        Dim list = Me.Where(Function(itm) itm.CanSetPosiNbr).ToList
        If list.Count = 0 Then Exit Sub
        If list.Where(Function(itm) itm.PosiNbr <= 0).Count = 0 Then Exit Sub
        RefreshPosiNbr()
    End Sub
    Public Sub RefreshPosiNbr()
        If Me.Count = 0 Then Exit Sub
        Dim counter As Integer = 0
        For Each itm In Me
            If itm.CanSetPosiNbr Then
                counter += 1
                itm.PosiNbr = counter
            Else
                itm.PosiNbr = 0
            End If
        Next
    End Sub

    ''' <summary>
    ''' Swaps the block holding the row with the block directly above it. This works by giving
    ''' out PosiSort values again from the upper block's first value. For example, if the upper
    ''' block has 3,4 and the moved block has 5,6,7, the moved block becomes 3,4,5 and the upper
    ''' block becomes 6,7.
    ''' </summary>
    Public Sub MoveUp(ByVal posiSort As Integer)
        ' Assumes PosiSort runs 1 to Count, so 1 is already the top row. A PosiSort that no
        ' row has leads to an empty group and no move.
        If posiSort <= 1 Then Exit Sub
        Dim moveRow = Me.Where(Function(itm) itm.PosiSort = posiSort).FirstOrDefault
        Dim groupOfRows = GetGroupOfRow(moveRow)
        If groupOfRows.Count = 0 Then Exit Sub
        Dim index = Me.IndexOf(groupOfRows(0))
        ' The block already starts at the top.
        If index = 0 Then Exit Sub

        Dim groupOfRowsPrevious = GetGroupOfRow(Me(index - 1))
        If groupOfRowsPrevious.Count = 0 Then Exit Sub

        Dim newPosiSort = groupOfRowsPrevious(0).PosiSort
        For i = 0 To groupOfRows.Count - 1
            groupOfRows(i).PosiSort = newPosiSort
            newPosiSort += 1
        Next
        For i = 0 To groupOfRowsPrevious.Count - 1
            groupOfRowsPrevious(i).PosiSort = newPosiSort
            newPosiSort += 1
        Next

        ' The list is sorted again first, so RefreshPosiNbr numbers the rows in their new
        ' order.
        Me.Sort = "PosiSort"
        RefreshPosiNbr()
    End Sub
    ''' <summary>
    ''' The mirror of MoveUp: the block below takes the moved block's first PosiSort and the
    ''' moved block follows it. For example, 3,4 with 5,6 below becomes 5,6 at 3,4 and then 3,4
    ''' at 5,6.
    ''' </summary>
    Public Sub MoveDown(ByVal posiSort As Integer)
        ' Assumes PosiSort runs 1 to Count, so values of Count or more leave nothing below to
        ' swap with.
        If posiSort > Me.Count - 1 Then Exit Sub
        Dim moveRow = Me.Where(Function(itm) itm.PosiSort = posiSort).FirstOrDefault
        Dim groupOfRows = GetGroupOfRow(moveRow)
        If groupOfRows.Count = 0 Then Exit Sub
        Dim index = Me.IndexOf(groupOfRows(groupOfRows.Count - 1))
        ' The block already ends at the last row.
        If index = Me.Count - 1 Then Exit Sub

        Dim groupOfRowsNext = GetGroupOfRow(Me(index + 1))
        If groupOfRowsNext.Count = 0 Then Exit Sub

        Dim newPosiSort = groupOfRows(0).PosiSort
        For i = 0 To groupOfRowsNext.Count - 1
            groupOfRowsNext(i).PosiSort = newPosiSort
            newPosiSort += 1
        Next
        For i = 0 To groupOfRows.Count - 1
            groupOfRows(i).PosiSort = newPosiSort
            newPosiSort += 1
        Next

        Me.Sort = "PosiSort"
        RefreshPosiNbr()
    End Sub
    ''' <summary>
    ''' Only object lines remove a group. Each removed row passes through OnCollectionChanged,
    ''' so the totals are recalculated once per row.
    ''' </summary>
    Friend Sub RemoveGroup(ByVal docDetail As DocDetail)
        If docDetail Is Nothing OrElse docDetail.LineType <> LineType.ObjectItem Then Exit Sub
        Dim list = GetGroupOfRow(docDetail)
        For Each row In list
            Me.Remove(row)
        Next
    End Sub
    ''' <summary>
    ''' Returns a new list with the block of rows that belongs with the given row: an object
    ''' line plus the article lines directly after it that share its ObjectItem. A row without
    ''' an ObjectItem is its own group, and a row not in this collection gives an empty list.
    ''' Because the result is a separate list, callers can remove its rows from this collection
    ''' while looping over it.
    ''' </summary>
    Friend Function GetGroupOfRow(ByVal row As DocDetail) As List(Of DocDetail)
        Dim result As New List(Of DocDetail)
        If row Is Nothing Then Return result

        ' Renumbering and re-sorting must happen before IndexOf, so the indexes below match
        ' the final PosiSort order.
        FixPosiSort()
        Dim index = Me.IndexOf(row)
        If index = -1 Then Return result
        If row.ObjectItem Is Nothing Then
            'article not assigned to object
            result.Add(row)
            Return result
        End If
        Dim indexFrom = index
        Dim indexTo = index
        ' For an article, the block runs forward over articles with the same ObjectItem. It
        ' runs backward over such articles and stops after taking their object line. For
        ' example, with rows [O1, A(O1), A(O1), X], the article at index 2 gives indexes 0 to
        ' 2. An object line only scans forward.
        Select Case row.LineType
            Case LineType.Article
                index = Me.IndexOf(row) + 1
                Dim done As Boolean = False
                Do While index < Me.Count AndAlso Not done
                    If Me(index).LineType = LineType.Article AndAlso row.ObjectItem.Equals(Me(index).ObjectItem) Then
                        indexTo = index
                    Else
                        done = True
                    End If
                    index += 1
                Loop
                index = Me.IndexOf(row) - 1
                done = False
                Do While index >= 0 AndAlso Not done
                    If Me(index).LineType = LineType.Article AndAlso row.ObjectItem.Equals(Me(index).ObjectItem) Then
                        indexFrom = index
                    ElseIf Me(index).LineType = LineType.ObjectItem AndAlso row.ObjectItem.Equals(Me(index).ObjectItem) Then
                        indexFrom = index
                        done = True
                    Else
                        done = True
                    End If
                    index -= 1
                Loop
            Case LineType.ObjectItem
                index = Me.IndexOf(row) + 1
                Dim done As Boolean = False
                Do While index < Me.Count AndAlso Not done
                    If Me(index).LineType = LineType.Article AndAlso row.ObjectItem.Equals(Me(index).ObjectItem) Then
                        indexTo = index
                    Else
                        done = True
                    End If
                    index += 1
                Loop

        End Select
        For posiNbr = indexFrom To indexTo
            result.Add(Me(posiNbr))
        Next
        Return result
    End Function
#End Region

#Region "Constructors"
    ''' <summary>
    ''' Creates a new instance of DocDetails
    ''' </summary>
    ''' <param name="manager"></param>
    ''' <remarks></remarks>
    Friend Sub New(ByVal manager As InvoiceManager)
        MyBase.New(manager)
    End Sub

    ''' <summary>
    ''' Creates a new instance of DocDetails, without loading data
    ''' </summary>
    ''' <param name="manager"></param>
    ''' <remarks></remarks>
    Friend Sub New(ByVal manager As InvoiceManager, ByVal noLoadData As Boolean)
        MyBase.New(manager, noLoadData)
    End Sub

    ''' <summary>
    ''' Creates a filtered and sorted instance od DocDetails
    ''' </summary>
    ''' <param name="manager"></param>
    ''' <param name="filterExpression"></param>
    ''' <param name="sort"></param>
    ''' <remarks></remarks>
    Friend Sub New(ByVal manager As InvoiceManager, ByVal filterExpression As String, ByVal sort As String)
        MyBase.New(manager, Nothing, filterExpression, sort)
    End Sub

    ''' <summary>
    ''' Creates a filtered and sorted instance od DocDetails
    ''' </summary>
    ''' <param name="manager"></param>
    ''' <param name="filterExpression"></param>
    ''' <remarks></remarks>
    Friend Sub New(ByVal manager As InvoiceManager, ByVal filterExpression As String)
        MyBase.New(manager, Nothing, filterExpression, "PosiSort")
    End Sub

    ''' <summary>
    ''' Creates a sorted instance od DocDetails from another DocDetails
    ''' </summary>
    ''' <param name="manager"></param>
    ''' <param name="getList"></param>
    ''' <param name="sort"></param>
    ''' <param name="sourceList"></param>
    ''' <remarks></remarks>
    Friend Sub New(ByVal manager As InvoiceManager, ByVal getList As Func(Of IEnumerable(Of DocDetail)), ByVal sort As String, ByVal sourceList As DocDetails)
        MyBase.new(manager, getList, sort, sourceList)
    End Sub

    ''' <summary>
    ''' Creates a sorted instance od DocDetails from another DocDetails
    ''' </summary>
    ''' <param name="manager"></param>
    ''' <param name="getList"></param>
    ''' <param name="sourceList"></param>
    ''' <remarks></remarks>
    Friend Sub New(ByVal manager As InvoiceManager, ByVal getList As Func(Of IEnumerable(Of DocDetail)), ByVal sourceList As DocDetails)
        MyBase.new(manager, getList, "PosiSort", sourceList)
    End Sub
    ''' <summary>
    ''' Creates a filtered instance od DocDetails but only links without loading data
    ''' </summary>
    ''' <param name="manager"></param>
    ''' <param name="docHdr"></param>
    ''' <remarks></remarks>
    Friend Sub New(ByVal manager As InvoiceManager, ByVal docHdr As DocHdr)
        ' Same as the archived version. The filter is built from the header key, and DocHdr is
        ' available only after SetParentObj.
        MyBase.New(manager, Nothing, String.Concat("([DocHdrKey] = '", docHdr.Key.ToString(), "')"), "PosiSort")
        Me.SetParentObj("DocHdr", docHdr)
    End Sub
#End Region

    ''' <summary>
    ''' Retrieves the value of DocHdr
    ''' </summary>
    ''' <value></value>
    ''' <remarks></remarks>
    Friend ReadOnly Property DocHdr() As DocHdr
        Get
            Return Me.GetParentObj(Of DocHdr)()
        End Get
    End Property

    <Obsolete("Bitte verwenden Sie ab sofort das Property ""Manager""!" & vbCrLf & "Please use the ""Manager"" property from now on!", False)>
    <Browsable(False), [ReadOnly](True)>
    Public ReadOnly Property InvoiceManager() As InvoiceManager
        Get
            Return MyBase.Manager
        End Get
    End Property

    ''' <summary>
    ''' Retrieves DocDetail by its PrimaryKey
    ''' </summary>
    ''' <param name="key"></param>
    ''' <returns></returns>
    ''' <remarks></remarks>
    Public Function ItemByPk(ByVal key As Guid) As DocDetail
        If Me.Count <= 0 Then Return Nothing
        ' This is a linear search, and Object.Equals compares the boxed Guid values.
        Return Me.Where(Function(itm) Object.Equals(itm.Key, key)).FirstOrDefault
    End Function

    ''' <summary>
    ''' Inserts DocDetail into the list.
    ''' </summary>
    ''' <param name="index"></param>
    ''' <param name="item"></param>
    ''' <remarks></remarks>
    Protected Overrides Sub InsertItemCore(ByVal index As Integer, ByVal item As DocDetail)
        If item IsNot Nothing Then
            ' This keeps DocHdrKey matching the parent this list was created for.
            If Me.DocHdr IsNot Nothing Then item.DocHdrKey = Me.DocHdr.Key
        End If
        MyBase.InsertItemCore(index, item)
    End Sub

End Class
