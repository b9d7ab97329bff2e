''' <summary>
''' Describes a file or directory that should be included with the archive.
''' </summary>
Public NotInheritable Class AdditionalContent
    ''' <summary>
    ''' Gets or sets the source path on disk.
    ''' </summary>
    Public Property SourcePath As String

    ''' <summary>
    ''' Gets or sets the target path inside the archive.
    ''' </summary>
    Public Property ArchivePath As String

    ''' <summary>
    ''' Gets or sets the root directory for additional content inside the data package.
    ''' </summary>
    Public Property RootArchiveDirectory As String

    ''' <summary>
    ''' Gets or sets the destination directory on disk on import.
    ''' </summary>
    Public Property TargetPath As String

    ''' <summary>
    ''' Gets or sets a value indicating whether the directory structure should be preserved.
    ''' </summary>
    Public Property IncludeSubdirectories As Boolean

    ''' <summary>
    ''' Gets or sets a value indicating whether existing files should be overwritten.
    ''' </summary>
    Public Property OverwriteExisting As Boolean
End Class
