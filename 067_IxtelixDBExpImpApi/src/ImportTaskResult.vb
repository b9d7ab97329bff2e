''' <summary>
''' Holds the counts one import run hands back. ImportTask.LoadDataToTables fills the table, row,
''' skipped-table and binary-file counts, and StartImport adds the row count removed by referential
''' cleanup. All counts start at zero, and IsSuccessful starts True with nothing here that changes
''' it. Because ImportTask rethrows every failure, a result is returned only after a commit.
''' </summary>
Friend NotInheritable Class ImportTaskResult
    Private _IsSuccessful As Boolean = True
    Private _ImportedTableCount As Integer
    Private _ImportedRowCount As Long
    Private _SkippedTableCount As Integer
    Private _ImportedBinaryFileCount As Long
    Private _ReferentialCleanupDeletedRowCount As Long

    Friend Sub New()
    End Sub

    Friend ReadOnly Property IsSuccessful As Boolean
        Get
            Return _IsSuccessful
        End Get
    End Property

    Friend Property ImportedTableCount As Integer
        Get
            Return _ImportedTableCount
        End Get
        Set(value As Integer)
            _ImportedTableCount = value
        End Set
    End Property

    Friend Property ImportedRowCount As Long
        Get
            Return _ImportedRowCount
        End Get
        Set(value As Long)
            _ImportedRowCount = value
        End Set
    End Property

    Friend Property SkippedTableCount As Integer
        Get
            Return _SkippedTableCount
        End Get
        Set(value As Integer)
            _SkippedTableCount = value
        End Set
    End Property

    Friend Property ImportedBinaryFileCount As Long
        Get
            Return _ImportedBinaryFileCount
        End Get
        Set(value As Long)
            _ImportedBinaryFileCount = value
        End Set
    End Property

    Friend Property ReferentialCleanupDeletedRowCount As Long
        Get
            Return _ReferentialCleanupDeletedRowCount
        End Get
        Set(value As Long)
            _ReferentialCleanupDeletedRowCount = value
        End Set
    End Property
End Class
