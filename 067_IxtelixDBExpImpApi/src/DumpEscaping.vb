''' <summary>
''' Escapes and unescapes single values so that they fit on one "|"-separated dump line. EscapeValue
''' turns Nothing into an empty string and the exact text "NULL" into "&lt;\null&gt;". It replaces
''' CRLF before the lone LF and CR, so a pair becomes one placeholder rather than two, and it
''' replaces "|" with "&lt;\d&gt;". UnescapeValue reverses this, returns Nothing for Nothing, and
''' also turns the literal text \r\n into CRLF. The list forms treat a null sequence as empty;
''' EscapeValues stays lazy, while UnescapeValues builds a list at once.
''' </summary>
Friend NotInheritable Class DumpEscaping

    Private Sub New()
    End Sub

    Friend Shared Function EscapeValue(value As String) As String

        Dim retVal As String

        If value Is Nothing Then
            retVal = String.Empty
        Else
            Dim retValTmp As String = value
            If retValTmp.Equals("NULL", StringComparison.Ordinal) Then
                retVal = "<\null>"
            Else
                retValTmp = retValTmp.Replace(vbCrLf, "<\r\n>")
                retValTmp = retValTmp.Replace(vbLf, "<\n>")
                retValTmp = retValTmp.Replace(vbCr, "<\r>")
                retValTmp = retValTmp.Replace(DumpFormat.SeparatorString, "<\d>")
                retVal = retValTmp
            End If
        End If

        Return retVal

    End Function

    Friend Shared Function UnescapeValue(value As String) As String

        Dim retVal As String

        If value Is Nothing Then
            retVal = Nothing
        Else
            Dim retValTmp As String = value
            If retValTmp.Equals("<\null>", StringComparison.Ordinal) Then
                ' NULL-Wert.
                retVal = "NULL"
            Else
                retValTmp = retValTmp.Replace("<\d>", DumpFormat.SeparatorString)
                retValTmp = retValTmp.Replace("<\r\n>", vbCrLf)
                retValTmp = retValTmp.Replace("<\n>", vbLf)
                retValTmp = retValTmp.Replace("<\r>", vbCr)

                ' für alte dumps
                retValTmp = retValTmp.Replace("\r\n", vbCrLf)

                retVal = retValTmp

            End If

        End If

        Return retVal
    End Function

    Friend Shared Function EscapeValues(values As IEnumerable(Of String)) As IEnumerable(Of String)

        If values Is Nothing Then
            Return Enumerable.Empty(Of String)()
        End If

        Return values.Select(Function(value) EscapeValue(value))
    End Function

    Friend Shared Function UnescapeValues(values As IEnumerable(Of String)) As List(Of String)

        If values Is Nothing Then
            Return New List(Of String)()
        End If

        Return values.Select(Function(value) UnescapeValue(value)).ToList()
    End Function

End Class
