''' <summary>
''' Small text helpers. Table selections become lists of table names, which can be joined with a
''' separator. Durations are rounded up to whole seconds with a one-second minimum before "c"
''' formatting, so 0.2 s gives "00:00:01" and 61.4 s gives "00:01:02".
''' </summary>
Friend NotInheritable Class DbExpImpTextConversion

    Private Sub New()

    End Sub

    Friend Shared Function ConvertTableSelectionToListString(ByVal list As TableSelectionStateCollection) As List(Of String)
        Dim internalList As New List(Of String)
        For i As Integer = 0 To list.Count - 1
            internalList.Add(list.Item(i).TableName)
        Next
        Return internalList
    End Function

    Friend Shared Function ConvertListToString(ByVal list As List(Of String), ByVal separator As String) As String
        Return String.Join(separator, list.ToArray())
    End Function

    Friend Shared Function FormatDuration(ByVal duration As TimeSpan) As String
        Return TimeSpan.FromSeconds(CLng(Math.Ceiling(Math.Max(duration.TotalSeconds, 1)))).ToString("c")
    End Function

End Class
