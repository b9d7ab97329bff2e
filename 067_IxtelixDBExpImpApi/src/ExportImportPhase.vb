''' <summary>
''' Phases of backup file export and reset actions
''' </summary>
Public Enum ExportImportPhase
    ''' <summary>
    ''' Initializing export/import action
    ''' </summary>
    Initializing
    ''' <summary>
    ''' Validating export/import and related parameters
    ''' </summary>
    Validating
    ''' <summary>
    ''' Reading database schema definitions
    ''' </summary>
    ReadingSchema
    ''' <summary>
    ''' Processing data within tables. This phase iterates of all involved tables and processes them.
    ''' The event argument has the <see cref="TableContextProgressEventArgs"/>, the table in the event argument is specified.
    ''' </summary>
    ProcessingTables
    ''' <summary>
    ''' Processing rows within a table to create or fill the progress file.
    ''' The event argument has the <see cref="TableContextProgressEventArgs"/>, the table in the event argument is specified.
    ''' </summary>
    ProcessingRows
    ''' <summary>
    ''' Processing row data within a table. This phase proceeses all records within a table.
    ''' The event argument has the <see cref="TableContextProgressEventArgs"/>, the table and row index in the event argument is specified.
    ''' </summary>
    ProcessingBinaryData
    ''' <summary>
    ''' Processing addtional content.
    ''' Note: An actions decides based on the number of tables and number of records whether the additional content
    ''' progress is provided at tavble level or at whole action level.
    ''' </summary>
    ProcessingAdditionalContent
    ''' <summary>
    ''' Creating archive file and writing the data
    ''' </summary>
    CreatingArchive
    ''' <summary>
    ''' Reading (selected) files from archive
    ''' </summary>
    ExtractingArchive
    ''' <summary>
    ''' Finalizing the current import action
    ''' </summary>
    FinalizingImport
    ''' <summary>
    ''' Completing action: Closing open resources
    ''' </summary>
    Completing
End Enum
