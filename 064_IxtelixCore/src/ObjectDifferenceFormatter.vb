''' <summary>
''' Formatiert die Unterschiede zwischen Objekten.
''' </summary>
Public Module ObjectDifferenceFormatter

    Public Function FormatDifferences(differences As List(Of PropertyDifference),
                                      Optional onlyDifferences As Boolean = True,
                                      Optional separator As String = Nothing) As String
        ' A Nothing or empty list gives Nothing by default, and with onlyDifferences False it
        ' gives a fixed message instead.
        If differences Is Nothing OrElse differences.Count = 0 Then
            If onlyDifferences Then Return Nothing
            Return "Keine Unterschiede gefunden."
        End If
        ' Without a separator, each difference goes on its own line.
        If separator Is Nothing Then separator = Environment.NewLine

        Dim parts As New List(Of String)
        For Each d In differences
            parts.Add(d.ToString)
        Next

        Return String.Join(separator, parts)
    End Function

    Public Function FormatDifferencesBetween(Of T)(obj1 As T, obj2 As T, Optional ignoreCase As Boolean = True) As String
        ' Passes onlyDifferences False, so equal objects give the message instead of Nothing.
        Return FormatDifferences(ObjectComparer.GetDifferences(obj1, obj2, ignoreCase), False)
    End Function
End Module
