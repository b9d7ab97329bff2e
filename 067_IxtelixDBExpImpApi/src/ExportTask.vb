' Runs a whole export into one dump. ExportTables opens a DumpExportWriter and writes the header.
' For each selected table it reads the row count, reports the table start, writes the schema and
' hands the rows to an ExportTableDataWriter. Row progress flows back through ReportRowProgress
' into the shared progress reporter, whose main count is the table index and whose sub count is
' the row index. The cancellation token is checked between tables and for each row, and throws
' OperationCanceledException instead of returning a result.
Imports System.Threading
Imports System.Data.Common
Imports Ixtelix.Data.Core.CoreEnums

Friend NotInheritable Class ExportTask

    Friend Sub New(request As ExportRequest, databaseContext As DbExpImpDatabaseContext, exportDirectory As String,
                   progress As IProgress(Of ExportImportProgress), log As Ixtelix.Core.Logging.SimpleLoggerBase, Optional ct As CancellationToken = Nothing)

        If request Is Nothing Then Throw New ArgumentNullException(NameOf(request))
        If databaseContext Is Nothing Then Throw New ArgumentNullException(NameOf(databaseContext))
        If String.IsNullOrWhiteSpace(exportDirectory) Then Throw New ArgumentException(GlobalStrings.ErrFilePathIsEmpty, NameOf(exportDirectory))

        Me.request = request
        Me.databaseContext = databaseContext
        Me.exportDirectory = exportDirectory
        Me.log = log
        ' An omitted token is the default CancellationToken, which never signals cancellation.
        cancellationToken = ct
        progressReporter = New ExportImportProgressReporter(progress) With {
            .Phase = ExportImportPhase.ProcessingRows,
            .ProgressTextFormat = GlobalStrings.ProgressExportTable,
            .SubProgressTextFormat = GlobalStrings.ProgressExportRow
        }
    End Sub

    Private ReadOnly Property IsCancellationRequested As Boolean
        Get
            Return cancellationToken.IsCancellationRequested
        End Get
    End Property


    Friend Function ExportTables(selectedItems As TableSelectionStateCollection, callbacks As ExportTaskCallbacks, initialCountAllData As Integer) As ExportTaskResult
        ' initialCountAllData lets the row total continue from an earlier count, and the result
        ' reports the sum.
        Dim countAllData = initialCountAllData
        Dim exportedTableCount As Integer
        ' Replacing a missing callbacks object lets the later ?.Invoke calls on its properties run
        ' without null checks.
        If callbacks Is Nothing Then callbacks = New ExportTaskCallbacks

        ' Using disposes the writer on every exit, including the early return and cancellation
        ' exceptions.
        Using dumpWriter = CreateDumpWriter()
            dumpWriter.WriteDocumentHeader()

            'Exportiere die Daten in einer Schleife
            'Initialisiere die Progress-Klasse
            progressReporter.MaxCount = selectedItems.Count
            progressReporter.CurrentCount = 0

            For Each forEachTableState In selectedItems
                cancellationToken.ThrowIfCancellationRequested()
                ' Counted before the table is exported, so an early failed result includes the
                ' table that failed.
                exportedTableCount += 1

                Dim rowCount = databaseContext.GetRowCount(forEachTableState)
                ReportTableStart(forEachTableState, rowCount, exportedTableCount, selectedItems.Count, callbacks)
                'Die Schemadaten der Tabellen exportieren
                dumpWriter.WriteTableSchema(forEachTableState.TableName)
                ' A False result ends the export at once with a failed result that carries the
                ' counts reached so far.
                If Not ExportTableRows(dumpWriter, forEachTableState, rowCount, countAllData, callbacks) Then
                    Return New ExportTaskResult(False, countAllData, exportedTableCount, dumpWriter.BinaryDataFileCount)
                End If
                cancellationToken.ThrowIfCancellationRequested()

                DbExpImpLogging.Log.Debug(String.Format(GlobalStrings.MsgExportedTable, forEachTableState.TableName))
            Next


            DbExpImpLogging.Log.Debug(GlobalStrings.MsgFinishAsyncTaskExport)

            'Wenn Argumente ohne Wert exportiert werden sollen
            If selectedItems.ContainsArgumentSelections Then
                ' Table names are written only after all table data, and only when the selection
                ' contains argument selections.
                dumpWriter.WriteTableNames(selectedItems)
            End If

            Return New ExportTaskResult(True, countAllData, exportedTableCount, dumpWriter.BinaryDataFileCount)
        End Using
    End Function


Private Sub ReportTableStart(table As TableSelectionState, rowCount As Integer, exportedTableCount As Integer, selectedItemCount As Integer, callbacks As ExportTaskCallbacks)
' An empty table still gets a sub maximum of 1; for example, rowCount 0 gives 1.
progressReporter.SubMaxCount = Math.Max(rowCount, 1)
progressReporter.SubCurrentCount = 0
progressReporter.Report(table.TableName, exportedTableCount, Nothing, selectedItemCount, -1, Nothing, table.TableName, 0, Nothing, progressReporter.SubMaxCount, -1, Nothing)
callbacks.ReportTable?.Invoke(table.TableName, rowCount, exportedTableCount, selectedItemCount)
DbExpImpLogging.Log.Info(String.Format(GlobalStrings.MsgExportingTable, table.TableName, rowCount))
End Sub

    Private Function ExportTableRows(dumpWriter As DumpExportWriter, table As TableSelectionState, rowCount As Integer, ByRef countAllData As Integer, callbacks As ExportTaskCallbacks) As Boolean
        Dim tableDataWriter = New ExportTableDataWriter(databaseContext, dumpWriter)
        ' HasLegacyLineEncryption becomes the crypted flag. rowCount is the expected total the
        ' writer uses to shrink its flush and report intervals near the end of the table.
        Return tableDataWriter.ExportRows(table, rowCount, countAllData, request.HasLegacyLineEncryption, AddressOf ReportRowProgress, cancellationToken, callbacks.SetCurrentDataReader)
    End Function

Private Sub ReportRowProgress(countData As Integer)
' Only the per-table row count carries a value here; every other argument is passed as Nothing or
' -1.
progressReporter.Report(Nothing, -1, Nothing, -1, -1, Nothing, Nothing, countData, Nothing, -1, -1, Nothing)
End Sub

Private Function CreateDumpWriter() As DumpExportWriter
Return New DumpExportWriter(exportDirectory, request, databaseContext)
End Function

Private ReadOnly request As ExportRequest
    Private ReadOnly databaseContext As DbExpImpDatabaseContext
    Private ReadOnly exportDirectory As String
    Private ReadOnly log As Ixtelix.Core.Logging.SimpleLoggerBase
    Private ReadOnly progressReporter As ExportImportProgressReporter
    Private ReadOnly cancellationToken As CancellationToken

End Class
