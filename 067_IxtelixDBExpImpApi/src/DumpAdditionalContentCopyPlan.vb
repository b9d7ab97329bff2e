''' <summary>
''' Holds the paths and options for one copy step between an outside location and a dump directory;
''' HasExplicitFiles is True only when Files has at least one entry, which the planner sets for
''' single-file copies.
''' </summary>
Friend Class DumpAdditionalContentCopyPlan

    Friend Property ArchiveDirectoryName As String

    Friend Property SourceDirectoryName As String

    Friend Property DestinationDirectoryName As String

    Friend Property DestinationFileName As String

    Friend Property Files As List(Of String)

    Friend Property RootSourceDirectoryName As String

    Friend Property IncludeSubdirectories As Boolean

    Friend Property OverwriteExisting As Boolean

    Friend ReadOnly Property HasExplicitFiles As Boolean
        Get
            Return Files IsNot Nothing AndAlso Files.Count > 0
        End Get
    End Property

End Class
