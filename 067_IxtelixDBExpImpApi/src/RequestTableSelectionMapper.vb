''' <summary>
''' Turns the table list of an export or import request into a TableSelectionStateCollection with
''' one state per usable entry. Both request overloads reject a Nothing request and delegate to the
''' IEnumerable overload. That overload skips null entries and blank names instead of rejecting
''' them, and attaches every non-null import value as a ColumnValueOverride. The given selection
''' source, Argument by default, is set on every state produced.
''' </summary>
Friend NotInheritable Class RequestTableSelectionMapper
    Private Sub New()
    End Sub

    Friend Shared Function ToStateCollection(ByVal request As ExportRequest,
                                             Optional ByVal defaultSource As TableSelectionSource = TableSelectionSource.Argument) As TableSelectionStateCollection
        If request Is Nothing Then
            Throw New ArgumentNullException(NameOf(request))
        End If

        Return ToStateCollection(request.Tables, defaultSource)
    End Function

    Friend Shared Function ToStateCollection(ByVal request As ImportRequest,
                                             Optional ByVal defaultSource As TableSelectionSource = TableSelectionSource.Argument) As TableSelectionStateCollection
        If request Is Nothing Then
            Throw New ArgumentNullException(NameOf(request))
        End If

        Return ToStateCollection(request.Tables, defaultSource)
    End Function

    Friend Shared Function ToStateCollection(ByVal tables As IEnumerable(Of TableInfo),
                                             Optional ByVal defaultSource As TableSelectionSource = TableSelectionSource.Argument) As TableSelectionStateCollection
        Dim selectionMap As New TableSelectionStateCollection
        Dim tableSelectionState As TableSelectionState

        ' A Nothing table list gives an empty collection rather than an error.
        If tables Is Nothing Then
            Return selectionMap
        End If

        For Each table In tables
            ' RequestValidation.ValidateTables throws on these entries, while the mapper silently
            ' drops them.
            If table Is Nothing OrElse String.IsNullOrWhiteSpace(table.TableName) Then
                Continue For
            End If

            tableSelectionState = New TableSelectionState(table.TableName, table.WhereCondition, defaultSource, table.LoadType)

            ' Duplicate column names are not filtered here; RequestValidation.ValidateImportValues
            ' is the code that rejects them.
            For Each [value] In table.ImportValues
                If [value] Is Nothing Then
                    Continue For
                End If

                tableSelectionState.ValueOverrides.Add(New ColumnValueOverride([value].ColumnName, [value].Value))
            Next

            ' Each entry is added as-is, so two entries with the same table name lead to two Add
            ' calls.
            selectionMap.Add(tableSelectionState)
        Next

        Return selectionMap
    End Function
End Class
