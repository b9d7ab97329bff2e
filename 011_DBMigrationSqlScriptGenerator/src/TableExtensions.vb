' Generates SQL script text that creates, alters and rebuilds tables described by the Table and
' Column model, in a DBAsa dialect or a SQL Server style used for every other DBAppType. Public
' entry points assemble statements from private builders that produce drop guards, key
' constraints, renames, data copies, foreign keys and descriptions, and join them with GO batch
' lines placed between statements rather than after the last. The rebuild path in SqlUpdateTable
' creates Tmp_<name>, copies rows into it, drops the original and renames the copy, so its steps
' must run in the order they are emitted. When a DatabaseInfo is passed, the live schema decides
' existence checks, exact key names and column sources; otherwise only the model is consulted. The
' PK_, UIX_ and Tmp_ naming helpers are shared by all builders, so drop, create and rename steps
' agree on the same names.
Imports System.Collections.ObjectModel
Imports System.Text
Imports Ixtelix.Core
Imports Ixtelix.Data.Core
Imports Ixtelix.Data.Info
Imports Ixtelix.Entity.DBShema

Public Module TableExtensions

	''' <summary>
	''' Builds the existence test that guards a drop. For example, table Orders gives IF
	''' OBJECT_ID('&lt;schema&gt;.Orders', 'U') IS NOT NULL in SQL Server style, while the DBAsa
	''' form omits the object type argument. The schema and table names sit inside the string
	''' literal without GetQuotedString. With dropTemp the Tmp_ name is tested instead.
	''' </summary>
	Private Function SqlIfExistTable(table As Table, dbAppType As DBAppType, Optional dropTemp As Boolean = False) As String
		If table Is Nothing Then
			Throw New ArgumentNullException("table")
		End If

		Dim sqlText As New StringBuilder()

		sqlText.Append("IF OBJECT_ID('")
		sqlText.Append(DBInfoConstants.DBSchema(dbAppType))
		sqlText.Append(".")

		If dropTemp Then
			sqlText.Append(CreateTempName(table))
		Else
			sqlText.Append(table.Name)
		End If

		If dbAppType = DBAppType.DBAsa Then
			sqlText.Append("')")
		Else
			sqlText.Append("', 'U')")
		End If

		sqlText.Append(" IS NOT NULL")

		Return sqlText.ToString()
	End Function
	''' <summary>
	''' Emits the IF OBJECT_ID guard on one line and the tab-indented DROP TABLE on the next, so the
	''' drop runs only when the table exists and a script can be rerun without failing on a missing
	''' table. dropTemp targets a Tmp_ copy left over from an earlier rebuild.
	''' </summary>
	<System.Runtime.CompilerServices.Extension()>
	Friend Function SqlDropTable(table As Table, dbAppType As DBAppType, Optional dropTemp As Boolean = False) As String
		If table Is Nothing Then
			Throw New ArgumentNullException("table")
		End If

		Dim sqlText As New StringBuilder()
		sqlText.AppendLine(SqlIfExistTable(table, dbAppType, dropTemp))
		sqlText.Append(Chr(9))
		sqlText.Append("DROP TABLE ")

		sqlText.Append(DBInfoConstants.GetQuotedString(DBInfoConstants.DBSchema(dbAppType)))
		sqlText.Append(".")

		If dropTemp Then
			sqlText.Append(DBInfoConstants.GetQuotedString(CreateTempName(table)))
		Else
			sqlText.Append(DBInfoConstants.GetQuotedString(table.Name))
		End If

		Return sqlText.ToString()
	End Function
	''' <summary>
	''' Delegates to the general overload with no table name and object type 0, which renames a
	''' whole table. SqlUpdateTableStatement uses it as the final rebuild step to give the Tmp_
	''' table its real name. The table argument is only checked for Nothing.
	''' </summary>
	Private Function SqlRename(table As Table, oldName As String, newName As String, dbAppType As DBAppType) As String
		If table Is Nothing Then
			Throw New ArgumentNullException("table")
		End If

		If String.IsNullOrWhiteSpace(oldName) Then
			Throw New ArgumentNullException("oldName")
		End If

		If String.IsNullOrWhiteSpace(newName) Then
			Throw New ArgumentNullException("newName")
		End If

		Return SqlRename(oldName, newName, dbAppType, Nothing, 0)
	End Function
	''' <summary>
	''' Chooses the statement from the dialect and arguments. For DBAsa with no tableName it is
	''' ALTER TABLE ... RENAME. With a tableName, objType 1 gives ALTER TABLE ... DROP PRIMARY KEY
	''' instead of a rename, and any other objType gives ALTER INDEX ... ON table RENAME TO. For
	''' every other dialect it is EXEC sp_rename 'schema.old', 'new', whatever tableName and objType
	''' are.
	''' </summary>
	Private Function SqlRename(oldName As String, newName As String, dbAppType As DBAppType, Optional tableName As String = Nothing, Optional objType As Integer = 0) As String
		If String.IsNullOrWhiteSpace(oldName) Then
			Throw New ArgumentNullException("oldName")
		End If

		If String.IsNullOrWhiteSpace(newName) Then
			Throw New ArgumentNullException("newName")
		End If

		Dim sqlText As New StringBuilder()
		If dbAppType = DBAppType.DBAsa Then
			If String.IsNullOrWhiteSpace(tableName) Then
				sqlText.Append("ALTER TABLE ")
				sqlText.Append(DBInfoConstants.GetQuotedString(DBInfoConstants.DBSchema(dbAppType)))
				sqlText.Append(".")
				sqlText.Append(DBInfoConstants.GetQuotedString(oldName))
				sqlText.Append(" RENAME ")
				sqlText.Append(DBInfoConstants.GetQuotedString(newName))
			Else
				sqlText.Append("ALTER ")
				If objType = 1 Then
					sqlText.Append("TABLE ")
					sqlText.Append(DBInfoConstants.GetQuotedString(DBInfoConstants.DBSchema(dbAppType)))
					sqlText.Append(".")
					sqlText.Append(DBInfoConstants.GetQuotedString(tableName))
					sqlText.Append(" DROP PRIMARY KEY")
				Else
					' Index names beginning with ASA, in any letter case, produce no statement;
					' callers skip a Nothing or blank result.
					If oldName.StartsWith("ASA", System.StringComparison.InvariantCultureIgnoreCase) Then
						Return Nothing
					End If
					sqlText.Append("INDEX ")
					sqlText.Append(DBInfoConstants.GetQuotedString(oldName))
					sqlText.Append(" ON ")
					sqlText.Append(DBInfoConstants.GetQuotedString(DBInfoConstants.DBSchema(dbAppType)))
					sqlText.Append(".")
					sqlText.Append(DBInfoConstants.GetQuotedString(tableName))
					sqlText.Append(" RENAME ")
					sqlText.Append("TO ")
					sqlText.Append(DBInfoConstants.GetQuotedString(newName))
				End If
			End If
		Else
			' The names here sit inside string literals and are not passed through
			' GetQuotedString.
			sqlText.Append("EXEC sp_rename '")
			sqlText.Append(DBInfoConstants.DBSchema(dbAppType))
			sqlText.Append(".")
			sqlText.Append(oldName)
			sqlText.Append("', '")
			sqlText.Append(newName)
			sqlText.Append("'")
		End If
		Return sqlText.ToString()
	End Function
	''' <summary>
	''' Produces drop-if-exists, a GO line, then the full create script, so the table is recreated
	''' from the model even if it already exists; rows in an existing table are not carried over.
	''' </summary>
	<Runtime.CompilerServices.Extension>
	Public Function SqlCreateAndDrop(table As Table, noRelations As Boolean, dbAppType As DBAppType) As String
		If table Is Nothing Then
			Throw New ArgumentNullException("table")
		End If

		Dim sqlText As New StringBuilder()
		sqlText.AppendLine(SqlDropTable(table, dbAppType))
		sqlText.AppendLine("GO")
		sqlText.Append(SqlCreateTable(table, noRelations, dbAppType))

		Return sqlText.ToString()
	End Function
	''' <summary>
	''' With createTemp the table is named Tmp_&lt;name&gt; and gets only its columns. Keys, foreign
	''' keys and descriptions are left out, because SqlUpdateTableStatement adds the keys by ALTER
	''' TABLE afterward, and adds foreign keys and descriptions once the temp table has its final
	''' name.
	''' </summary>
	<Runtime.CompilerServices.Extension>
	Public Function SqlCreateTable(table As Table, noRelations As Boolean, dbAppType As DBAppType, Optional createTemp As Boolean = False) As String
		If table Is Nothing Then
			Throw New ArgumentNullException("table")
		End If

		Dim sqlText As New StringBuilder()
		sqlText.Append("CREATE TABLE ")
		sqlText.Append(DBInfoConstants.GetQuotedString(DBInfoConstants.DBSchema(dbAppType)))
		sqlText.Append(".")

		If createTemp Then
			sqlText.Append(DBInfoConstants.GetQuotedString(CreateTempName(table)))
		Else
			sqlText.Append(DBInfoConstants.GetQuotedString(table.Name))
		End If

		sqlText.Append("(")
		sqlText.AppendLine()

		' Primary key
		Dim pKey As String = ""
		Dim uKey As String = ""
		' Keys are built in included form, a bare CONSTRAINT clause, so they can sit inside the
		' column list.
		If Not createTemp Then
			pKey = SqlCreatePrimaryKey(table, True, dbAppType)
		End If
		If Not createTemp Then
			uKey = SqlCreateUniqueKey(table, True, dbAppType)
		End If

		' columns
		Dim i As Integer = 0
		Dim cn As Integer = table.ActiveColumns.Count
		' A comma follows every column but the last, and the last gets one only when a primary key
		' clause follows. With columns a and b plus both keys the body reads a, newline b, newline
		' tab pk, comma newline tab uk. Without a primary key, the unique key branch supplies its
		' own leading comma.
		For Each col As Column In table.ActiveColumns
			i += 1
			sqlText.Append(col.SqlScriptCol(dbAppType))
			If i < cn Then
				sqlText.AppendLine(",")
			ElseIf Not String.IsNullOrWhiteSpace(pKey) Then
				sqlText.Append(",")
			End If
		Next

		If Not String.IsNullOrWhiteSpace(pKey) Then
			sqlText.AppendLine()
			sqlText.Append(Chr(9))
			sqlText.Append(pKey)
		End If

		If Not String.IsNullOrWhiteSpace(uKey) Then
			sqlText.AppendLine(",")
			sqlText.Append(Chr(9))
			sqlText.Append(uKey)
		End If

		sqlText.AppendLine()
		sqlText.Append(")")

		' Foreign keys and descriptions each go into their own batch after GO, and only for the
		' real table, never for the temp copy.
		If Not createTemp Then
			Dim relations As String = ""
			If Not noRelations Then
				relations = SqlCreateForeignKeys(table, dbAppType, True)
				If Not String.IsNullOrWhiteSpace(relations) Then
					sqlText.AppendLine()
					sqlText.AppendLine("GO")
					sqlText.Append(relations)
				End If
			End If

			relations = AddMsDescriptionProps(table, dbAppType)
			If Not String.IsNullOrWhiteSpace(relations) Then
				sqlText.AppendLine()
				sqlText.AppendLine("GO")
				sqlText.Append(relations)
			End If
		End If

		Return sqlText.ToString()
	End Function
	''' <summary>
	''' Returns only the ALTER TABLE head with the quoted, schema-qualified name; callers append the
	''' action on the next line.
	''' </summary>
	<System.Runtime.CompilerServices.Extension()>
	Friend Function SqlAlterTable(table As Table, dbAppType As DBAppType, Optional createTemp As Boolean = False) As String
		If table Is Nothing Then
			Throw New ArgumentNullException("table")
		End If


		Dim sqlText As New StringBuilder()
		sqlText.Append("ALTER TABLE ")

		sqlText.Append(SqlGetTableName(table, dbAppType, createTemp))

		Return sqlText.ToString()
	End Function
	''' <summary>
	''' createTemp selects Tmp_&lt;name&gt;; both parts go through GetQuotedString and are joined by
	''' a dot.
	''' </summary>
	Friend Function SqlGetTableName(table As Table, dbAppType As DBAppType, Optional createTemp As Boolean = False) As String
		If table Is Nothing Then
			Throw New ArgumentNullException("table")
		End If

		Dim sqlText As New StringBuilder()
		sqlText.Append(DBInfoConstants.GetQuotedString(DBInfoConstants.DBSchema(dbAppType)))
		sqlText.Append(".")

		If createTemp Then
			sqlText.Append(DBInfoConstants.GetQuotedString(CreateTempName(table)))
		Else
			sqlText.Append(DBInfoConstants.GetQuotedString(table.Name))
		End If

		Return sqlText.ToString()
	End Function
	''' <summary>
	''' With included True the result is a bare CONSTRAINT &lt;PK name&gt; PRIMARY KEY CLUSTERED
	''' (columns) clause for use inside CREATE TABLE. With False it is a standalone ALTER TABLE ...
	''' ADD statement spread over three lines. Returns Nothing when no key column is found.
	''' </summary>
	<Runtime.CompilerServices.Extension>
	Public Function SqlCreatePrimaryKey(table As Table, included As Boolean, dbAppType As DBAppType, Optional createTemp As Boolean = False) As String
		If table Is Nothing Then
			Throw New ArgumentNullException("table")
		End If

		Dim pkColumns As ReadOnlyCollection(Of Column) = Nothing
		' When CompositeKey is not set, the key is only the single column that Columns.Find(0)
		' returns. Otherwise it is made of all active IsKey columns, ordered by Number.
		If Not table.CompositeKey Then
			Dim key As Column = table.Columns.Find(0)
			If key IsNot Nothing Then
				pkColumns = New ReadOnlyCollection(Of Column)(New Column() {key})
			End If
		Else
			pkColumns = GetPKColumns(table)
		End If
		If pkColumns Is Nothing OrElse pkColumns.Count = 0 Then
			Return Nothing
		End If

		Dim sqlText As New StringBuilder()
		If Not included Then
			sqlText.AppendLine(SqlAlterTable(table, dbAppType, createTemp))
			sqlText.Append(Chr(9))
			sqlText.Append("ADD ")
		End If

		sqlText.Append("CONSTRAINT ")
		' The constraint name comes from the real table name even when createTemp is set, so the
		' temp table's key already carries the name the finished table will use. For this reason
		' SqlUpdateTableStatement renames the old table's key before creating it.
		sqlText.Append(DBInfoConstants.GetQuotedString(CreatePrimaryKeyName(table)))

		If Not included Then
			sqlText.AppendLine()
			sqlText.Append(Chr(9))
		Else
			sqlText.Append(" ")
		End If
		sqlText.Append("PRIMARY KEY CLUSTERED (")

		Dim i As Integer = 0
		' Quoted key column names are joined by a single comma with no space; for example, two key
		' columns give two names separated by one comma.
		For Each col As Column In pkColumns
			i += 1
			sqlText.Append(DBInfoConstants.GetQuotedString(col.Name))
			If i < pkColumns.Count Then
				sqlText.Append(",")
			End If
		Next
		sqlText.Append(")")

		Return sqlText.ToString()
	End Function
	''' <summary>
	''' Has the same two shapes as SqlCreatePrimaryKey, but for IsUniqueKey columns, always
	''' NONCLUSTERED and named UIX_&lt;table name&gt;. A table without unique key columns returns
	''' Nothing.
	''' </summary>
	<Runtime.CompilerServices.Extension>
	Public Function SqlCreateUniqueKey(table As Table, included As Boolean, dbAppType As DBAppType, Optional createTemp As Boolean = False) As String
		If table Is Nothing Then
			Throw New ArgumentNullException("table")
		End If

		Dim ukColumns As ReadOnlyCollection(Of Column) = GetUKColumns(table)
		If ukColumns.Count = 0 Then
			Return Nothing
		End If

		Dim sqlText As New StringBuilder()
		If Not included Then
			sqlText.AppendLine(SqlAlterTable(table, dbAppType, createTemp))
			sqlText.Append(Chr(9))
			sqlText.Append("ADD ")
		End If

		sqlText.Append("CONSTRAINT ")
		sqlText.Append(DBInfoConstants.GetQuotedString(CreateUniqueKeyName(table)))

		If Not included Then
			sqlText.AppendLine()
			sqlText.Append(Chr(9))
		Else
			sqlText.Append(" ")
		End If
		sqlText.Append("UNIQUE NONCLUSTERED (")

		Dim i As Integer = 0
		For Each col As Column In ukColumns
			i += 1
			sqlText.Append(DBInfoConstants.GetQuotedString(col.Name))
			If i < ukColumns.Count Then
				sqlText.Append(",")
			End If
		Next
		sqlText.Append(")")

		Return sqlText.ToString()
	End Function
	''' <summary>
	''' Serves both primary and unique keys, since each is dropped as a named constraint with ALTER
	''' TABLE ... DROP CONSTRAINT. A blank name returns Nothing, and callers append the result
	''' directly.
	''' </summary>
	<Runtime.CompilerServices.Extension>
	Public Function SqlDropPrimaryUniqueKey(table As Table, ukName As String, dbAppType As DBAppType) As String
		If table Is Nothing Then
			Throw New ArgumentNullException("table")
		End If

		If String.IsNullOrWhiteSpace(ukName) Then
			Return Nothing
		End If

		Dim sqlText As New StringBuilder()
		sqlText.AppendLine(SqlAlterTable(table, dbAppType))
		sqlText.Append(Chr(9))
		sqlText.Append("DROP CONSTRAINT ")
		sqlText.Append(DBInfoConstants.GetQuotedString(ukName))

		Return sqlText.ToString()
	End Function
	''' <summary>
	''' With a DatabaseInfo, the constraints are read from the live database for the old table's
	''' name, and each one supplies its own drop statement. Without one, the model overload below is
	''' used. Drops are separated by GO with none after the last, and an empty constraint list gives
	''' an empty string.
	''' </summary>
	Private Function SqlDropConstraints(oldTable As Table, dbInfo As DatabaseInfo, dbAppType As DBAppType) As String
		If oldTable Is Nothing Then
			Throw New ArgumentNullException("table")
		End If

		If dbInfo IsNot Nothing Then
			Dim sqlText As New StringBuilder()

			Dim constraints As ReadOnlyCollection(Of Ixtelix.Data.Info.Constraint) = dbInfo.GetConstraints(oldTable.Name)
			For Each constraint As Ixtelix.Data.Info.Constraint In constraints
				Dim sql As String = constraint.SqlDropConstraint(dbAppType)
				If Not String.IsNullOrWhiteSpace(sql) Then
					If sqlText.Length > 0 Then
						sqlText.AppendLine()
						sqlText.AppendLine("GO")
					End If
					sqlText.Append(sql)
				End If
			Next
			Return sqlText.ToString()

		Else ' use old style
			Return SqlDropConstraints(oldTable, dbAppType)
		End If
	End Function
	''' <summary>
	''' This model-only fallback considers only columns with a DefaultValue or
	''' DefaultValueExpression, read from table.Columns. It returns Nothing when no column has a
	''' default, and columns whose drop text is blank are skipped.
	''' </summary>
	Private Function SqlDropConstraints(table As Table, dbAppType As DBAppType) As String
		If table Is Nothing Then
			Throw New ArgumentNullException("table")
		End If

		Dim columnsWithDefaults = table.Columns.Where(Function(itm As Column) Not String.IsNullOrWhiteSpace(itm.DefaultValueExpression) OrElse Not String.IsNullOrWhiteSpace(itm.DefaultValue)).ToList()
		If columnsWithDefaults.Count = 0 Then
			Return Nothing
		End If

		Dim sqlText As New StringBuilder()
		For Each col As Column In columnsWithDefaults
			Dim sql As String = col.SqlDropConstraint(dbAppType)
			If Not String.IsNullOrWhiteSpace(sql) Then
				If sqlText.Length > 0 Then
					sqlText.AppendLine()
					sqlText.AppendLine("GO")
				End If
				sqlText.Append(sql)
			End If
		Next

		Return sqlText.ToString()
	End Function
	''' <summary>
	''' Builds the INSERT ... SELECT that moves rows from the old table into Tmp_&lt;new name&gt;.
	''' Columns are matched across the two model versions by Id, so a renamed column still finds its
	''' source; a column absent from the old model or marked Deleted there is not copied. Returns an
	''' empty string when a DatabaseInfo shows the old table missing, which SqlUpdateTable reports
	''' as an update that is not possible.
	''' </summary>
	Private Function SqlCopyData(newTable As Table, oldTable As Table, dbInfo As DatabaseInfo, dbAppType As DBAppType) As String
		If newTable Is Nothing Then
			Throw New ArgumentNullException("newTable")
		End If

		If oldTable Is Nothing Then
			Throw New ArgumentNullException("oldTable")
		End If

		' in case newteble.name changed, use change check
		If newTable.Name <> oldTable.Name AndAlso dbInfo IsNot Nothing AndAlso dbInfo.ExistsTable(newTable.Name) Then
			oldTable = newTable
		ElseIf dbInfo IsNot Nothing AndAlso Not dbInfo.ExistsTable(oldTable.Name) Then
			Return ""
		End If

		Dim colNamesToInsert As New StringBuilder()
		Dim colNamesFromTable As New StringBuilder()
		Dim colNamesForOrder As New StringBuilder()

		For Each col As Column In newTable.ActiveColumns

			' compare column data
			Dim oldCol As Column
			oldCol = oldTable.Columns.ItemById(col.Id)

			If oldCol IsNot Nothing AndAlso Not oldCol.Deleted Then
				' With a live schema the source column is looked up by the new name first, then by
				' the old name, and is left out of the copy if neither exists. The source
				' expression passes through AddConvertWhenNeeded, AddIsNullWhenNeeded and
				' CheckUniqueidentifier, in that order, against the live column; a blank result
				' also drops the column from both lists.
				If dbInfo IsNot Nothing Then
					Dim shemaColumn As ShemaColumn
					shemaColumn = dbInfo.GetColumn(oldTable.Name, col.Name) ' by name
					If shemaColumn Is Nothing Then
						shemaColumn = dbInfo.GetColumn(oldTable.Name, oldCol.Name) ' renamed column, old column name
					End If
					If shemaColumn IsNot Nothing Then
						Dim fromExpr As String = col.CheckUniqueidentifier(shemaColumn, dbAppType, col.AddIsNullWhenNeeded(col.AddConvertWhenNeeded(shemaColumn, dbAppType), dbAppType))
						If Not String.IsNullOrWhiteSpace(fromExpr) Then
							If colNamesToInsert.Length > 0 Then
								colNamesToInsert.Append(", ")
							End If
							If colNamesFromTable.Length > 0 Then
								colNamesFromTable.Append(", ")
							End If
							colNamesToInsert.Append(DBInfoConstants.GetQuotedString(col.Name))
							colNamesFromTable.Append(fromExpr)
						End If
					End If
				Else
					' Without a live schema, the old model column is the reference for deciding
					' conversions and null handling.
					Dim fromExpr As String = col.AddIsNullWhenNeeded(col.AddConvertWhenNeeded(oldCol, dbAppType), dbAppType)
					If Not String.IsNullOrWhiteSpace(fromExpr) Then
						If colNamesToInsert.Length > 0 Then
							colNamesToInsert.Append(", ")
						End If
						If colNamesFromTable.Length > 0 Then
							colNamesFromTable.Append(", ")
						End If
						colNamesToInsert.Append(DBInfoConstants.GetQuotedString(col.Name))
						colNamesFromTable.Append(fromExpr)
					End If
				End If
			End If
		Next

		' The ORDER BY comes from the new model's key columns, named as in the source table. The
		' new name is used if the live table already has it, otherwise the old name, and a key
		' column found under neither name is left out of the order.
		For Each col As Column In GetPKColumns(newTable)
			Dim oldKeyCol As Column = oldTable.Columns.ItemById(col.Id)
			If oldKeyCol Is Nothing OrElse oldKeyCol.Deleted Then
				Continue For
			End If
			Dim srcName As String = oldKeyCol.Name
			If dbInfo IsNot Nothing Then
				If dbInfo.GetColumn(oldTable.Name, col.Name) IsNot Nothing Then
					srcName = col.Name
				ElseIf dbInfo.GetColumn(oldTable.Name, oldKeyCol.Name) Is Nothing Then
					Continue For
				End If
			End If
			If colNamesForOrder.Length > 0 Then
				colNamesForOrder.Append(", ")
			End If
			colNamesForOrder.Append(DBInfoConstants.GetQuotedString(srcName))
		Next
		' The destination is always the temp name of the new table, and the source is the old
		' table's name as resolved above.
		Return SqlCreateCopyDataStatement(CreateTempName(newTable), oldTable.Name, colNamesToInsert, colNamesFromTable, colNamesForOrder, dbAppType)
	End Function
	''' <summary>
	''' Wraps the copy in a conditional EXEC of a string literal, so the INSERT runs as dynamic SQL
	''' only when the source table exists. For MSSql the temp table first gets LOCK_ESCALATION =
	''' TABLE and the source is read WITH (HOLDLOCK TABLOCKX). DBAsa uses IF ... THEN ... END IF
	''' with EXECUTE, and any other dialect gets the SQL Server form without the locking clauses.
	''' </summary>
	Private Function SqlCreateCopyDataStatement(destTableName As String, srcTableName As String, destCols As StringBuilder, srcCols As StringBuilder, orderCols As StringBuilder, dbAppType As DBAppType) As String
		If String.IsNullOrWhiteSpace(destTableName) Then
			Throw New ArgumentNullException("destTableName")
		End If
		If String.IsNullOrWhiteSpace(srcTableName) Then
			Throw New ArgumentNullException("srcTableName")
		End If
		If destCols Is Nothing Then
			Throw New ArgumentNullException("destCols")
		End If
		If srcCols Is Nothing Then
			Throw New ArgumentNullException("srcCols")
		End If

		Dim sqlText As New StringBuilder()
		If dbAppType = DBAppType.MSSql Then
			sqlText.Append("ALTER TABLE ")
			sqlText.Append(DBInfoConstants.GetQuotedString(DBInfoConstants.DBSchema(dbAppType)))
			sqlText.Append(".")
			sqlText.Append(DBInfoConstants.GetQuotedString(destTableName))
			sqlText.AppendLine(" SET (LOCK_ESCALATION = TABLE)")
			sqlText.AppendLine("GO")
		End If

		sqlText.Append("IF EXISTS(SELECT * FROM ")
		sqlText.Append(DBInfoConstants.GetQuotedString(DBInfoConstants.DBSchema(dbAppType)))
		sqlText.Append(".")
		sqlText.Append(DBInfoConstants.GetQuotedString(srcTableName))
		If dbAppType = DBAppType.DBAsa Then
			sqlText.AppendLine(") THEN")
		Else
			sqlText.AppendLine(")")
		End If
		sqlText.Append(Chr(9))

		If dbAppType = DBAppType.DBAsa Then
			sqlText.Append("EXECUTE('")
		Else
			sqlText.Append("EXEC('")
		End If
		sqlText.Append("INSERT INTO ")
		sqlText.Append(DBInfoConstants.GetQuotedString(DBInfoConstants.DBSchema(dbAppType)))
		sqlText.Append(".")
		sqlText.Append(DBInfoConstants.GetQuotedString(destTableName))

		sqlText.Append("(")
		sqlText.Append(destCols.ToString())
		sqlText.AppendLine(")")
		sqlText.Append(Chr(9))
		sqlText.Append(Chr(9))
		sqlText.Append("SELECT ")
		' Single quotes in the source expressions are doubled because the whole INSERT sits inside
		' a quoted EXEC string; for example, a literal 'x' becomes ''x''.
		sqlText.AppendLine(srcCols.ToString().Replace("'", "''"))
		sqlText.Append("FROM ")
		sqlText.Append(DBInfoConstants.GetQuotedString(DBInfoConstants.DBSchema(dbAppType)))
		sqlText.Append(".")
		sqlText.Append(DBInfoConstants.GetQuotedString(srcTableName))

		If dbAppType = DBAppType.MSSql Then
			sqlText.Append(" With (HOLDLOCK TABLOCKX)")
		End If

		' orderCols must not be Nothing. An empty builder simply omits the ORDER BY clause.
		If orderCols.Length > 0 Then
			sqlText.AppendLine()
			sqlText.Append("ORDER BY ")
			sqlText.Append(orderCols.ToString())
		End If

		sqlText.Append("')")

		If dbAppType = DBAppType.DBAsa Then
			sqlText.AppendLine()
			sqlText.Append("END IF")
		End If

		Return sqlText.ToString()
	End Function
	''' <summary>
	''' Collects the table description and every active column description into one text, with GO
	''' between entries and none after the last. For example, a table description plus two described
	''' columns gives table, GO, col1, GO, col2. DBAsa uses COMMENT ON statements, and other
	''' dialects add MS_Description extended properties.
	''' </summary>
	Private Function AddMsDescriptionProps(table As Table, dbAppType As DBAppType) As String
		If table Is Nothing Then
			Throw New ArgumentNullException("table")
		End If

		Dim sqlText As New StringBuilder()
		Dim i As Integer = 0

		Dim columlist = table.ActiveColumns.Where(Function(itm As Column) Not String.IsNullOrWhiteSpace(itm.Description)).ToList()
		Dim n As Integer = columlist.Count
		If Not String.IsNullOrWhiteSpace(table.Description) Then
			If dbAppType = DBAppType.DBAsa Then
				sqlText.Append(SqlAddAnyDescription(table, dbAppType))

			Else
				Dim command As String
				command = Utilities.SqlScrAddExtendedProperty("MS_Description", table.Description, DBInfoConstants.DBSchema(dbAppType), table.Name, Nothing)
				sqlText.Append(command)
			End If
			If n > 0 Then
				sqlText.AppendLine()
				sqlText.AppendLine("GO")
			End If
		End If
		For Each col As Column In columlist
			i += 1
			If Not String.IsNullOrWhiteSpace(col.Description) Then
				If dbAppType = DBAppType.DBAsa Then
					sqlText.Append(col.SqlAddAnyDescription(dbAppType))

				Else
					sqlText.Append(col.SqlAddMsDescription(dbAppType))
				End If
				If i < n Then
					sqlText.AppendLine()
					sqlText.AppendLine("GO")
				End If
			End If
		Next
		Return sqlText.ToString()
	End Function
	''' <summary>
	''' Builds the DBAsa form: COMMENT ON TABLE schema.name, then IS with the description, its
	''' single quotes doubled and the text passed through AddBrackets with a quote character.
	''' Returns Nothing for other dialects or a blank description.
	''' </summary>
	Private Function SqlAddAnyDescription(table As Table, dbAppType As DBAppType) As String
		If table Is Nothing Then
			Throw New ArgumentNullException("table")
		End If

		If dbAppType <> DBAppType.DBAsa Then
			Return Nothing
		End If

		If String.IsNullOrWhiteSpace(table.Description) Then
			Return Nothing
		End If

		Dim sqlText As New StringBuilder()
		sqlText.Append("COMMENT ")
		sqlText.Append("ON TABLE ")
		sqlText.Append(DBInfoConstants.GetQuotedString(DBInfoConstants.DBSchema(dbAppType)))
		sqlText.Append(".")
		sqlText.AppendLine(DBInfoConstants.GetQuotedString(table.Name))
		sqlText.Append("IS ")
		sqlText.Append(table.Description.Replace("'", "''").AddBrackets("'"c, ChrW(0)))

		Return sqlText.ToString()
	End Function
	''' <summary>
	''' Adds the Tmp_ prefix to the table name, so Orders becomes Tmp_Orders. The create, copy, drop
	''' and rename steps all call this, so they target the same table.
	''' </summary>
	Private Function CreateTempName(table As Table) As String
		If table Is Nothing Then
			Throw New ArgumentNullException("table")
		End If

		Dim sqlText As New StringBuilder()
		sqlText.Append("Tmp_")
		sqlText.Append(table.Name)

		Return sqlText.ToString()
	End Function
	''' <summary>
	''' Changes only the primary and unique key constraints so they match the model, using
	''' CheckSchema.CheckPkAndUk against the live database. Without a DatabaseInfo or a diff it
	''' returns Nothing. The statuses map to: Create adds the key; Changed drops and re-adds it;
	''' Delete drops it under its live name.
	''' </summary>
	<Runtime.CompilerServices.Extension>
	Public Function SqlUpdatePkAndUk(table As Table, dbInfo As DatabaseInfo, dbAppType As DBAppType) As String
		If table Is Nothing Then
			Throw New ArgumentNullException("table")
		End If


		If dbInfo Is Nothing Then
			Return Nothing
		End If

		Dim diff As ShemaDiffList = CheckSchema.CheckPkAndUk(table, dbInfo)
		If diff Is Nothing Then
			Return Nothing
		End If

		' update constraints
		Dim primaryKeyDiff As DiffInfo = diff.PrimaryKeyStatus
		Dim uniqueKeyDiff As DiffInfo = diff.UniqueKeyStatus


		Dim sqlText As New StringBuilder()

		If primaryKeyDiff.DiffStatus <> DiffStatus.None Then
			Select Case primaryKeyDiff.DiffStatus
				Case DiffStatus.Create
					sqlText.Append(table.SqlCreatePrimaryKey(False, dbAppType))

				' For Changed, the existing key is first dropped under its live name. If that name
				' differs from PK_<table> and a key with the PK_<table> name also exists, that key
				' is dropped too so the re-add does not meet a name already in use; the key is
				' then added.
				Case DiffStatus.Changed
					sqlText.Append(table.SqlDropPrimaryUniqueKey(primaryKeyDiff.OldValue, dbAppType))
					If primaryKeyDiff.OldValue <> CreatePrimaryKeyName(table) AndAlso dbInfo.ExistsPrimaryKey(table.Name, CreatePrimaryKeyName(table)) Then
						sqlText.AppendLine()
						sqlText.AppendLine("GO")
						sqlText.Append(table.SqlDropPrimaryUniqueKey(CreatePrimaryKeyName(table), dbAppType))
					End If
					sqlText.AppendLine()
					sqlText.AppendLine("GO")
					sqlText.Append(table.SqlCreatePrimaryKey(False, dbAppType))

				Case DiffStatus.Delete
					sqlText.Append(table.SqlDropPrimaryUniqueKey(primaryKeyDiff.OldValue, dbAppType))
			End Select
		End If

		If uniqueKeyDiff.DiffStatus <> DiffStatus.None Then
			' A GO separates the two key blocks only when the primary key part emitted something.
			If sqlText.Length > 0 Then
				sqlText.AppendLine()
				sqlText.AppendLine("GO")
			End If
			Select Case uniqueKeyDiff.DiffStatus
				Case DiffStatus.Create
					sqlText.Append(table.SqlCreateUniqueKey(False, dbAppType))

				Case DiffStatus.Changed
					sqlText.Append(table.SqlDropPrimaryUniqueKey(uniqueKeyDiff.OldValue, dbAppType))
					If uniqueKeyDiff.OldValue <> CreateUniqueKeyName(table) AndAlso dbInfo.ExistsUniqueKey(table.Name, CreateUniqueKeyName(table)) Then
						sqlText.AppendLine()
						sqlText.AppendLine("GO")
						sqlText.Append(table.SqlDropPrimaryUniqueKey(CreateUniqueKeyName(table), dbAppType))
					End If
					sqlText.AppendLine()
					sqlText.AppendLine("GO")
					sqlText.Append(table.SqlCreateUniqueKey(False, dbAppType))

				Case DiffStatus.Delete
					sqlText.Append(table.SqlDropPrimaryUniqueKey(uniqueKeyDiff.OldValue, dbAppType))
			End Select
		End If

		Return sqlText.ToString()
	End Function
	''' <summary>
	''' Entry point for a rebuild migration, and SqlCopyData runs first. A blank copy statement
	''' means the old table is missing in the target database, and a fixed message text is returned
	''' in place of SQL, so callers cannot assume the result is always a script.
	''' </summary>
	<Runtime.CompilerServices.Extension>
	Public Function SqlUpdateTable(table As Table, oldTable As Table, noRelations As Boolean, deleteRelations As Boolean, dbInfo As DatabaseInfo, dbAppType As DBAppType) As String
		If table Is Nothing Then
			Throw New ArgumentNullException("table")
		End If

		If oldTable Is Nothing Then
			Throw New ArgumentNullException("oldTable")
		End If

		Dim updateString As String = SqlCopyData(table, oldTable, dbInfo, dbAppType)
		If Not String.IsNullOrWhiteSpace(updateString) Then
			Return SqlUpdateTableStatement(table, oldTable, updateString, noRelations, deleteRelations, dbInfo, dbAppType)
		End If
		Return "Tabelle in Zieldatenbank nicht vorhanden, update nicht möglich!"
	End Function
	''' <summary>
	''' Rebuilds the table in this order: drop foreign keys; on MSSql drop the old constraints;
	''' rename the old keys away; drop any leftover temp table; create Tmp_&lt;name&gt; and add its
	''' keys; copy the rows; drop the old table; rename the temp table; add foreign keys and
	''' descriptions. Each step ends with GO. An invalid connection returns the connection error
	''' text instead of SQL.
	''' </summary>
	Private Function SqlUpdateTableStatement(newTable As Table, oldTable As Table, updateStatement As String, noRelations As Boolean, deleteRelations As Boolean, dbInfo As DatabaseInfo, dbAppType As DBAppType) As String
		If newTable Is Nothing Then
			Throw New ArgumentNullException("newTable")
		End If

		If oldTable Is Nothing Then
			Throw New ArgumentNullException("oldTable")
		End If

		If String.IsNullOrWhiteSpace(updateStatement) Then
			Throw New ArgumentNullException("updateStatement")
		End If

		Dim sqlText As New StringBuilder()

		If dbInfo IsNot Nothing AndAlso Not dbInfo.ConnectionIsValid Then
			Return dbInfo.ConnErrText
		End If

		' in case newteble.name changed, use change check
		If newTable.Name <> oldTable.Name AndAlso dbInfo IsNot Nothing AndAlso dbInfo.ExistsTable(newTable.Name) Then
			oldTable = newTable
		ElseIf dbInfo IsNot Nothing AndAlso Not dbInfo.ExistsTable(oldTable.Name) Then
			Return ""
		End If

		Dim sql As String

		' Foreign keys are dropped when relations are managed or when deleteRelations asks for it,
		' before the old table itself is dropped further down.
		If Not noRelations OrElse deleteRelations Then
			sql = SqlDropForeignKeys(oldTable, dbInfo, dbAppType)
			If Not String.IsNullOrWhiteSpace(sql) Then
				sqlText.AppendLine(sql)
				sqlText.AppendLine("GO")
			End If
		End If

		If dbAppType = DBAppType.MSSql Then
			sql = SqlDropConstraints(oldTable, dbInfo, dbAppType)
			If Not String.IsNullOrWhiteSpace(sql) Then
				sqlText.AppendLine(sql)
				sqlText.AppendLine("GO")
			End If
		End If


		' rename old Primary Key
		Dim pkName As String = CreatePrimaryKeyName(oldTable)
		' get exact old primary key name
		If dbInfo IsNot Nothing Then
			pkName = dbInfo.GetPrimaryKeyName(oldTable.Name)
		End If
		' Renaming the key to old_<name> frees its name, because the temp table's key is named
		' after the real table. For DBAsa, objType 1 yields DROP PRIMARY KEY instead, and a blank
		' live key name skips the step.
		If Not String.IsNullOrWhiteSpace(pkName) Then
			sql = SqlRename(pkName, "old_" & pkName, dbAppType, oldTable.Name, 1)
			If Not String.IsNullOrWhiteSpace(sql) Then
				sqlText.AppendLine(sql)
				sqlText.AppendLine("GO")
			End If
		End If

		' rename old Unique Key
		Dim ukName As String = CreateUniqueKeyName(oldTable)
		' get exact old unique key name
		If dbInfo IsNot Nothing Then
			ukName = dbInfo.GetUniqueKeyName(oldTable.Name)
		End If
		' For the unique key, objType 2 gives the DBAsa ALTER INDEX rename, which is skipped for
		' names starting with ASA; other dialects use sp_rename.
		If Not String.IsNullOrWhiteSpace(ukName) Then
			sql = SqlRename(ukName, "old_" & ukName, dbAppType, oldTable.Name, 2)
			If Not String.IsNullOrWhiteSpace(sql) Then
				sqlText.AppendLine(sql)
				sqlText.AppendLine("GO")
			End If
		End If

		' Delete possible old temp table
		If dbInfo IsNot Nothing Then
			' A leftover temp table is only detected with a live schema; without one, the CREATE
			' of Tmp_<name> assumes none exists.
			If dbInfo.ExistsTable(CreateTempName(newTable)) Then
				sqlText.AppendLine(SqlDropTable(newTable, dbAppType, True))
				sqlText.AppendLine("GO")
			End If
		End If

		' Create temp table
		sqlText.AppendLine(SqlCreateTable(newTable, noRelations, dbAppType, True))
		sqlText.AppendLine("GO")

		' Create primary key
		sql = SqlCreatePrimaryKey(newTable, False, dbAppType, True)
		' Keys are added by ALTER TABLE on the temp table because SqlCreateTable leaves them out
		' when createTemp is set. A table without key columns gets nothing here.
		If Not String.IsNullOrWhiteSpace(sql) Then
			sqlText.AppendLine(sql)
			sqlText.AppendLine("GO")
		End If

		' Create unique key
		sql = SqlCreateUniqueKey(newTable, False, dbAppType, True)
		If Not String.IsNullOrWhiteSpace(sql) Then
			sqlText.AppendLine(sql)
			sqlText.AppendLine("GO")
		End If

		sqlText.AppendLine(updateStatement)
		sqlText.AppendLine("GO")

		' delete old table
		sqlText.AppendLine(SqlDropTable(oldTable, dbAppType, False))
		sqlText.AppendLine("GO")

		' The temp table takes the model's name here. Foreign keys and descriptions come only
		' after this, so they refer to the final name.
		sqlText.Append(SqlRename(newTable, CreateTempName(newTable), newTable.Name, dbAppType))

		If Not noRelations Then
			sql = SqlCreateForeignKeys(newTable, dbAppType, False)
			If Not String.IsNullOrWhiteSpace(sql) Then
				sqlText.AppendLine()
				sqlText.AppendLine("GO")
				sqlText.Append(sql)
			End If
		End If
		sql = AddMsDescriptionProps(newTable, dbAppType)
		If Not String.IsNullOrWhiteSpace(sql) Then
			sqlText.AppendLine()
			sqlText.AppendLine("GO")
			sqlText.Append(sql)
		End If

		Return sqlText.ToString()
	End Function
	''' <summary>
	''' With no DatabaseInfo, the drops come from the model's relations; with one, from the table's
	''' live foreign keys. Consecutive live entries sharing a Name produce a single drop, but
	''' repeats that are not adjacent are not merged.
	''' </summary>
	Private Function SqlDropForeignKeys(table As Table, dbInfo As DatabaseInfo, dbAppType As DBAppType) As String
		If table Is Nothing Then
			Throw New ArgumentNullException("table")
		End If

		Dim sqlText As New StringBuilder()
		' script with all relations (list)
		If dbInfo Is Nothing Then
			Dim relations As Relations = table.GetRelations(False)
			If relations.Count = 0 Then
				Return sqlText.ToString()
			End If

			For Each relation As Relation In relations
				Dim sql As String
				sql = relation.SqlDropRelation(dbAppType)
				If Not String.IsNullOrWhiteSpace(sql) Then
					If sqlText.Length > 0 Then
						sqlText.AppendLine()
						sqlText.AppendLine("GO")
					End If
					sqlText.Append(sql)
				End If
			Next
			Return sqlText.ToString()

		Else
			Dim constraints As ReadOnlyCollection(Of ForeignKey) = dbInfo.GetForeignKeys(table.Name)
			If constraints.Count = 0 Then
				Return ""
			End If

			Dim tableRelationName As String = ""
			For Each constraint As ForeignKey In constraints
				If tableRelationName <> constraint.Name Then
					tableRelationName = constraint.Name
					Dim sql As String
					sql = constraint.SqlDropRelation(dbAppType)
					If Not String.IsNullOrWhiteSpace(sql) Then
						If sqlText.Length > 0 Then
							sqlText.AppendLine()
							sqlText.AppendLine("GO")
						End If
						sqlText.Append(sql)
					End If
				End If
			Next
			Return sqlText.ToString()
		End If
	End Function
	''' <summary>
	''' Creates each model relation, with GO between them and none after the last. fkOnly is passed
	''' to GetRelations; it is True when a fresh table is created and False after a rebuild.
	''' </summary>
	Private Function SqlCreateForeignKeys(table As Table, dbAppType As DBAppType, Optional fkOnly As Boolean = False) As String
		If table Is Nothing Then
			Throw New ArgumentNullException("table")
		End If

		Dim relations As Relations = table.GetRelations(fkOnly)
		If relations.Count = 0 Then
			Return ""
		End If

		Dim sqlText As New StringBuilder()
		Dim cn As Integer
		For Each relation As Relation In relations

			cn += 1
			sqlText.Append(relation.SqlCreateRelation(dbAppType, False))
			If cn < relations.Count Then
				sqlText.AppendLine()
				sqlText.AppendLine("GO")
			End If
		Next
		Return sqlText.ToString()
	End Function

	''' <summary>
	''' Returns the active IsUniqueKey columns ordered by Number. When there are none, the result is
	''' an empty read-only collection, never Nothing.
	''' </summary>
	<Runtime.CompilerServices.Extension>
	Public Function GetUKColumns(table As Table) As ReadOnlyCollection(Of Column)
		If table Is Nothing Then
			Throw New ArgumentNullException("table")
		End If

		If table.ActiveColumns.Count = 0 Then
			Return New ReadOnlyCollection(Of Column)(New List(Of Column)())
		End If

		Dim ukColumns As IEnumerable(Of Column) = From itm In table.ActiveColumns Where itm.IsUniqueKey Order By itm.Number
		Return New ReadOnlyCollection(Of Column)(ukColumns.ToList())
	End Function
	''' <summary>
	''' Returns the names of GetUKColumns in the same Number order, or an empty list when there are
	''' none.
	''' </summary>
	<Runtime.CompilerServices.Extension>
	Public Function GetUKColumnNames(table As Table) As List(Of String)
		If table Is Nothing Then
			Throw New ArgumentNullException("table")
		End If

		Dim names As New List(Of String)

		If table.ActiveColumns.Count = 0 Then
			Return names
		End If

		For Each col As Column In GetUKColumns(table)
			names.Add(col.Name)
		Next
		Return names
	End Function
	''' <summary>
	''' Returns UIX_ plus the table name, for example UIX_Orders, or Nothing when the table has no
	''' active unique key column. The name does not depend on which columns form the key.
	''' </summary>
	<Runtime.CompilerServices.Extension>
	Public Function CreateUniqueKeyName(table As Table) As String
		If table Is Nothing Then
			Throw New ArgumentNullException("table")
		End If

		If table.ActiveColumns.Count = 0 Then
			Return Nothing
		End If

		Dim cnt As Integer = GetUKColumns(table).Count
		If cnt = 0 Then
			Return Nothing
		End If

		Dim sqlText As New StringBuilder()
		sqlText.Append("UIX_")
		sqlText.Append(table.Name)

		Return sqlText.ToString
	End Function

	''' <summary>
	''' Returns the active IsKey columns ordered by Number. It is used for composite primary keys,
	''' the copy ORDER BY and key naming, and gives an empty collection when nothing matches.
	''' </summary>
	<Runtime.CompilerServices.Extension>
	Public Function GetPKColumns(table As Table) As ReadOnlyCollection(Of Column)
		If table Is Nothing Then
			Throw New ArgumentNullException("table")
		End If

		If table.ActiveColumns.Count = 0 Then
			Return New ReadOnlyCollection(Of Column)(New List(Of Column)())
		End If

		Dim pkColumns As IEnumerable(Of Column) = From itm In table.ActiveColumns Where itm.IsKey Order By itm.Number
		Return New ReadOnlyCollection(Of Column)(pkColumns.ToList())

	End Function
	''' <summary>
	''' Returns the names of GetPKColumns in the same Number order, or an empty list when the table
	''' has no key columns.
	''' </summary>
	<Runtime.CompilerServices.Extension>
	Public Function GetPKColumnNames(table As Table) As List(Of String)
		If table Is Nothing Then
			Throw New ArgumentNullException("table")
		End If

		Dim names As New List(Of String)

		If table.ActiveColumns.Count = 0 Then
			Return names
		End If

		For Each col As Column In GetPKColumns(table)
			names.Add(col.Name)
		Next
		Return names
	End Function
	''' <summary>
	''' Returns PK_ plus the table name, for example PK_Orders. Returns Nothing when no active
	''' column has IsKey set, so callers check for a blank name before using it.
	''' </summary>
	<Runtime.CompilerServices.Extension>
	Public Function CreatePrimaryKeyName(table As Table) As String
		If table Is Nothing Then
			Throw New ArgumentNullException("table")
		End If

		If table.ActiveColumns.Count = 0 Then
			Return Nothing
		End If

		Dim cnt As Integer = GetPKColumns(table).Count
		If cnt = 0 Then
			Return Nothing
		End If

		Dim sqlText As New StringBuilder()
		sqlText.Append("PK_")
		sqlText.Append(table.Name)

		Return sqlText.ToString
	End Function
End Module
