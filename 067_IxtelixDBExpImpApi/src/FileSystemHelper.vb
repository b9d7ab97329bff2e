#Region " FileHelper "
''' <summary>
''' Stellt Hilfsmethoden für Dateioperationen zur Verfügung.
''' </summary>
Friend NotInheritable Class FileSystemHelper
    Private Sub New()
    End Sub
    ''' <summary>
    ''' An empty source does nothing, and then no backup is made either. Existing destination
    ''' files are overwritten.
    ''' </summary>
    Public Shared Sub CopyDirectories(sourceDirectoryName As String, destinationDirectoryName As String, createDirBackup As Boolean)
        If String.IsNullOrWhiteSpace(sourceDirectoryName) Then Return

        ' The backup is made before copying, so it holds the destination's state from before
        ' the overwrite.
        If createDirBackup Then
            'Create backup archive
            CreateBackup(destinationDirectoryName)
        End If

        DbExpImpLogging.Log.Trace(String.Format(GlobalStrings.MsgCopyDirectory, sourceDirectoryName, destinationDirectoryName))
        'Overwrite existing files
        CopyDirectory(sourceDirectoryName, destinationDirectoryName)
    End Sub

    ''' <summary>
    ''' Kopiert Dateien von einem Verzeichnis in ein Zielverzeichnis.
    ''' </summary>
    Public Shared Sub CopyFiles(sourceFileName As String, destinationPath As String, rootSourcePath As String)
        ' Copies one file, keeping its path relative to rootSourcePath when the file lies
        ' below it.
        Dim destFileName As String = GetDestinationFilePath(sourceFileName, destinationPath, rootSourcePath)
        DbExpImpLogging.Log.Trace(String.Format(GlobalStrings.MsgCopyFile, sourceFileName, destFileName))
        Dim isReadOnly As Boolean = IsFileReadOnly(sourceFileName)

        ' The source's ReadOnly flag is cleared before copying and restored afterwards.
        ' File.Copy carries attributes over, so the copy is not left read-only.
        SetFileReadAccess(sourceFileName, False)
        Try
            IO.Directory.CreateDirectory(IO.Path.GetDirectoryName(destFileName))
            IO.File.Copy(sourceFileName, destFileName, True)
        Finally
            If isReadOnly Then
                SetFileReadAccess(sourceFileName, True)
            End If
        End Try
    End Sub

    Public Shared Sub CreateDirectory(path As String)
        If Not IO.Directory.Exists(path) Then
            IO.Directory.CreateDirectory(path)
        End If
    End Sub
    Public Shared Sub CreateFile(filePath As String, fileBytes As Byte())
        IO.File.WriteAllBytes(filePath, fileBytes)
    End Sub

    ''' <summary>
    ''' Gibt an, ob das angegebene Verzeichnis existiert.
    ''' </summary>
    Public Shared Function ExistDirectory(path As String) As Boolean
        Return IO.Directory.Exists(path)
    End Function

    ''' <summary>
    ''' Löscht das angegebene Verzeichnis, falls es existiert.
    ''' </summary>
    Public Shared Sub DeleteDirectory(path As String)
        If IO.Directory.Exists(path) Then
            ' Only the folder's own attributes are reset before the recursive delete.
            IO.File.SetAttributes(path, IO.FileAttributes.Normal)
            IO.Directory.Delete(path, True)
        End If
    End Sub

    ''' <summary>
    ''' Löscht den Inhalt des angegebenen Verzeichnisses.
    ''' </summary>
    ''' <param name="targetDir">Das Verzeichnis, dessen Inhalt gelöscht wird.</param>
    ''' <param name="notDeleteTargetDir">Gibt an, ob das Ziel-Verzeichnis selbst bestehen bleiben soll. True, wenn es nicht gelöscht werden soll.</param>
    Public Shared Sub DeleteDirectoryForce(targetDir As String, Optional notDeleteTargetDir As Boolean = False)
        ' A missing or empty path is ignored. Read-only files are handled by resetting their
        ' attributes before each delete.
        If String.IsNullOrWhiteSpace(targetDir) OrElse Not IO.Directory.Exists(targetDir) Then Return

        For Each item As String In IO.Directory.GetFiles(targetDir)
            IO.File.SetAttributes(item, IO.FileAttributes.Normal)
            IO.File.Delete(item)
        Next

        For Each item As String In IO.Directory.GetDirectories(targetDir)
            ' Subfolders are always removed entirely. notDeleteTargetDir only spares the top
            ' folder.
            DeleteDirectoryForce(item)
        Next

        If Not notDeleteTargetDir Then
            ' A non-recursive delete is enough here because the folder was emptied above.
            IO.Directory.Delete(targetDir, False)
        End If
    End Sub

    ''' <summary>
    ''' Gibt ein zufällig erstelltes temporäres Verzeichnis zurück.
    ''' </summary>
    Public Shared Function GetIxtelixTempDir() As String
        ' A random name under IxtelixTemp gives each call its own folder. CreateDirectory
        ' also creates IxtelixTemp when it is missing. The caller must delete the folder.
        Dim fi As String = IO.Path.Combine(IO.Path.GetTempPath(), "IxtelixTemp", IO.Path.GetRandomFileName())

        IO.Directory.CreateDirectory(fi)

        Return fi
    End Function

    Private Shared Sub CopyDirectory(sourceDirectoryName As String, destinationDirectoryName As String)
        ' Each path is mapped by replacing the source prefix. For example, source C:\a with
        ' the file C:\a\x\y.txt maps to D:\b\x\y.txt for destination D:\b.
        For Each dirPath As String In IO.Directory.GetDirectories(sourceDirectoryName, "*", IO.SearchOption.AllDirectories)
            IO.Directory.CreateDirectory(IO.Path.Combine(destinationDirectoryName, dirPath.Substring(sourceDirectoryName.Length).TrimStart(IO.Path.DirectorySeparatorChar, IO.Path.AltDirectorySeparatorChar)))
        Next

        ' The destination root is created even when the source has no subfolders or files.
        IO.Directory.CreateDirectory(destinationDirectoryName)

        For Each newPath As String In IO.Directory.GetFiles(sourceDirectoryName, "*.*", IO.SearchOption.AllDirectories)
            Dim destFileName As String = IO.Path.Combine(destinationDirectoryName, newPath.Substring(sourceDirectoryName.Length).TrimStart(IO.Path.DirectorySeparatorChar, IO.Path.AltDirectorySeparatorChar))
            IO.Directory.CreateDirectory(IO.Path.GetDirectoryName(destFileName))
            IO.File.Copy(newPath, destFileName, True)
        Next
    End Sub

    Private Shared Function CreateBackup(destinationDirectoryName As String) As Boolean
        ' Nothing to back up when the destination does not exist. This still counts as
        ' success.
        If String.IsNullOrWhiteSpace(destinationDirectoryName) OrElse Not IO.Directory.Exists(destinationDirectoryName) Then Return True

        ' A trailing backslash is trimmed so the folder name is taken as the file name. For
        ' example, "C:\Data\Files\" gives the backup "C:\Data\Files_Bak.zip".
        destinationDirectoryName = destinationDirectoryName.TrimEnd("\"c)
        Dim backupFile As String = IO.Path.Combine(IO.Path.GetDirectoryName(destinationDirectoryName), IO.Path.GetFileName(destinationDirectoryName) & "_Bak.zip")

        ' An older backup is replaced rather than kept.
        If IO.File.Exists(backupFile) Then IO.File.Delete(backupFile)

        Call DumpArchiveWriter.SaveDirectoryToZip(destinationDirectoryName, backupFile, Nothing, Nothing)

        Return True
    End Function

    ''' <summary>
    ''' Gibt den Zielpfad für eine Datei unter Berücksichtigung des optionalen Stammquellpfads zurück.
    ''' </summary>
    Private Shared Function GetDestinationFilePath(sourceFileName As String, destinationPath As String, rootSourcePath As String) As String
        ' The root must end at a separator. Leading separators of the rest are trimmed, so
        ' root "C:\src" and file "C:\src\sub\a.txt" give "sub\a.txt" under
        ' destinationPath. The comparison ignores case using the current culture.
        Dim separators As Char() = {IO.Path.DirectorySeparatorChar, IO.Path.AltDirectorySeparatorChar}
        If Not String.IsNullOrWhiteSpace(rootSourcePath) AndAlso sourceFileName.Length > rootSourcePath.Length AndAlso sourceFileName.StartsWith(rootSourcePath, StringComparison.CurrentCultureIgnoreCase) AndAlso (Array.IndexOf(separators, rootSourcePath(rootSourcePath.Length - 1)) >= 0 OrElse Array.IndexOf(separators, sourceFileName(rootSourcePath.Length)) >= 0) Then
            Return IO.Path.Combine(destinationPath, sourceFileName.Substring(rootSourcePath.Length).TrimStart(separators))
        Else
            ' Files outside the root are placed flat, by file name only.
            Return IO.Path.Combine(destinationPath, IO.Path.GetFileName(sourceFileName))
        End If
    End Function

    ''' <summary>
    ''' Gibt an, ob eine Datei mit dem Attribut ReadOnly versehen ist.
    ''' </summary>
    Private Shared Function IsFileReadOnly(fileName As String) As Boolean
        Return (IO.File.GetAttributes(fileName) And IO.FileAttributes.ReadOnly) = IO.FileAttributes.ReadOnly
    End Function

    ''' <summary>
    ''' Setzt oder entfernt das ReadOnly-Attribut einer Datei.
    ''' </summary>
    Private Shared Sub SetFileReadAccess(fileName As String, isReadOnly As Boolean)
        Dim attributes As IO.FileAttributes = IO.File.GetAttributes(fileName)

        If isReadOnly Then
            IO.File.SetAttributes(fileName, attributes Or IO.FileAttributes.ReadOnly)
        Else
            IO.File.SetAttributes(fileName, attributes And Not IO.FileAttributes.ReadOnly)
        End If
    End Sub
End Class
#End Region
