' Reports the outcome of an import workflow. The private constructor means instances come only
' from Succeeded, which sets IsSuccessful to True and fills every count. Nothing in this class
' creates a result whose IsSuccessful is False.
Imports System

Friend NotInheritable Class ImportWorkflowResult
    ''' <summary>
    ''' Private, so the success flag cannot be set from outside and callers must go through the
    ''' factory.
    ''' </summary>
    Private Sub New(ByVal successful As Boolean)
        IsSuccessful = successful
    End Sub

    Friend ReadOnly Property IsSuccessful As Boolean

    Friend Property ImportedTableCount As Integer

    Friend Property ImportedRowCount As Long

    Friend Property SkippedTableCount As Integer

    Friend Property ImportedBinaryFileCount As Long

    Friend Property AdditionalContentCount As Integer

    Friend Property ReferentialCleanupDeletedRowCount As Long

    ''' <summary>
    ''' Factory for a successful run. Counts are copied exactly as passed with no range checks, so
    ''' zero or negative values go straight through.
    ''' </summary>
    Friend Shared Function Succeeded(ByVal importedTableCount As Integer,
                                              ByVal importedRowCount As Long,
                                              ByVal skippedTableCount As Integer,
                                              ByVal importedBinaryFileCount As Long,
                                              ByVal additionalContentCount As Integer,
                                              ByVal referentialCleanupDeletedRowCount As Long) As ImportWorkflowResult
        Return New ImportWorkflowResult(True) With {
            .ImportedTableCount = importedTableCount,
            .ImportedRowCount = importedRowCount,
            .SkippedTableCount = skippedTableCount,
            .ImportedBinaryFileCount = importedBinaryFileCount,
            .AdditionalContentCount = additionalContentCount,
            .ReferentialCleanupDeletedRowCount = referentialCleanupDeletedRowCount
        }
    End Function

End Class
