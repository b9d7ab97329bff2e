' Turns parsed dump rows into DataTable rows for import, and records replacement GUID keys where a
' source primary key already exists in the target. Both public procedures load each row's values
' into the context's shared DumpTable and then read them back column by column through
' GetImportValue or ConvertValueToDbValue. A replace value from the table's import selection takes
' precedence over the dumped value. LoadKeysToDictionary registers generated keys through the
' context, and LoadRowsToDataTable asks the context for them, so a mapping only takes effect on
' rows loaded after it has been added. Conversion failures raise InvalidOperationException
' carrying the value, column name and data type.
Imports System.Globalization
Imports Ixtelix.Data.Info

Friend Module ImportDumpRowMapper

    ''' <summary>
    '''     Loads data rows into DataTable	
    ''' </summary>
    Public Sub LoadRowsToDataTable(context As ImportRowMappingContext,
                                   rows As IEnumerable(Of DumpValueRow))
        If context Is Nothing Then Throw New ArgumentNullException(NameOf(context))
        If rows Is Nothing Then Throw New ArgumentNullException(NameOf(rows))

        ' dtDump is one reusable set of columns whose values are overwritten for every row, so a
        ' column's Value is only meaningful inside the current iteration.
        Dim dtDump As DumpTable = context.DumpTable
        Dim dtTable As DataTable = context.DataTable

        For Each row As DumpValueRow In rows
            ' Rows without values are skipped entirely, so no empty DataRow is added.
            If row.ValueList.Count = 0 Then Continue For

            ' Pushes this row's values into the DumpTable columns; every dc.Value read below
            ' depends on this happening first.
            dtDump.UpdateValues(row.ValueList)
            Dim primaryKeyValue As String = Nothing
            Dim dr As DataRow = dtTable.NewRow()
            dr.BeginEdit()
            For Each dc As DumpColumn In dtDump
                ' A column the context has marked to skip is left unset in this DataRow and in
                ' every later row.
                If context.IsColumnToSkip(dc) Then Continue For

                ' Only the first primary key column is matched, by current-culture
                ' case-insensitive name.
                If dtDump.HasPrimaryKey AndAlso
                   String.Equals(dc.ColumnName, dtDump.PrimaryKey(0), StringComparison.CurrentCultureIgnoreCase) Then
                    primaryKeyValue = GetImportValue(dc)
                    Dim newPrimaryKeyValue As String = Nothing
                    ' Overwriting dc.Value before conversion means the GUID generated for a
                    ' conflicting key is what gets converted and stored. GetImportValue still
                    ' prefers a selection replace value over dc.Value.
                    If context.TryGetGeneratedKey(primaryKeyValue, newPrimaryKeyValue) Then dc.Value = newPrimaryKeyValue
                End If

                ' Binary columns bypass text conversion and validation, and the raw import text is
                ' handed to the context to resolve.
                If dc.IsBinary Then
                    dr(dc.ColumnName) = context.ReadBinaryData(GetImportValue(dc), dc)
                Else
                    ' Converts the text to a typed value, or to DBNull or a type default, and then
                    ' lets the context check it as a key.
                    Dim validatedValue = ValidateValue(context, dc, ConvertValueToDbValue(dc))
                    ' When the context refuses the value, the column is marked skipped so later
                    ' rows no longer try to fill it.
                    If Not context.InsertValueToRow(dr, dc.ColumnName, validatedValue) Then
                        context.SkipColumn(dc)
                    End If
                End If
            Next
            dr.EndEdit()

            dtTable.Rows.Add(dr)
        Next

        ' Marks every added row as Unchanged, so the table holds no pending Added rows afterwards.
        dtTable.AcceptChanges()
    End Sub

    ''' <summary>
    '''     Loads data rows keys into dictionary
    ''' </summary>
    Public Sub LoadKeysToDictionary(context As ImportRowMappingContext,
                                    rows As IEnumerable(Of DumpValueRow))
        If context Is Nothing Then Throw New ArgumentNullException(NameOf(context))
        If rows Is Nothing Then Throw New ArgumentNullException(NameOf(rows))

        Dim dtDump As DumpTable = context.DumpTable
        For Each row As DumpValueRow In rows
            If row.ValueList.Count = 0 Then Continue For

            dtDump.UpdateValues(row.ValueList)
            ' Works only on the first primary key column and finds it by name in the freshly
            ' updated DumpTable.
            Dim dc As DumpColumn = If(dtDump.HasPrimaryKey, dtDump.Find(dtDump.PrimaryKey(0)), Nothing)
            ' Only GUID keys get replacements, because a new value can be created with
            ' Guid.NewGuid without asking the database.
            If dc IsNot Nothing AndAlso
               dc.DumpDataTypeString.IdDataType = AtDataType.Guid Then
                Dim primaryKeyValue As String = GetImportValue(dc)
                ' Each conflicting source key gets a fresh GUID, which LoadRowsToDataTable can
                ' later substitute through TryGetGeneratedKey.
                If context.HasPrimaryKeyConflict(primaryKeyValue) Then context.AddGeneratedKey(primaryKeyValue, Guid.NewGuid().ToString())
            End If
        Next
    End Sub

    Private Delegate Function TryParseValue(Of T)(input As String, ByRef value As T) As Boolean

    ''' <summary>
    ''' GUID values go to key validation keyed by column name, and every other value, DBNull
    ''' included, goes to generated-key validation.
    ''' </summary>
    Private Function ValidateValue(context As ImportRowMappingContext, column As DumpColumn, value As Object) As Object
        Return If(TypeOf value Is Guid,
                    context.ValidateKey(CType(value, Guid), column.ColumnName),
                    context.ValidateGeneratedKey(value, column.ColumnName))
    End Function

    Private Function GetImportValue(column As DumpColumn) As String
        Dim importValue As String = Nothing
        TryGetImportValue(column, importValue)
        Return importValue
    End Function

    ''' <summary>
    ''' Returns True only when the table's import selection supplies a replace value for this
    ''' column; otherwise importValue falls back to the dumped Value and the result is False.
    ''' </summary>
    Private Function TryGetImportValue(column As DumpColumn, ByRef importValue As String) As Boolean
        If column Is Nothing Then Throw New ArgumentNullException(NameOf(column))

        Dim selection As TableSelectionState = column.DumpTable?.GetImportSelection
        If selection IsNot Nothing AndAlso selection.TryGetReplaceValue(column.ColumnName, importValue) Then
            Return True
        End If

        importValue = column.Value
        Return False
    End Function

    Private Function ConvertValueToDbValue(column As DumpColumn) As Object
        If column Is Nothing Then Throw New ArgumentNullException(NameOf(column))

        Dim importValue As String = Nothing
        Dim hasReplaceValue = TryGetImportValue(column, importValue)
        ' Both a Nothing value and the text NULL in any case count as a null.
        If importValue Is Nothing OrElse importValue.Equals("NULL", StringComparison.CurrentCultureIgnoreCase) Then
            ' An explicit replace value that resolves to null is rejected when the target column
            ' is not nullable, instead of being silently turned into a default.
            If hasReplaceValue AndAlso
               Not TargetDatabaseState.AllowsTargetNull(column) Then
                Throw CreateNullOverrideException(column)
            End If

            ' Dumped nulls become DBNull where the target allows it, otherwise a type default. For
            ' example, NULL in a non-nullable Int column yields 0.
            Return If(TargetDatabaseState.AllowsTargetNull(column), DBNull.Value, GetDefaultValue(column))
        End If

        Select Case column.DumpDataTypeString.IdDataType
            Case AtDataType.Boolean
                Return ParseBoolean(importValue, column)
            Case AtDataType.Date, AtDataType.DateTime
                Return ParseDate(importValue, column)
            Case AtDataType.Decimal
                Return ParseValue(Of Decimal)(importValue, column, AddressOf Decimal.TryParse)
            Case AtDataType.Double
                Return ParseValue(Of Double)(importValue, column, AddressOf Double.TryParse)
            Case AtDataType.Guid
                Return ParseValue(Of Guid)(importValue, column, AddressOf Guid.TryParse)
            Case AtDataType.Single
                Return ParseValue(Of Single)(importValue, column, AddressOf Single.TryParse)
            Case AtDataType.VarChar
                Return DumpEscaping.UnescapeValue(importValue)
            Case AtDataType.Image
                ' Image columns reaching the non-binary path always store DBNull, whatever text
                ' they carry.
                Return DBNull.Value
            Case AtDataType.Int, AtDataType.AutoNumber
                Return ParseValue(Of Integer)(importValue, column, AddressOf Integer.TryParse)
            Case Else
                ' Any data type not listed above stops the import instead of guessing a
                ' conversion.
                Throw New InvalidOperationException(GlobalStrings.ErrInvalidAtDataType)
        End Select
    End Function

    Private Function ParseBoolean(importValue As String, column As DumpColumn) As Boolean
        ' Accepts exactly "1" or "0" first. Anything else must parse with Boolean.TryParse, which
        ' takes True or False in any case, so "yes" throws.
        If importValue.Equals("1") OrElse
           importValue.Equals("0") Then Return importValue.Equals("1")

        Return ParseValue(Of Boolean)(importValue, column, AddressOf Boolean.TryParse)
    End Function

    Private Function ParseDate(importValue As String, column As DumpColumn) As Date
        Dim result As Date
        ' Tries the fixed day.month.year hours:minutes:seconds.milliseconds layout first, with
        ' Nothing as the provider so the current culture applies.
        If Date.TryParseExact(importValue,
                              "dd.MM.yyyy HH:mm:ss.fff",
                              Nothing,
                              DateTimeStyles.None,
                              result) Then Return result

        ' Falls back to the current culture's general date parsing before failing.
        If Date.TryParse(importValue, result) Then Return result

        Throw CreateConvertException(importValue, column)
    End Function

    ''' <summary>
    ''' Shared by the numeric and GUID cases, where the delegate supplies the type's TryParse.
    ''' Parsing uses the current culture, so a decimal separator that culture does not accept makes
    ''' the conversion throw.
    ''' </summary>
    Private Function ParseValue(Of T)(importValue As String, column As DumpColumn, tryParse As TryParseValue(Of T)) As T
        Dim result As T = Nothing
        If tryParse(importValue, result) Then Return result

        Throw CreateConvertException(importValue, column)
    End Function

    Private Function GetDefaultValue(column As DumpColumn) As Object
        Select Case column.DumpDataTypeString.IdDataType
            ' The numeric default is a boxed Integer 0 for every listed numeric type, including
            ' Decimal and Double.
            Case AtDataType.Int, AtDataType.Single, AtDataType.Double, AtDataType.Decimal, AtDataType.AutoNumber
                Return 0
            Case AtDataType.Boolean
                Return False
            Case AtDataType.Date, AtDataType.DateTime
                Return New Date(1900, 1, 1)
            Case AtDataType.Guid
                Return Guid.Empty
            Case AtDataType.VarChar
                Return String.Empty
            Case Else
                Return DBNull.Value
        End Select
    End Function

    Private Function CreateConvertException(importValue As String, column As DumpColumn) As InvalidOperationException
        Return New InvalidOperationException(
            String.Format(GlobalStrings.ErrImportValueCannotConvert,
                          importValue,
                          column.ColumnName,
                          column.DumpDataTypeString.IdDataType))
    End Function

    Private Function CreateNullOverrideException(column As DumpColumn) As InvalidOperationException
        Return New InvalidOperationException(
            String.Format(GlobalStrings.ErrImportValueForColumnMustNotBeEmpty, column.ColumnName))
    End Function

End Module
