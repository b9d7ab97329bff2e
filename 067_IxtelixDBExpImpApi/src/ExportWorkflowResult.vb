Option Strict On

''' <summary>
''' Lightweight internal export result for the first migration slice.
''' </summary>
Friend NotInheritable Class ExportWorkflowResult
    ''' <summary>
    ''' Success is fixed when the result is created. The counts can still be set afterwards.
    ''' </summary>
    Private ReadOnly _IsSuccessful As Boolean

    Private Sub New(isSuccessful As Boolean)
        _IsSuccessful = isSuccessful
    End Sub

    '''<summary>Gets a value indicating whether the workflow completed successfully.</summary>
    Friend ReadOnly Property IsSuccessful As Boolean
        Get
            Return _IsSuccessful
        End Get
    End Property

    '''<summary>Gets or sets the exported table count.</summary>
    Friend Property ExportedTableCount As Integer
    '''<summary>Gets or sets the exported row count.</summary>
    Friend Property ExportedRowCount As Long
    '''<summary>Gets or sets the exported large object count.</summary>
    Friend Property ExportedBinaryFileCount As Long
    '''<summary>Gets or sets the additional content item count.</summary>
    Friend Property AdditionalContentCount As Integer

    '''<summary>Creates a failed internal result.</summary>
    Friend Shared Function Failed() As ExportWorkflowResult
        ' A failed result keeps all counts at zero.
        Return New ExportWorkflowResult(False)
    End Function

    '''<summary>Creates a successful internal result.</summary>
    Friend Shared Function Succeeded(exportedTableCount As Integer, exportedRowCount As Long, exportedBinaryFileCount As Long, additionalContentCount As Integer) As ExportWorkflowResult
        ' The success flag is set by the constructor. The counts are applied afterwards
        ' through the initializer.
        Return New ExportWorkflowResult(True) With {
            .ExportedTableCount = exportedTableCount,
            .ExportedRowCount = exportedRowCount,
            .ExportedBinaryFileCount = exportedBinaryFileCount,
            .AdditionalContentCount = additionalContentCount
        }
    End Function
End Class
