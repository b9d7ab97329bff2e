Imports System.Collections.ObjectModel

Friend Class TableSelectionStateCollection
    Inherits Collection(Of TableSelectionState)

    Public Sub New()
    End Sub
    Public Sub New(ByVal list As IList(Of TableSelectionState))
        MyBase.New(list)
    End Sub

    ''' <summary>
    ''' Returns the first selection whose name matches ignoring case and leaves its source
    ''' unchanged. Otherwise it adds one with no where clause and no load type.
    ''' </summary>
    Public Function AddWhenNotExists(ByVal tableName As String, Optional ByVal source As TableSelectionSource = TableSelectionSource.Argument) As TableSelectionState
        Dim existing = Find(tableName)
        If (existing IsNot Nothing) Then
            Return existing
        Else
            Dim selection = New TableSelectionState(tableName, Nothing, source, Nothing)
            Add(selection)
            Return selection
        End If
    End Function

    ''' <summary>
    ''' Adds the given range of items to the current collection
    ''' </summary>
    Public Sub AddRange(ByVal collection As IEnumerable(Of TableSelectionState))
        ' Nothing is rejected before any item is added. Duplicates are added without a check.
        If (collection Is Nothing) Then
            Throw New ArgumentNullException("collection")
        End If

        For Each item As TableSelectionState In collection
            Add(item)
        Next

    End Sub

    ''' <summary>
    ''' Determines whether the selection for a given table exists
    ''' </summary>
    Public Function Exists(ByVal tableName As String) As Boolean
        Return (Find(tableName) IsNot Nothing)
    End Function
    ''' <summary>
    ''' Determines whether the current selection already exists in this collection
    ''' </summary>
    Public Function Exists(ByVal selection As TableSelectionState) As Boolean
        If (selection Is Nothing) Then
            Return False
        End If

        Return Me.Any(Function(item) TableSelectionState.Equals(item, selection))
    End Function

    Public Function Find(ByVal tableName As String) As TableSelectionState
        If (String.IsNullOrWhiteSpace(tableName)) Then
            Return Nothing
        End If
        ' Blank names never match, and the first match in insertion order wins.
        Return Me.FirstOrDefault(Function(item) String.Equals(item.TableName, tableName, StringComparison.CurrentCultureIgnoreCase))
    End Function

    Public Function ToTableNameArray() As String()
        Return (From item In Me Select item.TableName).ToArray
    End Function

    ''' <summary>
    ''' Returns True when there are any selections with a table that should
    ''' be added by the process due to an argument.
    ''' A parameter file or database make no sense when the selection table list is
    ''' empty or contains no items with "Source = Argument"
    ''' </summary>
    Public Function ContainsArgumentSelections() As Boolean
        Return Me.Any(Function(item) item.Source = TableSelectionSource.Argument)
    End Function

    ''' <summary>
    ''' Optimizes the selection collection.
    ''' When the collection contains multiple selected tables, which use the same WHERE clause,
    ''' these entries are optimized to a single selection using the OR operator.
    ''' </summary>
    Public Function Optimize() As TableSelectionStateCollection
        If (Me.Count = 0) Then
            Return New TableSelectionStateCollection
        End If

        ' Sorting makes the result come out in table name order.
        Dim sorted = (From item In Me Order By item.TableName).ToList
        Dim result = New List(Of TableSelectionState)

        ' First of all, we need to group the tables by name.
        ' This ensures that there are no duplicates.
        '
        For Each itemGroup In sorted.GroupBy(Function(item) item.TableName, StringComparer.CurrentCultureIgnoreCase)
            ' for such a set per table we try to condense the seletions to one.
            ' It may be possible that there are multiple selections with different load types
            ' and/or with different where clauses. The where clauses can still optimized or not,
            ' but the load types should not be changed.
            '
            Dim existing = itemGroup.GroupBy(Function(item) CreateOptimizationKey(item), StringComparer.CurrentCultureIgnoreCase).Select(Function(keyGroup) keyGroup.First).ToList

            ' When there is there already a selection without a selection clause,
            ' we need no futher optimization and we use that one.
            '
            Dim whereAll = existing.FirstOrDefault(Function(item) String.IsNullOrWhiteSpace(item.Where))
            ' A selection without a where clause already covers every row, so it alone is kept.
            ' Entries with other clauses or load types are dropped.
            If (whereAll IsNot Nothing) Then
                result.Add(whereAll)
                Continue For
            End If

            ' When there was only a single selection with at least one WHere clause,
            ' no futher optimization is necessary.
            '
            If (existing.Count = 1) Then
                result.Add(existing(0))
                Continue For
            End If

            ' In the last case, there are multiple selections, which we want to condens into
            ' a single selection, because the load types are all identical.
            '
            Dim allWhere = New System.Text.StringBuilder
            ' Each clause is bracketed so its own AND/OR precedence survives the join. For
            ' example, "A=1" and "(B=2 AND C=3)" give "(A=1) OR (B=2 AND C=3)". Source and load
            ' type come from the first entry.
            For Each selection In existing

                ' Try to remove brackets from the where clause first.
                If (allWhere.Length > 0) Then
                    allWhere.Append(" OR ")
                End If
                allWhere.Append("(")
                ' Where is non-blank here, since a blank clause would have been taken above.
                allWhere.Append(RemoveBrackets(selection.Where.Trim()))
                allWhere.Append(")")
            Next

            ' Create the final selection for the current table
            result.Add(New TableSelectionState(itemGroup.Key, allWhere.ToString(), existing(0).Source, existing(0).LoadType))
        Next

        ' A new collection is returned, and this one is left unchanged.
        Return New TableSelectionStateCollection(result)
    End Function
    ''' <summary>
    ''' Creates a key that identifies optimization goups
    ''' </summary>
    Private Shared Function CreateOptimizationKey(ByVal selection As TableSelectionState) As String
        If (selection Is Nothing) Then
            Return String.Empty
        End If

        ' Note that NULL values in keys (Comparision of two where clauses of the same table
        ' can produce different results, when the where-clause contains "null" values and in
        ' the other don't.
        '
        Dim loadTypeText = If(selection.LoadType.HasValue, CInt(selection.LoadType.Value).ToString(Globalization.CultureInfo.InvariantCulture), String.Empty)
        ' The NUL separator keeps the clause and the load type apart. For example, "X=1" with
        ' Update gives "X=1", NUL, "2". A missing load type gives an empty tail, and keys are
        ' compared ignoring case.
        Return (If(selection.Where, String.Empty)) & ControlChars.NullChar & loadTypeText
    End Function
    ''' <summary>
    ''' Removes brackets from the given text
    ''' </summary>
    Private Shared Function RemoveBrackets(ByVal text As String) As String
        If (Not String.IsNullOrWhiteSpace(text)) Then

            ' Remove all outer pairs of brackets
            '
            While (text.StartsWith("(") AndAlso text.EndsWith(")") AndAlso IsOuterPair(text))
                text = text.Substring(1, text.Length - 2)
            End While
        End If
        Return text
    End Function
    ''' <summary>
    ''' Determines whether the first bracket of the text is closed by its last character
    ''' </summary>
    Private Shared Function IsOuterPair(ByVal text As String) As Boolean
        Dim depth = 0
        ' The last character is skipped, so depth reaching zero earlier means the first bracket
        ' closes before the end.
        For index = 0 To text.Length - 2
            If (text(index) = "("c) Then
                depth += 1
            ElseIf (text(index) = ")"c) Then
                depth -= 1
                If (depth = 0) Then
                    Return False
                End If
            End If
        Next
        Return True
    End Function
End Class
