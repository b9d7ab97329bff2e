' Holds per-table state while dump rows are mapped into a DataTable: the columns to skip, the
' table's foreign keys, and an optional callback that reports primary-key conflicts. Key values
' pass through ImportGeneratedKeyMap, scoped by dump reader, table and column. AddGeneratedKey
' records the target-generated id for a source id under the table's first primary key column.
' ValidateGeneratedKey later replaces foreign-key values with the ids stored for the referenced
' table and column. InsertValueToRow writes each value and retries with a type conversion if the
' direct assignment fails.
Imports Ixtelix.Data.Info
Imports System.Globalization

Friend NotInheritable Class ImportRowMappingContext

	''' <summary>
	''' Dump column indexes known to be skipped, cached so each column is checked against the
	''' DataTable only once.
	''' </summary>
	Private ReadOnly columnsToSkip As New List(Of Integer)
	Private ReadOnly foreignKeys As List(Of ForeignKey)
	Private ReadOnly primaryKeyConflictDetector As Func(Of DumpTable, String, Boolean)

	Public Sub New(
		ByVal dumpReader As DumpReader,
		ByVal dumpTable As DumpTable,
		ByVal dataTable As DataTable,
		Optional ByVal foreignKeys As IEnumerable(Of ForeignKey) = Nothing,
		Optional ByVal hasPrimaryKeyConflict As Func(Of DumpTable, String, Boolean) = Nothing
	)
		If dumpReader Is Nothing Then Throw New ArgumentNullException(NameOf(dumpReader))
		If dumpTable Is Nothing Then Throw New ArgumentNullException(NameOf(dumpTable))
		If dataTable Is Nothing Then Throw New ArgumentNullException(NameOf(dataTable))

		Me.DumpReader = dumpReader
		Me.DumpTable = dumpTable
		Me.DataTable = dataTable
		' A null sequence becomes an empty list, so the lookups below never meet Nothing.
		Me.foreignKeys = If(foreignKeys, Enumerable.Empty(Of ForeignKey)()).ToList()
		Me.primaryKeyConflictDetector = hasPrimaryKeyConflict
	End Sub

	Friend ReadOnly Property DumpReader As DumpReader
	Friend ReadOnly Property DumpTable As DumpTable
	Friend ReadOnly Property DataTable As DataTable

	Friend Function IsColumnToSkip(ByVal column As DumpColumn) As Boolean
		If column Is Nothing Then Throw New ArgumentNullException(NameOf(column))
		' A column whose name is absent from the DataTable is cached as skipped on its first
		' check.
		If Me.columnsToSkip.Contains(column.Index) Then Return True
		If Not Me.DataTable.Columns.Contains(column.ColumnName) Then
			Me.columnsToSkip.Add(column.Index)
			Return True
		End If

		Return False
	End Function

	Friend Sub SkipColumn(ByVal column As DumpColumn)
		If column Is Nothing Then Throw New ArgumentNullException(NameOf(column))
		If Not Me.columnsToSkip.Contains(column.Index) Then Me.columnsToSkip.Add(column.Index)
	End Sub

	Friend Function ValidateKey(ByVal value As Guid, ByVal columnName As String) As Object
		' Guid.Empty stands for no key and becomes DBNull; otherwise a mapped GUID replaces the
		' source value.
		If value = Guid.Empty Then Return DBNull.Value

		Dim generatedKey As Object = ValidateGeneratedKey(value, columnName)

		If TypeOf generatedKey Is Guid Then Return generatedKey

		Return value
	End Function

	Friend Function ValidateGeneratedKey(ByVal value As Object, ByVal columnName As String) As Object
		' Null, DBNull and blank values pass through unchanged, as do all values of tables without
		' a primary key and of the table's own first key column.
		If value Is Nothing OrElse Convert.IsDBNull(value) Then Return value
		If String.IsNullOrWhiteSpace(Convert.ToString(value, CultureInfo.InvariantCulture)) Then Return value
		If Not Me.DumpTable.HasPrimaryKey Then Return value
		If String.Equals(columnName, Me.DumpTable.PrimaryKey(0), StringComparison.CurrentCultureIgnoreCase) Then Return value

		Dim keyScope As GeneratedKeyScope = ResolveGeneratedKeyScope(columnName)
		If keyScope Is Nothing Then Return value

		Dim generatedKey As String = Nothing
		' When no mapping is recorded, the source value is kept.
		If Not ImportGeneratedKeyMap.TryGetGeneratedKey(Me.DumpReader, keyScope.TableName, keyScope.ColumnName, Convert.ToString(value), generatedKey) Then Return value
		' Guid is parsed directly because Convert.ChangeType cannot turn a string into a Guid.
		If TypeOf value Is Guid Then Return Guid.Parse(generatedKey)

		' The mapped string takes the source value's type, so an Int32 of 17 mapped to "1042"
		' comes back as the Int32 1042.
		Return Convert.ChangeType(generatedKey, value.GetType())
	End Function

	Friend Function ReadBinaryData(ByVal fileName As String, ByVal column As DumpColumn) As Object
		If column Is Nothing Then Throw New ArgumentNullException(NameOf(column))
		' Nothing, a blank name or the literal "NULL" in any case means no binary data: DBNull
		' when the target column allows null, otherwise an empty byte array.
		If fileName Is Nothing OrElse fileName.Equals("NULL", StringComparison.CurrentCultureIgnoreCase) Then
			Return If(TargetDatabaseState.AllowsTargetNull(column), CObj(DBNull.Value), Array.Empty(Of Byte)())
		End If
		If String.IsNullOrWhiteSpace(fileName) Then Return If(TargetDatabaseState.AllowsTargetNull(column), CObj(DBNull.Value), Array.Empty(Of Byte)())

		Return Me.DumpReader.ReadBinData(Me.DumpTable, fileName, column.ColumnName)
	End Function

	Friend Sub AddGeneratedKey(ByVal sourceKey As String, ByVal generatedKey As String)
		' Throws for a table without a primary key; only the first key column is used for mapping.
		Dim primaryKeyColumn As String = GetPrimaryKeyColumnName()

		ImportGeneratedKeyMap.AddGeneratedKey(Me.DumpReader, Me.DumpTable.TableName, primaryKeyColumn, sourceKey, generatedKey)
	End Sub

	Friend Function HasPrimaryKeyConflict(ByVal sourceKey As String) As Boolean
		' Without a detector, every source key is treated as conflicting.
		If Me.primaryKeyConflictDetector Is Nothing Then Return True

		Return Me.primaryKeyConflictDetector(Me.DumpTable, sourceKey)
	End Function

	Friend Function GetGeneratedKey(ByVal sourceKey As String) As String
		Dim primaryKeyColumn As String = GetPrimaryKeyColumnName()

		Return ImportGeneratedKeyMap.GetGeneratedKey(Me.DumpReader, Me.DumpTable.TableName, primaryKeyColumn, sourceKey)
	End Function

	Friend Function TryGetGeneratedKey(ByVal sourceKey As String, ByRef generatedKey As String) As Boolean
		Dim primaryKeyColumn As String = GetPrimaryKeyColumnName()

		Return ImportGeneratedKeyMap.TryGetGeneratedKey(Me.DumpReader, Me.DumpTable.TableName, primaryKeyColumn, sourceKey, generatedKey)
	End Function

	Private Function GetPrimaryKeyColumnName() As String
		If Not Me.DumpTable.HasPrimaryKey Then
			Throw New InvalidOperationException(String.Format(GlobalStrings.ErrTableHasNoPrimaryKeyForKeyMapping, Me.DumpTable.TableName))
		End If

		Return Me.DumpTable.PrimaryKey(0)
	End Function

	Private Function ResolveGeneratedKeyScope(ByVal columnName As String) As GeneratedKeyScope
		If String.IsNullOrWhiteSpace(columnName) Then Return Nothing
		If Not Me.DumpTable.HasPrimaryKey Then Return Nothing
		If String.Equals(columnName, Me.DumpTable.PrimaryKey(0), StringComparison.CurrentCultureIgnoreCase) Then Return New GeneratedKeyScope(Me.DumpTable.TableName, Me.DumpTable.PrimaryKey(0))

		' Only foreign keys from this table on this column are considered, and the first wins. The
		' scope points at the referenced table and column, where that parent's generated keys were
		' recorded.
		Dim foreignKey As ForeignKey = Me.foreignKeys.FirstOrDefault(Function(candidate As ForeignKey) String.Equals(candidate.FKTableName, Me.DumpTable.TableName, StringComparison.CurrentCultureIgnoreCase) AndAlso String.Equals(candidate.FKColumnName, columnName, StringComparison.CurrentCultureIgnoreCase))
		If foreignKey Is Nothing Then Return Nothing

		Return New GeneratedKeyScope(foreignKey.PKTableName, foreignKey.PKColumnName)
	End Function

	Friend Function InsertValueToRow(ByVal row As DataRow, ByVal columnName As String, ByVal value As Object) As Boolean
		If row Is Nothing Then Throw New ArgumentNullException(NameOf(row))
		If String.IsNullOrWhiteSpace(columnName) Then Throw New ArgumentNullException(NameOf(columnName))

		' On any assignment failure it retries with Convert.ChangeType to the column's DataType.
		' If that also fails, the error is logged as fatal and False is returned instead of
		' throwing.
		Try
			row(columnName) = value

			Return True
		Catch ex As Exception
			Try
				Dim convertedValue As Object = Convert.ChangeType(value, row.Table.Columns(columnName).DataType)

				row(columnName) = convertedValue

				Return True
			Catch fatalException As Exception
				DbExpImpLogging.Log.Fatal(String.Format(GlobalStrings.MsgImportValueCouldNotBeAssignedToColumn, columnName), fatalException)

				Return False
			End Try
		End Try
	End Function

	''' <summary>
	''' Table and column names under which generated keys are looked up.
	''' </summary>
	Private NotInheritable Class GeneratedKeyScope

		Friend Sub New(ByVal tableName As String, ByVal columnName As String)
			Me.TableName = tableName
			Me.ColumnName = columnName
		End Sub

		Friend ReadOnly Property TableName As String
		Friend ReadOnly Property ColumnName As String

	End Class

End Class
