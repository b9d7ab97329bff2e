' Builds SQL text fragments for single columns during a database migration: column definitions
' with nullability and a default clause, guarded drops of default constraints, descriptions, a
' column rename, and copy expressions that convert, truncate, default or null out a source value.
' Nearly every method branches on DBAppType, and TestApp gets its own dialect: plain CONVERT,
' COMMENT ON, "current timestamp" and an unnamed DEFAULT. GetDefaultValueWhenRequired supplies the
' default value to the column definition, the constraint drop and the ISNULL wrapping, so the
' three stay consistent. The public conversion overloads reduce both columns to DataTypeInfo and
' hand them to one private dispatcher, which emits its expressions through CreateTryConvertFunc.
Imports Ixtelix.Entity.DBShema
Imports Ixtelix.Data.Info
Imports Ixtelix.Data.Core
Imports System.Text
Imports Ixtelix.Core

Module ColumnExtensions

#Region "Create Script"

	''' <summary>
	''' Erstellt den ColumnScript aus einer Column
	''' </summary>
	''' <param name="column">column-Info</param>
	''' <param name="dbAppType">GUI-APP oder TEST-APP</param>
	<System.Runtime.CompilerServices.Extension()>
	Public Function SqlScriptCol(column As Column, dbAppType As DBAppType) As String
		If column Is Nothing Then
			Throw New ArgumentNullException(NameOf(column))
		End If

		' The result starts with a tab, then the quoted name, the SQL type, the nullability and an
		' optional default clause; e.g. a GuiApp column Qty of table Order, not nullable, default
		' 0 gives "<tab><quoted Qty> <type> NOT NULL CONSTRAINT [DF_Order_Qty] DEFAULT(0)".
		Dim sb As New StringBuilder()
		sb.Append(vbTab)
		sb.Append(DBInfoConstants.GetQuotedString(column.Name))
		sb.Append(" ")
		sb.Append(Utilities.DbmGetSqlDataType(column.GetDataTypeInfo, dbAppType))
		sb.Append(" ")

		' In TestApp a unique-key column is written NOT NULL even when the model allows null.
		If Not column.AllowNull Then
			sb.Append("NOT ")
		ElseIf dbAppType = DBAppType.TestApp AndAlso column.IsUniqueKey Then
			sb.Append("NOT ")
		End If

		sb.Append("NULL")

		' The default comes from the dialect-aware helper, so for TestApp getdate() is already
		' rewritten before it is embedded.
		Dim dv = GetDefaultValueWhenRequired(column, dbAppType)
		If Not String.IsNullOrWhiteSpace(dv) Then
			sb.Append(SqlCreateDFConstraint(column, dv, dbAppType))
		End If

		Return sb.ToString
	End Function

    ''' <summary>
    ''' The constraint name DF_&lt;table&gt;_&lt;column&gt; built here is the same name
    ''' SqlDropConstraint(Column) checks and drops, so both must change together.
    ''' </summary>
    Private Function SqlCreateDFConstraint(column As Column, defaultValue As String, dbAppType As DBAppType) As String
        If column Is Nothing Then
            Throw New ArgumentNullException(NameOf(column))
        End If

        Dim sb As New StringBuilder()
        If dbAppType = DBAppType.GuiApp Then
            sb.Append(" CONSTRAINT ")
            sb.Append("["c)
            sb.Append("DF_")
            sb.Append(column.Table.Name)
            sb.Append("_")
            sb.Append(column.Name)
            sb.Append("]"c)
        End If

        sb.Append(" DEFAULT")

        ' GuiApp with default 0 yields " CONSTRAINT [DF_Order_Qty] DEFAULT(0)", TestApp yields "
        ' DEFAULT 0", and any other app type, such as MSSql, gets no name but keeps the
        ' parentheses: " DEFAULT(0)".
        If dbAppType = DBAppType.TestApp Then
            sb.Append(" ")
            sb.Append(defaultValue)
        Else
            sb.Append("(")
            sb.Append(defaultValue)
            sb.Append(")")
        End If

        Return sb.ToString
    End Function

    <System.Runtime.CompilerServices.Extension()>
    Public Function SqlDropConstraint(column As Column, dbAppType As DBAppType) As String
        If column Is Nothing Then
            Throw New ArgumentNullException(NameOf(column))
        End If

        Dim sb As New StringBuilder

        ' Columns without a default produce an empty string; otherwise the OBJECT_ID check with
        ' type 'D' runs the drop only when that default constraint exists.
        Dim dv = GetDefaultValueWhenRequired(column, dbAppType)
        If Not String.IsNullOrWhiteSpace(dv) Then
            sb.Append("IF OBJECT_ID('")
            sb.Append("DF_")
            sb.Append(column.Table.Name)
            sb.Append("_")
            sb.Append(column.Name)
            sb.AppendLine("', 'D') IS NOT NULL")
            sb.Append(vbTab)
            sb.Append(TableExtensions.SqlAlterTable(column.Table, dbAppType, False))
            sb.Append(" DROP CONSTRAINT ")
            sb.Append("["c)
            sb.Append("DF_")
            sb.Append(column.Table.Name)
            sb.Append("_")
            sb.Append(column.Name)
            sb.Append("]"c)
        End If

        Return sb.ToString
    End Function

    <System.Runtime.CompilerServices.Extension()>
    Public Function SqlDropConstraint(constraint As Constraint, dbAppType As DBAppType) As String
        If constraint Is Nothing Then
            Throw New ArgumentNullException(NameOf(constraint))
        End If

        Dim sb As New StringBuilder

        ' A constraint with a blank Definition yields an empty string; otherwise its Name is used
        ' as given in both the existence check and the drop.
        If Not String.IsNullOrWhiteSpace(constraint.Definition) Then
            sb.Append("IF OBJECT_ID('")
            sb.Append(constraint.Name)
            sb.AppendLine("', 'D') IS NOT NULL")
            sb.Append(vbTab)
            sb.Append(Utilities.SqlAlterTable(constraint, dbAppType))
            sb.Append(" DROP CONSTRAINT ")
            sb.Append("["c)
            sb.Append(constraint.Name)
            sb.Append("]"c)
        End If

        Return sb.ToString
    End Function

    <System.Runtime.CompilerServices.Extension()>
	Public Function SqlAddMsDescription(column As Column, dbAppType As DBAppType) As String
		If column Is Nothing Then
			Throw New ArgumentNullException(NameOf(column))
		End If

		' Returns Nothing rather than an empty string when there is no description, so callers
		' must handle Nothing.
		If String.IsNullOrWhiteSpace(column.Description) Then Return Nothing

		' The description is stored as the MS_Description extended property on the column under
		' the dialect's schema.
		Return Utilities.SqlScrAddExtendedProperty("MS_Description", column.Description, DBInfoConstants.DBSchema(dbAppType), column.Table.Name, column.Name)
	End Function

	<System.Runtime.CompilerServices.Extension()>
	Public Function SqlAddAnyDescription(column As Column, dbAppType As DBAppType) As String
		If column Is Nothing Then
			Throw New ArgumentNullException(NameOf(column))
		End If

		' Only TestApp gets a COMMENT statement; every other app type returns Nothing here.
		If dbAppType <> DBAppType.TestApp Then Return Nothing

		If String.IsNullOrWhiteSpace(column.Description) Then Return Nothing

		Dim sb As New StringBuilder()
		sb.Append("COMMENT ")
		sb.Append("ON COLUMN ")
		sb.Append(DBInfoConstants.GetQuotedString(DBInfoConstants.DBSchema(dbAppType)))
		sb.Append(".")

		sb.Append(DBInfoConstants.GetQuotedString(column.Table.Name))
		sb.Append(".")
		sb.AppendLine(DBInfoConstants.GetQuotedString(column.Name))

		sb.Append("IS ")
		' Single quotes are doubled so the description stays one SQL string literal, e.g. It's
		' becomes It''s.
		sb.Append(column.Description.Replace("'", "''").AddBrackets("'"c, ChrW(0)))

		Return sb.ToString
	End Function

    ''' <summary>
    ''' Produces e.g. EXEC sp_rename '&lt;schema&gt;.Order.Qty', 'Quantity', 'COLUMN'; blank or
    ''' whitespace-only names are rejected with ArgumentNullException.
    ''' </summary>
    Public Function SqlRename(column As Column, oldName As String, newName As String, dbAppType As DBAppType) As String
        If column Is Nothing Then
            Throw New ArgumentNullException(NameOf(column))
        End If
        If String.IsNullOrWhiteSpace(oldName) Then
            Throw New ArgumentNullException(NameOf(oldName))
        End If
        If String.IsNullOrWhiteSpace(newName) Then
            Throw New ArgumentNullException(NameOf(newName))
        End If

        Dim sb As New StringBuilder()
        sb.Append("EXEC sp_rename '")
        sb.Append(DBInfoConstants.DBSchema(dbAppType))
        sb.Append(".")
        sb.Append(column.Table.Name)
        sb.Append(".")
        sb.Append(oldName)
        sb.Append("', '")
        sb.Append(newName)
        sb.Append("', 'COLUMN'")

        Return sb.ToString
    End Function

#End Region

#Region "Update Data"


    Friend Function GetDefaultValueWhenRequired(column As Column, dbAppType As DBAppType) As String
        If column Is Nothing Then
            Throw New ArgumentNullException("entityMember")
        End If

        Dim dv = column.GetDefaultValueWhenRequired()

        ' Only TestApp rewrites getdate(), matched case-insensitively; any other value, including
        ' Nothing or empty, is returned as is.
        If dbAppType = DBAppType.TestApp AndAlso String.Equals(dv, "getdate()", StringComparison.InvariantCultureIgnoreCase) Then
            Return "current timestamp"
        Else
            Return dv
        End If
    End Function

    ''' <summary>
    ''' The schema column's type is mapped into the DataType enum with its size and scale kept, so
    ''' both sides are compared in the same terms.
    ''' </summary>
    <System.Runtime.CompilerServices.Extension()>
    Friend Function AddConvertWhenNeeded(destColumn As Column, srcColumn As ShemaColumn, dbAppType As DBAppType) As String
        If destColumn Is Nothing Then
            Throw New ArgumentNullException(NameOf(destColumn))
        End If
        If srcColumn Is Nothing Then
            Throw New ArgumentNullException(NameOf(srcColumn))
        End If

        Dim dstDtInfo = destColumn.GetDataTypeInfo()
        Dim atDtInfo = srcColumn.GetAtDataTypeInfo()
        Dim srcDtInfo As New DataTypeInfo(Utilities.ConvertToDataType(atDtInfo.DataType), atDtInfo.Size, atDtInfo.Scale)

        Return AddConvertWhenNeeded(dstDtInfo, srcDtInfo, srcColumn.ColumnName, dbAppType)
    End Function

    <System.Runtime.CompilerServices.Extension()>
    Friend Function AddConvertWhenNeeded(destColumn As Column, srcColumn As Column, dbAppType As DBAppType) As String
        If destColumn Is Nothing Then
            Throw New ArgumentNullException(NameOf(destColumn))
        End If
        If srcColumn Is Nothing Then
            Throw New ArgumentNullException(NameOf(srcColumn))
        End If

        Dim dstDtInfo = destColumn.GetDataTypeInfo()
        Dim srcDtInfo = srcColumn.GetDataTypeInfo()

        Return AddConvertWhenNeeded(dstDtInfo, srcDtInfo, srcColumn.Name, dbAppType)
    End Function

	''' <remarks>
	''' Skript um Datentypen zu convertieren:
	''' https://stackoverflow.com/questions/22756058/best-way-to-convert-between-data-types-in-tsql?rq=1
	''' </remarks>
	Private Function AddConvertWhenNeeded(dstDtInfo As DataTypeInfo, srcDtInfo As DataTypeInfo, colName As String, dbAppType As DBAppType) As String
		' None on either side is rejected, but Unknown is accepted and handled as a destination
		' below.
		If dstDtInfo.DataType = DataType.None Then Throw New ArgumentException("None ist nicht erlaubt", "dstDtInfo.DataType")
		If srcDtInfo.DataType = DataType.None Then Throw New ArgumentException("None ist nicht erlaubt", "srcDtInfo.DataType")

		If String.IsNullOrWhiteSpace(colName) Then Throw New ArgumentException("Es muss ein Spaltenname angegeben werden", NameOf(colName))

		' With equal data types the column is copied unchanged, except that an NVarchar value is
		' cut to a smaller destination size (-1 = MAX is the largest).
		If dstDtInfo.DataType = srcDtInfo.DataType Then
			If dstDtInfo.Size = srcDtInfo.Size Then
				Return DBInfoConstants.GetQuotedString(colName)

			ElseIf dstDtInfo.DataType = DataType.NVarchar AndAlso (dstDtInfo.Size = -1 OrElse (srcDtInfo.Size <> -1 AndAlso dstDtInfo.Size > srcDtInfo.Size)) Then
				Return DBInfoConstants.GetQuotedString(colName)

			ElseIf dstDtInfo.DataType = DataType.NVarchar Then
				Dim dstSize As Integer = dstDtInfo.Size
				Dim srcSize = srcDtInfo.Size

				Return "LEFT(" & DBInfoConstants.GetQuotedString(colName) & ", " & dstSize.ToString() & ")"
			Else
				' Other equal types whose sizes differ, such as Decimal, are copied without any
				' conversion.
				Return DBInfoConstants.GetQuotedString(colName)
			End If
		Else
			' For differing types the destination type picks the case and the source type picks
			' TRY_CONVERT (True) or CONVERT (False); any pair not listed yields the literal NULL,
			' so the copied value is null.
			Select Case dstDtInfo.DataType
				' Tinyint and Unknown destinations take an Int source unconverted; any other
				' source becomes NULL.
				Case DataType.Tinyint, DataType.Unknown
					If srcDtInfo.DataType = DataType.Int Then
						Return DBInfoConstants.GetQuotedString(colName)
					Else
						Return "NULL"
					End If

				Case DataType.Bit
					Select Case srcDtInfo.DataType
						Case DataType.NVarchar, DataType.Int, DataType.Decimal, DataType.Bigint
							Return CreateTryConvertFunc(dstDtInfo, colName, True, dbAppType)

						Case DataType.Datetime
							Return CreateTryConvertFunc(dstDtInfo, colName, False, dbAppType)

						Case Else : Return "NULL"
					End Select

				Case DataType.Datetime
					Select Case srcDtInfo.DataType
						Case DataType.NVarchar, DataType.Int, DataType.Decimal, DataType.Bigint
							Return CreateTryConvertFunc(dstDtInfo, colName, True, dbAppType)

						Case DataType.Bit
							Return CreateTryConvertFunc(dstDtInfo, colName, False, dbAppType)

						Case Else : Return "NULL"
					End Select

				Case DataType.Bigint
					Select Case srcDtInfo.DataType
						Case DataType.NVarchar, DataType.Bit, DataType.Datetime
							Return CreateTryConvertFunc(dstDtInfo, colName, True, dbAppType)

						Case DataType.Int, DataType.Decimal, DataType.Float
							Return CreateTryConvertFunc(dstDtInfo, colName, False, dbAppType)

						Case Else : Return "NULL"
					End Select

				Case DataType.Decimal
					Select Case srcDtInfo.DataType
						Case DataType.NVarchar, DataType.Bit, DataType.Datetime
							Return CreateTryConvertFunc(dstDtInfo, colName, True, dbAppType)

						Case DataType.Int, DataType.Bigint, DataType.Float
							Return CreateTryConvertFunc(dstDtInfo, colName, False, dbAppType)

						Case Else : Return "NULL"
					End Select

				Case DataType.Float
					Select Case srcDtInfo.DataType
						Case DataType.NVarchar, DataType.Bit, DataType.Datetime
							Return CreateTryConvertFunc(dstDtInfo, colName, True, dbAppType)

						Case DataType.Int, DataType.Decimal, DataType.Bigint
							Return CreateTryConvertFunc(dstDtInfo, colName, False, dbAppType)

						Case Else : Return "NULL"
					End Select

				Case DataType.Int
					Select Case srcDtInfo.DataType
						Case DataType.NVarchar, DataType.Bit, DataType.Datetime
							Return CreateTryConvertFunc(dstDtInfo, colName, True, dbAppType)

						Case DataType.Decimal, DataType.Bigint, DataType.Float
							Return CreateTryConvertFunc(dstDtInfo, colName, False, dbAppType)

						Case Else : Return "NULL"
					End Select

				Case DataType.Uniqueidentifier
					If srcDtInfo.DataType = DataType.NVarchar Then
						Return CreateTryConvertFunc(dstDtInfo, colName, True, dbAppType)
					Else
						Return "NULL"
					End If

				' Timestamp destinations never receive a copied value.
				Case DataType.Timestamp
					Return "NULL"

				Case DataType.NVarchar
					' Every source type except Timestamp is converted to NVarchar with
					' TRY_CONVERT.
					If srcDtInfo.DataType <> DataType.Timestamp Then
						Return CreateTryConvertFunc(dstDtInfo, colName, True, dbAppType)
					Else
						Return "NULL"
					End If
			End Select

			' Reached only for destination types without a case above.
			Return "NULL"
		End If
	End Function

	''' <summary>
	''' erzeugt ein Konvertierungs-Skript
	''' </summary>
	''' <param name="dtInfo">Die DataTypeInfo der Entität</param>
	''' <param name="colName">Der Name der temp-Column, wo die Daten draufkopiert sind</param>
	''' <param name="tryConvert">Bool-Wert, ob es sich um eine Try_convert oder normale convert Funktion hadelt</param>
	''' <param name="dbAppType">GUI-APP oder TEST-APP</param>
	''' <returns>
	''' Konvertierstring
	''' </returns>
    Private Function CreateTryConvertFunc(dtInfo As DataTypeInfo, colName As String, tryConvert As Boolean, dbAppType As DBAppType) As String
        ' Returns an empty string instead of throwing for a None type or a blank column name.
        If dtInfo.DataType = DataType.None Then
            Return ""
        ElseIf String.IsNullOrWhiteSpace(colName) Then
            Return ""
        End If

        ' TestApp never uses TRY_CONVERT: an Int destination from column Qty gives
        ' TRY_CONVERT(<int type>, <quoted Qty>) on GuiApp but CONVERT(<int type>, <quoted Qty>) on
        ' TestApp.
        If dbAppType = DBAppType.TestApp Then tryConvert = False

        Dim sb As New StringBuilder
        If tryConvert Then
            sb.Append("TRY_CONVERT")
        Else
            sb.Append("CONVERT")
        End If

        sb.Append("(")
        sb.Append(Utilities.DbmGetSqlDataType(dtInfo, dbAppType))
        sb.Append(", ")
        sb.Append(DBInfoConstants.GetQuotedString(colName))
        sb.Append(")")

        Return sb.ToString()
    End Function

    <System.Runtime.CompilerServices.Extension()>
    Friend Function AddIsNullWhenNeeded(column As Column, check_expression As String, dbAppType As DBAppType) As String
        If column Is Nothing Then
            Throw New ArgumentNullException(NameOf(column))
        End If

        ' A blank expression falls back to the overload that wraps the destination column's own
        ' name.
        If String.IsNullOrWhiteSpace(check_expression) Then Return AddIsNullWhenNeeded(column, dbAppType)

        Dim dv = GetDefaultValueWhenRequired(column, dbAppType)

        ' Without a default the expression is returned unchanged; the literal NULL from
        ' AddConvertWhenNeeded is replaced by the default itself; otherwise e.g. TRY_CONVERT(...)
        ' with default 0 becomes ISNULL(TRY_CONVERT(...), 0).
        If String.IsNullOrWhiteSpace(dv) Then
            Return check_expression
        ElseIf check_expression = "NULL" Then
            Return dv
        Else
            Return CreateIsNullFunc(check_expression, dv)
        End If
    End Function

    <System.Runtime.CompilerServices.Extension()>
    Friend Function AddIsNullWhenNeeded(column As Column, dbAppType As DBAppType) As String
        If column Is Nothing Then
            Throw New ArgumentNullException(NameOf(column))
        End If

        Dim dv = GetDefaultValueWhenRequired(column, dbAppType)
        If String.IsNullOrWhiteSpace(dv) Then Return DBInfoConstants.GetQuotedString(column.Name)

        Return CreateIsNullFunc(DBInfoConstants.GetQuotedString(column.Name), dv)
    End Function

    Private Function CreateIsNullFunc(check_expression As String, replacement_value As String) As String
        ' Callers in this module pass only non-blank values, so these empty-string returns are not
        ' reached from here.
        If String.IsNullOrWhiteSpace(check_expression) Then Return ""
        If String.IsNullOrWhiteSpace(replacement_value) Then Return ""

        Dim sb As New StringBuilder
        sb.Append("ISNULL")
        sb.Append("(")
        sb.Append(check_expression)
        sb.Append(", ")
        sb.Append(replacement_value)
        sb.Append(")")

        Return sb.ToString()
    End Function

	''' <summary>
	''' For a nullable Uniqueidentifier destination outside TestApp, a source value equal to
	''' Guid.Empty is turned into NULL and any other value uses defRetString.
	''' </summary>
	<System.Runtime.CompilerServices.Extension()>
	Friend Function CheckUniqueidentifier(column As Column, srcCol As ShemaColumn, dbAppType As DBAppType, defRetString As String) As String
		If column Is Nothing Then
			Throw New ArgumentNullException(NameOf(column))
		End If

		If srcCol Is Nothing Then
			Throw New ArgumentNullException(NameOf(srcCol))
		End If

		' Each guard returns defRetString unchanged, so the CASE wrapper is added only when all
		' three checks pass.
		If dbAppType = DBAppType.TestApp Then Return defRetString
		If column.DataType <> DataType.Uniqueidentifier Then Return defRetString
		If Not column.AllowNull Then Return defRetString

		Dim sb As New System.Text.StringBuilder()
		sb.Append("CASE WHEN ")
		sb.Append(DBInfoConstants.GetQuotedString(srcCol.ColumnName))
		sb.Append(" = '" & Guid.Empty.ToString & "' ")
		sb.Append("THEN NULL ELSE ")
		sb.Append(defRetString)
		sb.Append(" END")

		Return sb.ToString
	End Function
#End Region

End Module
