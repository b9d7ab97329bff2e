''' <summary>
''' Turns one dump text line into a DumpLine, or Nothing for a blank line. An encrypted line is
''' decrypted first. Then one trailing "|" is removed and the rest is split on "|". The first
''' character of the first part is the line type, and the remaining parts are unescaped as values. A
''' missing or unknown type, or a non-comment line without the trailing "|", raises a
''' DumpFormatException. For example, "T|A|" yields type T with values ["A"], while "V|" yields one
''' empty value rather than none. The short overload assumes an unencrypted line and no table.
''' </summary>
Friend NotInheritable Class DumpLineParser

    Private Sub New()
    End Sub

    Friend Shared Function Parse(line As String, lineNumber As Integer) As DumpLine
        Return Parse(line, lineNumber, False, Nothing)
    End Function

    Friend Shared Function Parse(line As String, lineNumber As Integer, isCrypted As Boolean, currentTableName As String) As DumpLine

        If String.IsNullOrWhiteSpace(line) Then
            Return Nothing
        End If

        Dim tmp As String = line
        If isCrypted Then
            ' dump is crypted, decrypt it
            tmp = DecryptData.DecryptLine(tmp)
        End If

        Dim hasTrailingSeparator As Boolean = tmp.EndsWith(DumpFormat.SeparatorString, StringComparison.Ordinal)
        tmp = DumpFormat.RemoveLastCharIfSeparator(tmp)

        Dim aryTmp As List(Of String) = tmp.Split(DumpFormat.Separator).ToList()

        If aryTmp.Count = 0 OrElse String.IsNullOrEmpty(aryTmp(0)) Then
            Throw New DumpFormatException(GlobalStrings.ErrDumpLineMissingLineType, lineNumber, currentTableName, Nothing)
        End If

        Dim lineType As Char = aryTmp(0)(0)

        If Not IsKnownLineType(lineType) Then
            Throw New DumpFormatException(GlobalStrings.ErrDumpLineUnknownLineType, lineNumber, currentTableName, lineType)
        End If

        If lineType <> DumpFormat.CommentLineType AndAlso Not hasTrailingSeparator Then
            Throw New DumpFormatException(GlobalStrings.ErrDumpLineMissingTrailingSeparator, lineNumber, currentTableName, lineType)
        End If

        aryTmp.RemoveAt(0)

        If hasTrailingSeparator AndAlso aryTmp.Count = 0 Then
            aryTmp.Add(String.Empty)
        End If

        Return New DumpLine(lineNumber, line, lineType, DumpEscaping.UnescapeValues(aryTmp))
    End Function

    Private Shared Function IsKnownLineType(lineType As Char) As Boolean

        Select Case lineType
            Case DumpFormat.CommentLineType,
                 DumpFormat.FieldLineType,
                 DumpFormat.HeaderLineType,
                 DumpFormat.TableLineType,
                 DumpFormat.ValueLineType,
                 DumpFormat.TypeLineType
                Return True
            Case Else
                Return False
        End Select
    End Function

End Class
