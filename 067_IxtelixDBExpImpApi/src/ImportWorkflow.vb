' Runs a dump import from start to finish. It picks and clears a working directory. An encrypted
' container is decrypted to a temporary zip and extracted, a plain zip is extracted directly, and
' any other file is read from its own directory. The dump marker is then checked. If the requested
' table selection differs from the tables in data_dmp.txt, a filtered dump is written and imported
' instead. The import task runs to completion, and only after it succeeds are additional content
' directories copied out, with each existing destination root zipped to a backup first. Callbacks
' report each stage, the cancellation token is checked between steps, and the Finally block tries
' to delete the working directory, logging any failure there.
Imports System.IO.Compression
Imports Ixtelix.Core.Logging
Imports Ixtelix.Data.Core
Imports Ixtelix.Data.Info

''' <summary>
''' Holds only shared members, and the private constructor keeps it from being instantiated.
''' </summary>
Friend NotInheritable Class ImportWorkflow

  Private Sub New()
  End Sub

  ''' <summary>
  ''' Logs and rethrows every failure, so a returned result always means the import and the
  ''' additional content copy both finished.
  ''' </summary>
  Friend Shared Function Run(request As ImportRequest,
                             progress As IProgress(Of ExportImportProgress),
                             log As SimpleLoggerBase,
                             callbacks As ImportWorkflowCallbacks,
                             Optional ct As Threading.CancellationToken = Nothing) As ImportWorkflowResult
    ' Starts False, and PrepareImportFilter sets it True when it writes a filtered dump; the flag
    ' then decides which dump file the import task reads.
    Dim filterActive As Boolean
    If request Is Nothing Then
      Throw New ArgumentNullException(NameOf(request))
    End If

    ' Validation runs before any directory is cleared or the archive is opened, so a bad request
    ' leaves the file system untouched.
    request.Validate()
    ' The callback object itself must not be Nothing, because the later ?.Invoke calls only guard
    ' the delegates it holds.
    If callbacks Is Nothing Then callbacks = New ImportWorkflowCallbacks()
    ' Any logger that is not a DbExpImpLogger, or a missing logger, is replaced with the shared
    ' import log before it reaches the import task.
    If log Is Nothing OrElse Not TypeOf log Is DbExpImpLogger Then log = DbExpImpLogging.Log
    ' Extraction, the temporary decrypted zip and final cleanup all use this one directory.
    Dim tempDirectory As String = GetWorkingDirectory(request)
    Dim importRootDirectory As String = tempDirectory
    Dim timer As Stopwatch = Stopwatch.StartNew()
    ' The encrypted check comes first, and the zip check runs only when it fails; a file that is
    ' neither is treated as an unpacked dump file.
    Dim archiveIsEncryptedContainer As Boolean = DumpEncryptionContainer.IsEncryptedFile(request.ArchivePath)
    Dim archiveIsZip As Boolean = Not archiveIsEncryptedContainer AndAlso DumpFile.IsArchiveFile(request.ArchivePath)

    ' The run scope covers the whole import, including cleanup and the exception logging.
    Using DbExpImpLogging.BeginRun()

      ' A lock is taken only for archives that will be decrypted or extracted. For a plain dump
      ' this returns Nothing, and the Using block then does nothing. The lock is released only
      ' after the Finally cleanup.
      Using archiveLock As IO.FileStream = OpenStableInputReadLock(request.ArchivePath, archiveIsEncryptedContainer OrElse archiveIsZip)
        Try
          ' Cancellation is checked before the working directory is deleted, so a token that was
          ' cancelled early removes nothing.
          ct.ThrowIfCancellationRequested()

          LogStart(request)
          DbExpImpLogging.Log.Info(String.Format(GlobalStrings.MsgTempDirectoryDeleteStarted, importRootDirectory))
          ' The working directory is cleared before extraction, so leftovers from an earlier run
          ' can't be seen as dump content or flagged as unknown archive content.
          FileSystemHelper.DeleteDirectoryForce(importRootDirectory, True)
          DbExpImpLogging.Log.Info(String.Format(GlobalStrings.MsgTempDirectoryDeleteCompleted, importRootDirectory))

          Dim dmpDirectoryName As String

          If archiveIsEncryptedContainer Then
            ' An encrypted container can't be opened without the password from the request's
            ' Encryption settings.
            If request.Encryption Is Nothing Then
              Throw New InvalidOperationException(GlobalStrings.ErrEncryptedDumpRequiresEncryptionRequest)
            End If
            DbExpImpLogging.Log.Info(String.Format(GlobalStrings.MsgImportArchiveExtractionStarted, request.ArchivePath))
            callbacks.ReportExtractStart?.Invoke(request.ArchivePath)
            ' The GUID in "N" format (32 hex digits) keeps the temporary zip name unique. The file
            ' sits in the working directory, so the Finally cleanup removes it.
            Dim tempArchivePath As String = IO.Path.Combine(tempDirectory, Guid.NewGuid.ToString("N") & ".zip")
            DumpEncryptionContainer.DecryptToZipFile(request.ArchivePath, tempArchivePath, request.Encryption.Password, ct)
            ' Checked between decryption and extraction, because either step can be long.
            ct.ThrowIfCancellationRequested()
            ' Extraction returns the directory that holds the dump files, and the rest of the run
            ' reads from there.
            dmpDirectoryName = DumpArchiveExtractor.ExtractToDirectory(tempArchivePath, importRootDirectory, callbacks.ReportExtractFile, ct)
          ElseIf archiveIsZip Then
            DbExpImpLogging.Log.Info(String.Format(GlobalStrings.MsgImportArchiveExtractionStarted, request.ArchivePath))
            callbacks.ReportExtractStart?.Invoke(request.ArchivePath)
            ct.ThrowIfCancellationRequested()
            dmpDirectoryName = DumpArchiveExtractor.ExtractToDirectory(request.ArchivePath, importRootDirectory, callbacks.ReportExtractFile, ct)
          Else
            ' No extraction happens here. The dump is read beside the input file, and only the
            ' filter file may be written into that directory.
            dmpDirectoryName = IO.Path.GetDirectoryName(request.ArchivePath)
          End If
          ' Completion is logged only when something was actually extracted.
          If archiveIsEncryptedContainer OrElse archiveIsZip Then
            DbExpImpLogging.Log.Info(String.Format(GlobalStrings.MsgImportArchiveExtractionCompleted, dmpDirectoryName))
          End If
          DbExpImpLogging.Log.Info(GlobalStrings.MsgImportPreparingData)
          callbacks.ReportPrepareDataStart?.Invoke(dmpDirectoryName)
          ' A missing or unreadable marker throws, and the general handler below logs that failure
          ' as fatal.
          If Not DumpExtractedFiles.HasReadableDataDumpMarker(dmpDirectoryName, filterActive, request.HasLegacyLineEncryption) Then
            Throw New InvalidOperationException(GlobalStrings.ErrInvalidDumpData)
          End If

          ' Unknown content only produces warnings. This runs before PrepareImportFilter, so
          ' data_dmp_filter.txt, which is not a known root name, does not exist yet and is not
          ' reported.
          WarnAboutUnrequestedAdditionalContent(request, dmpDirectoryName)
          ' The returned selection is discarded; only the ByRef flag is used.
          PrepareImportFilter(request, dmpDirectoryName, filterActive, callbacks)

          ' For example, selecting tables A and B from a dump that also holds C sets the flag, and
          ' the import reads data_dmp_filter.txt instead of data_dmp.txt.
          Dim dataDmpFileName As String = IO.Path.Combine(dmpDirectoryName, If(filterActive, "data_dmp_filter.txt", "data_dmp.txt"))
          Dim importTask = New ImportTask(request, dataDmpFileName, progress, log, ct)
          ' The asynchronous import is blocked on here. GetAwaiter().GetResult() rethrows the
          ' task's own exception rather than an AggregateException, so the Catch clauses below see
          ' the real type.
          Dim dumpResult As ImportTaskResult = importTask.StartImp().GetAwaiter().GetResult
          ' A cancellation that arrives during the import still stops the run before any
          ' additional content is copied.
          ct.ThrowIfCancellationRequested()
          If Not dumpResult.IsSuccessful Then Throw New InvalidOperationException(GlobalStrings.MsgImportUnsuccessful)
          ' Runs only after a successful import, so a copy failure surfaces as a thrown exception
          ' even though the database data is already in place.
          CopyAdditionalContent(request, dmpDirectoryName, callbacks, ct)
          DbExpImpLogging.Log.Debug(String.Format(GlobalStrings.MsgImported, GlobalStrings.MsgImportSucceeded))
          ' The additional content figure is the number of requested items, not the number of
          ' files copied.
          Return ImportWorkflowResult.Succeeded(dumpResult.ImportedTableCount,
                                                dumpResult.ImportedRowCount,
                                                dumpResult.SkippedTableCount,
                                                dumpResult.ImportedBinaryFileCount,
                                                request.AdditionalContents.Count,
                                                dumpResult.ReferentialCleanupDeletedRowCount)

        Catch canceledEx As OperationCanceledException
          ' This clause must come before the general Exception clause. Otherwise cancellation
          ' would be logged as a fatal failure.
          DbExpImpLogging.Log.Info(GlobalStrings.MsgImportCanceled)
          Throw

        Catch ex As Exception
          ' The exception is logged once here and rethrown unchanged to the caller.
          DbExpImpLogging.Log.Fatal(GlobalStrings.MsgImportUnsuccessful, ex)
          Throw

        Finally
          ' Runs on success, cancellation and failure alike, so the total time is always logged.
          timer.Stop()
          DbExpImpLogging.Log.Info(String.Format(GlobalStrings.MsgTotalTime, DbExpImpTextConversion.FormatDuration(timer.Elapsed)))
          ' Uses the Try variant so that a cleanup error can't replace the result being returned
          ' or the exception being thrown.
          TryDeleteTempDirectory(tempDirectory, callbacks)
        End Try
      End Using

    End Using

  End Function

  ''' <summary>
  ''' An empty selection means every table is imported: the function returns before reading the dump
  ''' and leaves the flag untouched. The flag is only ever set to True here.
  ''' </summary>
  Private Shared Function PrepareImportFilter(request As ImportRequest,
                                              importDirectory As String,
                                              ByRef filterActive As Boolean,
                                              callbacks As ImportWorkflowCallbacks) As TableSelectionStateCollection
    Dim tableList As TableSelectionStateCollection = RequestTableSelectionMapper.ToStateCollection(request, TableSelectionSource.Argument)
    If tableList.Count = 0 Then Return tableList

    Dim dataDumpTableNames() As String
    ' Table names always come from the unfiltered data_dmp.txt. The reader is disposed before the
    ' filter service writes its output.
    Using fileManager = New DumpFile(IO.Path.Combine(importDirectory, "data_dmp.txt"), False)
      dataDumpTableNames = fileManager.DumpReader.Tables.Select(Function(table As DumpTable) table.TableName).ToArray()
    End Using

    ' The filter is written only when the selection differs from what the dump already holds,
    ' which saves rewriting a dump that is already correctly filtered.
    If IsImportFilterRequired(tableList, dataDumpTableNames) Then
      ImportFilterService.CreateFilteredDataDump(request, importDirectory, tableList, callbacks.ReportFilterTable)
      filterActive = True
    End If

    Return tableList
  End Function

  ''' <summary>
  ''' Compares the selection with the dump's table names. The count is checked first, and then each
  ''' selected name must be found in the dump, ignoring case. For example, selection {Orders, Items}
  ''' against dump {ORDERS, items} returns False, while {Orders} against {Orders, Items} returns
  ''' True on the count.
  ''' </summary>
  Private Shared Function IsImportFilterRequired(tableList As TableSelectionStateCollection, dumpTableNames As IEnumerable(Of String)) As Boolean
    If tableList Is Nothing OrElse tableList.Count = 0 Then
      Return False
    End If

    ' With no table names to compare against, filtering is assumed to be needed.
    If dumpTableNames Is Nothing Then
      Return True
    End If

    Dim importedTableNames = dumpTableNames.ToList()
    If Not tableList.Count = importedTableNames.Count Then
      Return True
    End If

    For Each tableConfig As TableSelectionState In tableList
      If Not importedTableNames.Any(Function(tableName) String.Equals(tableName, tableConfig.TableName, StringComparison.OrdinalIgnoreCase)) Then
        Return True
      End If
    Next

    Return False
  End Function

  ''' <summary>
  ''' Looks only at the top level of the dump directory. A top-level file or directory that is
  ''' neither a dump file nor the root of a requested additional content item is logged and
  ''' otherwise left alone.
  ''' </summary>
  Private Shared Sub WarnAboutUnrequestedAdditionalContent(request As ImportRequest,
                                                           importDirectory As String)
    Dim knownContentRoots As New HashSet(Of String)(StringComparer.OrdinalIgnoreCase)
    For Each additionalContent In request.AdditionalContents
      Dim rootName As String = GetAdditionalContentRootName(additionalContent)
      If Not String.IsNullOrWhiteSpace(rootName) Then
        knownContentRoots.Add(rootName)
      End If
    Next

    For Each fileName In IO.Directory.GetFiles(importDirectory)
      Dim rootName As String = IO.Path.GetFileName(fileName)
      If Not IsKnownRootContent(rootName) AndAlso Not knownContentRoots.Contains(rootName) Then
        DbExpImpLogging.Log.WarningFormat(GlobalStrings.MsgUnknownAdditionalArchiveContentIgnored, rootName)
      End If
    Next

    For Each subdirectoryName In IO.Directory.GetDirectories(importDirectory)
      Dim rootName As String = New IO.DirectoryInfo(subdirectoryName).Name
      If Not IsKnownRootContent(rootName) AndAlso Not knownContentRoots.Contains(rootName) Then
        DbExpImpLogging.Log.WarningFormat(GlobalStrings.MsgUnknownAdditionalArchiveContentIgnored, rootName)
      End If
    Next
  End Sub

  ''' <summary>
  ''' RootArchiveDirectory takes priority over ArchivePath when it is set, and an item with neither
  ''' gives Nothing and is not added to the known roots.
  ''' </summary>
  Private Shared Function GetAdditionalContentRootName(content As AdditionalContent) As String
    If content Is Nothing Then Return Nothing

    If Not String.IsNullOrWhiteSpace(content.RootArchiveDirectory) Then
      Return GetArchiveRootName(content.RootArchiveDirectory)
    End If

    Return GetArchiveRootName(content.ArchivePath)
  End Function

  Private Shared Function GetArchiveRootName(archivePath As String) As String
    If String.IsNullOrWhiteSpace(archivePath) Then Return Nothing

    ' Backslashes are turned into slashes and outer slashes are removed before splitting. For
    ' example, "\Docs\Img\a.png" becomes "Docs/Img/a.png", whose first segment is "Docs". A path
    ' made only of separators becomes empty and gives Nothing.
    Dim normalizedPath As String = archivePath.Replace("\"c, "/"c).Trim("/"c)
    If normalizedPath.Length = 0 Then Return Nothing
    Return normalizedPath.Split("/"c)(0)
  End Function

  Private Shared Function IsKnownRootContent(rootName As String) As Boolean
    ' A blank name counts as known so that it never causes a warning. The four names below are the
    ' dump's own files and binary folder, compared without case.
    If String.IsNullOrWhiteSpace(rootName) Then Return True
    Return String.Equals(rootName, "data_dmp.txt", StringComparison.OrdinalIgnoreCase) OrElse
           String.Equals(rootName, "table_names.txt", StringComparison.OrdinalIgnoreCase) OrElse
           String.Equals(rootName, "data_sta.txt", StringComparison.OrdinalIgnoreCase) OrElse
           String.Equals(rootName, "BinaryData", StringComparison.OrdinalIgnoreCase)
  End Function

  ''' <summary>
  ''' Per-file tallies. Each factory returns a count of exactly one, and Add sums another result
  ''' into this one, ignoring Nothing.
  ''' </summary>
  Private NotInheritable Class AdditionalContentCopyResult
    Friend Property CopiedFileCount As Integer
    Friend Property ReplacedFileCount As Integer
    Friend Property SkippedFileCount As Integer

    Friend Shared Function Copied() As AdditionalContentCopyResult
      Return New AdditionalContentCopyResult() With {.CopiedFileCount = 1}
    End Function

    Friend Shared Function Replaced() As AdditionalContentCopyResult
      Return New AdditionalContentCopyResult() With {.ReplacedFileCount = 1}
    End Function

    Friend Shared Function Skipped() As AdditionalContentCopyResult
      Return New AdditionalContentCopyResult() With {.SkippedFileCount = 1}
    End Function

    Friend Sub Add(other As AdditionalContentCopyResult)
      If other Is Nothing Then Return

      CopiedFileCount += other.CopiedFileCount
      ReplacedFileCount += other.ReplacedFileCount
      SkippedFileCount += other.SkippedFileCount
    End Sub
  End Class

  ''' <summary>
  ''' Plans run in order, and the backup roots are computed once before any copying. A failure or
  ''' cancellation is logged with the plan's names and rethrown, which stops the remaining plans;
  ''' files copied by earlier plans stay in place.
  ''' </summary>
  Private Shared Sub CopyAdditionalContent(request As ImportRequest,
                                           dumpRootDirectoryName As String,
                                           callbacks As ImportWorkflowCallbacks,
                                           ct As Threading.CancellationToken)
    Dim copyPlans As List(Of DumpAdditionalContentCopyPlan) = DumpAdditionalContentCopyPlanner.CreateImportPlans(request, dumpRootDirectoryName)
    Dim targetBackupRootDirectories As ISet(Of String) = GetTargetBackupRootDirectories(copyPlans)
    Dim backedUpDirectories As New HashSet(Of String)(StringComparer.OrdinalIgnoreCase)

    For Each copyPlan As DumpAdditionalContentCopyPlan In copyPlans
      Try
        ct.ThrowIfCancellationRequested()
        DbExpImpLogging.Log.InfoFormat(GlobalStrings.MsgAdditionalContentCopyStarted, copyPlan.ArchiveDirectoryName, copyPlan.DestinationDirectoryName)

        Dim summary As New AdditionalContentCopyResult

        ' With explicit files, each listed file goes through CopyFile. Otherwise the whole source
        ' directory is copied.
        If copyPlan.HasExplicitFiles Then
          callbacks.ReportCopyDirectoryStart?.Invoke(copyPlan.SourceDirectoryName)
          ' The backup is taken before the first file reaches this destination. It is made at
          ' most once per directory, and only for the root chosen above that holds it.
          CreateTargetDirectoryBackup(copyPlan.DestinationDirectoryName, backedUpDirectories, targetBackupRootDirectories)
          For Each sourceFileName As String In copyPlan.Files
            ct.ThrowIfCancellationRequested()
            summary.Add(CopyFile(sourceFileName, copyPlan))
          Next
        Else
          callbacks.ReportCopyDirectoryStart?.Invoke(copyPlan.SourceDirectoryName)
          CreateTargetDirectoryBackup(copyPlan.DestinationDirectoryName, backedUpDirectories, targetBackupRootDirectories)
          summary.Add(CopyDirectory(copyPlan, ct))
        End If

        DbExpImpLogging.Log.InfoFormat(GlobalStrings.MsgAdditionalContentCopyCompleted, copyPlan.ArchiveDirectoryName, summary.CopiedFileCount, summary.ReplacedFileCount, summary.SkippedFileCount)

      Catch ocx As OperationCanceledException
        ' Logged as a warning because the import itself has already finished when this happens.
        DbExpImpLogging.Log.WarningFormat(GlobalStrings.MsgAdditionalContentCanceledAfterCommit, copyPlan.ArchiveDirectoryName, copyPlan.DestinationDirectoryName)
        Throw

      Catch ex As Exception
        DbExpImpLogging.Log.Fatal(String.Format(GlobalStrings.MsgAdditionalContentPublishAfterCommitFailed, copyPlan.ArchiveDirectoryName, copyPlan.DestinationDirectoryName))
        Throw

      End Try
    Next
  End Sub

  ''' <summary>
  ''' Chooses the outermost existing destinations. Paths are normalized, duplicates are removed, and
  ''' the rest are sorted shortest first so that a parent is always seen before its children.
  ''' </summary>
  Private Shared Function GetTargetBackupRootDirectories(copyPlans As IEnumerable(Of DumpAdditionalContentCopyPlan)) As ISet(Of String)
    Dim result As New HashSet(Of String)(StringComparer.OrdinalIgnoreCase)
    If copyPlans Is Nothing Then Return result

    ' Only destinations that exist at this point are eligible. A directory created later in the
    ' run has no root, so it is never backed up.
    Dim destinationDirectoryNames As IOrderedEnumerable(Of String) = copyPlans _
      .Where(Function(copyPlan As DumpAdditionalContentCopyPlan) copyPlan IsNot Nothing AndAlso
                                                                   Not String.IsNullOrWhiteSpace(copyPlan.DestinationDirectoryName) AndAlso
                                                                   IO.Directory.Exists(copyPlan.DestinationDirectoryName)) _
      .Select(Function(copyPlan As DumpAdditionalContentCopyPlan) NormalizeDirectoryName(copyPlan.DestinationDirectoryName)) _
      .Distinct(StringComparer.OrdinalIgnoreCase) _
      .OrderBy(Function(directoryName As String) directoryName.Length)

    For Each destinationDirectoryName As String In destinationDirectoryNames
      ' A path is skipped when it lies under a root already chosen. For example, with C:\Out and
      ' C:\Out\Docs only C:\Out is kept, but C:\Output is kept as well, because the prefix test
      ' needs a separator.
      If Not result.Any(Function(backupRootDirectory As String) IsSameOrChildDirectory(destinationDirectoryName, backupRootDirectory)) Then
        result.Add(destinationDirectoryName)
      End If
    Next

    Return result
  End Function

  ''' <summary>
  ''' Maps the destination to the chosen root that contains it and zips that root next to itself.
  ''' When no root set is given, the destination itself is backed up.
  ''' </summary>
  Private Shared Sub CreateTargetDirectoryBackup(destinationDirectoryName As String,
                                                 backedUpDirectories As ISet(Of String),
                                                 targetBackupRootDirectories As ISet(Of String))
    If String.IsNullOrWhiteSpace(destinationDirectoryName) OrElse
       Not IO.Directory.Exists(destinationDirectoryName) Then Return

    Dim normalizedDirectoryName As String = NormalizeDirectoryName(destinationDirectoryName)
    If targetBackupRootDirectories IsNot Nothing Then
      ' A destination under no chosen root gets no backup.
      Dim containingRootDirectory As String = targetBackupRootDirectories.FirstOrDefault(Function(backupRootDirectory As String) IsSameOrChildDirectory(normalizedDirectoryName, backupRootDirectory))
      If containingRootDirectory Is Nothing Then Return
      normalizedDirectoryName = containingRootDirectory
    End If
    ' HashSet.Add returns False for a root that was already recorded, so two plans under C:\Out
    ' make only one archive.
    If backedUpDirectories IsNot Nothing AndAlso Not backedUpDirectories.Add(normalizedDirectoryName) Then Return

    ' A directory with no derivable parent, such as a volume root, is not backed up.
    Dim parentDirectoryName As String = IO.Path.GetDirectoryName(normalizedDirectoryName)
    If String.IsNullOrWhiteSpace(parentDirectoryName) Then Return

    ' For example, C:\Out gives C:\Out_bak.zip. Any older archive with that name is deleted first,
    ' because CreateFromDirectory fails when the target already exists.
    Dim backupArchiveFileName As String = IO.Path.GetFileName(normalizedDirectoryName) & "_bak.zip"
    Dim backupArchivePath As String = IO.Path.Combine(parentDirectoryName, backupArchiveFileName)
    If IO.File.Exists(backupArchivePath) Then
      IO.File.Delete(backupArchivePath)
    End If

    ' Passing False stores the entries relative to the directory's contents, without the directory
    ' name as a top-level folder.
    ZipFile.CreateFromDirectory(normalizedDirectoryName, backupArchivePath, CompressionLevel.Optimal, False)
  End Sub

  ''' <summary>
  ''' Returns an absolute path without a trailing separator, for example "Out\" becomes
  ''' "C:\work\Out". This keeps the equality and prefix tests in IsSameOrChildDirectory consistent.
  ''' </summary>
  Private Shared Function NormalizeDirectoryName(directoryName As String) As String
    Return IO.Path.GetFullPath(directoryName).TrimEnd(IO.Path.DirectorySeparatorChar, IO.Path.AltDirectorySeparatorChar)
  End Function

  ''' <summary>
  ''' Both arguments are expected to be normalized. A trailing separator on the parent would double
  ''' the separator in the prefix and break the match.
  ''' </summary>
  Private Shared Function IsSameOrChildDirectory(directoryName As String, possibleParentDirectoryName As String) As Boolean
    If String.Equals(directoryName, possibleParentDirectoryName, StringComparison.OrdinalIgnoreCase) Then Return True

    ' Adding the separator keeps C:\Output from matching as a child of C:\Out.
    Dim possibleParentDirectoryPrefix As String = possibleParentDirectoryName & CStr(IO.Path.DirectorySeparatorChar)
    Return directoryName.StartsWith(possibleParentDirectoryPrefix, StringComparison.OrdinalIgnoreCase)
  End Function

  Private Shared Function CopyFile(sourceFileName As String,
                                   copyPlan As DumpAdditionalContentCopyPlan) As AdditionalContentCopyResult
    ' A plan's DestinationFileName, when set, replaces the default target, which is the
    ' destination directory plus the source file's name.
    Dim targetFileName As String = If(copyPlan.DestinationFileName, IO.Path.Combine(copyPlan.DestinationDirectoryName, IO.Path.GetFileName(sourceFileName)))

    ' When overwriting is off, an existing target is left alone and counted as skipped, without
    ' throwing.
    If IO.File.Exists(targetFileName) AndAlso Not copyPlan.OverwriteExisting Then
      DbExpImpLogging.Log.InfoFormat(GlobalStrings.MsgAdditionalContentFileSkipped, targetFileName)
      Return AdditionalContentCopyResult.Skipped()
    End If

    ' Existence is read before the copy, so the result can tell a replacement from a new file.
    Dim targetFileExisted As Boolean = IO.File.Exists(targetFileName)
    IO.Directory.CreateDirectory(IO.Path.GetDirectoryName(targetFileName))
    ' The target's parent directory has just been created, so a nested DestinationFileName still
    ' works.
    IO.File.Copy(sourceFileName, targetFileName, copyPlan.OverwriteExisting)

    If targetFileExisted Then
      DbExpImpLogging.Log.InfoFormat(GlobalStrings.MsgAdditionalContentFileReplaced, sourceFileName, targetFileName)
      Return AdditionalContentCopyResult.Replaced()
    End If

    DbExpImpLogging.Log.InfoFormat(GlobalStrings.MsgAdditionalContentFileCopied, sourceFileName, targetFileName)
    Return AdditionalContentCopyResult.Copied()
  End Function

  ''' <summary>
  ''' Mirrors the source tree into the destination and applies the same skip, replace and copy rules
  ''' as CopyFile to each file. Cancellation is checked before each file.
  ''' </summary>
  Private Shared Function CopyDirectory(copyPlan As DumpAdditionalContentCopyPlan,
                                        ct As Threading.CancellationToken) As AdditionalContentCopyResult
    If copyPlan Is Nothing Then
      Throw New ArgumentNullException(NameOf(copyPlan))
    End If

    ' IncludeSubdirectories decides whether nested files are copied or only files at the top
    ' level.
    Dim fileSearchOption As IO.SearchOption = If(copyPlan.IncludeSubdirectories, IO.SearchOption.AllDirectories, IO.SearchOption.TopDirectoryOnly)
    ' The destination is created even when the source holds no files.
    IO.Directory.CreateDirectory(copyPlan.DestinationDirectoryName)

    Dim result As New AdditionalContentCopyResult

    For Each sourceFileName As String In IO.Directory.GetFiles(copyPlan.SourceDirectoryName, "*", fileSearchOption)
      ct.ThrowIfCancellationRequested()
      ' The source prefix is cut off to get the relative path. For example, source D:\tmp\Docs and
      ' file D:\tmp\Docs\a\b.txt give a\b.txt, which is then combined with the destination. This
      ' relies on GetFiles returning paths that begin with SourceDirectoryName exactly as written.
      Dim relativeFileName As String = sourceFileName.Substring(copyPlan.SourceDirectoryName.Length).TrimStart(IO.Path.DirectorySeparatorChar, IO.Path.AltDirectorySeparatorChar)
      Dim targetFileName As String = IO.Path.Combine(copyPlan.DestinationDirectoryName, relativeFileName)

      If IO.File.Exists(targetFileName) AndAlso Not copyPlan.OverwriteExisting Then
        DbExpImpLogging.Log.InfoFormat(GlobalStrings.MsgAdditionalContentFileSkipped, targetFileName)
        result.Add(AdditionalContentCopyResult.Skipped())
        Continue For
      End If

      Dim targetFileExisted As Boolean = IO.File.Exists(targetFileName)
      IO.Directory.CreateDirectory(IO.Path.GetDirectoryName(targetFileName))
      IO.File.Copy(sourceFileName, targetFileName, copyPlan.OverwriteExisting)

      If targetFileExisted Then
        DbExpImpLogging.Log.InfoFormat(GlobalStrings.MsgAdditionalContentFileReplaced, sourceFileName, targetFileName)
        result.Add(AdditionalContentCopyResult.Replaced())
      Else
        DbExpImpLogging.Log.InfoFormat(GlobalStrings.MsgAdditionalContentFileCopied, sourceFileName, targetFileName)
        result.Add(AdditionalContentCopyResult.Copied())
      End If
    Next

    Return result
  End Function

  ''' <summary>
  ''' Writes the start message, the formatted request and the archive path before any work begins.
  ''' </summary>
  Private Shared Sub LogStart(request As ImportRequest)
    DbExpImpLogging.Log.Info(GlobalStrings.MsgImportStarted)
    DbExpImpLogging.Log.Info(RequestLogFormatter.FormatImport(request))
    DbExpImpLogging.Log.Info(String.Format(GlobalStrings.MsgPathImport, request.ArchivePath))
    DbExpImpLogging.Log.Debug(GlobalStrings.MsgStartingAsyncTaskImport)
  End Sub

  ''' <summary>
  ''' Reports the start to the callback before deleting, so a UI can show cleanup even if the
  ''' deletion then throws.
  ''' </summary>
  Private Shared Sub DeleteTempDirectory(importRootDirectory As String,
                                         callbacks As ImportWorkflowCallbacks)
    DbExpImpLogging.Log.Info(String.Format(GlobalStrings.MsgTempDirectoryDeleteStarted, importRootDirectory))
    callbacks.ReportDeleteTempFilesStart?.Invoke(importRootDirectory)
    FileSystemHelper.DeleteDirectoryForce(importRootDirectory, False)
    DbExpImpLogging.Log.Info(String.Format(GlobalStrings.MsgTempDirectoryDeleteCompleted, importRootDirectory))
  End Sub

  ''' <summary>
  ''' Any exception is turned into a warning, because this runs inside Run's Finally block.
  ''' </summary>
  Private Shared Sub TryDeleteTempDirectory(importRootDirectory As String,
                                            callbacks As ImportWorkflowCallbacks)
    Try
      DeleteTempDirectory(importRootDirectory, callbacks)
    Catch ex As Exception
      DbExpImpLogging.Log.Warning(New LogEntry(String.Format(GlobalStrings.MsgImportTempDirectoryDeleteFailed, importRootDirectory, ex.Message), ex))
    End Try
  End Sub

  Private Shared Function GetWorkingDirectory(request As ImportRequest) As String
    ' When WorkingDirectory is blank, the shared Ixtelix temp directory is used, and it too is
    ' cleared at the start.
    If Not String.IsNullOrWhiteSpace(request.WorkingDirectory) Then
      ' A directory given by the caller is used as is, so Run deletes it both before extraction
      ' and during cleanup.
      Return request.WorkingDirectory
    End If

    Return FileSystemHelper.GetIxtelixTempDir()
  End Function

  ''' <summary>
  ''' Opens the file for reading and shares it for reading only, so other readers can open it while
  ''' writers can't. The file is then not rewritten during decryption or extraction.
  ''' </summary>
  Private Shared Function OpenStableInputReadLock(filePath As String, enabled As Boolean) As IO.FileStream
    If Not enabled Then
      Return Nothing
    End If

    Return New IO.FileStream(filePath, IO.FileMode.Open, IO.FileAccess.Read, IO.FileShare.Read)
  End Function

End Class
