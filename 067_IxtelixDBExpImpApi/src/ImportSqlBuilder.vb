' Builds SQL Server command texts that write one dump row into the target table, using the
' parameter names from TargetDatabaseState, so the caller binds values and runs each text as a
' single batch. Every builder keeps only the columns that exist in the target database. Update
' texts take the match columns out of SET and put them in a WHERE clause built from the same
' columns. The upsert and add-if-missing texts count the matching rows first and branch on that
' count. With returnGeneratedIdentity, every branch that writes or finds a row returns its key as
' one varchar(50) value: SCOPE_IDENTITY after an insert, or a SELECT of the single primary key
' column for an existing row.
Imports Ixtelix.Data.Info

Friend NotInheritable Class ImportSqlBuilder

    Private Sub New()
    End Sub


    ''' <summary>
    ''' Includes every target column, the primary key too, so a table with an identity column gets
    ''' an insert wrapped in IDENTITY_INSERT ON and OFF.
    ''' </summary>
    Friend Shared Function CreateInsertCommandText(impData As DumpTable) As String
        If impData Is Nothing Then Throw New ArgumentNullException("impData")

        Return CreateAppendCommandText(impData, False)
    End Function

    Friend Shared Function CreateAppendCommandText(impData As DumpTable, omitIdentityPrimaryKey As Boolean) As String
        If impData Is Nothing Then Throw New ArgumentNullException("impData")

        Dim commandTextBuilder As New Text.StringBuilder
        ' An explicit value can only be written into an identity column while IDENTITY_INSERT is
        ' ON. The switch is therefore needed only when the table has an identity and the key
        ' column stays in the list.
        Dim hasIdentityInsertColumns = impData.HasIdentity AndAlso Not omitIdentityPrimaryKey

        If hasIdentityInsertColumns Then
            commandTextBuilder.Append("SET IDENTITY_INSERT ")
            commandTextBuilder.Append(DBInfoConstants.GetQuotedString(impData.TableName))
            commandTextBuilder.Append(" ON; ")
        End If
        commandTextBuilder.Append("INSERT INTO ")
        commandTextBuilder.Append(DBInfoConstants.GetQuotedString(impData.TableName))
        commandTextBuilder.Append("(")

        Dim columnNamesBuilder As New Text.StringBuilder
        Dim parameterNamesBuilder As New Text.StringBuilder

        For Each dataColumn In impData

            If TargetDatabaseState.ExistsInTargetDatabase(dataColumn) Then

                ' With omitIdentityPrimaryKey, every primary key column is left out, not only the
                ' identity one.
                If Not omitIdentityPrimaryKey OrElse Not impData.IsPkColumn(dataColumn.ColumnName) Then

                    ' Both builders grow in step, so the nth column name pairs with the nth
                    ' parameter name.
                    If columnNamesBuilder.Length > 0 Then columnNamesBuilder.Append(",")
                    columnNamesBuilder.Append(DBInfoConstants.GetQuotedString(dataColumn.ColumnName))

                    If parameterNamesBuilder.Length > 0 Then parameterNamesBuilder.Append(",")
                    parameterNamesBuilder.Append(TargetDatabaseState.GetTargetParameterName(dataColumn))
                End If
            End If
        Next

        ' Thrown when no column survives the filters, for example a table whose only target column
        ' is an omitted primary key.
        If columnNamesBuilder.Length = 0 Then Throw New InvalidOperationException(String.Format(GlobalStrings.ErrNoImportableTargetColumnsForTable, impData.TableName))

        commandTextBuilder.Append(columnNamesBuilder)
        commandTextBuilder.Append(")")
        commandTextBuilder.Append(" VALUES (")
        commandTextBuilder.Append(parameterNamesBuilder)
        commandTextBuilder.Append(")")

        ' With omitIdentityPrimaryKey, IDENTITY_INSERT was never switched on, and the batch ends
        ' by returning the new key as text. Example: an identity key Id plus a column Name gives
        ' "INSERT ... (Name) VALUES (...); SELECT CONVERT(varchar(50), SCOPE_IDENTITY())". Without
        ' the flag, it gives "SET IDENTITY_INSERT ... ON; INSERT ... (Id,Name) ...; SET
        ' IDENTITY_INSERT ... OFF".
        If omitIdentityPrimaryKey Then
            commandTextBuilder.Append("; SELECT CONVERT(varchar(50), SCOPE_IDENTITY())")
        ElseIf hasIdentityInsertColumns Then
            commandTextBuilder.Append("; SET IDENTITY_INSERT ")
            commandTextBuilder.Append(DBInfoConstants.GetQuotedString(impData.TableName))
            commandTextBuilder.Append(" OFF")
        End If

        Return commandTextBuilder.ToString()
    End Function


    ''' <summary>
    ''' Keeps primary key columns in the SET list unless they are match columns.
    ''' </summary>
    Friend Shared Function CreateUpdateCommandText(impData As DumpTable, matchColumns As IEnumerable(Of DumpColumn)) As String
        Return CreateUpdateCommandText(impData, matchColumns, False)
    End Function

    Friend Shared Function CreateUpdateCommandText(impData As DumpTable, matchColumns As IEnumerable(Of DumpColumn), omitIdentityPrimaryKey As Boolean) As String
        If impData Is Nothing Then Throw New ArgumentNullException("impData")

        Dim commandTextBuilder As New Text.StringBuilder

        commandTextBuilder.Append("UPDATE ")
        commandTextBuilder.Append(DBInfoConstants.GetQuotedString(impData.TableName))
        commandTextBuilder.Append(" SET ")

        Dim setTextBuilder As New Text.StringBuilder

        For Each dataColumn In impData

            ' Match columns are left out of SET because they already identify the row in the WHERE
            ' clause.
            If TargetDatabaseState.ExistsInTargetDatabase(dataColumn) AndAlso Not IsMatchColumn(dataColumn, matchColumns) Then

                If Not omitIdentityPrimaryKey OrElse Not impData.IsPkColumn(dataColumn.ColumnName) Then

                    If setTextBuilder.Length > 0 Then setTextBuilder.Append(",")
                    setTextBuilder.Append(DBInfoConstants.GetQuotedString(dataColumn.ColumnName))
                    setTextBuilder.Append(" = ")
                    setTextBuilder.Append(TargetDatabaseState.GetTargetParameterName(dataColumn))
                End If
            End If
        Next

        ' When nothing is left to set, for example when every target column is a match column, the
        ' result is a PRINT statement. It still runs as a valid statement, also inside the
        ' BEGIN...END blocks of the upsert text. Single quotes are doubled to keep the T-SQL
        ' string literal intact.
        If setTextBuilder.Length = 0 Then
            Return "PRINT('" & String.Format(GlobalStrings.MsgNoUpdatableColumnsForTable, impData.TableName).Replace("'", "''") & "')"
        End If

        commandTextBuilder.Append(setTextBuilder)
        commandTextBuilder.Append(" WHERE ")
        ' The WHERE clause comes from the same match columns and throws when none of them exists
        ' in the target.
        commandTextBuilder.Append(CreateExistsWhereCommandText(impData, matchColumns))

        Return commandTextBuilder.ToString()
    End Function

    ''' <summary>
    ''' Overload that returns no key from either branch.
    ''' </summary>
    Friend Shared Function CreateUpsertCommandText(impData As DumpTable, matchColumns As IEnumerable(Of DumpColumn), conflictMessage As String) As String
        Return CreateUpsertCommandText(impData, matchColumns, conflictMessage, False)
    End Function

    Friend Shared Function CreateUpsertCommandText(impData As DumpTable, matchColumns As IEnumerable(Of DumpColumn), conflictMessage As String, returnGeneratedIdentity As Boolean) As String
        If impData Is Nothing Then Throw New ArgumentNullException("impData")

        Dim commandTextBuilder As New Text.StringBuilder
        ' Built once and reused for the row count and for the primary key lookup, so both test
        ' exactly the same condition.
        Dim matchWhereText = CreateExistsWhereCommandText(impData, matchColumns)

        commandTextBuilder.Append("DECLARE @matchCount int; ")
        commandTextBuilder.Append("SELECT @matchCount = COUNT(*) FROM ")
        commandTextBuilder.Append(DBInfoConstants.GetQuotedString(impData.TableName))
        commandTextBuilder.Append(" WHERE ")
        commandTextBuilder.Append(matchWhereText)
        ' The count selects the branch. One match runs the update, zero runs the insert, and more
        ' than one raises severity 16, which reaches the client as an error instead of changing
        ' several rows.
        commandTextBuilder.Append("; IF @matchCount = 1 BEGIN ")
        ' With returnGeneratedIdentity, or when the table has an identity, the update leaves the
        ' primary key out. The SELECT below then returns the existing key, so both branches
        ' yield the key as one varchar value.
        commandTextBuilder.Append(CreateUpdateCommandText(impData, matchColumns, returnGeneratedIdentity OrElse impData.HasIdentity))

        ' The update gives no key of its own, so the existing key is read back with the same match
        ' condition. This needs a single-column primary key.
        If returnGeneratedIdentity Then
            commandTextBuilder.Append("; ")
            commandTextBuilder.Append(CreateSelectPrimaryKeyCommandText(impData, matchWhereText))
        End If

        commandTextBuilder.Append(" END ELSE IF @matchCount = 0 BEGIN ")
        ' To return a key, the insert leaves the primary key out and selects SCOPE_IDENTITY.
        ' Otherwise it writes every column, identity included.
        commandTextBuilder.Append(If(returnGeneratedIdentity, CreateAppendCommandText(impData, True), CreateInsertCommandText(impData)))
        commandTextBuilder.Append(" END ELSE BEGIN RAISERROR('")
        commandTextBuilder.Append(conflictMessage)
        commandTextBuilder.Append("', 16, 1) END")

        Return commandTextBuilder.ToString()
    End Function

    Friend Shared Function CreateAddIfMissingCommandText(impData As DumpTable, matchColumns As IEnumerable(Of DumpColumn), skipMessage As String, conflictMessage As String) As String
        Return CreateAddIfMissingCommandText(impData, matchColumns, skipMessage, conflictMessage, False)
    End Function

    ''' <summary>
    ''' Unlike the upsert, an existing match is never changed. Zero matches inserts, one match
    ''' prints the skip message and can return the existing key, and more than one raises severity
    ''' 16.
    ''' </summary>
    Friend Shared Function CreateAddIfMissingCommandText(impData As DumpTable, matchColumns As IEnumerable(Of DumpColumn), skipMessage As String, conflictMessage As String, returnGeneratedIdentity As Boolean) As String
        If impData Is Nothing Then Throw New ArgumentNullException("impData")

        Dim commandTextBuilder As New Text.StringBuilder
        Dim matchWhereText = CreateExistsWhereCommandText(impData, matchColumns)

        commandTextBuilder.Append("DECLARE @matchCount int; ")
        commandTextBuilder.Append("SELECT @matchCount = COUNT(*) FROM ")
        commandTextBuilder.Append(DBInfoConstants.GetQuotedString(impData.TableName))
        commandTextBuilder.Append(" WHERE ")
        commandTextBuilder.Append(matchWhereText)
        commandTextBuilder.Append("; IF @matchCount = 0 BEGIN ")
        commandTextBuilder.Append(If(returnGeneratedIdentity, CreateAppendCommandText(impData, True), CreateInsertCommandText(impData)))
        commandTextBuilder.Append(" END ELSE IF @matchCount = 1 BEGIN PRINT('")
        commandTextBuilder.Append(skipMessage)
        commandTextBuilder.Append("')")

        If returnGeneratedIdentity Then
            commandTextBuilder.Append("; ")
            commandTextBuilder.Append(CreateSelectPrimaryKeyCommandText(impData, matchWhereText))
        End If

        commandTextBuilder.Append(" END ELSE BEGIN RAISERROR('")
        commandTextBuilder.Append(conflictMessage)
        commandTextBuilder.Append("', 16, 1) END")

        Return commandTextBuilder.ToString()
    End Function

    Private Shared Function CreateExistsWhereCommandText(impData As DumpTable, matchColumns As IEnumerable(Of DumpColumn)) As String
        If impData Is Nothing Then Throw New ArgumentNullException("impData")
        If matchColumns Is Nothing Then Throw New ArgumentNullException("matchColumns")

        Dim resultBuilder As New Text.StringBuilder

        For Each matchColumn In matchColumns

            If matchColumn IsNot Nothing AndAlso TargetDatabaseState.ExistsInTargetDatabase(matchColumn) Then

                If resultBuilder.Length > 0 Then resultBuilder.Append(" AND ")
                resultBuilder.Append("(")
                resultBuilder.Append(DBInfoConstants.GetQuotedString(matchColumn.ColumnName))
                resultBuilder.Append(" = ")
                resultBuilder.Append(TargetDatabaseState.GetTargetParameterName(matchColumn))
                resultBuilder.Append(")")
            End If
        Next

        If resultBuilder.Length = 0 Then Throw New InvalidOperationException(String.Format(GlobalStrings.ErrNoMatchColumnsForTable, impData.TableName))
        Return resultBuilder.ToString()
    End Function


    ''' <summary>
    ''' Membership test through DumpColumn.Equals; a null column or a null list counts as no match.
    ''' </summary>
    Private Shared Function IsMatchColumn(column As DumpColumn, matchColumns As IEnumerable(Of DumpColumn)) As Boolean
        If column Is Nothing Then Return False
        If matchColumns Is Nothing Then Return False

        Return matchColumns.Any(Function(matchColumn) DumpColumn.Equals(column, matchColumn))
    End Function

    Private Shared Function CreateSelectPrimaryKeyCommandText(impData As DumpTable, matchCommandText As String) As String
        If impData Is Nothing Then Throw New ArgumentNullException("impData")

        ' A composite key cannot be returned as one value, so only a single-column primary key is
        ' accepted.
        If Not impData.HasPrimaryKey OrElse impData.PrimaryKey.Length <> 1 Then
            Throw New InvalidOperationException(String.Format(GlobalStrings.ErrNoSinglePrimaryKeyForTable, impData.TableName))
        End If

        ' Converts to varchar(50), the same form the SCOPE_IDENTITY select gives, so the caller
        ' reads one string whichever branch ran.
        Return String.Format("SELECT CONVERT(varchar(50), {0}) FROM {1} WHERE {2}", DBInfoConstants.GetQuotedString(impData.PrimaryKey(0)), DBInfoConstants.GetQuotedString(impData.TableName), matchCommandText)
    End Function

End Class
