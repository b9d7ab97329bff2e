' Builds SQL script text for foreign key relations: adding and dropping a constraint on the
' foreign key table, and deleting child rows whose key values point to no parent row.
' SqlCreateRelation gathers the constraint's column rows from the DatabaseInfo, while
' SqlCheckForeignKey works from a grouped ShemaRelation and its RelColumns. Create and drop both
' start from SqlAlterTable, so the schema and table prefix comes from one place. Output varies by
' DBAppType in clause choice, and MSSql gets a second batch after GO.
Imports System.Text
Imports System.Reflection
Imports Ixtelix.Data.Info.DBInfoConstants

Public Module ForeignKeyExtensions
    ''' <summary>
    ''' Alias given to the primary key table in the orphan check, so the join can still tell both
    ''' sides apart when a relation points at its own table.
    ''' </summary>
    Private Const PkTblName As String = "PKTbl"
    '------------------------------------------------------------------------------------------------------------------------------
	<System.Runtime.CompilerServices.Extension()>
	Public Function SqlCreateRelation(relation As ForeignKey, dbInfo As DatabaseInfo, Optional noCheck As Boolean = False) As String
        If (relation Is Nothing) Then
            Throw New ArgumentNullException("relation")
        End If

        Dim sbQuery As New StringBuilder
		' A multi-column key is stored as one ForeignKey row per column, all sharing the
		' constraint name. Ordering by Sequence keeps the FOREIGN KEY and REFERENCES lists paired
		' position by position. The name match is ordinal and case-sensitive.
		Dim relColumns As List(Of ForeignKey) = (From itm As ForeignKey In dbInfo.ForeignKeys() _
												 Where String.Equals(itm.Name(), relation.Name()) _
												 Order By itm.Sequence Select itm).ToList()
		' Used to place commas: with two columns, positions 1 and 2 give FOREIGN KEY(a,b) with no
		' trailing comma.
		Dim count As Integer = relColumns.Count

		'-------------------------------------------------------------------------------------------------------
		sbQuery.AppendLine(ForeignKeyExtensions.SqlAlterTable(relation, dbInfo.DBAppType))

		'-------------------------------------------------------------------------------------------------------
		sbQuery.Append(vbTab)
		' Only MSSql gets a WITH CHECK or WITH NOCHECK prefix. A self-referencing relation is
		' always added unchecked; otherwise noCheck decides.
		If (dbInfo.DBAppType = DBAppType.MSSql) Then
			If (relation.PKTableName = relation.FKTableName) Then
				sbQuery.Append("WITH NOCHECK ")
			ElseIf (noCheck) Then 
				sbQuery.Append("WITH NOCHECK ")
			Else
				sbQuery.Append("WITH CHECK ")
			End If
		End If

		sbQuery.Append("ADD CONSTRAINT ")
		sbQuery.AppendLine(DBInfoConstants.GetQuotedString(relation.Name()))

		'-------------------------------------------------------------------------------------------------------
		sbQuery.Append(vbTab)
		sbQuery.Append("FOREIGN KEY")
		sbQuery.Append("(")
		Dim cnt As Integer = 0
		For Each col As ForeignKey In relColumns
			cnt = cnt + 1
			If (col.FKColumnName IsNot Nothing) Then
				sbQuery.Append(DBInfoConstants.GetQuotedString(col.FKColumnName))
				If (cnt < count) Then
					sbQuery.Append(",")
				End If
			End If
		Next
		sbQuery.AppendLine(")")

		'-------------------------------------------------------------------------------------------------------
		sbQuery.Append(vbTab)
		sbQuery.Append("REFERENCES ")
		sbQuery.Append(DBInfoConstants.GetQuotedString(DBInfoConstants.DBSchema(dbInfo.DBAppType())))
		sbQuery.Append(".")
		sbQuery.Append(DBInfoConstants.GetQuotedString(relation.PKTableName()))
		sbQuery.Append("(")
		cnt = 0
		For Each col As ForeignKey In relColumns
			cnt = cnt + 1
			If (col.PKColumnName IsNot Nothing) Then
				sbQuery.Append(DBInfoConstants.GetQuotedString(col.PKColumnName))
				If (cnt < count) Then
					sbQuery.Append(",")
				End If
			End If
		Next
		sbQuery.AppendLine(")")

		'-------------------------------------------------------------------------------------------------------
		If (dbInfo.DBAppType = DBAppType.Anywhere) Then
			sbQuery.Append(vbTab)
			sbQuery.AppendLine("ON DELETE RESTRICT")
			sbQuery.Append(vbTab)
			sbQuery.AppendLine("ON UPDATE RESTRICT")
		Else
			sbQuery.Append(vbTab)
			sbQuery.AppendLine("ON DELETE NO ACTION")
			sbQuery.Append(vbTab)
			sbQuery.AppendLine("ON UPDATE NO ACTION")
		End If

		'-------------------------------------------------------------------------------------------------------
		If (dbInfo.DBAppType = DBAppType.MSSql) Then
			' GO ends the batch. A second ALTER TABLE then enables or disables the constraint,
			' using the same self-reference and noCheck rule as the WITH clause above.
			sbQuery.AppendLine("GO")
			sbQuery.Append(ForeignKeyExtensions.SqlAlterTable(relation, dbInfo.DBAppType()))
			If (relation.PKTableName = relation.FKTableName) Then
				sbQuery.Append(" NOCHECK CONSTRAINT ")
			ElseIf (noCheck) Then
				sbQuery.Append(" NOCHECK CONSTRAINT ")
			Else
				sbQuery.Append(" CHECK CONSTRAINT ")
			End If
			sbQuery.Append(DBInfoConstants.GetQuotedString(relation.Name()))
		End If

		Return sbQuery.ToString
	End Function

	''' <summary>
	''' Wraps the drop in a guard so it runs only when OBJECT_ID finds the object. For Anywhere the
	''' guard looks up the foreign key table itself; elsewhere it looks up the constraint name with
	''' object type F.
	''' </summary>
	<System.Runtime.CompilerServices.Extension()>
	Public Function SqlDropRelation(relation As ForeignKey, dbAppType As DBAppType) As String
        If (relation Is Nothing) Then
            Throw New ArgumentNullException("relation")
        End If

        Dim sbQuery As New StringBuilder

		sbQuery.Append("IF OBJECT_ID('")
		sbQuery.Append(DBInfoConstants.DBSchema(dbAppType))
		sbQuery.Append(".")
		If (dbAppType = dbAppType.Anywhere) Then
			sbQuery.Append(relation.FKTableName())
			sbQuery.AppendLine("') IS NOT NULL")
		Else
			sbQuery.Append(relation.Name())
			sbQuery.AppendLine("', 'F') IS NOT NULL")
		End If

		sbQuery.Append(vbTab)
		sbQuery.Append(ForeignKeyExtensions.SqlAlterTable(relation, dbAppType))
		sbQuery.Append(" DROP ")
		' Anywhere drops with DROP FOREIGN KEY, and the other types with DROP CONSTRAINT.
		If (dbAppType = dbAppType.Anywhere) Then
			sbQuery.Append("FOREIGN KEY ")
		Else
			sbQuery.Append("CONSTRAINT ")
		End If
		sbQuery.Append(DBInfoConstants.GetQuotedString(relation.Name()))

		Return sbQuery.ToString()
	End Function

	''' <summary>
	''' Shared prefix for the create and drop statements: ALTER TABLE followed by the schema and the
	''' foreign key table, each quoted. There is no trailing space or newline, so callers add their
	''' own.
	''' </summary>
	Public Function SqlAlterTable(fk As ForeignKey, dbAppType As DBAppType) As String
        If (fk Is Nothing) Then
            Throw New ArgumentNullException("fk")
        End If

        Dim sbQuery As New StringBuilder

		sbQuery.Append("ALTER TABLE ")
		sbQuery.Append(DBInfoConstants.GetQuotedString(DBInfoConstants.DBSchema(dbAppType)))
		sbQuery.Append(".")
		sbQuery.Append(DBInfoConstants.GetQuotedString(fk.FKTableName()))


		Return sbQuery.ToString()
	End Function

	''' <summary>
	''' The result has the shape DELETE FROM fk FROM fk LEFT OUTER JOIN pk AS PKTbl ON ... WHERE
	''' ...; the second FROM clause selects the foreign key rows to remove.
	''' </summary>
	Public Function SqlCheckForeignKey(rel As ShemaRelation) As String
        If (rel Is Nothing) Then
            Throw New ArgumentNullException("rel")
        End If

		Dim sbQuery As New StringBuilder

		sbQuery.Append("DELETE FROM ")
		sbQuery.Append(DBInfoConstants.GetQuotedString(rel.FKTableName()))
		sbQuery.Append(" ")

		sbQuery.Append(ForeignKeyExtensions.CreateJoinStmnt(rel))
		sbQuery.Append(" ")
		sbQuery.Append(ForeignKeyExtensions.CreateWhereStmt(rel))

		Return sbQuery.ToString()
	End Function

	Private Function CreateJoinStmnt(rel As ShemaRelation) As String
        If (rel Is Nothing) Then
            Throw New ArgumentNullException("rel")
        End If

        Dim sbQuery As New StringBuilder

		' The left outer join keeps every foreign key row. Rows with no parent get nulls in all
		' PKTbl columns, which the WHERE clause then tests for.
		sbQuery.Append("FROM ")
		sbQuery.Append(DBInfoConstants.GetQuotedString(rel.FKTableName()))
		sbQuery.Append(" LEFT OUTER JOIN ")
		sbQuery.Append(DBInfoConstants.GetQuotedString(rel.PKTableName()))
		sbQuery.Append(" AS ")
		sbQuery.Append(ForeignKeyExtensions.PkTblName)
		sbQuery.Append(" ON ")

		Dim sbOn As New StringBuilder
		' Each column pair adds one equality, joined by AND, so a two-column key gives fk.a =
		' PKTbl.x AND fk.b = PKTbl.y.
		For Each col As RelColumn In rel.Columns
			If (sbOn.Length > 0) Then
				sbOn.Append(" AND ")
			End If
			sbOn.Append(DBInfoConstants.GetQuotedString(rel.FKTableName()))
			sbOn.Append(".")
			sbOn.Append(DBInfoConstants.GetQuotedString(col.FKColumnName()))
			sbOn.Append(" = ")
			sbOn.Append(ForeignKeyExtensions.PkTblName)
			sbOn.Append(".")
			sbOn.Append(DBInfoConstants.GetQuotedString(col.PKColumnName))
		Next
		sbQuery.Append(sbOn.ToString())

		Return sbQuery.ToString()
	End Function

	Private Function CreateWhereStmt(rel As ShemaRelation) As String
        If (rel Is Nothing) Then
            Throw New ArgumentNullException("rel")
        End If

        Dim sbQuery As New StringBuilder()

		' For each pair, the foreign key value must be set and the joined parent column must be
		' null. Null foreign key values reference nothing, so they are left alone. All pairs are
		' combined with AND.
		For Each col As RelColumn In rel.Columns
			If (sbQuery.Length > 0) Then
				sbQuery.Append(" AND ")
			End If
			sbQuery.Append("(")
			sbQuery.Append(DBInfoConstants.GetQuotedString(rel.FKTableName()))
			sbQuery.Append(".")
			sbQuery.Append(DBInfoConstants.GetQuotedString(col.FKColumnName()))
			sbQuery.Append(" Is Not NULL)")
			sbQuery.Append(" AND ")
			sbQuery.Append("(")
			sbQuery.Append(ForeignKeyExtensions.PkTblName)
			sbQuery.Append(".")
			sbQuery.Append(DBInfoConstants.GetQuotedString(col.PKColumnName()))
			sbQuery.Append(" IS NULL)")
		Next

		Return "WHERE " + sbQuery.ToString()
	End Function
End Module
