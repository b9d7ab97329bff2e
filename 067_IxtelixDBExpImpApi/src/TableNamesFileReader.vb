''' <summary>
''' Reads and writes table-selection files in which each non-blank line has the form
''' "TableName|Where|", turning them into TableSelectionState items and back. Write emits one row
''' per selection through CreateRow. ReadFromFile checks the path, opens a reader and hands it to
''' ReadFromStream, which numbers lines, parses each one with ParseLine and rejects a table named
''' twice. TableSelectionState holds one selection with its filter, origin, optional load type,
''' column list and value overrides, and defines equality on name, filter and load type.
''' </summary>
Friend NotInheritable Class TableNamesFileReader
    Private Sub New()
    End Sub

    Friend Shared Sub Write(ByVal filePath As String, ByVal selections As TableSelectionStateCollection)
        If String.IsNullOrWhiteSpace(filePath) Then Throw New ArgumentException(GlobalStrings.ErrFilePathIsEmpty, NameOf(filePath))
        If selections Is Nothing Then Throw New ArgumentNullException(NameOf(selections))

        ' The file is overwritten rather than appended to, and it is written as UTF-8 without a
        ' byte order mark.
        Using writer As IO.StreamWriter = New System.IO.StreamWriter(filePath, False, New System.Text.UTF8Encoding(False))
            For Each selection As TableSelectionState In selections
                writer.WriteLine(CreateRow(selection))
            Next
        End Using
    End Sub

    Friend Shared Function ReadFromFile(ByVal filePath As String, Optional ByVal source As TableSelectionSource = TableSelectionSource.ParameterFile) As TableSelectionStateCollection
        Dim selections As TableSelectionStateCollection

        ' An empty path raises ArgumentNullException here, while Write raises ArgumentException
        ' for the same input.
        If String.IsNullOrWhiteSpace(filePath) Then Throw New ArgumentNullException(NameOf(filePath))

        If Not IO.File.Exists(filePath) Then Throw New ArgumentException(String.Format(GlobalStrings.ErrFileNotFound, filePath), NameOf(filePath))

        ' The encoding is detected from a byte order mark if one is present, so files saved as
        ' UTF-16 or as UTF-8 with a BOM also read correctly.
        Using stream As IO.StreamReader = New System.IO.StreamReader(filePath, True)
            selections = ReadFromStream(stream, source)
        End Using

        Return selections
    End Function

    Friend Shared Function ReadFromStream(ByVal reader As System.IO.StreamReader, Optional ByVal source As TableSelectionSource = TableSelectionSource.ParameterFile) As TableSelectionStateCollection
        Dim selections As TableSelectionStateCollection

        If reader Is Nothing Then Throw New ArgumentNullException(NameOf(reader))

        selections = New TableSelectionStateCollection
        Dim lineNumber As Integer
        Dim seen As HashSet(Of String)
        Dim selection As TableSelectionState

        ' Blank lines are counted too, so the numbers in errors match the physical lines of the
        ' file.
        lineNumber = 0
        ' Duplicates are found by ordinal, case-insensitive comparison, so "Orders" followed by
        ' "ORDERS" throws on the second line.
        seen = New HashSet(Of String)(StringComparer.OrdinalIgnoreCase)
        While Not reader.EndOfStream
            lineNumber += 1

            selection = ParseLine(reader.ReadLine, source, lineNumber)
            If selection IsNot Nothing Then
                selections.Add(selection)
            End If

            If selection IsNot Nothing AndAlso Not seen.Add(selection.TableName) Then
                Throw New DumpFormatException(GlobalStrings.ErrTableNamesContainsTableMultipleTimes, lineNumber, selection.TableName, ControlChars.NullChar)
            End If
        End While

        Return selections
    End Function

    ''' <summary>
    ''' Blank rows return Nothing and are skipped by the caller.
    ''' </summary>
    Private Shared Function ParseLine(ByVal row As String, ByVal source As TableSelectionSource, ByVal lineNumber As Integer) As TableSelectionState
        Dim tableName As String
        Dim items As String()

        If String.IsNullOrWhiteSpace(row) Then Return Nothing

        ' Exactly three parts with an empty last one means the row must end with a pipe.
        ' "Orders|Id > 5|" splits into "Orders", "Id > 5" and "", while "Orders|Id > 5", or a
        ' filter that contains "|", fails. The table name is not trimmed.
        items = row.Split("|"c)
        If items.Length <> 3 OrElse items(2).Length <> 0 Then Throw New DumpFormatException(GlobalStrings.ErrTableNamesContainsInvalidLineStructure, lineNumber, Nothing, ControlChars.NullChar)

        If String.IsNullOrWhiteSpace(items(0)) Then Throw New DumpFormatException(GlobalStrings.ErrTableNamesContainsNoTableName, lineNumber, Nothing, ControlChars.NullChar)

        tableName = items(0)
        ' An empty filter such as "Orders||" is stored as an empty string, not Nothing.
        Return New TableSelectionState(tableName, If(items.Length > 1, items(1), Nothing), source)
    End Function

    Private Shared Function CreateRow(ByVal selection As TableSelectionState) As String
        If selection Is Nothing Then Throw New ArgumentNullException(NameOf(selection))

        ' A Nothing Where is written as nothing, e.g. "Orders||", which is the form ParseLine
        ' expects.
        Return $"{selection.TableName}|{selection.Where}|"
    End Function
End Class

Friend Class TableSelectionState
    Public Sub New()
    End Sub

    ''' <summary>
    ''' Source defaults to Argument here, while the file reader passes ParameterFile unless told
    ''' otherwise.
    ''' </summary>
    Public Sub New(ByVal tableName As String, Optional ByVal where As String = Nothing, Optional ByVal source As TableSelectionSource = TableSelectionSource.Argument, Optional ByVal loadType As LoadType? = Nothing)
        If String.IsNullOrWhiteSpace(tableName) Then Throw New ArgumentNullException(NameOf(tableName))

        Me.TableName = tableName
        Me.Where = where
        Me.Source = source
        Me.LoadType = loadType
    End Sub

    Public Property TableName As String
    Public Property Where As String
    Public Property Source As TableSelectionSource
    Friend Property LoadType As LoadType?
    ''' <summary>
    ''' Both collections are created per instance and are not set by either constructor.
    ''' </summary>
    Friend ReadOnly Property ColumnNames As New List(Of String)
    Friend ReadOnly Property ValueOverrides As New ColumnValueOverrideCollection

    Public Overrides Function ToString() As String
        ' A whitespace-only filter is shown as the bare name, and otherwise as "Orders (WHERE Id >
        ' 5)".
        If String.IsNullOrWhiteSpace(Me.Where) Then
            Return Me.TableName
        Else
            Return $"{Me.TableName} (WHERE {Me.Where})"
        End If
    End Function

    Public Overrides Function Equals(ByVal obj As Object) As Boolean
        Dim item As TableSelectionState

        item = TryCast(obj, TableSelectionState)

        Return TableSelectionState.Equals(Me, item)
    End Function

    ''' <summary>
    ''' Source, ColumnNames and ValueOverrides do not take part in equality. Name and filter use
    ''' current-culture, case-insensitive comparison, so a Nothing filter and an empty one are not
    ''' equal.
    ''' </summary>
    Public Shared Overloads Function Equals(ByVal objA As TableSelectionState, ByVal objB As TableSelectionState) As Boolean
        If objA Is Nothing Then Return objB Is Nothing
        If objB Is Nothing Then Return False

        If String.Equals(objA.TableName, objB.TableName, StringComparison.CurrentCultureIgnoreCase) = False Then Return False
        If String.Equals(objA.Where, objB.Where, StringComparison.CurrentCultureIgnoreCase) = False Then Return False
        If Not Nullable.Equals(objA.LoadType, objB.LoadType) Then Return False

        Return True
    End Function

    ''' <summary>
    ''' Blank names and names already present in any letter case are ignored, so the list holds no
    ''' case-insensitive duplicates.
    ''' </summary>
    Friend Sub AddColumnName(ByVal columnName As String)
        If String.IsNullOrWhiteSpace(columnName) Then Return
        If Me.HasColumn(columnName) Then Return

        Me.ColumnNames.Add(columnName)
    End Sub

    Friend Function HasColumn(ByVal columnName As String) As Boolean
        If String.IsNullOrWhiteSpace(columnName) Then Return False

        Return Me.ColumnNames.Any(Function(item) String.Equals(item, columnName, StringComparison.CurrentCultureIgnoreCase))
    End Function

    ''' <summary>
    ''' A return of True with replaceValue set to Nothing means an override to null exists. When no
    ''' override is found, replaceValue is left as the caller passed it. Non-null values are
    ''' converted with the invariant culture.
    ''' </summary>
    Friend Function TryGetReplaceValue(ByVal columnName As String, ByRef replaceValue As String) As Boolean
        Dim item As ColumnValueOverride

        item = Me.ValueOverrides.Find(columnName)
        If item Is Nothing Then Return False

        replaceValue = If(item.ReplaceValueWith Is Nothing, Nothing, Convert.ToString(item.ReplaceValueWith, System.Globalization.CultureInfo.InvariantCulture))

        Return True
    End Function
End Class
