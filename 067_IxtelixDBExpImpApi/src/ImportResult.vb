''' <summary>
''' Contains the outcome of an import.
''' </summary>
Public NotInheritable Class ImportResult
    ''' <summary>
    ''' Gets or sets the number of successfully imported tables.
    ''' </summary>
    Public Property ImportedTableCount As Integer

    ''' <summary>
    ''' Gets or sets the number of successfully imported rows.
    ''' </summary>
    Public Property ImportedRowCount As Long

    ''' <summary>
    ''' Gets or sets the number of skipped tables.
    ''' </summary>
    Public Property SkippedTableCount As Integer

    ''' <summary>
    ''' Gets or sets the number of binary files that were part of the data.
    ''' </summary>
    Public Property ImportedBinaryFileCount As Long

    ''' <summary>
    ''' Gets or sets the number of additional content files that were restored.
    ''' </summary>
    Public Property AdditionalContentCount As Integer

    ''' <summary>
    ''' Gets or sets the number of rows deleted by referential cleanup in the target database before data load.
    ''' </summary>
    Public Property ReferentialCleanupDeletedRowCount As Long
End Class
