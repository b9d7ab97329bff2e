' Decides, for each dump table, how the import writes its rows into the target: whether keys must
' be prepared first, whether a bulk copy can be used, which SQL text ImportSqlBuilder builds, and
' whether the database-generated identity must be captured. Every decision reads the effective
' load type and the target state from the shared ImportRunContext. For Update and AddIfMissing it
' also chooses the match columns that recognise existing rows. It prefers non-key "code" columns
' when the target generates the identity, then primary key columns present in the target, then any
' eligible column. Heuristic choices are logged once per table name over the instance's lifetime.
Imports Ixtelix.Data.Core
Imports Ixtelix.Data.Info
Imports Ixtelix.Core.Logging

Friend NotInheritable Class ImportLoadStrategy

	Private ReadOnly context As ImportRunContext
	''' <summary>
	''' Table names already warned about; the case-insensitive comparer lets "Orders" and "orders"
	''' share one warning.
	''' </summary>
	Private ReadOnly heuristicTables As New HashSet(Of String)(StringComparer.CurrentCultureIgnoreCase)

	Friend Sub New(ByVal context As ImportRunContext)
		If context Is Nothing Then Throw New ArgumentNullException(NameOf(context))
		Me.context = context
	End Sub

	''' <summary>
	''' Overwrite needs prepared keys only when the overwrite is partial, Append only when the
	''' target already holds rows, and Update or AddIfMissing only when the target regenerates the
	''' identity; any other load type, such as OnlyIfTableIsEmpty, returns False.
	''' </summary>
	Friend Function ShouldPrepareKeys(ByVal table As DumpTable) As Boolean
		If table Is Nothing Then Throw New ArgumentNullException(NameOf(table))

		Dim loadType As LoadType = Me.context.GetEffectiveLoadType(table)

		Select Case loadType
			Case LoadType.Overwrite
				Return Not Me.context.IsFullOverwrite(table)
			Case LoadType.Append
				Return Me.context.TargetTableHasRows(table)
			Case LoadType.Update, LoadType.AddIfMissing
				Return ShouldUseTargetGeneratedIdentity(table, loadType)
			Case Else
				Return False
		End Select
	End Function

	''' <summary>
	''' Bulk copy applies only to the SQL provider with a full overwrite; every other case gets
	''' command text from CreateCommandText.
	''' </summary>
	Friend Function ShouldUseSqlBulkCopy(ByVal table As DumpTable) As Boolean
		If table Is Nothing Then Throw New ArgumentNullException(NameOf(table))
		If Me.context.Provider <> ProviderName.Sql Then Return False

		Return Me.context.IsFullOverwrite(table)
	End Function

	Friend Function CreateCommandText(ByVal table As DumpTable) As String
		If table Is Nothing Then Throw New ArgumentNullException(NameOf(table))

		Dim loadType As LoadType = Me.context.GetEffectiveLoadType(table)

		Select Case loadType
			Case LoadType.Overwrite
				' The single identity key is left out of the insert only for a partial overwrite;
				' a full overwrite inserts the source key values.
				Return ImportSqlBuilder.CreateAppendCommandText(table, ShouldOmitIdentityPrimaryKey(table) AndAlso Not Me.context.IsFullOverwrite(table))
			Case LoadType.Update
				Return ImportSqlBuilder.CreateUpsertCommandText(table, GetMatchColumns(table, loadType), CreateConflictMessage(table, loadType), ShouldUseTargetGeneratedIdentity(table, loadType))
			Case LoadType.Append, LoadType.OnlyIfTableIsEmpty
				' When the target is still empty, source key values are inserted as they are; the
				' key column is omitted only once rows exist.
				Return ImportSqlBuilder.CreateAppendCommandText(table, ShouldOmitIdentityPrimaryKey(table) AndAlso Me.context.TargetTableHasRows(table))
			Case LoadType.AddIfMissing
				Return ImportSqlBuilder.CreateAddIfMissingCommandText(table, GetMatchColumns(table, loadType), CreateSkipMessage(table), CreateConflictMessage(table, loadType), ShouldUseTargetGeneratedIdentity(table, loadType))
			Case Else
				Throw New InvalidOperationException(String.Format(GlobalStrings.ErrUnsupportedImportMode, loadType))
		End Select
	End Function

	''' <summary>
	''' True for the Append, partial Overwrite, Update and AddIfMissing cases in which
	''' CreateCommandText leaves the key for the target to generate, so the new value has to be read
	''' back.
	''' </summary>
	Friend Function CapturesGeneratedIdentity(ByVal table As DumpTable) As Boolean
		If table Is Nothing Then Throw New ArgumentNullException(NameOf(table))
		If Not ShouldOmitIdentityPrimaryKey(table) Then Return False

		Dim loadType As LoadType = Me.context.GetEffectiveLoadType(table)

		' AndAlso binds tighter than OrElse, so these are three alternative conditions.
		Return loadType = LoadType.Append AndAlso Me.context.TargetTableHasRows(table) OrElse
		       loadType = LoadType.Overwrite AndAlso Not Me.context.IsFullOverwrite(table) OrElse
		       ShouldUseTargetGeneratedIdentity(table, loadType)
	End Function

	''' <summary>
	''' Example: on a non-empty target under Update, a table with identity key Id and a ProductCode
	''' column is matched on ProductCode and a warning is logged. With no usable key and no eligible
	''' column, it throws.
	''' </summary>
	Private Function GetMatchColumns(ByVal table As DumpTable, ByVal loadType As LoadType) As List(Of DumpColumn)
		If ShouldUseTargetGeneratedIdentity(table, loadType) Then
			Dim preferredColumns As List(Of DumpColumn) = GetPreferredIdentityMatchColumns(table)
			If preferredColumns.Count > 0 Then
				LogHeuristicMatch(table)
				Return preferredColumns
			End If
		End If

		If table.HasPrimaryKey Then
			Dim columns As New List(Of DumpColumn)

			For Each primaryKeyColumnName As String In table.PrimaryKey
				Dim primaryKeyColumn As DumpColumn = table.Find(primaryKeyColumnName)

				' Key columns missing from the dump or absent from the target are dropped, so a
				' composite key may shrink to a subset.
				If primaryKeyColumn IsNot Nothing AndAlso TargetDatabaseState.ExistsInTargetDatabase(primaryKeyColumn) Then
					columns.Add(primaryKeyColumn)
				End If
			Next

			If columns.Count > 0 Then Return columns
		End If

		' Last resort: every eligible column, primary key columns included.
		Dim heuristicColumns As List(Of DumpColumn) = GetHeuristicMatchColumns(table)
		If heuristicColumns.Count = 0 Then
			Throw New InvalidOperationException(String.Format(GlobalStrings.ErrNoRowDetectionForTable, table.TableName, loadType))
		End If

		LogHeuristicMatch(table)

		Return heuristicColumns
	End Function

	Private Function IsHeuristicMatchColumn(ByVal column As DumpColumn) As Boolean
		If column Is Nothing Then Return False
		If Not TargetDatabaseState.ExistsInTargetDatabase(column) Then Return False
		If column.IsBinary Then Return False
		' Audit columns such as created_at are excluded by name; timestamp and rowversion types
		' are excluded by type.
		If IsTechnicalColumnName(column.ColumnName) Then Return False
		If IsTechnicalDataType(column) Then Return False

		Return True
	End Function

	Private Function GetHeuristicMatchColumns(ByVal table As DumpTable) As List(Of DumpColumn)
		Return table.Where(Function(column As DumpColumn) IsHeuristicMatchColumn(column)).
			Select(Function(column As DumpColumn) column).
			ToList()
	End Function

	''' <summary>
	''' First choice is non-key columns whose name ends in "Code", for example "CountryCode" or
	''' "Barcode"; otherwise all non-key eligible columns. The result is empty when only key columns
	''' qualify.
	''' </summary>
	Private Function GetPreferredIdentityMatchColumns(ByVal table As DumpTable) As List(Of DumpColumn)
		Dim codeColumns As List(Of DumpColumn) = GetHeuristicMatchColumns(table).
			Where(Function(column As DumpColumn) Not table.IsPkColumn(column.ColumnName) AndAlso IsCodeColumnName(column.ColumnName)).
			Select(Function(column As DumpColumn) column).
			ToList()

		If codeColumns.Count > 0 Then Return codeColumns

		Return GetHeuristicMatchColumns(table).
			Where(Function(column As DumpColumn) Not table.IsPkColumn(column.ColumnName)).
			ToList()
	End Function

	Private Shared Function IsCodeColumnName(ByVal columnName As String) As Boolean
		If String.IsNullOrWhiteSpace(columnName) Then Return False

		Dim value As String = columnName.Trim()

		' The comparison ignores case, so "zipcode" counts as well.
		Return String.Equals(value, "Code", StringComparison.OrdinalIgnoreCase) OrElse
		       value.EndsWith("Code", StringComparison.OrdinalIgnoreCase)
	End Function

	Private Function IsTechnicalColumnName(ByVal columnName As String) As Boolean
		' Blank names count as technical, which keeps them out of matching.
		If String.IsNullOrWhiteSpace(columnName) Then Return True

		' Names are trimmed and lower-cased first, so " Created_At " matches.
		Select Case columnName.Trim().ToLowerInvariant()
			Case "createdat", "created_at", "createdon", "created_on", "createdby", "created_by",
			     "updatedat", "updated_at", "updatedon", "updated_on", "updatedby", "updated_by",
			     "modifiedat", "modified_at", "modifiedon", "modified_on", "modifiedby", "modified_by",
			     "timestamp", "rowversion"
				Return True
			Case Else
				Return False
		End Select
	End Function

	Private Function IsTechnicalDataType(ByVal column As DumpColumn) As Boolean
		Dim dataType As String = column.DataType

		If String.IsNullOrWhiteSpace(dataType) Then Return False

		dataType = dataType.ToLowerInvariant()

		' A substring test, so a type such as "timestamp with time zone" is excluded too.
		Return dataType.Contains("timestamp") OrElse dataType.Contains("rowversion")
	End Function

	''' <summary>
	''' Only a single-column primary key on a table with an identity qualifies; composite keys
	''' always keep all their values.
	''' </summary>
	Private Function ShouldOmitIdentityPrimaryKey(ByVal table As DumpTable) As Boolean
		Return table.HasIdentity AndAlso table.HasPrimaryKey AndAlso table.PrimaryKey.Length = 1
	End Function

	Private Function ShouldUseTargetGeneratedIdentity(ByVal table As DumpTable, ByVal loadType As LoadType) As Boolean
		If Not ShouldOmitIdentityPrimaryKey(table) Then Return False
		' With an empty target, the source identity values are kept even for Update and
		' AddIfMissing.
		If Not Me.context.TargetTableHasRows(table) Then Return False

		Return loadType = LoadType.Update OrElse loadType = LoadType.AddIfMissing
	End Function

	Private Function CreateConflictMessage(ByVal table As DumpTable, ByVal loadType As LoadType) As String
		' The messages are embedded in SQL string literals, hence the doubled single quotes.
		Return EscapeSqlMessage(String.Format(GlobalStrings.ErrAmbiguousRowDetection, loadType, table.TableName))
	End Function

	Private Function CreateSkipMessage(ByVal table As DumpTable) As String
		Return EscapeSqlMessage(String.Format(GlobalStrings.MsgExistingRowSkippedForAddIfMissing, table.TableName))
	End Function

	Private Sub LogHeuristicMatch(ByVal table As DumpTable)
		' HashSet.Add returns False for a repeated name, so the warning appears once per table.
		If Not Me.heuristicTables.Add(table.TableName) Then Return

		' Uses the run's log when the context has one, otherwise the global DbExpImpLogging.Log.
		Call If(Me.context.Log, DbExpImpLogging.Log).WarningFormat(GlobalStrings.MsgTableUsesHeuristicRowDetection, table.TableName, Me.context.GetEffectiveLoadType(table))
	End Sub

	Private Function EscapeSqlMessage(ByVal value As String) As String
		If value Is Nothing Then Return ""

		Return value.Replace("'", "''")
	End Function

End Class
