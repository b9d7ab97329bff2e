' Generates and runs SQL scripts that repair foreign-key rows whose referenced parent row is
' missing. It reads tables and relations from a definition file and queries the live database
' while each script is written. RepairRelationData writes a numbered script through
' CreateRepairForeignKeyDataScript, executes it, and repeats with the next number as long as the
' last run affected rows. Each script has two passes: CreateDataFixStmnt sets nullable foreign-key
' columns to NULL where they hold placeholder values, then CreateDataDelStmnt selects orphaned
' rows, backs them up to CSV when required columns are involved, and emits a DELETE or UPDATE. The
' SQL is assembled by CreateJoinStmnt and CreateWhereStmnt, which share the PKTbl alias, while
' SkipWhereCol keeps the names in ExcludeColumns out of the nullability checks.
Imports System.Collections.ObjectModel
Imports System.Data.Common
Imports System.Globalization
Imports System.IO
Imports System.Runtime.CompilerServices
Imports System.Text
Imports Ixtelix.Core
Imports Ixtelix.Data.Core
Imports Ixtelix.Data.Info
Imports Ixtelix.Entity.DBShema

Public Module DataRepairExtensions
	''' <summary>
	''' Header comment written before each generated statement; the placeholders take FK table name,
	''' PK table name, relation name and the number of rows found, e.g. "-- FK-Table: Order,
	''' PK-Table: Customer, Rel-Name: FK_Order_Customer, Rowcount: 3".
	''' </summary>
	Private Const PrintStmnt As String = "-- FK-Table: {0}, PK-Table: {1}, Rel-Name: {2}, Rowcount: {3}"
	''' <summary>
	''' Column names matched case-insensitively by SkipWhereCol; such foreign-key columns are left
	''' out of the nullability checks and of the fix and update statements, though CreateJoinStmnt
	''' still joins on them.
	''' </summary>
	Private ReadOnly ExcludeColumns As New Collection(Of String) From {"CompanyNr"}

	''' <summary>
	''' Führt die Daten-Korrektur-Scripte aus und erstellt Backupdateien.
	''' </summary>
	''' <param name="dbdf">Die Strukturdatei, aus welcher Informationen für die Korrekturen ausgelsen werden.</param>
	''' <param name="dbInfo">Die relevanten Datenbankinformationen auf welcher die Korrekturen ausgeführt werden.</param>
	''' <param name="scriptPath">Dateipfand in welchem die Korrektur-Scripts gespeichert werden sollen. Achtung: Dieser Pfad wird als Template genutzt, um die Scripts zu erstellen</param>
	''' <param name="providerName">Datenbank-Provider</param>
	''' <param name="connStr">Connection-String</param>
	''' <exception cref="ArgumentNullException"></exception>
	''' <exception cref="DirectoryNotFoundException"></exception>
	''' <exception cref="InvalidOperationException"></exception>
	<Extension()>
	Public Function RepairRelationData(dbdf As DBDefinitionFile, dbInfo As DatabaseInfo, scriptPath As String, providerName As ProviderName, connStr As String) As Boolean
		' All arguments are validated before any file is written; the script directory must
		' already exist because only the numbered files inside it are created.
		If dbdf Is Nothing Then Throw New ArgumentNullException("dbdf")
		If dbInfo Is Nothing Then Throw New ArgumentNullException("dbInfo")
		If String.IsNullOrWhiteSpace(scriptPath) Then Throw New ArgumentNullException("scriptPath")
		If Not Directory.Exists(Path.GetDirectoryName(scriptPath)) Then Throw New DirectoryNotFoundException($"Der Ordner ""{Path.GetDirectoryName(scriptPath)}"" konnte nicht gefunden werden.")
		If providerName = Nothing Then Throw New ArgumentNullException("providerName")
		If String.IsNullOrWhiteSpace(connStr) Then Throw New ArgumentNullException("connStr")

		' Numbering starts at 1, so the first script becomes e.g. 01_repair.sql next to the given
		' path; the file named by scriptPath itself is never written.
		Dim fileNumber As Integer = 1
		Dim scriptFile As String = AddNumberToFileName(scriptPath, fileNumber)
		CreateRepairForeignKeyDataScript(dbdf, scriptFile, fileNumber, providerName, connStr)
		' One executor is reused for every pass and disposed once at the end; a failed Run is
		' turned into an InvalidOperationException carrying the executor's error text and inner
		' exception.
		Using scriptExec As New ExecuteSqlScript(dbInfo, scriptFile)
			If Not scriptExec.Run(False) Then Throw New InvalidOperationException(scriptExec.ErrText, scriptExec.ExecException)
			' Each pass queries the database again after the previous script ran, so rows that a
			' delete left orphaned in dependent tables are found by the next numbered script; the
			' loop ends once a script changes no rows.
			Do While scriptExec.TotalRecordsAffected > 0
				fileNumber += 1
				scriptFile = AddNumberToFileName(scriptPath, fileNumber)
				CreateRepairForeignKeyDataScript(dbdf, scriptFile, fileNumber, providerName, connStr)
				scriptExec.ScriptFilePath = Nothing
				scriptExec.ScriptFilePath = scriptFile
				If Not scriptExec.Run(False) Then Throw New InvalidOperationException(scriptExec.ErrText, scriptExec.ExecException)
			Loop
		End Using

		Return True
	End Function

	''' <summary>
	''' Prefixes the file name with the number padded to two digits and keeps the directory:
	''' dir\repair.sql with 3 gives dir\03_repair.sql, with 12 gives dir\12_repair.sql, and 100 is
	''' not cut, giving dir\100_repair.sql.
	''' </summary>
	Private Function AddNumberToFileName(filePath As String, number As Integer) As String
		If String.IsNullOrWhiteSpace(filePath) Then Throw New ArgumentNullException("filePath")
		Dim dir As String = Path.GetDirectoryName(filePath)
		Dim file As String = Path.GetFileName(filePath)
		Return Path.Combine(dir, $"{number.ToString("00")}_{file}")
	End Function

	''' <summary>
	''' Erstellt das Daten-Korrekturscript
	''' </summary>
	''' <param name="dbdf">Die Strukturdatei, aus welcher Informationen für die Korrekturen ausgelsen werden.</param>
	''' <param name="scriptPath">Dateipfand in welchem die Korrektur-Scripts gespeichert werden sollen. Achtung: Dieser Pfad wird als Template genutzt, um die Scripts zu erstellen</param>
	''' <param name="fileNumber">Nummer des Korrektur-Script. Wichtig, wenn mehrere Scripts erstellt werden sollen (Löschen-Script).</param>
	''' <param name="providerName">Datenbank-Provider</param>
	''' <param name="connStr">Connection-String</param>
	''' <param name="withCheckStmnt">Mit dem Parameter kann festgelegt werden ob die fraglichen Datensätze mit select * kontrolliert werden sollen. True = ja, False = nein (default) </param>
	''' <exception cref="ArgumentNullException"></exception>
	''' <exception cref="DirectoryNotFoundException"></exception>
	<Extension()>
	Public Sub CreateRepairForeignKeyDataScript(dbdf As DBDefinitionFile, scriptPath As String, fileNumber As Integer, providerName As ProviderName, connStr As String, Optional withCheckStmnt As Boolean = False)
		If dbdf Is Nothing Then Throw New ArgumentNullException("dbdf")
		If providerName = Nothing Then Throw New ArgumentNullException("providerName")
		If String.IsNullOrWhiteSpace(connStr) Then Throw New ArgumentNullException("connStr")

		' Opens its own connection from providerName and connStr instead of using the caller's
		' DatabaseInfo; counts and check queries below run on it while the script is written, so
		' they reflect the data before the script executes.
		Dim dbInfo As New DatabaseInfo(providerName, connStr, False, False)
		Dim dataDir As String = Path.GetDirectoryName(scriptPath)


		' The script file is overwritten, not appended; its directory also receives the CSV
		' backups made by CreateDataDelStmnt.
		Using sw As New StreamWriter(scriptPath, False)
			sw.WriteLine("--" & StrDup(80, "-"c))
			sw.WriteLine("-- Auto generated Script")
			sw.WriteLine("-- Erstellt am " & DateTime.Now.ToString())
			sw.WriteLine("--" & StrDup(80, "-"c))

			' Only the active tables of the latest version that holds all tables are examined.
			Dim tables As ReadOnlyCollection(Of Table) = dbdf.LastVersionWithAllTables.ActiveTables
			Using cmd As DbCommand = dbInfo.CreateDbCommand(300)
			cmd.CommandType = CommandType.Text
			' The connection must be open before the loops because CreateDataFixStmnt and
			' CreateDataDelStmnt execute queries through cmd; the Finally closes it even when a
			' query throws.
			dbInfo.Connection.Open()
			Try

			sw.WriteLine("--" & StrDup(80, "-"c))
			sw.WriteLine("-- Korrekturen ausführen")
			sw.WriteLine("--" & StrDup(80, "-"c))

			' First pass: the fix statements of all tables are written before any delete, each
			' followed by GO so it runs as its own batch.
			For Each table In tables
				Dim relations As Relations = table.GetRelations(True)
				For Each rel In relations
					Dim statement As String = CreateDataFixStmnt(rel, cmd)
					If Not String.IsNullOrWhiteSpace(statement) Then
						sw.WriteLine(statement)
						sw.WriteLine("GO")
					End If
				Next
			Next
			sw.Flush()

			' Second pass: tables without relations get no section header, while a table whose
			' relations yield no statements still gets one.
			For Each table In tables
				Dim relations As Relations = table.GetRelations(True)
				If relations.Count = 0 Then Continue For

				sw.WriteLine()
				sw.WriteLine("--" & StrDup(80, "="c))
				sw.WriteLine("--" & table.Name)
				sw.WriteLine("--" & StrDup(80, "="c))
				For Each rel In relations
					' A new argument object is built per relation, but all share cmd, so each call
					' overwrites its CommandText; fileNumber is passed on so backup CSVs carry the
					' same prefix as the script.
					Dim statement As String = CreateDataDelStmnt(rel, New RelationDataCheckArgs(cmd, providerName, dataDir, fileNumber), withCheckStmnt)
					If Not String.IsNullOrWhiteSpace(statement) Then
						sw.WriteLine(statement)
						sw.WriteLine("GO")
					End If
					sw.Flush()
				Next
			Next
			sw.Flush()
			Finally
				dbInfo.Connection.Close()
			End Try
			End Using
		End Using
	End Sub

	''' <summary>
	''' Erstellt das Statement, mit welchem die Datensätze korrigiert werden können
	''' </summary>
	''' <param name="relation">Relation aus welcher das Statement erstellt wird.</param>
	''' <param name="command">DbCommand mit welchem die Datensätze auf relevanz überprüft werden können.</param>
	''' <returns>String mit dem Script</returns>
	''' <exception cref="ArgumentNullException"></exception>
	Friend Function CreateDataFixStmnt(relation As Relation, command As DbCommand) As String
		' Relations without any nullable, non-excluded foreign-key column return Nothing, which
		' the caller handles like an empty string.
		If relation Is Nothing Then Throw New ArgumentNullException("relation")
		If command Is Nothing Then Throw New ArgumentNullException("command")

		If Not FKHasColAllowNull(relation) Then Return Nothing

		Dim result As New StringBuilder
		For Each relCol In relation.RelationColumns
			' Cascade relations are skipped on every column and so always yield an empty string;
			' required columns cannot be set to NULL and are skipped as well.
			If relation.DependencyDataAction = DependencyUpdateAction.Cascade OrElse Not relCol.FkColumn.AllowNull Then Continue For
			Dim sqlStmnt As String = CreateSqlFixStatement(relCol, True)
			If String.IsNullOrWhiteSpace(sqlStmnt) Then Continue For

			command.CommandText = sqlStmnt
			' The count query runs first so only columns that actually hold placeholder values get
			' an UPDATE; a null or zero count skips the column.
			Dim rowCount As Object = command.ExecuteScalar
			If rowCount Is Nothing OrElse CInt(rowCount) <= 0 Then Continue For

			sqlStmnt = CreateSqlFixStatement(relCol, False)
			If String.IsNullOrWhiteSpace(sqlStmnt) Then Continue For

			' Several columns of one relation are separated by a line break and GO; the caller
			' appends the final GO after the whole string.
			If result.Length > 0 Then
				result.AppendLine()
				result.AppendLine("GO")
			End If
			result.AppendLine(String.Format(PrintStmnt, relation.FkTable.Name, relation.PkTable.Name, relation.Name, rowCount))
			result.Append(sqlStmnt)
		Next

		Return result.ToString
	End Function

	''' <summary>
	''' Erstellt das Statement, mit welchem die Datensätze korrigiert werden können
	''' </summary>
	''' <param name="relation">Relation aus welcher das Statement erstellt wird.</param>
	''' <returns>String mit dem Script</returns>
	''' <exception cref="ArgumentNullException"></exception>
	Friend Function CreateDataFixStmnt(relation As Relation) As String
		' Builds the same UPDATE statements without querying, so every nullable non-excluded
		' column gets one regardless of the data; statements are joined with a semicolon and blank
		' line instead of GO, and no row-count header is written.
		If relation Is Nothing Then Throw New ArgumentNullException("relation")

		If Not FKHasColAllowNull(relation) Then Return Nothing

		Dim result As New StringBuilder
		For Each relCol In relation.RelationColumns
			If relation.DependencyDataAction = DependencyUpdateAction.Cascade OrElse Not relCol.FkColumn.AllowNull Then Continue For
			Dim sqlStmnt As String = CreateSqlFixStatement(relCol, False)
			If String.IsNullOrWhiteSpace(sqlStmnt) Then Continue For
			If result.Length > 0 Then
				result.AppendLine(";")
				result.AppendLine()
			End If
			result.Append(sqlStmnt)
		Next

		Return result.ToString
	End Function

	''' <summary>
	''' With createCount True it returns a SELECT Count(*) over the FK table, otherwise an UPDATE
	''' that sets the column to NULL; both share the same WHERE, so the count matches the rows the
	''' update touches. Excluded and required columns give Nothing.
	''' </summary>
	Private Function CreateSqlFixStatement(relCol As RelationColumn, createCount As Boolean) As String
		If relCol Is Nothing Then Throw New ArgumentNullException("relCol")
		If SkipWhereCol(relCol.FkColumn) Then Return Nothing
		If Not relCol.FkColumn.AllowNull Then Return Nothing

		Dim stmnt As New StringBuilder
		If createCount Then
			stmnt.Append("SELECT ")
			stmnt.Append("Count(*)")
			stmnt.Append(" FROM ")
			stmnt.Append(DBInfoConstants.GetQuotedString(relCol.Relation.FkTable.Name))
		Else
			stmnt.Append("UPDATE ")
			stmnt.Append(DBInfoConstants.GetQuotedString(relCol.Relation.FkTable.Name))
			stmnt.Append(" SET ")
			stmnt.Append(DBInfoConstants.GetQuotedString(relCol.FkColumn.Name))
			stmnt.Append(" = NULL ")
		End If

		stmnt.Append(" WHERE ")
		stmnt.Append("(")
		stmnt.Append(DBInfoConstants.GetQuotedString(relCol.FkColumn.Name))
		' Uniqueidentifier columns are compared with a fixed Guid literal; other types with the
		' value SqlGetValueString produces for an empty string and the column's .NET type.
		If relCol.FkColumn.DataType = DataType.Uniqueidentifier Then
			stmnt.Append(" = '00000000-0000-0000-0000-000000000000'")
		Else
			stmnt.Append(" = " & SqlSringHelper.SqlGetValueString(String.Empty, relCol.FkColumn.DataType.GetNetType))
			' A non-blank column default adds an OR branch, so rows holding the default value are
			' matched and set to NULL as well.
			If Not String.IsNullOrWhiteSpace(relCol.FkColumn.DefaultValue) Then
				stmnt.Append(" OR ")
				stmnt.Append(DBInfoConstants.GetQuotedString(relCol.FkColumn.Name))
				stmnt.Append(" = " & SqlSringHelper.SqlGetValueString(relCol.FkColumn.DefaultValue, relCol.FkColumn.DataType.GetNetType))
			End If
		End If
		stmnt.Append(")")

		Return stmnt.ToString
	End Function

	''' <summary>
	''' Erstellt das SQL-Statement, mit welchem alle betroffenen Datensätze gelöscht werden (Physisch).
	''' </summary>
	''' <param name="relation">Fremdschlüsselrelation, aus welcher das Statement erstellt wird.</param>
	''' <param name="withCheckStmnt">Wenn True, wird zusätzlich noch ein Cheak-Statement eingefügt.</param>
	''' <returns>String undefiniert, wenn Relation Null</returns>
	''' <exception cref="ArgumentNullException"></exception>
	<Extension()>
	Friend Function CreateDataDelStmnt(relation As Relation, dataCheckArgs As RelationDataCheckArgs, Optional withCheckStmnt As Boolean = False) As String
		If relation Is Nothing Then Throw New ArgumentNullException("relation")
		If dataCheckArgs Is Nothing Then Throw New ArgumentNullException("dataCheckArgs")

		' Cascade relations are left to the database and return Nothing.
		If relation.DependencyDataAction = DependencyUpdateAction.Cascade Then Return Nothing

		Dim result As New StringBuilder
		Dim checkStmnt As New StringBuilder
		' The check query selects only the FK table's columns of orphaned rows, so the DataTable
		' and the CSV backup have the FK table's layout.
		checkStmnt.Append("SELECT ")
		checkStmnt.Append(DBInfoConstants.GetQuotedString(relation.FkTable.Name))
		checkStmnt.AppendLine(".* ")
		checkStmnt.AppendLine(CreateJoinStmnt(relation))
		checkStmnt.Append(CreateWhereStmnt(relation))
		' The shared command receives the check query; CreateDataTable fills through it on the
		' connection the caller opened.
		dataCheckArgs.Command.CommandText = checkStmnt.ToString

		Using dt As DataTable = CreateDataTable(dataCheckArgs.ProviderName, dataCheckArgs.Command)
			' No orphaned rows yields an empty string, so the caller writes neither a statement
			' nor GO for this relation.
			If dt Is Nothing Then Return result.ToString
			If dt.Rows.Count = 0 Then Return result.ToString

			Dim infoStmnt As String = String.Format(PrintStmnt, relation.FkTable.Name, relation.PkTable.Name, relation.Name, dt.Rows.Count)
			result.Append(infoStmnt)
			' With withCheckStmnt the SELECT is repeated in the script, ordered by DateEdited when
			' that column exists, so the affected rows can be reviewed before the change runs.
			If withCheckStmnt Then
				Dim orderBy As String = CreateOrderBy(relation.FkTable)
				If Not String.IsNullOrWhiteSpace(orderBy) Then
					checkStmnt.AppendLine()
					checkStmnt.Append(orderBy)
				End If

				If result.Length > 0 Then result.AppendLine()
				result.AppendLine(checkStmnt.ToString())
				result.Append("GO")
			End If


			' A CSV backup is written when not every non-excluded foreign-key column is nullable;
			' a relation whose only foreign-key columns are excluded counts as all nullable and
			' gets no backup.
			If Not FKColsAllowNull(relation) Then
				Dim backupFile As String
				If dataCheckArgs.FileNumber > 0 Then
					' Example: fileNumber 2 and relation FK_Order_Customer give
					' 02_FK_Order_Customer.csv in the script directory; an existing file of that
					' name is overwritten.
					backupFile = Path.Combine(dataCheckArgs.BackupDir, $"{dataCheckArgs.FileNumber.ToString("00")}_{relation.Name}.csv")
				Else
					backupFile = Path.Combine(dataCheckArgs.BackupDir, $"{relation.Name}.csv")
				End If
				BackupData(dt, backupFile)
				If result.Length > 0 Then result.AppendLine()
				result.Append("-- Daten wurden gesichert in " & backupFile)
			End If

			' The DELETE or UPDATE reuses the join and WHERE of the check query, so it targets the
			' rows that were counted and backed up as long as the data does not change before the
			' script runs.
			Dim delStmnt As String = CreateDataDelStmnt(relation)
			If Not String.IsNullOrWhiteSpace(delStmnt) Then
				If result.Length > 0 Then result.AppendLine()
				result.Append(delStmnt)
			End If

		End Using

		Return result.ToString
	End Function

	''' <summary>
	''' Erstellt das SQL-Statement, mit welchem alle betroffenen Datensätze entweder gelöscht werden (Physisch) oder korrigiert
	''' </summary>
	''' <param name="relation">Fremdschlüsselrelation, aus welcher aus welcher das Statement erstellt wird.</param>
	''' <returns></returns>
	''' <exception cref="ArgumentNullException"></exception>
	Friend Function CreateDataDelStmnt(relation As Relation) As String
		If relation Is Nothing Then Throw New ArgumentNullException("relation")

		If relation.DependencyDataAction = DependencyUpdateAction.Cascade Then Return Nothing

		Dim result As New StringBuilder
		Dim statement As New StringBuilder
		' With no nullable non-excluded column the orphaned rows are deleted, using the DELETE
		' table FROM ... JOIN form so the join can filter them.
		If Not FKHasColAllowNull(relation) Then
			result.AppendLine("--" & StrDup(80, "-"c))
			result.AppendLine("--!!LÖSCHEN!!")
			result.Append("--" & StrDup(80, "-"c))

			statement.Append("DELETE ")
			statement.AppendLine(DBInfoConstants.GetQuotedString(relation.FkTable.Name))
			statement.AppendLine(CreateJoinStmnt(relation))
			statement.Append(CreateWhereStmnt(relation))
		Else
			Dim updStmnt As New StringBuilder
			' Nullable columns are set to NULL, required columns with a default get that default,
			' and required columns without a default keep their value.
			For Each col In relation.RelationColumns
				If SkipWhereCol(col.FkColumn) Then Continue For
				If col.FkColumn.AllowNull Then
					If updStmnt.Length > 0 Then updStmnt.Append(", ")
					updStmnt.Append(DBInfoConstants.GetQuotedString(col.FkColumn.Name))
					updStmnt.Append(" = NULL")
				ElseIf Not String.IsNullOrWhiteSpace(col.FkColumn.DefaultValue) Then
					If updStmnt.Length > 0 Then updStmnt.Append(", ")
					updStmnt.Append(DBInfoConstants.GetQuotedString(col.FkColumn.Name))
					updStmnt.Append(" = ")
					updStmnt.Append(SqlSringHelper.SqlGetValueString(col.FkColumn.DefaultValue, col.FkColumn.DataType.GetNetType))
				End If
			Next

			If updStmnt.Length > 0 Then
				result.AppendLine("--" & StrDup(80, "-"c))
				result.AppendLine("--!!UPDATEN!!")
				result.Append("--" & StrDup(80, "-"c))

				statement.Append("UPDATE ")
				statement.Append(DBInfoConstants.GetQuotedString(relation.FkTable.Name))
				statement.Append(" SET ")
				statement.AppendLine(updStmnt.ToString)
				statement.AppendLine(CreateJoinStmnt(relation))
				statement.Append(CreateWhereStmnt(relation))
			End If
		End If

		If statement.Length > 0 Then
			If result.Length > 0 Then result.AppendLine()
			result.Append(statement.ToString)
		End If

		Return result.ToString
	End Function

	''' <summary>
	''' Left-joins the PK table under the fixed alias PKTbl on every relation column, excluded ones
	''' included; for columns A and B this gives FROM T LEFT OUTER JOIN P AS PKTbl ON T.A = PKTbl.PA
	''' AND T.B = PKTbl.PB, with names quoted by GetQuotedString.
	''' </summary>
	Private Function CreateJoinStmnt(rel As Relation) As String
		If rel Is Nothing Then Throw New ArgumentNullException("rel")

		Dim sb As New StringBuilder
		sb.Append("FROM ")
		sb.Append(DBInfoConstants.GetQuotedString(rel.FkTable.Name))
		sb.Append(" LEFT OUTER JOIN ")
		sb.Append(DBInfoConstants.GetQuotedString(rel.PkTable.Name))
		sb.Append(" AS PKTbl")
		sb.Append(" ON ")
		Dim [on] As New StringBuilder
		For Each col In rel.RelationColumns
			If [on].Length > 0 Then [on].Append(" AND ")
			[on].Append(DBInfoConstants.GetQuotedString(rel.FkTable.Name))
			[on].Append(".")
			[on].Append(DBInfoConstants.GetQuotedString(col.FkColumn.Name))
			[on].Append(" = ")
			[on].Append("PKTbl")
			[on].Append(".")
			[on].Append(DBInfoConstants.GetQuotedString(col.PkColumn.Name))
		Next

		sb.Append([on].ToString)

		Return sb.ToString
	End Function

	''' <summary>
	''' Combines two groups: the FK values must be set and not placeholders, and the joined parent
	''' must be missing. With A nullable and B required this gives (expr(A)) AND (PKTbl.PA IS NULL);
	''' with both required, (expr(A) AND expr(B)) AND (PKTbl.PA IS NULL AND PKTbl.PB IS NULL).
	''' </summary>
	Private Function CreateWhereStmnt(rel As Relation) As String
		If rel Is Nothing Then Throw New ArgumentNullException("rel")

		Dim result As New StringBuilder
		result.Append("WHERE ")
		Dim whereStmnt As New StringBuilder
		result.Append("(")
		' When a nullable column is present only nullable columns are tested and joined with OR,
		' so a row qualifies as soon as any one of them holds a real value.
		If FKHasColAllowNull(rel) Then
			For Each col In rel.RelationColumns
				If col.FkColumn.AllowNull Then
					If whereStmnt.Length > 0 Then whereStmnt.Append(" OR ")
					whereStmnt.Append(CreateWhereExpression(col))
				End If
			Next
		Else
			For Each col In rel.RelationColumns
				If whereStmnt.Length > 0 Then whereStmnt.Append(" AND ")
				whereStmnt.Append(CreateWhereExpression(col))
			Next
		End If
		result.Append(whereStmnt.ToString)
		result.Append(")")

		result.Append(" AND ")

		result.Append("(")
		whereStmnt.Clear()
		If FKHasColAllowNull(rel) Then
			' Order muss der CreateDatadatelstttment Funktion angepasst werden.
			' Wird der pkTbl Filter zuerst abgehandelt, ist der Inhalt der Ausgabe-Tabelle nicht gleich dem Filter
			For Each col In rel.RelationColumns
				If col.FkColumn.AllowNull Then
					If whereStmnt.Length > 0 Then whereStmnt.Append(" OR ")
					whereStmnt.Append("PKTbl")
					whereStmnt.Append(".")
					whereStmnt.Append(DBInfoConstants.GetQuotedString(col.PkColumn.Name))
					whereStmnt.Append(" IS NULL")
				End If
			Next
		Else
			' With only required columns all parent key columns must be NULL, which after the LEFT
			' JOIN means no parent row matched.
			For Each col In rel.RelationColumns
				If whereStmnt.Length > 0 Then whereStmnt.Append(" AND ")
				whereStmnt.Append("PKTbl")
				whereStmnt.Append(".")
				whereStmnt.Append(DBInfoConstants.GetQuotedString(col.PkColumn.Name))
				whereStmnt.Append(" IS NULL")
			Next
		End If
		result.Append(whereStmnt.ToString)
		result.Append(")")

		Return result.ToString
	End Function

	''' <summary>
	''' Yields a parenthesised test that the FK value is present and, for nullable columns, differs
	''' from the placeholder values CreateSqlFixStatement sets to NULL, so rows handled by the fix
	''' pass are not also treated as orphans.
	''' </summary>
	Private Function CreateWhereExpression(rcol As RelationColumn) As String
		If rcol Is Nothing Then Throw New ArgumentNullException("rcol")

		Dim result As New StringBuilder
		result.Append("(")
		result.Append(DBInfoConstants.GetQuotedString(rcol.Relation.FkTable.Name))
		result.Append(".")
		result.Append(DBInfoConstants.GetQuotedString(rcol.FkColumn.Name))
		result.Append(" IS NOT NULL")
		If rcol.FkColumn.AllowNull Then
			If result.Length > 0 Then result.Append(" AND ")
			result.Append(DBInfoConstants.GetQuotedString(rcol.Relation.FkTable.Name))
			result.Append(".")
			result.Append(DBInfoConstants.GetQuotedString(rcol.FkColumn.Name))
			If rcol.FkColumn.DataType = DataType.Uniqueidentifier Then
				result.Append(" <> '00000000-0000-0000-0000-000000000000'")
			Else
				result.Append(" <> " & SqlSringHelper.SqlGetValueString(String.Empty, rcol.FkColumn.DataType.GetNetType))
				If Not String.IsNullOrWhiteSpace(rcol.FkColumn.DefaultValue) Then
					If result.Length > 0 Then result.Append(" AND ")
					result.Append(DBInfoConstants.GetQuotedString(rcol.Relation.FkTable.Name))
					result.Append(".")
					result.Append(DBInfoConstants.GetQuotedString(rcol.FkColumn.Name))
					result.Append(" <> ")
					result.Append(SqlSringHelper.SqlGetValueString(rcol.FkColumn.DefaultValue, rcol.FkColumn.DataType.GetNetType))
				End If
			End If
		End If
		result.Append(")")

		Return result.ToString
	End Function

	''' <summary>
	''' Returns an empty string when the table has no DateEdited column; otherwise the newest edits
	''' come first.
	''' </summary>
	Private Function CreateOrderBy(table As Table) As String
		If table Is Nothing Then Throw New ArgumentNullException("table")

		If Not table.Columns.Exists("DateEdited") Then Return ""

		Dim sb As New StringBuilder
		sb.Append("ORDER BY ")
		sb.Append(DBInfoConstants.GetQuotedString(table.Name))
		sb.Append(".")
		sb.Append(DBInfoConstants.GetQuotedString("DateEdited"))
		sb.Append(" DESC")

		Return sb.ToString
	End Function

	''' <summary>
	''' Fills through the given command, which uses the caller's open connection;
	''' MissingSchemaAction.Add creates the columns from the result set, so no predefined schema is
	''' needed, and Fill errors reach the caller.
	''' </summary>
	Private Function CreateDataTable(provider As ProviderName, selectCommand As DbCommand) As DataTable
		If selectCommand Is Nothing Then Throw New ArgumentNullException("selectCommand")

		' The invariant locale keeps the table's culture-sensitive operations independent of the
		' machine setting.
		Dim result As New DataTable("Temp") With {.Locale = CultureInfo.InvariantCulture}
		Using da As DbDataAdapter = provider.CreateDbDataAdapter
			da.AcceptChangesDuringFill = True
			da.MissingSchemaAction = MissingSchemaAction.Add
			da.FillLoadOption = LoadOption.OverwriteChanges

			da.SelectCommand = selectCommand
			da.Fill(result)
		End Using

		Return result
	End Function

	Private Sub BackupData(dt As DataTable, filePath As String)
		If dt Is Nothing Then Throw New ArgumentNullException("dt")
		If String.IsNullOrWhiteSpace(filePath) Then Throw New ArgumentNullException("filePath")

		ExportToCsv(dt, filePath)
	End Sub

	''' <summary>
	''' Exportiert den Inhalt der DataTable in eine CSV-Datei.
	''' </summary>
	''' <param name="dataTable">Die Datatable, welche exportiert werden soll.</param>
	''' <param name="filePath">Dateipfad (*.csv) in welchen der Inhalt gespeihert werden soll. Achtzung! allfällige bestehnde Dateien werden überschrieben.</param>
	''' <exception cref="ArgumentNullException"></exception>
	<Extension()>
	Public Sub ExportToCsv(dataTable As DataTable, filePath As String)
		If dataTable Is Nothing Then Throw New ArgumentNullException("dataTable")
		If String.IsNullOrWhiteSpace(filePath) Then Throw New ArgumentNullException("filePath")

		' Writes UTF-8 and replaces any existing file; the header line lists the column names
		' separated by semicolons, unquoted.
		Using sw As New StreamWriter(filePath, False, Encoding.UTF8)
			Dim sb As New StringBuilder
			For Each col As DataColumn In dataTable.Columns
				If sb.Length > 0 Then sb.Append(";")
				sb.Append(col.ColumnName)
			Next
			sw.WriteLine(sb.ToString)
			sb.Clear()
			For Each row As DataRow In dataTable.Rows
				For i As Integer = 0 To dataTable.Columns.Count - 1
					If sb.Length > 0 Then sb.Append(";")
					' Dates use the current culture's format and numbers their default ToString,
					' so the output depends on the machine's culture; all other values are quoted
					' with line breaks removed and quotes doubled, e.g. He said "hi" becomes "He
					' said ""hi""".
					If row(i).GetType.IsDateType Then
						sb.Append(CDate(row(i)).ToString(DateTimeFormatInfo.CurrentInfo))
					ElseIf row(i).GetType.IsNumericType Then
						sb.Append(row(i).ToString)
					Else
						sb.Append(""""c)
						sb.Append(row(i).ToString.Replace(vbCrLf, "").Replace(vbCr, "").Replace(vbLf, "").Replace("""", """"""))
						sb.Append(""""c)
					End If
				Next
				sw.WriteLine(sb.ToString)
				sb.Clear()
			Next
		End Using
	End Sub

	''' <summary>
	''' Prüft ob mindestens eine Fremdschlüssel-Spalte leer sein darf
	''' </summary>
	''' <param name="rel">FK-Relation</param>
	''' <returns>True, wenn ein Fremdschlüssel leer sein darf</returns>
	<Extension()>
	Friend Function FKHasColAllowNull(rel As Relation) As Boolean
		' Excluded columns are dropped first; e.g. CompanyNr (nullable) and CustomerId (required)
		' give False, because only CustomerId is considered.
		If rel Is Nothing Then Throw New ArgumentNullException("rel")
		Return rel.RelationColumns.Where(Function(itm) Not SkipWhereCol(itm.FkColumn)).ToList.Where(Function(itm) itm.FkColumn?.AllowNull).Count > 0
	End Function

	''' <summary>
	''' True when every non-excluded FK column is nullable; when all columns are excluded both
	''' counts are 0 and the result is True.
	''' </summary>
	Private Function FKColsAllowNull(rel As Relation) As Boolean
		If rel Is Nothing Then Throw New ArgumentNullException("rel")
		Dim fkColumns As List(Of RelationColumn) = rel.RelationColumns.Where(Function(itm) Not SkipWhereCol(itm.FkColumn)).ToList
		Return fkColumns.Where(Function(itm) itm.FkColumn?.AllowNull).Count = fkColumns.Count
	End Function

	''' <summary>
	''' Matches the column name against ExcludeColumns ignoring case, so companynr is skipped too; a
	''' missing column throws instead of counting as not excluded.
	''' </summary>
	Private Function SkipWhereCol(col As Column) As Boolean
		If col Is Nothing Then Throw New ArgumentNullException("col")

		Return ExcludeColumns.Where(Function(itm) String.Equals(itm, col.Name, StringComparison.InvariantCultureIgnoreCase)).Count <> 0
	End Function

End Module
