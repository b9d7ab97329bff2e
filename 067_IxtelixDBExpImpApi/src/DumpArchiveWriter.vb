' Packs a dump directory into a zip and removes system files from a directory tree. The zip is
' built under a temporary name beside the target and only then moved or swapped into place, so a
' failed or cancelled run leaves any earlier zip as it was. Entry names are relative to the source
' directory and use "/" separators.
Imports System.IO
Imports System.IO.Compression
Imports System.Threading

Friend NotInheritable Class DumpArchiveWriter

    Private Sub New()
    End Sub

    Friend Shared Sub SaveDirectoryToZip(path As String, pathZip As String, Optional progress As Action(Of Integer, Integer, String) = Nothing, Optional ct As CancellationToken = Nothing)

        If String.IsNullOrWhiteSpace(path) Then
            Throw New ArgumentNullException(NameOf(path))
        End If

        If String.IsNullOrWhiteSpace(pathZip) Then
            Throw New ArgumentNullException(NameOf(pathZip))
        End If

        ' The target folder is created up front so both the temporary file and the final zip can
        ' be written there.
        Dim targetDirectory As String = IO.Path.GetDirectoryName(IO.Path.GetFullPath(pathZip))

        If Not String.IsNullOrWhiteSpace(targetDirectory) Then

            Directory.CreateDirectory(targetDirectory)

        End If

        ' Putting the temporary file in the target's own folder keeps the later File.Replace or
        ' File.Move on one volume; the GUID "N" format gives a unique name with no separators.
        Dim tempZipPath As String = IO.Path.Combine(If(String.IsNullOrWhiteSpace(targetDirectory), IO.Path.GetTempPath(), targetDirectory), Guid.NewGuid().ToString("N") & ".tmp")

        Try

            SaveDirectoryToZipFile(path, tempZipPath, progress, ct)

            ReplaceFile(tempZipPath, pathZip)

        Finally

            ' Reached after a failure or cancellation, when the temporary file was never moved
            ' into place; after a successful replace it is already gone.
            If File.Exists(tempZipPath) Then
                File.Delete(tempZipPath)
            End If
        End Try

    End Sub

    Private Shared Sub SaveDirectoryToZipFile(path As String, tempZipPath As String, progress As Action(Of Integer, Integer, String), ct As CancellationToken)

        ' Trailing separators are trimmed so the prefix length used by GetRelativeArchivePath
        ' matches every file path exactly.
        Dim fullSourceDirectory As String = IO.Path.GetFullPath(path).TrimEnd(IO.Path.DirectorySeparatorChar, IO.Path.AltDirectorySeparatorChar)
        ' Only files are collected, so empty subdirectories do not appear in the zip.
        Dim files As String() = Directory.GetFiles(fullSourceDirectory, "*", SearchOption.AllDirectories)
        Dim total As Integer = files.Length
        Dim processed As Integer

        Using zip As ZipArchive = ZipFile.Open(tempZipPath, ZipArchiveMode.Create)

            For Each fileName As String In files

                ct.ThrowIfCancellationRequested()
                processed += 1
                progress?.Invoke(processed, Math.Max(total, 1), fileName)

                zip.CreateEntryFromFile(fileName, GetRelativeArchivePath(fullSourceDirectory, fileName), CompressionLevel.Optimal)

            Next

        End Using

    End Sub

    ''' <summary>
    ''' Cuts the source prefix and switches to "/", e.g. source "C:\dump" and file
    ''' "C:\dump\BinaryData\x.bin" give "BinaryData/x.bin".
    ''' </summary>
    Private Shared Function GetRelativeArchivePath(sourceDirectory As String, fileName As String) As String

        Return fileName.Substring(sourceDirectory.Length).TrimStart(Path.DirectorySeparatorChar, Path.AltDirectorySeparatorChar).Replace(Path.DirectorySeparatorChar, "/"c).Replace(Path.AltDirectorySeparatorChar, "/"c)

    End Function

    Friend Shared Sub ReplaceFile(sourceFileName As String, destinationFileName As String)

        If String.IsNullOrWhiteSpace(sourceFileName) Then
            Throw New ArgumentNullException(NameOf(sourceFileName))
        End If
        If String.IsNullOrWhiteSpace(destinationFileName) Then
            Throw New ArgumentNullException(NameOf(destinationFileName))
        End If

        ' File.Replace needs an existing destination and is called without a backup; otherwise a
        ' plain move is used. In both cases the source file is consumed.
        If File.Exists(destinationFileName) Then
            File.Replace(sourceFileName, destinationFileName, Nothing)
        Else
            File.Move(sourceFileName, destinationFileName)
        End If

    End Sub

    ''' <summary>
    ''' Removes system files from the source directory and its subdirectories
    ''' </summary>
    ''' <param name="dirPath">source directory path</param>
    Friend Shared Sub CleanupSourceDirectory(dirPath As String)

        If String.IsNullOrWhiteSpace(dirPath) Then
            Throw New ArgumentNullException(NameOf(dirPath))
        End If

        If Not Directory.Exists(dirPath) Then
            Throw New DirectoryNotFoundException(String.Format(GlobalStrings.ErrDirectoryNotFound, dirPath))
        End If

        Dim dirInfo = New DirectoryInfo(dirPath)
        Dim sourceFiles = dirInfo.GetFileSystemInfos

        For Each fileInfo As FileSystemInfo In sourceFiles

            ' Recurses into subdirectories, which are themselves never deleted; only files with
            ' the System attribute are removed.
            If fileInfo.Attributes.HasFlag(FileAttributes.Directory) Then

                CleanupSourceDirectory(fileInfo.FullName)

            ElseIf fileInfo.Attributes.HasFlag(FileAttributes.System) Then

                ' A read-only file cannot be deleted, so its attributes are reset to Normal first.
                If fileInfo.Attributes.HasFlag(FileAttributes.ReadOnly) Then
                    fileInfo.Attributes = FileAttributes.Normal
                End If
                fileInfo.Delete()

            End If

        Next
    End Sub

End Class
