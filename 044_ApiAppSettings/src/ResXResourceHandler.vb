' Keeps the entries of one .resx file in memory as a list of ResXDataNode objects. The constructor
' loads the list once, and only WriteResx writes it back. In between, callers look entries up by
' position or by name, add, remove and enumerate them, and name lookups ignore case. Nothing
' touches the file between construction and WriteResx, so edits are lost unless WriteResx is
' called.
Imports System.ComponentModel
Imports System.Resources

Public NotInheritable Class ResXResourceHandler
    Implements IEnumerable(Of ResXDataNode)

    Private _fileName As String
    ''' <summary>
    ''' LoadResx replaces this list during construction, so its contents always come from the file,
    ''' or start empty when the file is absent.
    ''' </summary>
    Private _resxNodes As New List(Of ResXDataNode)()


    Public Sub New(ByVal fileName As String)
        _fileName = fileName
        ' LoadResx throws ArgumentException for a null or blank file name, so construction fails
        ' before any entry exists.
        LoadResx()
    End Sub


    Default Public ReadOnly Property Item(ByVal index As Integer) As ResXDataNode
        Get
            ' An out-of-range index throws from the underlying List rather than returning Nothing.
            Return _resxNodes(index)
        End Get
    End Property

    Default Public ReadOnly Property Item(ByVal name As String) As ResXDataNode
        Get
            ' Returns Nothing for a blank name or when no entry matches, instead of throwing.
            Return FindByName(name)
        End Get
    End Property


    Public Sub Add(ByVal resxDataNode As ResXDataNode)
        If resxDataNode Is Nothing Then Throw New ArgumentException("Objekt muss instanziert sein!", "resxDataNode")
        ' Exists ignores case, so adding "Title" while "title" is present is rejected as a
        ' duplicate.
        If Exists(resxDataNode.Name) Then Throw New ArgumentException("Der ResxDataNode " & Chr(34) & resxDataNode.Name & Chr(34) & " wurde bereits hinzugefügt.", "resxDataNode")
        _resxNodes.Add(resxDataNode)
    End Sub


    Public Sub Remove(ByVal resxDataNode As ResXDataNode)
        If resxDataNode Is Nothing Then Throw New ArgumentException("Objekt muss instanziert sein!", "resxDataNode")
        ' List.Remove drops the first equal entry, and a node that is not in the list is ignored
        ' without error.
        _resxNodes.Remove(resxDataNode)
    End Sub

    Public Sub Remove(ByVal name As String)
        Dim itm As ResXDataNode = FindByName(name)
        If Not itm Is Nothing Then Remove(itm)
    End Sub


    Public Function Exists(ByVal name As String) As Boolean
        If String.IsNullOrWhiteSpace(name) Then Return False
        Return Not FindByName(name) Is Nothing
    End Function

    Private Function FindByName(ByVal name As String) As ResXDataNode
        If String.IsNullOrWhiteSpace(name) Then Return Nothing
        ' When the loaded file holds names that differ only in case, the first one in list order
        ' wins.
        Return (From itm In Me Where String.Equals(itm.Name, name, StringComparison.OrdinalIgnoreCase)).FirstOrDefault
    End Function


    Public Sub WriteResx()
        ' With no entries this throws before the writer opens, so the file on disk keeps its
        ' previous content.
        If _resxNodes.Count <= 0 Then Throw New InvalidOperationException("Es sind keine Einträge zum speichern vorhanden!")
        Using resx As New ResXResourceWriter(_fileName)
            Dim prop As PropertyDescriptor = TypeDescriptor.GetProperties(GetType(ResXDataNode)).Find("Name", True)
            ' Sorting reorders _resxNodes in place, so after a save the integer indexer follows
            ' ascending Name order instead of load order.
            _resxNodes.Sort(New Ixtelix.Core.PropertyComparer(Of ResXDataNode)(prop, ListSortDirection.Ascending))
            For Each itm As ResXDataNode In _resxNodes
                resx.AddResource(itm)
            Next
            ' Generate writes all collected resources to the file.
            resx.Generate()
        End Using
    End Sub

    Private Sub LoadResx()
        If _fileName Is Nothing OrElse String.IsNullOrWhiteSpace(_fileName) Then Throw New ArgumentException("Es wurde keine Xml-Resource angegeben!")

        _resxNodes = New List(Of ResXDataNode)
        ' A missing file is not an error: the handler starts empty and a later WriteResx creates
        ' the file.
        If IO.File.Exists(_fileName) Then
            Using reader As New System.Resources.ResXResourceReader(_fileName)
                ' With UseResXDataNodes each entry value is a ResXDataNode instead of the
                ' deserialized object, which the cast below relies on and which keeps node details
                ' such as comments for rewriting.
                reader.UseResXDataNodes = True
                Dim itm As Collections.IDictionaryEnumerator = reader.GetEnumerator
                Do While itm.MoveNext
                    Dim entry As Collections.DictionaryEntry = itm.Entry
                    Dim node As ResXDataNode = CType(entry.Value, ResXDataNode)
                    _resxNodes.Add(node)
                Loop

            End Using
        End If

    End Sub

    Public Function GetEnumerator() As IEnumerator(Of ResXDataNode) Implements IEnumerable(Of ResXDataNode).GetEnumerator
        Return _resxNodes.GetEnumerator
    End Function

    Public Function GetEnumerator1() As IEnumerator Implements IEnumerable.GetEnumerator
        Return _resxNodes.GetEnumerator
    End Function

End Class
