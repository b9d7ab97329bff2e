' Bulk-copies one dump table into SQL Server using the run's existing connection and transaction.
' Rows come from the dump in batches through ImportDumpRowBatchReader, and each batch is written
' with SqlBulkCopy. The progress callback receives running row totals both during and after each
' write.
Imports System
Imports System.Data
Imports System.Data.SqlClient

Friend NotInheritable Class SqlImportTableWriter
    Private ReadOnly context As ImportRunContext

    Friend Sub New(ByVal context As ImportRunContext)
        If context Is Nothing Then Throw New ArgumentNullException("context")
        Me.context = context
    End Sub

    Friend Sub ImportTable(ByVal dataFile As DumpReader,
                           ByVal table As DumpTable,
                           ByVal batchSize As Integer,
                           ByVal reportRowProgress As Action(Of Integer))
        If dataFile Is Nothing Then Throw New ArgumentNullException("dataFile")
        If table Is Nothing Then Throw New ArgumentNullException("table")

        ' Identity values from the dump are kept only for a full overwrite; otherwise the server
        ' assigns them.
        Dim bulkCopyOptions As SqlBulkCopyOptions = If(context.IsFullOverwrite(table), SqlBulkCopyOptions.KeepIdentity, SqlBulkCopyOptions.Default)

        ' The casts require the context's connection and transaction to be SqlClient types, and
        ' other types throw InvalidCastException here.
        Using bulkCopy As New SqlClient.SqlBulkCopy(DirectCast(context.DatabaseInfo.Connection, SqlConnection), bulkCopyOptions, DirectCast(context.DatabaseInfo.Transaction, SqlTransaction))
            bulkCopy.DestinationTableName = table.TableName
            bulkCopy.BulkCopyTimeout = 180
            bulkCopy.NotifyAfter = GetNotifyAfter(table.RowCount)

            Dim initialDataTable = ImportDumpRowBatchReader.CreateDataTable(table)
            ' Columns are mapped by name from a template table built from the dump's schema, so
            ' the target's column order does not matter.
            For Each column As DataColumn In initialDataTable.Columns
                bulkCopy.ColumnMappings.Add(column.ColumnName, column.ColumnName)
            Next

            Using batchReader As New ImportDumpRowBatchReader(dataFile.CreateRowReader(table), table, Nothing, Nothing)
                batchReader.ReadDataStart()

                Dim eof As Boolean = False
                Do
                    context.CancellationToken.ThrowIfCancellationRequested()

                    eof = batchReader.ReadDataNextRows(batchSize)
                    ' Gives the number of rows read before this batch. For example, 1,250 rows
                    ' read with 250 in the current batch gives 1,000, which offsets the per-batch
                    ' RowsCopied count.
                    Dim correctionValue As Integer = batchReader.CountOfReadedRows - batchReader.DataTable.Rows.Count

                    Dim rowsCopiedHandler As SqlRowsCopiedEventHandler =
                      Sub(sender As Object, args As SqlRowsCopiedEventArgs)
                          ' Capped at the table's expected row count.
                          reportRowProgress?.Invoke(Math.Min(table.RowCount, correctionValue + CInt(args.RowsCopied)))
                      End Sub

                    ' A new handler for each batch captures that batch's offset. Removing it in
                    ' Finally stops earlier handlers from reporting stale totals.
                    AddHandler bulkCopy.SqlRowsCopied, rowsCopiedHandler
                    Try
                        bulkCopy.WriteToServer(batchReader.DataTable)
                    Finally
                        RemoveHandler bulkCopy.SqlRowsCopied, rowsCopiedHandler
                    End Try
                    reportRowProgress?.Invoke(batchReader.CountOfReadedRows)
                Loop While eof = False

                batchReader.ReadDataEnd()
            End Using
        End Using
    End Sub

    ''' <summary>
    ''' The reporting interval grows with table size: every 100 rows up to 1,000 rows, every 1,000
    ''' up to 50,000, and every 5,000 beyond that.
    ''' </summary>
    Private Shared Function GetNotifyAfter(ByVal rowCount As Integer) As Integer
        If rowCount <= 1000 Then
            Return 100
        ElseIf rowCount <= 50000 Then
            Return 1000
        End If
        Return 5000
    End Function

End Class
