Imports System.IO
Imports System.Threading
Imports Ixtelix.Data.Core
Imports Ixtelix.Data.Info
Imports Ixtelix.Core.Logging

''' <summary>
''' Represents the mutable state of one import run.
''' </summary>
''' <remarks>
''' <see cref="ImportCommand"/> owns orchestration, while phase helpers own their detailed loops.
''' The context owns shared state such as transaction status, row counts, and open readers.
''' </remarks>
Friend NotInheritable Class ImportRunContext
    Implements IDisposable

    Private disposedValue As Boolean
    ''' <summary>
    ''' This stays False when the provider does not support transactions, which makes Commit and
    ''' Rollback no-ops.
    ''' </summary>
    Private transactionStarted As Boolean
    ''' <summary>
    ''' Set after a commit or a completed rollback, so neither runs twice for the same
    ''' transaction.
    ''' </summary>
    Private transactionCompleted As Boolean
    ''' <summary>
    ''' Holds per-run answers keyed by table name, compared case-insensitively.
    ''' </summary>
    Private ReadOnly targetTableHasRowsCache As Dictionary(Of String, Boolean) =
        New Dictionary(Of String, Boolean)(StringComparer.CurrentCultureIgnoreCase)

    ''' <summary>
    ''' Creates a context for one import run.
    ''' </summary>
    ''' <param name="request">Import request that defines source, target, load type, and selection rules.</param>
    ''' <param name="dumpFilePath">Fully resolved dump file path used for this run.</param>
    ''' <param name="log">Diagnostic logger that records the current process state.</param>
    ''' <param name="ct">Cancellation token that must be checked by the import phases.</param>
    Friend Sub New(request As ImportRequest, dumpFilePath As String, log As Core.Logging.SimpleLoggerBase, ct As CancellationToken)
        If request Is Nothing Then Throw New ArgumentNullException("request")
        If String.IsNullOrWhiteSpace(dumpFilePath) Then Throw New ArgumentException(GlobalStrings.ErrFilePathIsEmpty, "dumpFilePath")

        _Request = request
        _DumpFilePath = dumpFilePath
        _Log = If(log, DbExpImpLogging.Log)
        _CancellationToken = ct
        _ConnectionRequest = request.Connection
        _Provider = request.Connection.Provider
        _LoadType = request.LoadType
    End Sub

    ''' <summary>
    ''' Gets the original import request.
    ''' </summary>
    Friend ReadOnly Property Request As ImportRequest

    ''' <summary>
    ''' Gets the target database connection request.
    ''' </summary>
    Friend ReadOnly Property ConnectionRequest As DbConnectionRequest

    ''' <summary>
    ''' Gets the source dump file path.
    ''' </summary>
    Friend ReadOnly Property DumpFilePath As String

    ''' <summary>
    ''' Gets the diagnostic logger.
    ''' </summary>
    Friend ReadOnly Property Log As SimpleLoggerBase

    ''' <summary>
    ''' Gets the cancellation token for the run.
    ''' </summary>
    Friend ReadOnly Property CancellationToken As CancellationToken

    ''' <summary>
    ''' Gets the resolved database provider.
    ''' </summary>
    Friend ReadOnly Property Provider As ProviderName

    ''' <summary>
    ''' Gets the effective default load type.
    ''' </summary>
    Friend ReadOnly Property LoadType As LoadType

    ''' <summary>
    ''' Opens database and dump file resources for the import run.
    ''' </summary>
    ''' <remarks>
    ''' The database context is opened before the dump is loaded.
    ''' </remarks>
    Friend Sub Open()
        If Provider = Nothing Then Throw New InvalidOperationException(GlobalStrings.ErrProviderMissing)
        If ConnectionRequest Is Nothing Then Throw New InvalidOperationException(GlobalStrings.ErrDatabaseConnectionMissing)
        If String.IsNullOrWhiteSpace(DumpFilePath) Then Throw New InvalidOperationException(GlobalStrings.ErrDumpFilePathValueMissing)
        If Not File.Exists(DumpFilePath) Then Throw New FileNotFoundException(String.Format(GlobalStrings.ErrFileNotFound, DumpFilePath))

        DatabaseContext = New DbExpImpDatabaseContext(ConnectionRequest, True, False)
        DatabaseInfo = DatabaseContext.DatabaseInfo

        ' Only DumpFile is disposed later; DumpReader is taken from it and is not disposed
        ' separately.
        DumpFile = New DumpFile(DumpFilePath, False)
        DumpReader = DumpFile.DumpReader
    End Sub

    ''' <summary>
    ''' Starts the target database transaction when the provider supports it.
    ''' </summary>
    ''' <remarks>
    ''' Providers that cannot use transactions can still run without rollback support.
    ''' </remarks>
    Friend Sub BeginTransaction()
        EnsureDatabaseContext()

        Try
            DatabaseContext.BeginTransaction()
            transactionStarted = True
        Catch ex As NotSupportedException
            Log.Warning(GlobalStrings.MsgProviderDoesNotSupportTransactions)
            transactionStarted = False
        End Try
    End Sub

    ''' <summary>
    ''' Commits the active target database transaction.
    ''' </summary>
    ''' <remarks>
    ''' A successful commit means the import changes are complete and must not be rolled back again.
    ''' </remarks>
    Friend Sub Commit()
        If transactionStarted AndAlso Not transactionCompleted Then
            Try
                DatabaseContext.CommitTransaction()
                transactionCompleted = True
            Catch ex As Exception
                ' After a failed commit the target state is unknown. transactionCompleted
                ' stays False, so Dispose still attempts a rollback.
                Throw New InvalidOperationException(GlobalStrings.ErrDatabaseCommitFailedUnknownTargetState, ex)
            End Try
        End If
    End Sub

    ''' <summary>
    ''' Rolls back the active target database transaction.
    ''' </summary>
    ''' <remarks>
    ''' This method is safe to call after a failed or cancelled run; only an uncompleted transaction is rolled back.
    ''' </remarks>
    Friend Sub Rollback()
        If transactionStarted AndAlso Not transactionCompleted Then
            DatabaseContext?.RollbackTransaction()
            ' If the rollback throws, this flag stays False and Dispose tries again.
            transactionCompleted = True
        End If
    End Sub

    ''' <summary>
    ''' Rolls back an unfinished import run after cancellation has been observed.
    ''' </summary>
    ''' <returns>False to preserve the existing cancellation return convention of the import pipeline.</returns>
    Friend Function Cancel() As Boolean
        Rollback()
        Return False
    End Function

    ''' <summary>
    ''' Determines whether overwrite can truncate the full target table instead of deleting selected rows.
    ''' </summary>
    Friend Function IsFullOverwrite(table As DumpTable) As Boolean
        If table Is Nothing Then Throw New ArgumentNullException("table")

        ' Only Overwrite can truncate; every other load type keeps existing target rows.
        If GetEffectiveLoadType(table) <> LoadType.Overwrite Then Return False

        Dim importSelection = table.GetImportSelection()
        ' No selection, or a blank Where, replaces the whole table. A filter means only
        ' matching rows may be deleted.
        Return importSelection Is Nothing OrElse String.IsNullOrWhiteSpace(importSelection.Where)
    End Function

    ''' <summary>
    ''' Gets the effective load type for one table.
    ''' </summary>
    ''' <remarks>
    ''' Parameter file import selections can override the global request load type for individual tables.
    ''' This routing is needed for selective targeted inserts and deletes.
    ''' </remarks>
    Friend Function GetEffectiveLoadType(table As DumpTable) As LoadType
        If table Is Nothing Then Throw New ArgumentNullException("table")

        Dim importSelection = table.GetImportSelection()

        ' A selection without its own LoadType falls back to the load type of the request.
        If importSelection?.LoadType IsNot Nothing Then
            Return importSelection.LoadType.Value
        End If

        Return LoadType
    End Function

    ''' <summary>
    ''' Determines whether the target table contains at least one row.
    ''' </summary>
    ''' <remarks>
    ''' Update import routes can skip empty selected full overwrite tables, because truncate already cleared them.
    ''' Result is cached for the current import run to avoid repeated target database round trips.
    ''' </remarks>
    Friend Function TargetTableHasRows(table As DumpTable) As Boolean
        If table Is Nothing Then Throw New ArgumentNullException("table")

        EnsureDatabaseContext()

        Dim hasRows As Boolean
        ' This class never invalidates the cache, so rows written to the target later in the
        ' run do not change the cached answer.
        If targetTableHasRowsCache.TryGetValue(table.TableName, hasRows) Then
            Return hasRows
        End If

        Using command = DatabaseContext.CreateCommand(30)
            command.CommandText = String.Format("SELECT TOP 1 1 FROM [{0}]", table.TableName.Replace("]", "]]"))

            Dim value = command.ExecuteScalar()
            ' For an empty table, ExecuteScalar returns Nothing. Any row returns the constant
            ' 1.
            hasRows = value IsNot Nothing AndAlso Not Convert.IsDBNull(value)
            ' Add is reached only on a cache miss, so the key cannot already be present.
            targetTableHasRowsCache.Add(table.TableName, hasRows)
            Return hasRows
        End Using
    End Function

    Friend Property DatabaseContext As DbExpImpDatabaseContext


    Friend Property DatabaseInfo As DatabaseInfo

    Friend Property DumpFile As DumpFile

    Friend Property DumpReader As DumpReader

    Private Sub EnsureDatabaseContext()
        If DatabaseContext Is Nothing Then Throw New InvalidOperationException(GlobalStrings.ErrImportRunContextNotOpened)
    End Sub

    ''' <summary>
    ''' Rolls back first, while the connection is still open, then closes the dump file and the
    ''' database context.
    ''' </summary>
    Private Sub Dispose(disposing As Boolean)
        If Not disposedValue Then
            If disposing Then
                Try
                    If transactionStarted AndAlso Not transactionCompleted Then
                        Rollback()
                    End If
                Finally
                    DumpFile?.Dispose()
                    DatabaseContext?.Dispose()
                End Try
            End If

            disposedValue = True
        End If
    End Sub

    Public Sub Dispose() Implements IDisposable.Dispose
        ' Ändern Sie diesen Code nicht. Fügen Sie Bereinigungscode in der Methode "Dispose(disposing As Boolean)" ein.
        Dispose(disposing:=True)
        GC.SuppressFinalize(Me)
    End Sub

End Class
