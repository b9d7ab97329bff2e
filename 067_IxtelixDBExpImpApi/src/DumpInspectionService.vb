' Reads a dump's header, or its header plus table names and extra archive entries, without
' restoring or importing anything. Both public methods check their arguments synchronously and
' then work on a pool thread. An encrypted file is first decrypted to a temporary ZIP, which is
' deleted afterwards, and the readable archive goes to ReadUnencryptedHeader or
' ReadUnencryptedInfo. Those two check the archive layout and pass the data_dmp.txt stream to the
' stream readers. The stream readers skip lines the parser returns as Nothing and '#' lines, and
' require the first remaining line to be an 'O' header. If reading the ZIP raises
' InvalidDataException, the file itself is read as plain dump text.
Imports System.IO
Imports System.IO.Compression
Imports System.Threading
Imports System.Threading.Tasks

''' <summary>
''' Liest einen bestehenden Dump lesend ein, ohne ihn wiederherzustellen oder in eine Datenbank zu importieren.
''' </summary>
Public NotInheritable Class DumpInspectionService

    ''' <summary>
    ''' Liest nur den DumpHeader aus der <c>data_dmp.txt</c>-Datei.
    ''' Unverschlüsselte Dumps benötigen keine Entschlüsselungsangabe. Verschlüsselte Dumps verwenden
    ''' dieselbe <see cref="EncryptionRequest"/> wie beim Import.
    ''' </summary>
    ''' <param name="dumpFilePath">Absoluter Pfad zum Dumpdatei.</param>
    ''' <param name="encryption">Entschlüsselungsdaten für Dumps, die im IXTELIX-Encryption-Format gespeichert sind.</param>
    ''' <param name="cancellationToken">Optionaler Abbruchtoken.</param>
    Public Function ReadHeaderAsync(dumpFilePath As String,
                                    encryption As EncryptionRequest,
                                    cancellationToken As CancellationToken) As Task(Of DumpHeader)
        ' These checks run before Task.Run, so a missing path or an invalid encryption request
        ' throws straight to the caller rather than faulting the returned task.
        If String.IsNullOrWhiteSpace(dumpFilePath) Then
            Throw New ArgumentException(GlobalStrings.ErrDumpFilePathMissing, NameOf(dumpFilePath))
        End If

        ' The encryption request is optional and is validated only when given. It becomes required
        ' only once the file turns out to be encrypted.
        If encryption IsNot Nothing Then
            RequestValidation.ValidateEncryption(encryption)
        End If

        ' The token is passed to Task.Run and also checked first inside the lambda, so a token
        ' cancelled before the work starts gives a cancelled task and no file is touched.
        Return Task.Run(Function()
                            cancellationToken.ThrowIfCancellationRequested()

                            If Not File.Exists(dumpFilePath) Then
                                Throw New FileNotFoundException(GlobalStrings.ErrDumpFileMissing, dumpFilePath)
                            End If

                            If DumpEncryptionContainer.IsEncryptedFile(dumpFilePath) Then
                                If encryption Is Nothing Then
                                    Throw New InvalidOperationException(GlobalStrings.ErrEncryptedDumpRequiresEncryptionRequest)
                                End If

                                ' A GUID name in the temp folder gives each call its own decrypted
                                ' archive, so parallel reads of the same dump do not collide.
                                Dim tempDecryptedArchivePath As String = Path.Combine(Path.GetTempPath(), Guid.NewGuid().ToString("N") & ".zip")
                                Try
                                    DumpEncryptionContainer.DecryptToZipFile(dumpFilePath, tempDecryptedArchivePath, encryption.Password, cancellationToken)
                                    Return ReadUnencryptedHeader(tempDecryptedArchivePath)
                                Finally
                                    ' The Finally removes the decrypted archive whether reading
                                    ' succeeds, throws or is cancelled during decryption.
                                    If File.Exists(tempDecryptedArchivePath) Then
                                        File.Delete(tempDecryptedArchivePath)
                                    End If
                                End Try
                            End If

                            ' For an unencrypted file, the file itself is opened as a ZIP, or as
                            ' plain text if the ZIP read raises InvalidDataException.
                            Return ReadUnencryptedHeader(dumpFilePath)
                        End Function,
                       cancellationToken)
    End Function

    ''' <summary>
    ''' Enforces the archive layout: exactly one data_dmp.txt, at most one table_names.txt, and
    ''' data_sta.txt only in legacy dumps.
    ''' </summary>
    Private Shared Function ReadUnencryptedHeader(dumpFilePath As String) As DumpHeader
        Dim isLegacy As Boolean

        Try
            Using archive As New ZipHelper(dumpFilePath, ZipArchiveMode.Read)
                archive.ValidateEntryPaths()

                If archive.CountEntries("data_dmp.txt") <> 1 Then
                    Throw New DumpFormatException(GlobalStrings.ErrDumpMustContainExactlyOneDataDump)
                End If

                If archive.CountEntries("table_names.txt") > 1 Then
                    Throw New DumpFormatException(GlobalStrings.ErrDumpMustNotContainTableNamesMoreThanOnce)
                End If

                Using stream As Stream = archive.OpenFileStreamFromArchive("data_dmp.txt")
                    Dim header As DumpHeader = ReadHeaderFromStream(stream, isLegacy)

                    ' A dump counts as legacy if its header says so, or if the archive has both
                    ' data_sta.txt and an RptDir directory. For example, a non-legacy header with
                    ' data_sta.txt and RptDir passes, but data_sta.txt without RptDir throws.
                    isLegacy = isLegacy OrElse IsLegacyReportArchiveLayout(archive)
                    If Not isLegacy AndAlso archive.HasEntry("data_sta.txt") Then
                        Throw New DumpFormatException(GlobalStrings.ErrNewDumpsMustNotContainDataStatusLiteral)
                    End If

                    Return header
                End Using
            End Using
        Catch ex As InvalidDataException
            ' In this fallback no layout rules apply and the legacy flag is ignored. Only the
            ' header line is required.
            Using stream As New FileStream(dumpFilePath, FileMode.Open, FileAccess.Read, FileShare.Read)
                Return ReadHeaderFromStream(stream)
            End Using
        End Try
    End Function

    ''' <summary>
    ''' Applies the same layout checks as ReadUnencryptedHeader, but scans the whole data_dmp.txt
    ''' for table lines and lists the archive's other entries.
    ''' </summary>
    Private Shared Function ReadUnencryptedInfo(dumpFilePath As String) As DumpInfo
        Dim isLegacy As Boolean

        Try
            Using archive As New ZipHelper(dumpFilePath, ZipArchiveMode.Read)
                archive.ValidateEntryPaths()

                If archive.CountEntries("data_dmp.txt") <> 1 Then
                    Throw New DumpFormatException(GlobalStrings.ErrDumpMustContainExactlyOneDataDump)
                End If

                If archive.CountEntries("table_names.txt") > 1 Then
                    Throw New DumpFormatException(GlobalStrings.ErrDumpMustNotContainTableNamesMoreThanOnce)
                End If

                Using stream As Stream = archive.OpenFileStreamFromArchive("data_dmp.txt")
                    Dim info As DumpInfoScan = ReadInfoFromStream(stream, isLegacy)

                    isLegacy = isLegacy OrElse IsLegacyReportArchiveLayout(archive)
                    If Not isLegacy AndAlso archive.HasEntry("data_sta.txt") Then
                        Throw New DumpFormatException(GlobalStrings.ErrNewDumpsMustNotContainDataStatusLiteral)
                    End If

                    ' The additional content is collected while the archive is still open, because
                    ' CollectAdditionalContentInfo reads its entry list.
                    Return New DumpInfo(info.Header, info.Tables, CollectAdditionalContentInfo(archive))
                End Using
            End Using
        Catch ex As InvalidDataException
            Using stream As New FileStream(dumpFilePath, FileMode.Open, FileAccess.Read, FileShare.Read)
                Dim info As DumpInfoScan = ReadInfoFromStream(stream)
                ' A plain text dump has no archive entries, so it reports an empty
                ' additional-content list.
                Return New DumpInfo(info.Header, info.Tables, Enumerable.Empty(Of DumpInfoAdditionalContent)())
            End Using
        End Try
    End Function

    Private Shared Function ReadHeaderFromStream(stream As Stream) As DumpHeader
        Dim ignoredIsLegacy As Boolean
        Return ReadHeaderFromStream(stream, ignoredIsLegacy)
    End Function

    Private Shared Function ReadHeaderFromStream(stream As Stream, ByRef isLegacy As Boolean) As DumpHeader
        Dim lineNumber As Integer

        ' The reader detects a byte order mark and otherwise uses UTF-8. The final True leaves the
        ' stream open, so the caller's Using block still owns and disposes it.
        Using reader As New StreamReader(stream, System.Text.Encoding.UTF8, True, 1024, True)
            Do While Not reader.EndOfStream
                lineNumber += 1

                Dim dumpLine As DumpLine = DumpLineParser.Parse(reader.ReadLine(), lineNumber)
                ' Skipped lines still increase lineNumber, so the positions in error messages
                ' match the physical file lines.
                If dumpLine Is Nothing OrElse dumpLine.LineType = "#"c Then
                    Continue Do
                End If

                If dumpLine.LineType <> "O"c Then
                    Throw New DumpFormatException(GlobalStrings.ErrFirstRelevantDumpLineIsNoHeader, lineNumber, Nothing, dumpLine.LineType)
                End If

                ' Only the first relevant line is parsed, and the method returns without reading
                ' the rest of the stream.
                isLegacy = DumpHeaderParser.IsLegacy(dumpLine.Values)
                Return DumpHeaderParser.Parse(dumpLine.Values)
            Loop
        End Using

        ' This is reached for an empty stream or one holding only skipped lines.
        Throw New DumpFormatException(GlobalStrings.ErrDumpContainsNoHeader)
    End Function

    Private Shared Function ReadInfoFromStream(stream As Stream) As DumpInfoScan
        Dim ignoredIsLegacy As Boolean
        Return ReadInfoFromStream(stream, ignoredIsLegacy)
    End Function

    Private Shared Function ReadInfoFromStream(stream As Stream, ByRef isLegacy As Boolean) As DumpInfoScan
        Dim header As DumpHeader = Nothing
        Dim tables As New List(Of DumpInfoTable)()
        Dim lineNumber As Integer

        Using reader As New StreamReader(stream, System.Text.Encoding.UTF8, True, 1024, True)
            Do While Not reader.EndOfStream
                lineNumber += 1

                Dim dumpLine As DumpLine = DumpLineParser.Parse(reader.ReadLine(), lineNumber)
                If dumpLine Is Nothing OrElse dumpLine.LineType = "#"c Then
                    Continue Do
                End If

                ' Header is Nothing until the first relevant line, and that line must be an 'O'
                ' line. After it, every line is read to the end of the stream.
                If header Is Nothing Then
                    If dumpLine.LineType <> "O"c Then
                        Throw New DumpFormatException(GlobalStrings.ErrFirstRelevantDumpLineIsNoHeader, lineNumber, Nothing, dumpLine.LineType)
                    End If

                    isLegacy = DumpHeaderParser.IsLegacy(dumpLine.Values)
                    header = DumpHeaderParser.Parse(dumpLine.Values)
                    Continue Do
                End If

                'Jede normale Zeile physisch lesen, aber nur die Table-Zeilen extrahieren.
                If dumpLine.LineType = "T"c Then
                    ' A 'T' line whose table name is blank is rejected with its line number.
                    ' Repeated names are added again, and other line types after the header are
                    ' ignored.
                    Dim tableName As String = DumpFormat.GetTableName(dumpLine.Values)
                    If String.IsNullOrWhiteSpace(tableName) Then
                        Throw New DumpFormatException(GlobalStrings.ErrDumpContainsInvalidTableLine, lineNumber, Nothing, dumpLine.LineType)
                    End If

                    tables.Add(New DumpInfoTable(tableName))
                End If
            Loop
        End Using

        ' This is reached for an empty stream or one holding only skipped lines.
        If header Is Nothing Then
            Throw New DumpFormatException(GlobalStrings.ErrDumpContainsNoHeader)
        End If

        Return New DumpInfoScan(header, tables)
    End Function

    Private Shared Function CollectAdditionalContentInfo(archive As ZipHelper) As IEnumerable(Of DumpInfoAdditionalContent)
        Dim result As New List(Of DumpInfoAdditionalContent)()

        ' Every entry is visited, including directory entries, whose names end in a slash.
        For Each entry As ZipArchiveEntry In archive.ZipArchive.Entries
            Dim normalizedPath As String = NormalizeArchivePath(entry.FullName)
            If IsReservedDumpEntry(normalizedPath) Then
                Continue For
            End If

            ' For example, "Docs\a.pdf" is listed as "Docs/a.pdf" with the directory flag False,
            ' and "Reports/" is listed as "Reports" with the directory flag True.
            result.Add(New DumpInfoAdditionalContent(normalizedPath.TrimEnd("/"c), normalizedPath.EndsWith("/", StringComparison.Ordinal)))
        Next

        Return result
    End Function

    ''' <summary>
    ''' Names are compared ignoring case, so "DATA_DMP.TXT" is also reserved. Because paths are
    ''' normalized first, "BinaryData\x.bin" matches the BinaryData/ prefix. Blank names are
    ''' reserved as well.
    ''' </summary>
    Private Shared Function IsReservedDumpEntry(archivePath As String) As Boolean
        If String.IsNullOrWhiteSpace(archivePath) Then
            Return True
        End If

        If String.Equals(archivePath, "data_dmp.txt", StringComparison.OrdinalIgnoreCase) Then
            Return True
        End If

        If String.Equals(archivePath, "data_sta.txt", StringComparison.OrdinalIgnoreCase) Then
            Return True
        End If

        If String.Equals(archivePath, "table_names.txt", StringComparison.OrdinalIgnoreCase) Then
            Return True
        End If

        If archivePath.StartsWith("BinaryData/", StringComparison.OrdinalIgnoreCase) Then
            Return True
        End If

        Return False
    End Function

    Private Shared Function NormalizeArchivePath(entryName As String) As String
        ' A null name becomes an empty string, which IsReservedDumpEntry then treats as reserved.
        If entryName Is Nothing Then
            Return String.Empty
        End If

        Return entryName.Replace("\"c, "/"c)
    End Function

    Private Shared Function IsLegacyReportArchiveLayout(archive As ZipHelper) As Boolean
        If archive Is Nothing Then
            Return False
        End If

        ' Both conditions must hold, so data_sta.txt alone does not mark the archive as legacy.
        Return archive.HasEntry("data_sta.txt") AndAlso archive.ExistsDirectory("RptDir")
    End Function

    Private NotInheritable Class DumpInfoScan
        Public Sub New(header As DumpHeader, tables As IEnumerable(Of DumpInfoTable))
            Me.Header = header
            ' The tables are copied into a new list, and a null argument gives an empty list, so
            ' Tables is never Nothing.
            Me.Tables = If(tables Is Nothing, Enumerable.Empty(Of DumpInfoTable)().ToList(), tables.ToList())
        End Sub

        Public ReadOnly Property Header As DumpHeader
        Public ReadOnly Property Tables As IReadOnlyList(Of DumpInfoTable)
    End Class


    ''' <summary>
    ''' Follows the same argument, encryption and temp-file flow as ReadHeaderAsync, but returns a
    ''' DumpInfo built by ReadUnencryptedInfo.
    ''' </summary>
    Public Function ReadInfoAsync(dumpFilePath As String,
                                  encryption As EncryptionRequest,
                                  cancellationToken As CancellationToken) As Task(Of DumpInfo)
        If String.IsNullOrWhiteSpace(dumpFilePath) Then
            Throw New ArgumentException(GlobalStrings.ErrDumpFilePathMissing, NameOf(dumpFilePath))
        End If

        If encryption IsNot Nothing Then
            RequestValidation.ValidateEncryption(encryption)
        End If

        Return Task.Run(Function()
                            cancellationToken.ThrowIfCancellationRequested()

                            If Not File.Exists(dumpFilePath) Then
                                Throw New FileNotFoundException(GlobalStrings.ErrDumpFileMissing, dumpFilePath)
                            End If

                            If DumpEncryptionContainer.IsEncryptedFile(dumpFilePath) Then
                                If encryption Is Nothing Then
                                    Throw New InvalidOperationException(GlobalStrings.ErrEncryptedDumpRequiresEncryptionRequest)
                                End If

                                Dim tempDecryptedArchivePath As String = Path.Combine(Path.GetTempPath(), Guid.NewGuid().ToString("N") & ".zip")
                                Try
                                    DumpEncryptionContainer.DecryptToZipFile(dumpFilePath, tempDecryptedArchivePath, encryption.Password, cancellationToken)
                                    Return ReadUnencryptedInfo(tempDecryptedArchivePath)
                                Finally
                                    ' The decrypted copy is deleted even when decryption or the
                                    ' scan throws.
                                    If File.Exists(tempDecryptedArchivePath) Then
                                        File.Delete(tempDecryptedArchivePath)
                                    End If
                                End Try
                            End If

                            Return ReadUnencryptedInfo(dumpFilePath)
                        End Function,
                       cancellationToken)
    End Function
End Class
