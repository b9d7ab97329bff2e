' Turns rows from a DumpRowReader into batches: ReadDataStart builds an empty DataTable with the
' columns that exist in the target database and a row mapping context, then each ReadDataNextRows
' call clears that table and fills it with the next rows, while ReadKeysNextRows feeds the same
' context into a key dictionary. Callers must call ReadDataStart first, read until a read method
' returns True, then call ReadDataEnd. The end of the table is reached when the reader's running
' count reaches the dump table's RowCount. Dispose releases the table and the underlying reader.
Option Strict On

Imports System.Data

''' <summary>
''' Reads rows from the dump file and populates a DataTable or key dictionary in small batches.
''' </summary>
Friend NotInheritable Class ImportDumpRowBatchReader
    Implements IDisposable

    Private ReadOnly rowReaderValue As DumpRowReader
    Private ReadOnly dumpTableValue As DumpTable
    Private ReadOnly foreignKeys As IEnumerable(Of Ixtelix.Data.Info.ForeignKey)
    ''' <summary>
    ''' This delegate may stay Nothing; it is passed to the mapping context unchanged.
    ''' </summary>
    Private ReadOnly hasPrimaryKeyConflict As Func(Of DumpTable, String, Boolean)
    Private dataTableValue As DataTable
    Private rowMappingContext As ImportRowMappingContext

    Public Sub New(dumpRowReader As DumpRowReader, dumpTable As DumpTable, Optional foreignKeys As IEnumerable(Of Ixtelix.Data.Info.ForeignKey) = Nothing, Optional hasPrimaryKeyConflict As Func(Of DumpTable, String, Boolean) = Nothing)
        If dumpRowReader Is Nothing Then Throw New ArgumentNullException(NameOf(dumpRowReader))
        If dumpTable Is Nothing Then Throw New ArgumentNullException(NameOf(dumpTable))
        Me.rowReaderValue = dumpRowReader
        Me.dumpTableValue = dumpTable
        ' A missing foreign key list becomes an empty sequence, so the mapping context never
        ' receives Nothing.
        Me.foreignKeys = If(foreignKeys, Enumerable.Empty(Of Ixtelix.Data.Info.ForeignKey)())
        Me.hasPrimaryKeyConflict = hasPrimaryKeyConflict
    End Sub

    ''' <summary>
    ''' It is Nothing before ReadDataStart and after ReadDataEnd, and each read replaces its
    ''' contents, so a batch must be used before the next read.
    ''' </summary>
    Public ReadOnly Property DataTable As DataTable
        Get
            Return Me.dataTableValue
        End Get
    End Property

    Public ReadOnly Property CountOfReadedRows As Integer
        Get
            ' The count includes the current batch; with 250 rows read and 50 in the table, 200
            ' were read before this batch.
            Return rowReaderValue.CountOfReadedRows
        End Get
    End Property

    Public Sub ReadDataStart()
        rowReaderValue.ReadDataStart()
        dataTableValue = CreateDataTable(dumpTableValue)
        rowMappingContext = New ImportRowMappingContext(rowReaderValue.DumpReader, dumpTableValue, dataTableValue, foreignKeys, hasPrimaryKeyConflict)
    End Sub

    Public Function ReadDataNextRows(count As Integer) As Boolean
        EnsureStarted()

        dataTableValue.Clear()
        ImportDumpRowMapper.LoadRowsToDataTable(rowMappingContext, rowReaderValue.ReadNextRows(count))
        Return IsEndOfTable()
    End Function

    ''' <summary>
    ''' Reads the next rows as a pure key dictionary without creating a data table.
    ''' </summary>
    ''' <param name="count">Maximum number of rows to read.</param>
    ''' <returns>True when the end of the table has been reached.</returns>
    Friend Function ReadKeysNextRows(count As Integer) As Boolean
        EnsureStarted()
        ImportDumpRowMapper.LoadKeysToDictionary(rowMappingContext, rowReaderValue.ReadNextRows(count))
        Return IsEndOfTable()
    End Function

    Public Sub ReadDataEnd()
        rowReaderValue.ReadDataEnd()
        ClearDataTable()
        rowMappingContext = Nothing
    End Sub

    Friend Shared Function CreateDataTable(dumpTable As DumpTable) As DataTable
        If dumpTable Is Nothing Then Throw New ArgumentNullException(NameOf(dumpTable))

        ' The invariant locale keeps the table's string comparisons independent of the machine's
        ' culture.
        Dim newDataTable = New DataTable() With {
            .TableName = dumpTable.TableName,
            .Locale = Globalization.CultureInfo.InvariantCulture
        }

        For Each col In dumpTable
            ' Columns missing from the target database get no DataColumn, so the table may have
            ' fewer columns than the dump table.
            If TargetDatabaseState.ExistsInTargetDatabase(col) Then
                Dim dotNetType = Ixtelix.Data.Info.DataTypeConversion.GetDotNetType(col.DumpDataTypeString.IdDataType)

                If dotNetType Is Nothing Then
                    Throw New InvalidOperationException(GlobalStrings.ErrDataTypeErrorOnBulkImport)
                End If

                Dim newDataColumn = New DataColumn(col.ColumnName, dotNetType) With {
                    .AllowDBNull = TargetDatabaseState.AllowsTargetNull(col)
                }

                ' A CharacterMax of -1 leaves MaxLength at its default.
                If col.DumpDataTypeString.CharacterMax <> -1 Then
                    newDataColumn.MaxLength = col.DumpDataTypeString.CharacterMax
                End If

                newDataTable.Columns.Add(newDataColumn)
            End If
        Next
        Return newDataTable
    End Function

    Private Sub EnsureStarted()
        If rowMappingContext Is Nothing Then
            ' It is thrown when a read method is called before ReadDataStart or after ReadDataEnd.
            Throw New InvalidOperationException("Bevor Sie diese Methode ausführen können, müssen Sie ReadDataStart aufrufen.")
        End If
    End Sub

    Private Function IsEndOfTable() As Boolean
        ' With RowCount 120 and batches of 50, the counts are 50, 100 and 120, so only the third
        ' read returns True; a RowCount of 0 ends at the first read.
        Return rowReaderValue.CountOfReadedRows >= dumpTableValue.RowCount
    End Function

    Private Sub ClearDataTable()
        If dataTableValue IsNot Nothing Then
            dataTableValue.Clear()
            dataTableValue.Dispose()
            dataTableValue = Nothing
        End If
    End Sub

    Public Sub Dispose() Implements IDisposable.Dispose
        ClearDataTable()
        rowMappingContext = Nothing
        ' Dispose releases the underlying reader directly; ReadDataEnd is not called on it.
        rowReaderValue.Dispose()
    End Sub
End Class
