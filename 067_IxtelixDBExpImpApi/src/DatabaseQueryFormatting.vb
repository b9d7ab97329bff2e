Option Explicit On
Option Strict On

Friend NotInheritable Class DatabaseQueryFormatting
    Private Sub New()
    End Sub

    ''' <summary>
    ''' Yields the bracketed table name, adding " WHERE " and the filter text as given only when the
    ''' filter is non-empty; e.g. name "a]b" with filter "x=1" gives "[a]]b] WHERE x=1".
    ''' </summary>
    Friend Shared Function GetTableClause(table As TableSelectionState) As String
        If table Is Nothing Then
            Throw New ArgumentNullException(NameOf(table))
        End If

        Dim tableName As String = EscapeIdentifier(table.TableName)

        If Not String.IsNullOrEmpty(table.Where) Then
            Return $"[{tableName}] WHERE {table.Where}"
        End If

        Return $"[{tableName}]"
    End Function

    ''' <summary>
    ''' Doubles each "]" so the whole name stays one bracketed identifier; null or empty names come
    ''' back unchanged.
    ''' </summary>
    Private Shared Function EscapeIdentifier(name As String) As String
        If String.IsNullOrEmpty(name) Then
            Return name
        End If

        Return name.Replace("]", "]]")
    End Function

End Class
