Friend NotInheritable Class DumpValueFormatter

    Private Sub New()
    End Sub

    ' ' Konvertiert den übergebenen Wert in einen Integer wenn dieser als Allgemeiner Wert (True/False) geliefert wird.
    ' '
    ' ' @info     Information zum Datensatz, wie vom SQL-Server erfasst.
    ' '
    ' ' @return   Enthält den konvertierten Wert.
    Friend Shared Function ConvertIfBooleanToString(info As String) As String

        ' Only exact, case-sensitive "True" and "False" become "1" and "0". Any other text is
        ' returned unchanged.
        If info.Equals(Boolean.TrueString) Or info.Equals(Boolean.FalseString) Then
            info = Convert.ToInt32(Convert.ToBoolean(info)).ToString()
        End If

        Return info
    End Function
End Class
