Imports System
Imports System.IO
Imports System.Collections.Generic
Imports System.Linq
Imports System.Text

''' <summary>
''' Writes the data read through a DumpReader as a pipe-separated text dump. The dump has a header
''' line, then for each table a table line, a field line, a type line and one value line per row.
''' The file-path overload creates the target directory and a UTF-8 stream, then hands off to the
''' TextWriter overload, which builds each table's lines and counts them. Value rows come from a row
''' reader created per table, opened with ReadDataStart and closed with ReadDataEnd. The shared
''' builders for field, type and value lines all go through CreateLine, which puts a one-character
''' line type first and escapes every value.
''' </summary>
Friend NotInheritable Class DumpWriter

	Public Sub New(dumpReader As DumpReader)
		If dumpReader Is Nothing Then Throw New ArgumentNullException(NameOf(dumpReader))
		Me.dumpReader = dumpReader
	End Sub

       Public Sub WriteDataDump(filePath As String)

		If String.IsNullOrWhiteSpace(filePath) Then Throw New ArgumentException(GlobalStrings.ErrFilePathIsEmpty, NameOf(filePath))

           Dim directoryPath = Path.GetDirectoryName(filePath)
		' GetDirectoryName gives an empty or null result for a bare file name, so the file then
		' goes to the current directory and no directory is created.
		If Not String.IsNullOrWhiteSpace(directoryPath) Then
			Directory.CreateDirectory(directoryPath)
		End If

		' No byte order mark; False overwrites an existing file.
		Using writer = New StreamWriter(filePath, False, New UTF8Encoding(False))
			' The line count returned by the writer overload is discarded here.
			WriteDataDump(writer)
		End Using

	End Sub

	'Gibt die Zeilenanzahl zurück
	Public Function WriteDataDump(writer As TextWriter) As Integer

           If writer Is Nothing Then Throw New ArgumentNullException(NameOf(writer))

		writer.WriteLine(dumpReader.Header.ToTextLine())
		' The count starts at 1 for the header line. Example: one table with two rows gives 1 + 3
		' + 2 = 6.
		Dim count = 1

		For Each forEachTable In dumpReader.Tables

			' Each table is written as table line, field line, type line, then its value
			' lines, in that order.
			writer.WriteLine(CreateTableLine(forEachTable))
			count += 1

			writer.WriteLine(CreateFieldLine(forEachTable))
			count += 1

			writer.WriteLine(CreateTypeLine(forEachTable))
			count += 1

			count += WriteValueLines(writer, forEachTable)

           Next

		Return count

       End Function

	''' <summary>
	''' Returns only the number of value lines written for this table, so the caller can add it to
	''' its running total.
	''' </summary>
	Private Function WriteValueLines(writer As TextWriter, table As DumpTable) As Integer

           Dim count As Integer

           Using rowReader = dumpReader.CreateRowReader(table)
           	rowReader.ReadDataStart()

          		Do
				' Rows are read in batches of up to 1000.
				Dim rows = rowReader.ReadNextRows(1000)
              		For Each forEachRow In rows
                  		writer.WriteLine(CreateValueLine(forEachRow))
              			count += 1
              		Next
               Loop Until rowReader.CountOfReadedRows >= table.RowCount
               rowReader.ReadDataEnd()
           End Using

		Return count

	End Function


	Friend Shared Function CreateTableLine(table As DumpTable) As String

		If table Is Nothing Then Throw New ArgumentNullException(NameOf(table))

		Return CreateTableLine(table.TableName)

       End Function

	Friend Shared Function CreateTableLine(tableName As String) As String
		If String.IsNullOrWhiteSpace(tableName) Then Throw New ArgumentException(GlobalStrings.ErrTableNameIsEmpty, NameOf(tableName))
           ' Chr(124) is "|". Example: "T|Orders|". The name is not passed through DumpEscaping.
           Return $"T{Chr(124)}{tableName}{Chr(124)}"
	End Function


	Friend Shared Function CreateFieldLine(table As DumpTable) As String
		If table Is Nothing Then Throw New ArgumentNullException(NameOf(table))
		' Fields follow the table's column enumeration order, and the type line is built the same
		' way, so the Nth field lines up with the Nth type.
		Return CreateFieldLine(From forEachColumn In table Select forEachColumn.ColumnName)
	End Function

	Friend Shared Function CreateFieldLine(values As IEnumerable(Of String)) As String
		Return CreateLine("F"c, values)
	End Function

	Friend Shared Function CreateTypeLine(table As DumpTable) As String
		If table Is Nothing Then Throw New ArgumentNullException(NameOf(table))
		Return CreateTypeLine(From forEachColumn In table Select forEachColumn.DataType)
	End Function

	Friend Shared Function CreateTypeLine(values As IEnumerable(Of String)) As String
		Return CreateLine("X"c, values)
	End Function

	Friend Shared Function CreateValueLine(row As DumpValueRow) As String
		' Values are written in ValueList order, which matches the field line's column order.
		Return CreateValueLine(row.ValueList)
	End Function

	Friend Shared Function CreateValueLine(values As IEnumerable(Of String)) As String
		Return CreateLine("V"c, values)
	End Function

	''' <summary>
	''' Every value is escaped and followed by "|", so each line ends with the separator.
	''' Example: "F|Id|Name|". Nothing gives just "F|".
	''' </summary>
	Private Shared Function CreateLine(lineType As Char, values As IEnumerable(Of String)) As String

		Dim sb = New StringBuilder
           sb.Append(lineType)
           sb.Append(Chr(124))

		If values IsNot Nothing Then
			For Each forEachValue In DumpEscaping.EscapeValues(values)
				sb.Append(forEachValue)
                   sb.Append(Chr(124))
               Next
           End If

		Return sb.ToString

	End Function

	''' <summary>
	''' Set once by the constructor, which rejects Nothing, so the writer methods can use it without
	''' a null check.
	''' </summary>
	Private ReadOnly dumpReader As DumpReader

End Class
