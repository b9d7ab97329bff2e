Imports System.ComponentModel

''' <summary>
''' Bindbare Liste, die nach dem Namen einer Eigenschaft sortiert werden kann.
''' </summary>
''' <remarks>OriginalList hält die Elemente in der Reihenfolge, in der sie eingefügt wurden; sie gibt
''' die Reihenfolge wieder, wenn die Sortierung aufgehoben wird.</remarks>
<Serializable()> Public Class CustomBindingList(Of T)
    Inherits BindingList(Of T)

    Private ReadOnly _originalList As New List(Of T)
    Private _sort As String
    Private _direction As ListSortDirection = ListSortDirection.Ascending
    Private _isSorting As Boolean

    Public Sub New()
        MyBase.New()
    End Sub

    Public Sub New(collection As IEnumerable(Of T))
        MyBase.New()
        If collection IsNot Nothing Then AddRange(collection)
    End Sub

    ''' <summary>
    ''' Name der Eigenschaft, nach der sortiert wird; Nothing oder leer hebt die Sortierung auf.
    ''' </summary>
    Public Property Sort As String
        Get
            Return _sort
        End Get
        Set(value As String)
            _sort = value
            ApplySortByName()
        End Set
    End Property

    Public Property Direction As ListSortDirection
        Get
            Return _direction
        End Get
        Set(value As ListSortDirection)
            _direction = value
            ApplySortByName()
        End Set
    End Property

    ''' <summary>
    ''' Die Elemente in der Reihenfolge des Einfügens.
    ''' </summary>
    Public ReadOnly Property OriginalList As IList(Of T)
        Get
            Return _originalList.AsReadOnly()
        End Get
    End Property

    Public ReadOnly Property OriginalListCount As Integer
        Get
            Return _originalList.Count
        End Get
    End Property

    Public Sub AddRange(items As IEnumerable(Of T))
        If items Is Nothing Then Throw New ArgumentNullException("items")
        For Each itm As T In items.ToList()
            Add(itm)
        Next
    End Sub

    Public Event CollectionReset As EventHandler

    ''' <summary>
    ''' Meldet, dass der Inhalt der Liste als Ganzes ersetzt wurde.
    ''' </summary>
    Protected Overridable Sub OnCollectionReset()
        RaiseEvent CollectionReset(Me, EventArgs.Empty)
    End Sub

#Region "Overrides"
    Protected Overrides Sub InsertItem(index As Integer, item As T)
        If Not _isSorting Then
            ' Ein unsortiertes Einfügen behält die Position auch in der Originalliste.
            If IsSortedCore OrElse index >= _originalList.Count Then
                _originalList.Add(item)
            Else
                _originalList.Insert(index, item)
            End If
        End If
        MyBase.InsertItem(index, item)
    End Sub

    Protected Overrides Sub RemoveItem(index As Integer)
        If Not _isSorting Then _originalList.Remove(Me(index))
        MyBase.RemoveItem(index)
    End Sub

    Protected Overrides Sub SetItem(index As Integer, item As T)
        If Not _isSorting Then
            Dim origIdx As Integer = _originalList.IndexOf(Me(index))
            If origIdx >= 0 Then _originalList(origIdx) = item
        End If
        MyBase.SetItem(index, item)
    End Sub

    Protected Overrides Sub ClearItems()
        If Not _isSorting Then _originalList.Clear()
        MyBase.ClearItems()
    End Sub

    Protected Overrides ReadOnly Property SupportsSortingCore As Boolean
        Get
            Return True
        End Get
    End Property

    Protected Overrides ReadOnly Property IsSortedCore As Boolean
        Get
            Return Not String.IsNullOrEmpty(_sort)
        End Get
    End Property

    Protected Overrides ReadOnly Property SortPropertyCore As PropertyDescriptor
        Get
            If String.IsNullOrEmpty(_sort) Then Return Nothing
            Return TypeDescriptor.GetProperties(GetType(T)).Find(_sort, True)
        End Get
    End Property

    Protected Overrides ReadOnly Property SortDirectionCore As ListSortDirection
        Get
            Return _direction
        End Get
    End Property

    Protected Overrides Sub ApplySortCore(prop As PropertyDescriptor, direction As ListSortDirection)
        _sort = If(prop Is Nothing, Nothing, prop.Name)
        _direction = direction
        ApplySortByName()
    End Sub

    Protected Overrides Sub RemoveSortCore()
        _sort = Nothing
        ApplySortByName()
    End Sub
#End Region

    ''' <summary>
    ''' Ordnet die Elemente nach Sort und Direction neu; ohne Sort in der Reihenfolge der Originalliste.
    ''' </summary>
    Private Sub ApplySortByName()
        Dim items As List(Of T) = New List(Of T)(_originalList)
        Dim prop As PropertyDescriptor = SortPropertyCore
        If prop IsNot Nothing Then
            ' Stabil sortieren, damit gleiche Werte ihre Reihenfolge behalten.
            Dim comparer As New PropertyComparer(Of T)(prop, _direction)
            items = items.Select(Function(itm, idx) New With {itm, idx}) _
                         .OrderBy(Function(x) x.itm, comparer).ThenBy(Function(x) x.idx) _
                         .Select(Function(x) x.itm).ToList()
        End If

        Dim raiseEvents As Boolean = RaiseListChangedEvents
        _isSorting = True
        RaiseListChangedEvents = False
        Try
            MyBase.ClearItems()
            For Each itm As T In items
                MyBase.InsertItem(Count, itm)
            Next
        Finally
            RaiseListChangedEvents = raiseEvents
            _isSorting = False
        End Try
        If raiseEvents Then OnListChanged(New ListChangedEventArgs(ListChangedType.Reset, -1))
    End Sub

End Class
