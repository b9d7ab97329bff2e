Option Strict On

''' <summary>
''' Provides bounded batch sizes for import progress and transaction granularity.
''' </summary>
Friend NotInheritable Class ImportBatchSize
    ''' <summary>
    ''' Prevents instantiation of the internal import batch size helper.
    ''' </summary>
    Private Sub New()
    End Sub

    ''' <summary>
    ''' Gets a batch size that keeps import progress visible for smaller tables.
    ''' </summary>
    ''' <param name="rowCount">Total row count.</param>
    ''' <param name="dataType">Imported row data type.</param>
    ''' <returns>Limited batch size.</returns>
    Friend Shared Function GetBatchSize(rowCount As Integer, dataType As ImportRowDataType) As Integer
        ' Binary rows use much smaller batches (25 to 1000) than key rows or data rows (100 to
        ' 50000).
        Select Case dataType
            Case ImportRowDataType.Keys
                Return GetBatchSize(rowCount, 100, 50000, 2)
            Case ImportRowDataType.DataRows
                Return GetBatchSize(rowCount, 100, 50000, 3)
            Case ImportRowDataType.Binary
                Return GetBatchSize(rowCount, 25, 1000, 4)
            Case Else
                ' An unknown data type yields 0, which callers must not use as a batch size.
                Return 0
        End Select
    End Function

    Private Shared Function GetBatchSize(rowCount As Integer, minimumBatchSize As Integer, maximumBatchSize As Integer, divisor As Integer) As Integer
        ' Zero, negative and small row counts all get the minimum batch size.
        If rowCount <= 0 Then Return minimumBatchSize
        If rowCount <= minimumBatchSize Then Return minimumBatchSize
        ' Integer / Integer gives a Double in VB, so the ceiling is real. Example: 1000 data
        ' rows give ceiling(333.3) = 334. 10000 binary rows give 2500, which is capped at
        ' 1000. 150 key rows give 75, which is raised to 100.
        Dim preferredBatchSize = CInt(Math.Ceiling(rowCount / divisor))
        Return Math.Max(minimumBatchSize, Math.Min(maximumBatchSize, preferredBatchSize))
    End Function
End Class
