' Keeps column overrides in an ordered collection whose inserts reject a column name already
' present, compared case-insensitively under the current culture. Find serves both caller lookups
' and that duplicate check.
Imports System.Collections.ObjectModel

''' <summary>
''' Collection of column overrides
''' </summary>
Friend Class ColumnValueOverrideCollection
    Inherits Collection(Of ColumnValueOverride)

    Public Sub New()
    End Sub
    Public Function Find(ByVal columnName As String) As ColumnValueOverride
        If (String.IsNullOrWhiteSpace(columnName)) Then
            Return Nothing
        End If
        Return Me.FirstOrDefault(Function(item) String.Equals(item.ColumnName, columnName, StringComparison.CurrentCultureIgnoreCase))
    End Function

    Protected Overrides Sub InsertItem(index As Integer, item As ColumnValueOverride)
        ' Nothing items skip the check and are inserted. Otherwise a name already held, such as
        ' "Id" when "ID" exists, raises InvalidOperationException before the base insert runs.
        If (item Is Nothing = False AndAlso Me.Find(item.ColumnName) IsNot Nothing) Then
            Throw New InvalidOperationException(String.Format(GlobalStrings.ErrColumnAlreadyAdded, item.ColumnName))
        End If
        MyBase.InsertItem(index, item)
    End Sub

End Class
