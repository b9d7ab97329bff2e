Imports System.IO
Imports System.IO.Compression

''' <summary>
''' Opens a dump archive and answers the entry questions of the dump readers. Entry names are
''' compared with "/" and "\" alike and ignoring case.
''' </summary>
Friend NotInheritable Class ZipHelper
    Implements IDisposable

    Public Sub New(zipPath As String, mode As ZipArchiveMode)
        If String.IsNullOrWhiteSpace(zipPath) Then Throw New ArgumentException(GlobalStrings.ErrArchivePathIsEmpty, NameOf(zipPath))
        ' Only read mode checks that the file exists, so a missing archive fails here with its
        ' path; in Create or Update mode ZipFile.Open is left to create the file.
        If mode = ZipArchiveMode.Read AndAlso Not File.Exists(zipPath) Then Throw New FileNotFoundException(String.Format(GlobalStrings.ErrZipFileNotFound, zipPath), zipPath)
        ' The archive stays open for the object's lifetime, and every other member reads it, so
        ' they work only until Dispose.
        _ZipArchive = ZipFile.Open(zipPath, mode)
    End Sub

    Public ReadOnly Property ZipArchive As ZipArchive

    Public ReadOnly Property Entries As IReadOnlyCollection(Of ZipArchiveEntry)
        Get
            Return ZipArchive.Entries
        End Get
    End Property

    Public Function HasEntry(entryName As String) As Boolean
        ' Matching follows CountEntries, so "Dir\a.rpt" finds an entry stored as "dir/A.RPT".
        Return CountEntries(entryName) > 0
    End Function

    Public Function CountEntries(entryName As String) As Integer
        Dim name = Normalize(entryName)
        ' Both sides are normalized and compared without case, so a count above one means the
        ' archive holds duplicate names, the case ValidateEntryPaths refuses.
        Return ZipArchive.Entries.Where(Function(entry) String.Equals(Normalize(entry.FullName), name, StringComparison.OrdinalIgnoreCase)).Count()
    End Function

    ''' <summary>
    ''' A directory exists when an entry lies below it, e.g. "RptDir/a.rpt" for "RptDir".
    ''' </summary>
    Public Function ExistsDirectory(directoryName As String) As Boolean
        ' Trimming and re-adding the slash makes "RptDir" and "RptDir/" both give "RptDir/", and
        ' keeps "RptDirX/a.rpt" from counting as below "RptDir".
        Dim prefix = Normalize(directoryName).TrimEnd("/"c) & "/"
        Return ZipArchive.Entries.Any(Function(entry) Normalize(entry.FullName).StartsWith(prefix, StringComparison.OrdinalIgnoreCase))
    End Function

    ''' <summary>
    ''' Returns Nothing when the archive holds no such entry.
    ''' </summary>
    Public Function OpenFileStreamFromArchive(entryName As String) As Stream
        Dim entry = GetEntry(entryName)
        ' The caller owns the returned stream and must dispose it.
        Return If(entry Is Nothing, Nothing, entry.Open())
    End Function

    Public Function GetEntry(entryName As String) As ZipArchiveEntry
        Dim name = Normalize(entryName)
        ' With duplicate names the first matching entry wins.
        Return ZipArchive.Entries.FirstOrDefault(Function(entry) String.Equals(Normalize(entry.FullName), name, StringComparison.OrdinalIgnoreCase))
    End Function

    Public Function CreateEntryFromFile(sourceFileName As String, entryName As String) As ZipArchiveEntry
        ' The entry is stored with "/" separators whatever separator the caller passed.
        Return ZipArchive.CreateEntryFromFile(sourceFileName, Normalize(entryName), CompressionLevel.Optimal)
    End Function

    ''' <summary>
    ''' Refuses entries that would be written outside the extraction folder, or twice.
    ''' </summary>
    Public Sub ValidateEntryPaths()
        Dim seen As New HashSet(Of String)(StringComparer.OrdinalIgnoreCase)
        For Each entry In ZipArchive.Entries
            Dim name = Normalize(entry.FullName)
            If String.IsNullOrWhiteSpace(name) Then Throw New DumpFormatException(GlobalStrings.ErrZipArchiveEmptyEntryPath)
            ' A leading "/" is rooted, and a ":" catches drive-qualified names such as "C:x".
            If name.StartsWith("/") OrElse name.Contains(":") Then Throw New DumpFormatException(String.Format(GlobalStrings.ErrZipArchiveInvalidAbsoluteEntryPath, entry.FullName))
            ' Only whole ".." segments are refused, so "a/../../x" fails while "a..b/x" passes.
            If name.Split("/"c).Any(Function(segment) segment = "..") Then Throw New DumpFormatException(String.Format(GlobalStrings.ErrZipArchiveUnsafeEntryPath, entry.FullName))
            ' Names differing only in case or separator, such as "A\x" and "a/X", count as
            ' duplicates.
            If Not seen.Add(name) Then Throw New DumpFormatException(String.Format(GlobalStrings.ErrZipArchiveDuplicatePath, entry.FullName))
        Next
    End Sub

    Private Shared Function Normalize(entryName As String) As String
        ' Nothing becomes an empty name, so the lookups match no real entry instead of throwing.
        Return If(entryName, String.Empty).Replace("\"c, "/"c)
    End Function

    Public Sub Dispose() Implements IDisposable.Dispose
        ' In Create or Update mode, disposing the archive is what writes its changes to the file.
        ZipArchive?.Dispose()
    End Sub

End Class
