Option Strict On

Imports Ixtelix.Data.Info
Imports System.Data
Imports System.Data.Common

''' <summary>
''' Imports rows into the database via parameterized SQL commands instead of bulk mode.
''' </summary>
Friend NotInheritable Class CommandImportTableWriter
    Private ReadOnly context As ImportRunContext
    Private ReadOnly strategy As ImportLoadStrategy

    ''' <summary>
    ''' Creates a writer for one command-based import run.
    ''' </summary>
    Friend Sub New(context As ImportRunContext)
        If context Is Nothing Then Throw New ArgumentNullException(NameOf(context))
        Me.context = context
        strategy = New ImportLoadStrategy(context)
    End Sub

    ''' <summary>
    ''' Imports rows into the database.
    ''' </summary>
    Friend Sub ImportTable(dataFile As DumpReader, table As DumpTable, batchSize As Integer, reportRowProgress As Action(Of Integer))
        If dataFile Is Nothing Then Throw New ArgumentNullException(NameOf(dataFile))
        If table Is Nothing Then Throw New ArgumentNullException(NameOf(table))

        Using dbCommand = DirectCast(context.DatabaseInfo, DBInfoBase).CreateDbCommand(600)
            ' The parameter list must match exactly the columns added below, because the row
            ' loop addresses parameters by these names.
            dbCommand.Parameters.Clear()
            dbCommand.CommandText = strategy.CreateCommandText(table)

            ' Command parameters are prepared from the target schema contract.
            For Each column In table
                Dim parameter = dbCommand.CreateParameter()
                parameter.ParameterName = TargetDatabaseState.GetTargetParameterName(column)
                parameter.Direction = ParameterDirection.Input
                parameter.DbType = DataTypeConversion.GetDbType(column.DumpDataTypeString.IdDataType)
                dbCommand.Parameters.Add(parameter)
            Next

            ' A data table is only a temporary row mapper here.
            Using rowBatchReader = New ImportDumpRowBatchReader(dataFile.CreateRowReader(table), table, context.DatabaseInfo.GetForeignKeys(dataFile.TableSelections.ToTableNameArray()), Nothing)
                rowBatchReader.ReadDataStart()
                Dim rowCount As Integer = 0
                Dim allRowsReaded As Boolean = False
                ' The body always runs at least once, so a table with zero rows still makes
                ' one read before the loop ends.
                Do
                    context.CancellationToken.ThrowIfCancellationRequested()
                    allRowsReaded = rowBatchReader.ReadDataNextRows(batchSize)
                    ' This is the number of rows read before the current batch. Example: with
                    ' a batch size of 100, after the second read the reader counts 200 and the
                    ' table holds 100, so progress for this batch runs from 101 to 200.
                    Dim totalRows As Integer = rowBatchReader.CountOfReadedRows - rowBatchReader.DataTable.Rows.Count
                    rowCount = 0
                    For Each row As DataRow In rowBatchReader.DataTable.Rows
                        context.CancellationToken.ThrowIfCancellationRequested()

                        ' Row values are read by column name; parameters are addressed by position, as
                        ' the positional ? placeholders of ODBC need (parameter i belongs to column i).
                        For Each column In table
                            dbCommand.Parameters(column.Index).Value = row(column.ColumnName)
                        Next

                        ' A single top-level identity primary key can be mapped back into the dump session.
                        ' Other keys use the ordinary command path.
                        ExecuteImportCommand(dataFile, table, row, dbCommand)
                        rowCount += 1
                        ' Progress is cumulative across batches and is reported once per
                        ' executed row.
                        reportRowProgress?.Invoke(totalRows + rowCount)
                    Next
                Loop While Not allRowsReaded
                rowBatchReader.ReadDataEnd()
            End Using
        End Using
    End Sub

    Private Sub ExecuteImportCommand(dataFile As DumpReader, table As DumpTable, row As DataRow, cmd As IDbCommand)
        ' Generated identity values are captured only for a single top-level generated PK.
        If strategy.CapturesGeneratedIdentity(table) Then
            ' The new key is taken from the first value of the command result. Old and new
            ' keys are stored as strings, and a pair is recorded only when both are non-blank.
            Dim oldId As String = Convert.ToString(row(table.PrimaryKey(0)))
            Dim newId As String = Convert.ToString(cmd.ExecuteScalar())
            If Not String.IsNullOrWhiteSpace(oldId) AndAlso Not String.IsNullOrWhiteSpace(newId) Then
                ImportGeneratedKeyMap.AddGeneratedKey(dataFile, table.TableName, table.PrimaryKey(0), oldId, newId)
            End If
        Else
            cmd.ExecuteNonQuery()
        End If
    End Sub

End Class
