Imports System.IO
Imports System.Text
Imports System.Windows
Imports System.Windows.Controls
Imports System.Windows.Data

''' <summary>
''' Schreibt die sichtbaren Spalten und Zeilen eines DataGrids in eine CSV-Datei (Semikolon, UTF-8)
''' und öffnet sie mit dem dafür eingestellten Programm (Excel).
''' </summary>
Public NotInheritable Class DataGridExcelExport

    Private Sub New()
    End Sub

    Public Shared Sub ExportToExcel(dg As DataGrid, Optional filePath As String = Nothing)
        If dg Is Nothing Then Return
        ' The default name has one-second resolution, so two exports in the same second write to
        ' the same file.
        If String.IsNullOrWhiteSpace(filePath) Then filePath = Path.Combine(Path.GetTempPath(), $"Export_{Date.Now:yyyyMMddHHmmss}.csv")
        ' Hidden columns are left out. Sorting by DisplayIndex makes the file follow the column
        ' order the user sees after dragging columns.
        Dim columns = dg.Columns.Where(Function(col) col.Visibility = Visibility.Visible).OrderBy(Function(col) col.DisplayIndex).ToList()
        Dim sb As New StringBuilder()
        sb.AppendLine(String.Join(";", columns.Select(Function(col) Quote(col.Header))))
        For Each item As Object In dg.Items
            ' The placeholder row that a DataGrid shows for adding items is not data, so it is
            ' skipped.
            If item Is CollectionView.NewItemPlaceholder Then Continue For
            ' Each cell gets the value the column would copy to the clipboard, not the raw bound
            ' property.
            sb.AppendLine(String.Join(";", columns.Select(Function(col) Quote(col.OnCopyingCellClipboardContent(item)))))
        Next
        ' UTF8Encoding(True) writes a byte order mark, so programs reading the file can detect
        ' UTF-8.
        File.WriteAllText(filePath, sb.ToString(), New UTF8Encoding(True))
        Process.Start(filePath)
    End Sub

    Private Shared Function Quote(value As Object) As String
        Dim text As String = If(value Is Nothing, "", value.ToString())
        ' A value is quoted only if it holds a separator, a quote or a line break, and inner
        ' quotes are doubled. Example: a"b;c becomes "a""b;c".
        If text.IndexOfAny({";"c, """"c, ControlChars.Cr, ControlChars.Lf}) >= 0 Then text = """" & text.Replace("""", """""") & """"
        Return text
    End Function

End Class
