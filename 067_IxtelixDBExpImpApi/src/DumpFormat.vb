''' <summary>
''' Constants for the dump text format: the "|" separator, the single characters that start each
''' line (comment, header, table, field, type, value), the placeholders DumpEscaping uses, and the
''' dump file names. RemoveLastCharIfSeparator drops one trailing "|" only, so "T|a||" becomes
''' "T|a|". It returns null or whitespace lines unchanged. GetTableName returns the only value of a
''' line, and Nothing when there are none or several.
''' </summary>
Friend NotInheritable Class DumpFormat

    Public Const Separator As Char = "|"c
    Public Const SeparatorString As String = "|"
    Public Const CommentLineType As Char = "#"c
    Public Const HeaderLineType As Char = "O"c
    Public Const TableLineType As Char = "T"c
    Public Const FieldLineType As Char = "F"c
    Public Const TypeLineType As Char = "X"c
    Public Const ValueLineType As Char = "V"c
    Public Const UncompiledFileComment As String = "# Uncompilierte Datei"
    Public Const NullValue As String = "NULL"

    Public Const NullTextPlaceholder As String = "<\null>"
    Public Const SeparatorPlaceholder As String = "<\d>"
    Public Const CarriageReturnLineFeedPlaceholder As String = "<\r\n>"
    Public Const LineFeedPlaceholder As String = "<\n>"
    Public Const CarriageReturnPlaceholder As String = "<\r>"

    Friend Const DataDumpFileName As String = "data_dmp.txt"
    Friend Const DataStatusFileName As String = "data_sta.txt"
    Friend Const TableNamesFileName As String = "table_names.txt"

    Private Sub New()
    End Sub

    Public Shared Function RemoveLastCharIfSeparator(line As String) As String

        If String.IsNullOrWhiteSpace(line) Then
            Return line
        End If

        If line.Last.Equals(DumpFormat.Separator) Then
            Return line.Remove(line.Length - 1)
        End If

        Return line

    End Function

    Public Shared Function GetTableName(values As List(Of String)) As String

        If values Is Nothing Then
            Return Nothing
        End If

        If values.Count = 1 Then
            Return values(0)
        End If

        Return Nothing

    End Function

End Class
