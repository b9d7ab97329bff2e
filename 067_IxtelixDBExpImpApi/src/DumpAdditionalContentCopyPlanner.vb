' Turns the additional-content entries of an export or import request into copy plans against a
' dump root directory. Each entry's archive location is normalized and joined with an optional
' root archive directory. The file system then decides the plan's shape: an existing file gives a
' one-file plan, an existing directory gives a whole-directory plan, and anything else gives
' nothing. Export copies from the entry's source path into the dump, and import copies from the
' dump to the entry's target path. Plans keep request order, and entries that are skipped raise no
' error.
Imports System.IO

Friend NotInheritable Class DumpAdditionalContentCopyPlanner

    Private Sub New()
    End Sub

    ''' <summary>
    ''' Only a null request throws; entries that cannot be planned are left out, so the list may be
    ''' shorter than AdditionalContents or empty.
    ''' </summary>
    Friend Shared Function CreateExportPlans(request As ExportRequest, dumpRootDirectoryName As String) As List(Of DumpAdditionalContentCopyPlan)

        If request Is Nothing Then
            Throw New ArgumentNullException(NameOf(request))
        End If

        Dim plans = New List(Of DumpAdditionalContentCopyPlan)()
        For Each content In request.AdditionalContents
            AddExportPlan(plans, content, dumpRootDirectoryName)
        Next

        Return plans

    End Function

    ''' <summary>
    ''' Must run after the dump has been unpacked, because AddImportPlan checks whether each archive
    ''' location actually exists under dumpRootDirectoryName.
    ''' </summary>
    Friend Shared Function CreateImportPlans(request As ImportRequest, dumpRootDirectoryName As String) As List(Of DumpAdditionalContentCopyPlan)

        If request Is Nothing Then
            Throw New ArgumentNullException(NameOf(request))
        End If

        Dim plans = New List(Of DumpAdditionalContentCopyPlan)()
        For Each content In request.AdditionalContents
            AddImportPlan(plans, content, dumpRootDirectoryName)
        Next

        Return plans

    End Function

    Private Shared Sub AddExportPlan(plans As List(Of DumpAdditionalContentCopyPlan), content As AdditionalContent, dumpRootDirectoryName As String)

        ' An entry without a source or an archive location is skipped silently rather than failing
        ' the whole export.
        If content Is Nothing _
            OrElse String.IsNullOrWhiteSpace(content.SourcePath) _
            OrElse String.IsNullOrWhiteSpace(content.ArchivePath) Then
            Return
        End If

        Dim effectiveArchiveDirectoryName = CreateEffectiveArchivePath(content)
        Dim archiveDirectoryPath = Path.Combine(dumpRootDirectoryName, effectiveArchiveDirectoryName)
        ' The file check comes first, so a path that names a file gets a single-file plan; if the
        ' source is neither a file nor a directory, no plan is added.
        If File.Exists(content.SourcePath) Then
            ' For a single file the archive path names the file itself inside the dump, e.g. root
            ' "D:\tmp" and archive path "docs/readme.txt" give "D:\tmp\docs\readme.txt".
            Dim destinationFileName = Path.Combine(dumpRootDirectoryName, effectiveArchiveDirectoryName)

            plans.Add(New DumpAdditionalContentCopyPlan() With {
                .ArchiveDirectoryName = effectiveArchiveDirectoryName,
                .SourceDirectoryName = Path.GetDirectoryName(content.SourcePath),
                .DestinationDirectoryName = Path.GetDirectoryName(destinationFileName),
                .DestinationFileName = destinationFileName,
                .Files = New List(Of String) From {content.SourcePath},
                .RootSourceDirectoryName = Path.GetDirectoryName(content.SourcePath),
                .IncludeSubdirectories = False,
                .OverwriteExisting = True
                })
        ElseIf Directory.Exists(content.SourcePath) Then
            ' Files is left Nothing here, so HasExplicitFiles is False and the plan stands for the
            ' whole directory; exports always overwrite, unlike imports.
            plans.Add(New DumpAdditionalContentCopyPlan() With {
                .ArchiveDirectoryName = effectiveArchiveDirectoryName,
                .SourceDirectoryName = content.SourcePath,
                .DestinationDirectoryName = archiveDirectoryPath,
                .RootSourceDirectoryName = content.SourcePath,
                .IncludeSubdirectories = content.IncludeSubdirectories,
                .OverwriteExisting = True
                })
        End If

    End Sub
    ''' <summary>
    ''' Mirror of AddExportPlan: the dump is now the source, the entry's TargetPath is the
    ''' destination, and overwriting follows the entry's own setting.
    ''' </summary>
    Private Shared Sub AddImportPlan(plans As List(Of DumpAdditionalContentCopyPlan), content As AdditionalContent, dumpRootDirectoryName As String)

        If content Is Nothing _
                OrElse String.IsNullOrWhiteSpace(content.ArchivePath) _
                OrElse String.IsNullOrWhiteSpace(content.TargetPath) Then
            Return
        End If

        Dim effectiveArchiveDirectoryName = CreateEffectiveArchivePath(content)
        Dim archiveDirectoryPath = Path.Combine(dumpRootDirectoryName, effectiveArchiveDirectoryName)

        ' Whether the archived content was a file or a directory is decided by what exists in the
        ' unpacked dump, not by the request.
        If File.Exists(archiveDirectoryPath) Then
            plans.Add(New DumpAdditionalContentCopyPlan() With {
                .ArchiveDirectoryName = effectiveArchiveDirectoryName,
                .SourceDirectoryName = Path.GetDirectoryName(archiveDirectoryPath),
                .DestinationDirectoryName = Path.GetDirectoryName(content.TargetPath),
                .DestinationFileName = content.TargetPath,
                .Files = New List(Of String) From {archiveDirectoryPath},
                .RootSourceDirectoryName = Path.GetDirectoryName(archiveDirectoryPath),
                .IncludeSubdirectories = False,
                .OverwriteExisting = content.OverwriteExisting
                })
        ElseIf Directory.Exists(archiveDirectoryPath) Then
            ' If nothing exists at the archive location, for example content that was never
            ' exported, no plan is made for this entry.
            plans.Add(New DumpAdditionalContentCopyPlan() With {
                .ArchiveDirectoryName = effectiveArchiveDirectoryName,
                .SourceDirectoryName = archiveDirectoryPath,
                .DestinationDirectoryName = content.TargetPath,
                .RootSourceDirectoryName = archiveDirectoryPath,
                .IncludeSubdirectories = content.IncludeSubdirectories,
                .OverwriteExisting = content.OverwriteExisting
                })
        End If

    End Sub

    Private Shared Sub AddExportPlan(plans As List(Of DumpAdditionalContentCopyPlan), archiveDirectoryName As String, sourceDirectoryName As String, files As List(Of String), dumpRootDirectoryName As String)
        If files IsNot Nothing AndAlso files.Count > 0 Then

            plans.Add(New DumpAdditionalContentCopyPlan() With {
                  .ArchiveDirectoryName = archiveDirectoryName,
                  .SourceDirectoryName = sourceDirectoryName,
                  .DestinationDirectoryName = Path.Combine(dumpRootDirectoryName, archiveDirectoryName),
                  .Files = files,
                  .RootSourceDirectoryName = sourceDirectoryName
              })
            Return

        End If

        If Not String.IsNullOrEmpty(sourceDirectoryName) Then
            plans.Add(New DumpAdditionalContentCopyPlan() With {
                .ArchiveDirectoryName = archiveDirectoryName,
                .SourceDirectoryName = sourceDirectoryName,
                .DestinationDirectoryName = Path.Combine(dumpRootDirectoryName, archiveDirectoryName),
                .RootSourceDirectoryName = sourceDirectoryName
            })
        End If
    End Sub

    Private Shared Sub AddImportPlan(plans As List(Of DumpAdditionalContentCopyPlan), archiveDirectoryName As String, destinationDirectoryName As String, dumpRootDirectoryName As String)

        If Not String.IsNullOrEmpty(destinationDirectoryName) Then
            Dim sourceDirectoryName = Path.Combine(dumpRootDirectoryName, archiveDirectoryName)
            If Directory.Exists(sourceDirectoryName) Then

                plans.Add(New DumpAdditionalContentCopyPlan() With {
                          .ArchiveDirectoryName = archiveDirectoryName,
                          .SourceDirectoryName = sourceDirectoryName,
                          .DestinationDirectoryName = destinationDirectoryName,
                          .RootSourceDirectoryName = sourceDirectoryName
                          })

            End If

        End If
    End Sub

    ''' <summary>
    ''' Makes an archive path relative: "/" becomes the platform separator and leading or trailing
    ''' separators are trimmed, so on Windows "/logs/app/" becomes "logs\app". Without the leading
    ''' trim, Path.Combine would treat the value as rooted and drop the dump root.
    ''' </summary>
    Private Shared Function NormalizeArchivePath(archivePath As String) As String

        If String.IsNullOrWhiteSpace(archivePath) Then
            Return String.Empty
        End If

        Return archivePath.Replace("/"c, Path.DirectorySeparatorChar).Trim(Path.DirectorySeparatorChar, Path.AltDirectorySeparatorChar)
    End Function

    ''' <summary>
    ''' Places the archive path under the optional root archive directory, e.g. root "Extra" and
    ''' archive path "/logs" give "Extra\logs" on Windows; a blank root leaves just "logs".
    ''' </summary>
    Private Shared Function CreateEffectiveArchivePath(content As AdditionalContent) As String

        Dim archivePath As String = NormalizeArchivePath(content.ArchivePath)
        Dim rootArchiveDirectoryName As String = NormalizeArchivePath(content.RootArchiveDirectory)

        If String.IsNullOrWhiteSpace(rootArchiveDirectoryName) Then
            Return archivePath
        End If

        Return Path.Combine(rootArchiveDirectoryName, archivePath)

    End Function

End Class
