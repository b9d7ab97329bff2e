Imports System.Data.Common
Imports System.Globalization
Imports System.IO
Imports System.Text
Imports Ixtelix.Data.Info

''' <summary>
''' Writes the export directory of one export: data_dmp.txt (header, then per table its T, F
''' and X lines and the V lines of its rows), the files of binary columns under BinaryData and
''' table_names.txt. Values are written as the import reads them: NULL for a database null,
''' 1/0 for booleans, dates as dd.MM.yyyy HH:mm:ss.fff.
''' </summary>
Friend NotInheritable Class DumpExportWriter
    Implements IDisposable

    Private Const DateFormat As String = "dd.MM.yyyy HH:mm:ss.fff"

    Private ReadOnly exportDirectory As String
    Private ReadOnly request As ExportRequest
    Private ReadOnly databaseContext As DbExpImpDatabaseContext
    Private ReadOnly writer As StreamWriter
    Private ReadOnly bufferedLines As New List(Of String)
    Private tableName As String
    Private columns As List(Of KeyValuePair(Of String, DumpDataTypeString))
    Private binaryFileNumber As Integer

    Friend Sub New(exportDirectory As String, request As ExportRequest, databaseContext As DbExpImpDatabaseContext)
        Me.exportDirectory = exportDirectory
        Me.request = request
        Me.databaseContext = databaseContext
        FileSystemHelper.CreateDirectory(exportDirectory)
        writer = New StreamWriter(Path.Combine(exportDirectory, DumpArchiveLayout.DataDumpFileName), False, New UTF8Encoding(False))
    End Sub

    Friend ReadOnly Property BinaryDataFileCount As Integer

    Friend Sub WriteDocumentHeader()
        writer.WriteLine(DumpFormat.UncompiledFileComment)
        writer.WriteLine(RequestDumpHeaderFactory.Create(request).ToTextLine())
    End Sub

    ''' <summary>
    ''' Writes the table, field and type lines; the columns are those of the source table.
    ''' </summary>
    Friend Sub WriteTableSchema(tableName As String)
        Me.tableName = tableName
        columns = databaseContext.GetColumns(tableName).OrderBy(Function(column) column.ColumnPos).
            Select(Function(column) New KeyValuePair(Of String, DumpDataTypeString)(column.ColumnName, CreateTypeString(column))).ToList()

        writer.WriteLine(DumpWriter.CreateTableLine(tableName))
        writer.WriteLine(DumpWriter.CreateFieldLine(columns.Select(Function(column) column.Key)))
        writer.WriteLine(DumpWriter.CreateTypeLine(columns.Select(Function(column) column.Value.ToString())))
    End Sub

    ''' <summary>
    ''' Only text columns carry their length; the import sets it as the maximum length of text.
    ''' </summary>
    Private Function CreateTypeString(column As ShemaColumn) As DumpDataTypeString
        Dim typeId = DatabaseTypeConversion.GetDataTypeToId(column.DataType, column.MaxLength, databaseContext.DBAppType)
        Return New DumpDataTypeString(typeId, If(typeId = AtDataType.VarChar AndAlso column.MaxLength > 0, column.MaxLength, -1))
    End Function

    Friend Sub BufferValueRow(reader As DbDataReader)
        Dim values As New List(Of String)
        For Each column In columns
            Dim value = reader.GetValue(reader.GetOrdinal(column.Key))
            If column.Value.IdDataType = AtDataType.Image Then
                values.Add(WriteBinaryData(column.Key, value))
            Else
                values.Add(FormatValue(value))
            End If
        Next
        bufferedLines.Add(DumpWriter.CreateValueLine(New DumpValueRow(0, DumpFormat.ValueLineType, values)))
    End Sub

    Friend Sub FlushValueRows()
        For Each line In bufferedLines
            writer.WriteLine(line)
        Next
        bufferedLines.Clear()
        writer.Flush()
    End Sub

    Friend Sub WriteTableNames(selections As TableSelectionStateCollection)
        TableNamesFileReader.Write(Path.Combine(exportDirectory, DumpArchiveLayout.TableNamesFileName), selections)
    End Sub

    Private Shared Function FormatValue(value As Object) As String
        If value Is Nothing OrElse Convert.IsDBNull(value) Then Return DumpFormat.NullValue
        If TypeOf value Is Date Then Return DirectCast(value, Date).ToString(DateFormat, CultureInfo.InvariantCulture)
        Return DumpValueFormatter.ConvertIfBooleanToString(Convert.ToString(value))
    End Function

    ''' <summary>
    ''' The row holds the bare file name; the bytes go to BinaryData/table/column/n.bin.
    ''' </summary>
    Private Function WriteBinaryData(columnName As String, value As Object) As String
        If value Is Nothing OrElse Convert.IsDBNull(value) Then Return DumpFormat.NullValue
        binaryFileNumber += 1
        Dim fileName = binaryFileNumber.ToString(CultureInfo.InvariantCulture) & ".bin"
        Dim filePath = DumpBinaryDataReader.GetFilePath(exportDirectory, tableName, columnName, fileName)
        FileSystemHelper.CreateDirectory(Path.GetDirectoryName(filePath))
        FileSystemHelper.CreateFile(filePath, DirectCast(value, Byte()))
        _BinaryDataFileCount += 1
        Return fileName
    End Function

    Public Sub Dispose() Implements IDisposable.Dispose
        FlushValueRows()
        writer.Dispose()
    End Sub

End Class
