Imports System.Text
Imports Ixtelix.Data
Imports Ixtelix.Data.Core
Imports Ixtelix.Data.Info
Imports Ixtelix.Core
''' <summary>
''' Builds the SQL text that fills a lookup list for a report parameter from a ParameterDetail: a
''' query with two columns aliased DisplayMember and ValueMember. CreateSqlStmntForTableCbo is the
''' entry point. It writes SELECT, lets CreateDisplayString write the display expression, then adds
''' the value column and the FROM clause, calls CreateWhereFromDetSel for the filter and
''' CreateOrderByString for the sort, all appending to one shared StringBuilder in that order.
''' CreateDisplayString uses CreateCastStmnt and CreateIsNullStmnt to turn each display column into
''' a text expression that cannot be NULL. Identifiers are bracket-quoted with ] doubled, and text
''' literals are single-quoted with ' doubled.
''' </summary>
Module ParameterDetailExtensions
#Region "methods"
    <Runtime.CompilerServices.Extension>
    Friend Function CreateSqlStmntForTableCbo(parameterDetail As ParameterDetail, wrapText As Boolean) As String
        If parameterDetail Is Nothing Then
            Throw New ArgumentNullException(NameOf(parameterDetail))
        End If

        ' Without a table there is nothing to select from, so the caller gets an empty string
        ' instead of a partial statement.
        If String.IsNullOrWhiteSpace(parameterDetail.DetTable) Then
            Return ""
        End If

        Dim queryBuilder As New StringBuilder
        queryBuilder.Append("SELECT ")
        If parameterDetail.Distinct Then
            queryBuilder.Append(" DISTINCT ")
        End If
        CreateDisplayString(parameterDetail, queryBuilder)
        queryBuilder.Append(",")
        If wrapText Then
            ' Seven spaces match the width of "SELECT ", so the wrapped value column lines up
            ' under the display expression.
            queryBuilder.Append(vbCrLf & Space(7))
        Else
            queryBuilder.Append(" ")
        End If
        queryBuilder.Append("[")
        queryBuilder.Append(parameterDetail.DetSelectionVal.Replace("]", "]]"))
        queryBuilder.Append("]")
        queryBuilder.Append(" AS ValueMember")
        If wrapText Then
            queryBuilder.Append(vbCrLf)
        Else
            queryBuilder.Append(" ")
        End If
        queryBuilder.Append("FROM ")
        queryBuilder.Append("[")
        queryBuilder.Append(parameterDetail.DetTable.Replace("]", "]]"))
        queryBuilder.Append("]")
        CreateWhereFromDetSel(parameterDetail, queryBuilder, wrapText)

        ' Only one ORDER BY is written. With Distinct the sort uses the DisplayMember alias and
        ' DetSelectionDesc is ignored. Without Distinct and with no DetSelectionDesc, the query
        ' has no ORDER BY.
        If parameterDetail.Distinct Then
            If wrapText Then
                queryBuilder.Append(vbCrLf)
            Else
                queryBuilder.Append(" ")
            End If
            CreateOrderByString(parameterDetail, "DisplayMember", queryBuilder)

        ElseIf Not String.IsNullOrWhiteSpace(parameterDetail.DetSelectionDesc) Then 'wenn Distinct true ist kann nicht nach Value osrtiert werden! weil der Wert nicht in der Spaltenauflistung enthalten ist

            If wrapText Then
                queryBuilder.Append(vbCrLf)
            Else
                queryBuilder.Append(" ")
            End If
            CreateOrderByString(parameterDetail, parameterDetail.DetSelectionDesc, queryBuilder)
        End If
        Return queryBuilder.ToString
    End Function

    ''' <summary>
    ''' DetSortType True sorts ascending, and False sorts descending. The column name is always
    ''' bracket-quoted, so passing the alias "DisplayMember" works the same way as passing a real
    ''' column.
    ''' </summary>
    Private Sub CreateOrderByString(parameterDetail As ParameterDetail, orderByColName As String, queryBuilder As StringBuilder)
        If queryBuilder Is Nothing Then
            Throw New ArgumentNullException(NameOf(queryBuilder))
        End If
        queryBuilder.Append("ORDER BY ")
        queryBuilder.Append("[")
        queryBuilder.Append(orderByColName.Replace("]", "]]"))
        queryBuilder.Append("]")
        If parameterDetail.DetSortType Then
            queryBuilder.Append(" ASC")
        Else
            queryBuilder.Append(" DESC")
        End If
    End Sub

    ''' <summary>
    ''' Erzeugt die Anzeige Eigenschaft für den SQL Statement.
    ''' </summary>
    ''' <param name="queryBuilder">Referenz auf StringBuilder Objekt. In dann wird der kreierte String angehängt.</param>
    Private Sub CreateDisplayString(parameterDetail As ParameterDetail, queryBuilder As StringBuilder)
        If parameterDetail Is Nothing Then
            Throw New ArgumentNullException(NameOf(parameterDetail))
        End If
        If queryBuilder Is Nothing Then
            Throw New ArgumentNullException(NameOf(queryBuilder))
        End If

        If Not String.IsNullOrWhiteSpace(parameterDetail.DetTable) Then
            ' Becomes True as soon as any literal or column is appended, and stays True after
            ' that. It decides below whether the appended expression is aliased.
            Dim allIsEmpty As Boolean = False
            With parameterDetail
                If Not String.IsNullOrEmpty(.Prefix1) Then
                    If allIsEmpty = False Then allIsEmpty = True
                    queryBuilder.Append("'")
                    queryBuilder.Append(.Prefix1.Replace("'", "''"))
                    queryBuilder.Append("'")
                End If

                If Not String.IsNullOrWhiteSpace(.Dispfield1) Then
                    If allIsEmpty = False Then allIsEmpty = True
                    ' For the first group, a leading " + " is written only when Prefix1 was
                    ' written before the field.
                    If Not String.IsNullOrEmpty(.Prefix1) Then
                        queryBuilder.Append(" + ")
                    End If
                    ' Each field is first cast to text and then wrapped in ISNULL. Without ISNULL,
                    ' a single NULL column would make the whole + concatenation NULL.
                    queryBuilder.Append(CreateIsNullStmnt(CreateCastStmnt(.Manager.RepDataDBInfo, .DetTable, .Dispfield1)))
                End If

                If Not String.IsNullOrEmpty(.Suffix1) Then
                    If allIsEmpty = False Then allIsEmpty = True
                    queryBuilder.Append(" + ")
                    queryBuilder.Append("'")
                    queryBuilder.Append(.Suffix1.Replace("'", "''"))
                    queryBuilder.Append("'")
                End If

                If Not String.IsNullOrEmpty(.Prefix2) Then
                    If allIsEmpty = False Then allIsEmpty = True
                    queryBuilder.Append(" + ")
                    queryBuilder.Append("'")
                    queryBuilder.Append(.Prefix2.Replace("'", "''"))
                    queryBuilder.Append("'")
                End If

                If Not String.IsNullOrWhiteSpace(.Dispfield2) Then
                    If allIsEmpty = False Then allIsEmpty = True
                    queryBuilder.Append(" + ")
                    queryBuilder.Append(CreateIsNullStmnt(CreateCastStmnt(.Manager.RepDataDBInfo, .DetTable, .Dispfield2)))
                End If

                If Not String.IsNullOrEmpty(.Suffix2) Then
                    If allIsEmpty = False Then allIsEmpty = True
                    queryBuilder.Append(" + ")
                    queryBuilder.Append("'")
                    queryBuilder.Append(.Suffix2.Replace("'", "''"))
                    queryBuilder.Append("'")
                End If

                If Not String.IsNullOrEmpty(.Prefix3) Then
                    If allIsEmpty = False Then allIsEmpty = True
                    queryBuilder.Append(" + ")
                    queryBuilder.Append("'")
                    queryBuilder.Append(.Prefix3.Replace("'", "''"))
                    queryBuilder.Append("'")
                End If

                If Not String.IsNullOrWhiteSpace(.Dispfield3) Then
                    If allIsEmpty = False Then allIsEmpty = True
                    queryBuilder.Append(" + ")
                    queryBuilder.Append(CreateIsNullStmnt(CreateCastStmnt(.Manager.RepDataDBInfo, .DetTable, .Dispfield3)))
                End If

                If Not String.IsNullOrEmpty(.Suffix3) Then
                    If allIsEmpty = False Then allIsEmpty = True
                    queryBuilder.Append(" + ")
                    queryBuilder.Append("'")
                    queryBuilder.Append(.Suffix3.Replace("'", "''"))
                    queryBuilder.Append("'")

                End If

                If Not String.IsNullOrEmpty(.Prefix4) Then
                    If allIsEmpty = False Then allIsEmpty = True
                    queryBuilder.Append(" + ")
                    queryBuilder.Append("'")
                    queryBuilder.Append(.Prefix4.Replace("'", "''"))
                    queryBuilder.Append("'")
                End If

                If Not String.IsNullOrWhiteSpace(.Dispfield4) Then
                    If allIsEmpty = False Then allIsEmpty = True
                    queryBuilder.Append(" + ")
                    queryBuilder.Append(CreateIsNullStmnt(CreateCastStmnt(.Manager.RepDataDBInfo, .DetTable, .Dispfield4)))
                End If

                If Not String.IsNullOrEmpty(.Suffix4) Then
                    If allIsEmpty = False Then allIsEmpty = True
                    queryBuilder.Append(" + ")
                    queryBuilder.Append("'")
                    queryBuilder.Append(.Suffix4.Replace("'", "''"))
                    queryBuilder.Append("'")
                End If

                If Not String.IsNullOrEmpty(.Prefix5) Then
                    If allIsEmpty = False Then allIsEmpty = True
                    queryBuilder.Append(" + ")
                    queryBuilder.Append("'")
                    queryBuilder.Append(.Prefix5.Replace("'", "''"))
                    queryBuilder.Append("'")
                End If

                If Not String.IsNullOrWhiteSpace(.Dispfield5) Then
                    If allIsEmpty = False Then allIsEmpty = True
                    queryBuilder.Append(" + ")
                    queryBuilder.Append(CreateIsNullStmnt(CreateCastStmnt(.Manager.RepDataDBInfo, .DetTable, .Dispfield5)))
                End If

                If Not String.IsNullOrEmpty(.Suffix5) Then
                    If allIsEmpty = False Then allIsEmpty = True
                    queryBuilder.Append(" + ")
                    queryBuilder.Append("'")
                    queryBuilder.Append(.Suffix5.Replace("'", "''"))
                    queryBuilder.Append("'")
                End If

            End With
            ' If no display part was written, the value column itself is shown. For example,
            ' DetSelectionVal "Id" gives "[Id] AS DisplayMember".
            If allIsEmpty = True Then
                queryBuilder.Append(" AS DisplayMember")
            Else
                queryBuilder.Append("[")
                queryBuilder.Append(parameterDetail.DetSelectionVal.Replace("]", "]]"))
                queryBuilder.Append("] AS DisplayMember")
            End If
        End If

    End Sub

    ''' <summary>
    ''' Only a column whose metadata reports the data type exactly "varchar" is used unchanged. Any
    ''' other type, including nvarchar, and a column missing from the metadata are cast to
    ''' nvarchar(max), so the + operator concatenates text instead of trying numeric addition.
    ''' </summary>
    Private Function CreateCastStmnt(dbInfo As DatabaseInfo, dbTableName As String, dbColName As String) As String
        If dbInfo Is Nothing Then
            Throw New ArgumentNullException(NameOf(dbInfo))
        End If
        If String.IsNullOrWhiteSpace(dbTableName) Then
            Throw New ArgumentNullException(NameOf(dbTableName))
        End If
        If String.IsNullOrWhiteSpace(dbColName) Then
            Throw New ArgumentNullException(NameOf(dbColName))
        End If
        Dim builder As New StringBuilder
        Dim colName = dbColName.Replace("]", "]]")
        Dim column = dbInfo.GetColumn(dbTableName, dbColName)
        If column IsNot Nothing Then
            If Not column.DataType = "varchar" Then
                builder.Append("CAST(")
                builder.Append("[")
                builder.Append(colName)
                builder.Append("]")
                builder.Append(" AS nvarchar(max))")

            Else
                builder.Append("[")
                builder.Append(colName)
                builder.Append("]")
            End If
        Else
            builder.Append("CAST(")
            builder.Append("[")
            builder.Append(colName)
            builder.Append("]")
            builder.Append(" AS nvarchar(max))")
        End If
        Return builder.ToString
    End Function

    ''' <summary>
    ''' A blank input is returned unchanged rather than wrapped. Otherwise ISNULL(x,'') turns NULL
    ''' into an empty string.
    ''' </summary>
    Private Function CreateIsNullStmnt(stmnt As String) As String
        If String.IsNullOrWhiteSpace(stmnt) Then
            Return stmnt
        End If
        Dim builder As New StringBuilder
        builder.Append("ISNULL(")
        builder.Append(stmnt)
        builder.Append(",'')")
        Return builder.ToString
    End Function
#End Region

    ''' <summary>
    ''' Writes one WHERE clause from the parameter's selection items, in the order of the
    ''' collection.
    ''' </summary>
    Private Sub CreateWhereFromDetSel(parameterDetail As ParameterDetail, queryBuilder As StringBuilder, wrapText As Boolean)

        If parameterDetail Is Nothing Then
            Throw New ArgumentNullException(NameOf(parameterDetail))
        End If

        ' With no selection items nothing is written, not even the separator. This check runs
        ' before queryBuilder is validated.
        If parameterDetail.ParamDetSelections.Count = 0 Then
            Return
        End If

        If queryBuilder Is Nothing Then
            Throw New ArgumentNullException(NameOf(queryBuilder))
        End If
        If String.IsNullOrWhiteSpace(parameterDetail.DetTable) Then
            Return
        End If

        If wrapText Then
            queryBuilder.Append(vbCrLf)
        Else
            queryBuilder.Append(" ")
        End If

        ' The provider decides below whether a parameter reference keeps its @name or becomes a
        ' positional "?".
        Dim provider = parameterDetail.Manager.RepDataProviderName

        queryBuilder.Append("WHERE ")

        For Each item As ParamDetSelection In parameterDetail.ParamDetSelections

            ' The lookup uses the parameter's table. A field missing from the metadata is cast to
            ' Varchar on the left, and its value is then treated as text.
            Dim column = item.Manager.RepDataDBInfo.GetColumn(parameterDetail.DetTable, item.SelFieldName)
            If column Is Nothing Then
                queryBuilder.Append(" CAST(")
            End If
            queryBuilder.Append("[")
            queryBuilder.Append(item.SelFieldName.Replace("]", "]]"))
            queryBuilder.Append("] ")
            If column Is Nothing Then
                queryBuilder.Append(" AS ")
                queryBuilder.Append("Varchar")
                queryBuilder.Append(")")
            End If

            ' The operator is written exactly as stored, directly after "] " or "Varchar)".
            queryBuilder.Append(item.SelOperator)
            queryBuilder.Append(" ")

            ' Example: SelFieldName "Land", operator "=" and value "@Land" give "[Land] = @Land"
            ' for the Sql provider and "[Land] = ?" for any other provider.
            If item.SelReturnVal.StartsWith("@") Then
                If provider = ProviderName.Sql Then
                    queryBuilder.Append(item.SelReturnVal)
                Else
                    queryBuilder.Append("?")
                End If
            ElseIf column Is Nothing OrElse DatabaseInfo.GetDataTypeId(column.DataType, column.MaxLength, column.DBAppType) = AtDataType.VarChar Then
                ' The value goes through RemoveBrackets with the single-quote character for both
                ' ends. It is then re-quoted with embedded quotes doubled, so only one layer of
                ' quotes reaches the SQL.
                Dim value = item.SelReturnVal.RemoveBrackets("'"c, "'"c)
                queryBuilder.Append("'")
                queryBuilder.Append(value.Replace("'", "''"))
                queryBuilder.Append("'")
            Else
                ' Values of non-text columns are inserted as stored, without quotes.
                queryBuilder.Append(item.SelReturnVal)
            End If


            ' Each item's own connector is written after its condition, so the connectors stored
            ' on the items decide how the conditions combine.
            If Not String.IsNullOrWhiteSpace(item.SelConnector) Then
                queryBuilder.Append(" ")
                queryBuilder.Append(item.SelConnector)
                queryBuilder.Append(" ")
            End If

        Next
    End Sub

End Module
