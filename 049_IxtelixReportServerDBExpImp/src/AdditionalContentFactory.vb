' Builds the lists of additional-content entries that copy report files into a dump archive on
' export and back out of it on import. The export method maps existing source files to archive
' paths. The two import overloads map archive paths, taken from a report list or from the dump's
' own listing, to target files under a report root directory. Every archive path goes through
' NormalizeArchivePath, then StripReportArchiveDirectory, then a switch to forward slashes, so
' duplicate detection always compares one canonical form, ignoring case. CreateTargetPath depends
' on NormalizeRootPath ending the root with a separator.
Imports System.IO
Imports Ixtelix.DBExpImp.Api

''' <summary>
''' Erstellt die Zusatzinhaltspositionen für Report-Dateien.
''' </summary>
Public NotInheritable Class AdditionalContentFactory

    Private Sub New()
    End Sub

    ''' <summary>
    ''' Erstellt die Export-Zusatzinhalte für eine explizite Report-Dateiliste.
    ''' </summary>
    Public Shared Function CreateForExport(reports As IEnumerable(Of ReportFile)) As IReadOnlyList(Of AdditionalContent)
        ' A null list yields an empty result rather than an error, while a null element inside the
        ' list throws.
        Dim contents As New List(Of AdditionalContent)()
        If reports Is Nothing Then
            Return contents
        End If

        ' Maps each canonical archive path to the full source path that claimed it, so the same
        ' file listed twice is tolerated but two different files at one archive path are rejected.
        Dim usedArchivePaths As New Dictionary(Of String, String)(StringComparer.OrdinalIgnoreCase)
        For Each report As ReportFile In reports
            If report Is Nothing Then
                Throw New InvalidOperationException("Die Reportdateiliste enthält einen leeren Eintrag.")
            End If
            ' Entries flagged IsNoReport have no file and are skipped before any path checks.
            If report.IsNoReport Then
                Continue For
            End If
            If String.IsNullOrWhiteSpace(report.SourcePath) Then
                Throw New InvalidOperationException("Für eine normale Reportdefinition fehlt der Reportdateipfad.")
            End If
            If Not File.Exists(report.SourcePath) Then
                Throw New FileNotFoundException("Die Reportdatei wurde nicht gefunden.", report.SourcePath)
            End If
            If String.IsNullOrWhiteSpace(report.ArchivePath) Then
                Throw New InvalidOperationException("Für eine Reportdatei fehlt der relative Archivpfad.")
            End If

            ' Example on Windows: "RptDir\Sales\Q1.rpt" and "RptDir/Sales/Q1.rpt" both become
            ' "Sales/Q1.rpt", so the RptDir prefix is optional in the input.
            Dim archivePath = StripReportArchiveDirectory(NormalizeArchivePath(report.ArchivePath)).Replace(Path.DirectorySeparatorChar, "/"c)
            Dim sourcePath = Path.GetFullPath(report.SourcePath)
            Dim existingSourcePath As String = Nothing
            If usedArchivePaths.TryGetValue(archivePath, existingSourcePath) Then
                ' Both sides are full paths from Path.GetFullPath, so relative and absolute
                ' spellings of the same file compare equal here.
                If Not String.Equals(existingSourcePath, sourcePath, StringComparison.OrdinalIgnoreCase) Then
                    Throw New InvalidOperationException($"Der Archivpfad ""{archivePath}"" wurde mehrfach ausgewählt.")
                End If
                Continue For
            End If
            usedArchivePaths.Add(archivePath, sourcePath)

            ' Export entries carry only a SourcePath, no TargetPath, and are always placed under
            ' the report archive directory.
            contents.Add(
                    New AdditionalContent() With {
                        .SourcePath = report.SourcePath,
                        .RootArchiveDirectory = DbExpImpConstants.ReportArchiveDirectoryName,
                        .ArchivePath = archivePath,
                        .IncludeSubdirectories = False,
                        .OverwriteExisting = True})
        Next

        Return contents
    End Function

    ''' <summary>
    ''' Erstellt die Import-Zusatzinhalte für eine explizite Report-Dateiliste.
    ''' </summary>
    Public Shared Function CreateForImport(reports As IEnumerable(Of ReportFile), reportRootPath As String, loadType As LoadType) As IReadOnlyList(Of AdditionalContent)
        Dim contents As New List(Of AdditionalContent)()
        If reports Is Nothing Then
            Return contents
        End If

        Dim rootPath As String = Nothing
        Dim usedArchivePaths As New HashSet(Of String)(StringComparer.OrdinalIgnoreCase)
        For Each report As ReportFile In reports
            If report Is Nothing Then
                Throw New InvalidOperationException("Die Reportdateiliste enthält einen leeren Eintrag.")
            End If
            If report.IsNoReport Then
                Continue For
            End If
            If String.IsNullOrWhiteSpace(report.ArchivePath) Then
                Throw New InvalidOperationException("Für eine Reportdatei fehlt der relative Archivpfad.")
            End If

            Dim archivePath = StripReportArchiveDirectory(NormalizeArchivePath(report.ArchivePath)).Replace(Path.DirectorySeparatorChar, "/"c)
            ' Unlike export, any repeated archive path throws here, because there is no source
            ' file to show that two entries are the same.
            If Not usedArchivePaths.Add(archivePath) Then
                Throw New InvalidOperationException($"Der Archivpfad ""{archivePath}"" wurde mehrfach ausgewählt.")
            End If

            ' The root is resolved only when the first real report appears, so a list made up
            ' entirely of IsNoReport entries needs no valid reportRootPath.
            If rootPath Is Nothing Then
                rootPath = NormalizeRootPath(reportRootPath)
            End If
            Dim targetPath = CreateTargetPath(rootPath, archivePath)
            ' Existing files are overwritten for every load type except AddIfMissing.
            contents.Add(
                    New AdditionalContent() With {
                        .RootArchiveDirectory = DbExpImpConstants.ReportArchiveDirectoryName,
                        .ArchivePath = archivePath,
                        .TargetPath = targetPath,
                        .IncludeSubdirectories = False,
                        .OverwriteExisting = (loadType <> LoadType.AddIfMissing)})
        Next

        Return contents
    End Function

    ''' <summary>
    ''' Erstellt die Import-Zusatzinhalte aus den im Dump enthaltenen Zusatzinhaltspositionen.
    ''' </summary>
    Public Shared Function CreateForImport(contents As IEnumerable(Of DumpInfoAdditionalContent),
                                           reportRootPath As String,
                                           loadType As LoadType) As IReadOnlyList(Of AdditionalContent)
        Dim result As New List(Of AdditionalContent)()
        If contents Is Nothing Then
            Return result
        End If

        ' Resolved eagerly here, so a missing root throws even when the content list is empty.
        Dim rootPath = NormalizeRootPath(reportRootPath)
        Dim usedArchivePaths As New HashSet(Of String)(StringComparer.OrdinalIgnoreCase)
        For Each content As DumpInfoAdditionalContent In contents
            If content Is Nothing Then
                Throw New InvalidOperationException("Die Zusatzinhaltsübersicht enthält einen leeren Eintrag.")
            End If
            If String.IsNullOrWhiteSpace(content.ArchivePath) Then
                Throw New InvalidOperationException("Für einen Zusatzinhalt fehlt der relative Archivpfad.")
            End If

            Dim normalizedArchivePath = NormalizeArchivePath(content.ArchivePath)
            ' The root directory is read before stripping, because stripping removes exactly the
            ' segment it inspects; paths outside RptDir get Nothing.
            Dim rootArchiveDirectory = GetRootArchiveDirectory(normalizedArchivePath)
            Dim archivePath = StripReportArchiveDirectory(normalizedArchivePath).Replace(Path.DirectorySeparatorChar, "/"c)
            If Not usedArchivePaths.Add(archivePath) Then
                Throw New InvalidOperationException($"Der Archivpfad ""{archivePath}"" wurde mehrfach ausgewählt.")
            End If

            Dim targetPath = CreateTargetPath(rootPath, archivePath)
            ' Directory entries from the dump keep IsDirectory as IncludeSubdirectories, whereas
            ' report-list entries are always single files.
            result.Add(
                    New AdditionalContent() With {
                        .RootArchiveDirectory = rootArchiveDirectory,
                        .ArchivePath = archivePath,
                        .TargetPath = targetPath,
                        .IncludeSubdirectories = content.IsDirectory,
                        .OverwriteExisting = (loadType <> LoadType.AddIfMissing)})
        Next

        Return result
    End Function

    ''' <summary>
    ''' The forward-slash archive path is normalized again to native separators before it is
    ''' combined with the root.
    ''' </summary>
    Private Shared Function CreateTargetPath(root As String, archivePath As String) As String
        Dim relativePath = NormalizeArchivePath(archivePath)
        Dim targetPath = Path.GetFullPath(Path.Combine(root, relativePath))
        ' The root ends with a separator, so with root "C:\Reports\" a target in
        ' "C:\Reports2\x.rpt" fails the prefix test instead of matching on the shared name.
        If Not targetPath.StartsWith(root, StringComparison.OrdinalIgnoreCase) Then
            Throw New InvalidOperationException("Der Zielpfad für die Reportdatei liegt ausserhalb des Report-Root-Verzeichnisses.")
        End If

        Return targetPath
    End Function

    Private Shared Function NormalizeArchivePath(archivePath As String) As String
        ' Rooted input such as "C:\x" or a leading separator on Windows is rejected before any
        ' trimming.
        If Path.IsPathRooted(archivePath) Then
            Throw New InvalidOperationException("Archivpfade müssen relativ zum Report-Root-Verzeichnis bleiben.")
        End If

        ' Both slash kinds are unified first so splitting works for archive paths written on any
        ' platform.
        Dim normalized = archivePath.
                            Replace("/"c, Path.DirectorySeparatorChar).
                            Replace("\"c, Path.DirectorySeparatorChar).
                            TrimStart(Path.DirectorySeparatorChar)
        Dim segments = normalized.Split(Path.DirectorySeparatorChar)
        ' Empty segments from "a//b" or a trailing separator throw, as do "." and "..", so no
        ' segment can climb out of the root.
        If segments.Any(Function(segment) String.IsNullOrWhiteSpace(segment) OrElse segment = "." OrElse segment = "..") Then
            Throw New InvalidOperationException("Archivpfade müssen relativ zum Report-Root-Verzeichnis bleiben.")
        End If

        Return normalized
    End Function

    Private Shared Function StripReportArchiveDirectory(normalizedPath As String) As String
        Dim segments = normalizedPath.Split(Path.DirectorySeparatorChar)
        ' Only a first segment equal to RptDir, ignoring case, is removed; any other path is
        ' returned unchanged.
        If segments.Length = 0 OrElse Not String.Equals(segments(0), DbExpImpConstants.ReportArchiveDirectoryName, StringComparison.OrdinalIgnoreCase) Then
            Return normalizedPath
        End If
        ' A bare "RptDir" would leave nothing to name the file, so it counts as a missing archive
        ' path.
        If segments.Length = 1 Then
            Throw New InvalidOperationException("Für eine Reportdatei fehlt der relative Archivpfad.")
        End If

        Return String.Join(Path.DirectorySeparatorChar.ToString(), segments.Skip(1))
    End Function

    Private Shared Function GetRootArchiveDirectory(normalizedPath As String) As String
        Dim segments = normalizedPath.Split(Path.DirectorySeparatorChar)
        If segments.Length = 0 Then
            Return Nothing
        End If

        ' The constant's own spelling is returned, not the input's, so "rptdir" still yields
        ' "RptDir".
        If String.Equals(segments(0), DbExpImpConstants.ReportArchiveDirectoryName, StringComparison.OrdinalIgnoreCase) Then
            Return DbExpImpConstants.ReportArchiveDirectoryName
        End If

        Return Nothing
    End Function

    Private Shared Function NormalizeRootPath(reportRootPath As String) As String
        If String.IsNullOrWhiteSpace(reportRootPath) Then
            Throw New ArgumentException("Der Report-Root-Pfad fehlt.", NameOf(reportRootPath))
        End If

        ' Trailing separators of either kind are trimmed and exactly one native separator is
        ' appended, so "C:\Reports" and "C:\Reports\\" both become "C:\Reports\".
        Return Path.GetFullPath(reportRootPath).
                    TrimEnd({Path.DirectorySeparatorChar, Path.AltDirectorySeparatorChar}) &
                Path.DirectorySeparatorChar
    End Function

End Class
