Option Explicit On
Option Strict On

Imports System.Data
Imports System.IO
Imports Microsoft.VisualBasic.FileIO

''' <summary>
''' Liest eine CSV-Datei in eine DataTable mit einer Text-Spalte je CSV-Feld.
''' </summary>
''' <remarks>Ohne Feldnamen in der ersten Zeile heissen die Spalten "Column1", "Column2", ...;
''' kürzere Zeilen lassen die restlichen Felder leer.</remarks>
Public Class CsvParser

    ''' <summary>
    ''' The file is only opened in Read, so a wrong path fails there and not in the constructor.
    ''' </summary>
    Private ReadOnly _csvFileName As String
    Private ReadOnly _includeFieldNames As Boolean
    Private ReadOnly _delimiter As Char
    Private ReadOnly _hasFieldsEnclosedInQuotes As Boolean

    Public Sub New(ByVal csvFileName As String, ByVal includeFieldNames As Boolean, ByVal delimiter As Char, ByVal hasFieldsEnclosedInQuotes As Boolean)
        _csvFileName = csvFileName
        _includeFieldNames = includeFieldNames
        _delimiter = delimiter
        _hasFieldsEnclosedInQuotes = hasFieldsEnclosedInQuotes
    End Sub

    Public Function Read() As DataTable
        ' The table takes the file name without extension, so "orders.csv" gives a table named
        ' "orders".
        Dim tbl As New DataTable(Path.GetFileNameWithoutExtension(_csvFileName))
        ' With detectEncoding True a byte order mark in the file overrides Encoding.Default.
        Using parser As New TextFieldParser(_csvFileName, System.Text.Encoding.Default, True)
            parser.TextFieldType = FieldType.Delimited
            parser.SetDelimiters(_delimiter.ToString())
            parser.HasFieldsEnclosedInQuotes = _hasFieldsEnclosedInQuotes
            ' Field values keep their spaces as read; only the header names are trimmed below.
            parser.TrimWhiteSpace = False

            Dim isFirst As Boolean = True
            While Not parser.EndOfData
                Dim fields As String() = parser.ReadFields()
                ' A Nothing read is skipped before isFirst is cleared, so the next real line still
                ' counts as the first.
                If fields Is Nothing Then Continue While
                If isFirst AndAlso _includeFieldNames Then
                    For Each name As String In fields
                        ' A repeated header name makes Columns.Add throw.
                        tbl.Columns.Add(name.Trim(), GetType(String))
                    Next
                Else
                    ' The table widens when a line has more fields than columns: with 3 columns
                    ' and a 5-field line, i runs 3 to 4 and adds "Column4" and "Column5". Rows
                    ' read earlier stay empty in the new columns.
                    For i As Integer = tbl.Columns.Count To fields.Length - 1
                        tbl.Columns.Add("Column" & (i + 1).ToString(Globalization.CultureInfo.InvariantCulture), GetType(String))
                    Next
                    Dim row As DataRow = tbl.NewRow()
                    For i As Integer = 0 To fields.Length - 1
                        row(i) = fields(i)
                    Next
                    tbl.Rows.Add(row)
                End If
                isFirst = False
            End While
        End Using
        ' Every row becomes Unchanged, so GetChanges finds no added rows in the freshly read
        ' table.
        tbl.AcceptChanges()
        Return tbl
    End Function

End Class
