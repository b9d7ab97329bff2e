' Unpacks a dump zip into a working directory, falling back to the temp directory when none is
' given. It refuses a target equal to the zip's own path and has the zip helper check entry paths
' before anything is written. Extraction then goes file by file, with a cancellation check and a
' progress report before each one.
Imports System.IO
Imports System.IO.Compression
Imports System.Threading

Friend NotInheritable Class DumpArchiveExtractor

    Private Sub New()
    End Sub

    ''' <summary>
    ''' Returns the directory actually used, which is the Ixtelix temp directory when tempDir
    ''' is blank.
    ''' </summary>
    Friend Shared Function ExtractToDirectory(zipPath As String, tempDir As String, Optional progress As Action(Of Integer, Integer, String) = Nothing, Optional ct As CancellationToken = Nothing) As String

        If String.IsNullOrWhiteSpace(tempDir) Then
            tempDir = FileSystemHelper.GetIxtelixTempDir
        End If

        ' Runs before the zip is opened, so a target equal to the zip file's own path fails
        ' without touching the archive.
        ValidateExtractionTarget(zipPath, tempDir)

        Using zip As New ZipHelper(zipPath, ZipArchiveMode.Read)

            ' Entry paths are checked for the whole archive before the first file is written.
            zip.ValidateEntryPaths()

            ExtractArchive(zip.ZipArchive, tempDir, progress, ct)

        End Using

        Return tempDir

    End Function

    Private Shared Sub ExtractArchive(archive As ZipArchive, destinationDirectoryName As String, progress As Action(Of Integer, Integer, String), ct As CancellationToken)

        If archive Is Nothing Then
            Throw New ArgumentNullException(NameOf(archive))
        End If

        If String.IsNullOrWhiteSpace(destinationDirectoryName) Then

            Throw New ArgumentException(GlobalStrings.ErrDumpFilePathMissing, NameOf(destinationDirectoryName))

        End If
        Directory.CreateDirectory(destinationDirectoryName)

        ' Entries whose name ends in a slash (after "\" becomes "/") are directory markers and are
        ' left out, so progress counts only real files.
        Dim fileEntries = archive.Entries _
        .Where(Function(entry) Not entry.FullName.Replace("\"c, "/"c).EndsWith("/", StringComparison.Ordinal)) _
        .ToList()

        Dim total = fileEntries.Count
        Dim processed As Integer

        For Each entry In fileEntries

            ' Cancellation is checked between entries; files already extracted stay on disk.
            ct.ThrowIfCancellationRequested()

            processed += 1
            ' Progress is 1-based and reported before the entry is written, e.g. (3, 10,
            ' "BinaryData/x.bin") while the third of ten files is extracted.
            progress?.Invoke(processed, Math.Max(total, 1), entry.FullName)

            Dim relativeEntryPath = entry.FullName.Replace("\"c, Path.DirectorySeparatorChar).Replace("/"c, Path.DirectorySeparatorChar)
            Dim destinationFileName As String = Path.Combine(destinationDirectoryName, relativeEntryPath)
            Dim destinationDirectory = Path.GetDirectoryName(destinationFileName)

            ' ExtractToFile does not create parent folders, so nested entries need their directory
            ' made first.
            If Not String.IsNullOrWhiteSpace(destinationDirectory) Then
                Directory.CreateDirectory(destinationDirectory)
            End If
            ' Existing files in the target are overwritten, so extracting twice into the same
            ' directory is allowed.
            entry.ExtractToFile(destinationFileName, True)

        Next

    End Sub

    ''' <summary>
    ''' Blank values are not checked here. Both paths are made full, trailing separators are trimmed
    ''' and they are compared ignoring case, so "C:\d\a.zip" and "c:\d\a.zip\" count as equal.
    ''' </summary>
    Private Shared Sub ValidateExtractionTarget(zipPath As String, tempDir As String)

        If String.IsNullOrWhiteSpace(zipPath) OrElse String.IsNullOrWhiteSpace(tempDir) Then
            Return
        End If

        Dim fullZipPath = Path.GetFullPath(zipPath).TrimEnd(Path.DirectorySeparatorChar, Path.AltDirectorySeparatorChar)
        Dim fullTempDir = Path.GetFullPath(tempDir).TrimEnd(Path.DirectorySeparatorChar, Path.AltDirectorySeparatorChar)
        If String.Equals(fullZipPath, fullTempDir, StringComparison.OrdinalIgnoreCase) Then

            Throw New InvalidOperationException(GlobalStrings.ErrZipArchiveCannotExtractIntoOwnInputPath)
        End If

    End Sub
End Class
