' Parses a line-oriented dump once at construction into a DumpDocument holding one header and its
' tables, then checks the binary-data references of DumpFile-backed input. Both constructors run
' the same steps in this order: load the optional table selections, parse through ReadDocument,
' then run ValidateBinaryDataReferences. Validation must come last because it reads rows through
' row readers that rely on the line ranges recorded during parsing. Only one stream is open at a
' time: OpenForRead disposes the stream held in dataDmpFile and hands out a StreamReader over its
' replacement, so each new call ends the previous reader's stream. IsCrypted and legacyInput are
' set while parsing and steer how every later line is parsed.
Imports System.IO
Imports System.Text
Imports Ixtelix.Core.Logging

''' <summary>
''' Kapselt alle Zugriffe auf den Data.dmp. 
''' </summary>
Friend Class DumpReader
  Implements IDisposable

  ''' <summary>
  ''' Current stream, replaced on every OpenForRead and closed by Dispose. The readers returned by
  ''' OpenForRead wrap it, so disposing such a reader closes it too.
  ''' </summary>
  Private dataDmpFile As Stream

  ''' <summary>
  ''' Set by ReadHeader. From then on, ParseDumpLine passes each line through
  ''' LegacyDumpLineNormalizer, and ValidateBinaryDataReferences is skipped.
  ''' </summary>
  Private legacyInput As Boolean

  Private _DumpFile As DumpFile

  Private _FilePath As String
  Public ReadOnly Property DumpFile As DumpFile
    Get
      Return _DumpFile
    End Get
  End Property


  Public ReadOnly Property FilePath As String
    Get
      Return _FilePath
    End Get
  End Property


  ''' <summary>
  ''' Once true, every following line is handed to DumpLineParser as crypted; parsing only ever sets
  ''' it to true, never back to false.
  ''' </summary>
  Public Property IsCrypted As Boolean

  Friend ReadOnly Property IsLegacyInput As Boolean
    Get
      Return Me.legacyInput
    End Get
  End Property

  ''' <summary>
  ''' Liefert das Dumpdocument nach dem Parsen der Datei. 
  ''' </summary>
  Private _Document As DumpDocument
  Friend ReadOnly Property Document As DumpDocument
    Get
      Return _Document
    End Get
  End Property
  Private _Header As DumpHeader
  ''' <summary>
  ''' OpenForRead decodes with this header's TextEncoding when one is set, otherwise with UTF-8.
  ''' </summary>
  Public Property Header As DumpHeader
    Get
      Return _Header
    End Get
    Set(value As DumpHeader)
      _Header = value
    End Set
  End Property

  ''' <summary>
  ''' Holds only tables whose type line was reached, since FinishTableSchema adds a table to the
  ''' list at that point.
  ''' </summary>
  Private _Tables As ObjectModel.ReadOnlyCollection(Of DumpTable)

  Public ReadOnly Property Tables As ObjectModel.ReadOnlyCollection(Of DumpTable)
    Get
      Return _Tables
    End Get
  End Property

  ''' <summary>
  ''' Filled first from the optional table-info source, then with every table name met in the dump.
  ''' </summary>
  Private _TableSelections As New TableSelectionStateCollection()

  Friend ReadOnly Property TableSelections As TableSelectionStateCollection
    Get
      Return _TableSelections
    End Get
  End Property

  Private _TableFilteringActive As Boolean

  Friend Property TableFilteringActive As Boolean
    Get
      Return _TableFilteringActive
    End Get
    Set
      _TableFilteringActive = Value
    End Set
  End Property

  ''' <summary>
  ''' DumpFile stays Nothing here, so later opens go back to the path and binary validation returns
  ''' at once.
  ''' </summary>
  Public Sub New(filePath As String, filePathTableInfos As String)
    If String.IsNullOrWhiteSpace(filePath) Then
      Throw New ArgumentNullException("filePath")
    End If

    _FilePath = filePath
    ' Runs before parsing, so TableFilteringActive reflects only the supplied selections and not
    ' the table names StartTable adds later.
    Me.LoadTableSelections(filePathTableInfos)
    ' ReadDocument reopens through OpenForRead, which disposes this stream first, so the exclusive
    ' share mode does not block the reopen.
    dataDmpFile = New FileStream(Me.FilePath, FileMode.Open, FileAccess.Read, FileShare.None)
    _Document = Me.ReadDocument()
    _Tables = Me.Document.Tables
    ' Needs Tables and each table's value line range, so it can only run after parsing.
    Me.ValidateBinaryDataReferences()
  End Sub

  ''' <summary>
  ''' The given data stream is disposed by the first OpenForRead inside ReadDocument, which opens
  ''' DumpFile.OpenDataDump() in its place. The table-info stream may be Nothing.
  ''' </summary>
  Friend Sub New(dumpFile As DumpFile, dataDmpFile As Stream, dmpFileTableInfos As Stream)
    If dumpFile Is Nothing Then
      Throw New ArgumentNullException("dumpFile")
    End If

    If dataDmpFile Is Nothing Then
      Throw New ArgumentNullException("dataDmpFile")
    End If

    Me._DumpFile = dumpFile
    Me.dataDmpFile = dataDmpFile
    Me.LoadTableSelections(dmpFileTableInfos)
    Me._Document = Me.ReadDocument()
    Me._Tables = Me.Document.Tables
    Me.ValidateBinaryDataReferences()
  End Sub

  Private Sub LoadTableSelections(filePathTableInfos As String)
    If Not String.IsNullOrWhiteSpace(filePathTableInfos) Then
      Me.TableSelections.AddRange(TableNamesFileReader.ReadFromFile(filePathTableInfos, TableSelectionSource.ParameterFile))
    End If

    ' Filtering turns on only when at least one selection was read; a blank path leaves it off.
    Me.TableFilteringActive = Me.TableSelections.Count > 0
  End Sub

  Private Sub LoadTableSelections(dmpFileTableInfos As Stream)
    If dmpFileTableInfos IsNot Nothing Then
      Me.TableSelections.AddRange(TableNamesFileReader.ReadFromStream(New StreamReader(dmpFileTableInfos), TableSelectionSource.ParameterFile))
    End If

    Me.TableFilteringActive = Me.TableSelections.Count > 0
  End Sub

  ''' <summary>
  ''' Legt eine Dump-Leser für eine bestimmte Tabelle an.
  ''' </summary>
  ''' <param name="impTable"></param>
  Public Function CreateRowReader(impTable As DumpTable) As DumpRowReader
    If impTable Is Nothing Then Throw New ArgumentNullException("impTable")
    ' False selects streaming mode, so the row reader takes a fresh StreamReader from OpenForRead,
    ' closing the stream any earlier reader was using.
    Return New DumpRowReader(Me, impTable, False)
  End Function

  Friend Function ReadBinData(impTable As DumpTable, fileName As String, colName As String) As Byte()

    Return New DumpBinaryDataReader(Me.DumpFile).Read(impTable, fileName, colName)

  End Function

  ''' <summary>
  ''' For each binary column of each table, every non-null reference must be a bare .bin file name
  ''' that the binary reader finds, or a DumpFormatException stops the load. Catalog files that no
  ''' row points at only produce warnings. Each binary column costs one full pass over its table's
  ''' rows.
  ''' </summary>
  Friend Sub ValidateBinaryDataReferences()
    If Me.DumpFile Is Nothing OrElse Me.IsLegacyInput Then Return

    Dim binaryReader = New DumpBinaryDataReader(Me.DumpFile)
    Dim binaryCatalog = New DumpBinaryDataCatalog(Me.DumpFile)

    For Each t In Me.Tables
      For Each c In t.Where(Function(item) item.IsBinary)
        Dim referencedFileNames = Me.CollectBinaryDataReferences(t, c, binaryReader)
        Me.WarnAboutUnreferencedBinaryDataFiles(t, c, referencedFileNames, binaryCatalog)
      Next

    Next
  End Sub


  ''' <summary>
  ''' Wandelt eine Textzeile in eine Liste von Werten.
  ''' </summary>
  ''' <param name="textLine"></param>
  Friend Function LineToList(textLine As String, ByRef lineType As Char) As List(Of String)
    ' Line number 0 and no table name are passed, so errors raised here carry no position; the
    ' crypted and legacy state found while parsing still applies.
    Dim dumpLine = Me.ParseDumpLine(textLine, 0, Nothing)

    If dumpLine Is Nothing Then
      Return Nothing
    End If

    lineType = dumpLine.LineType

    ' When the parser yields Nothing, lineType is left as the caller passed it.
    Return dumpLine.Values
  End Function

  ''' <summary>
  ''' Öffnet den reader, um die Datei zweiten Mal zu lesen.
  ''' </summary>
  Friend Function OpenForRead() As StreamReader
    ' Any StreamReader handed out before loses its stream here.
    dataDmpFile?.Dispose()
    dataDmpFile = If(Me.DumpFile Is Nothing, _
                     New FileStream(Me.FilePath, FileMode.Open, FileAccess.Read, FileShare.None), _
                     Me.DumpFile.OpenDataDump())
    ' During the pass in ReadDocument, Header is still Nothing because the header line is read in
    ' that pass, so UTF-8 is used; later opens use the header's encoding.
    Return New StreamReader(dataDmpFile, If(Me.Header?.TextEncoding, Encoding.UTF8))
  End Function

  Private Function ReadDocument() As DumpDocument
    Dim tables As New List(Of DumpTable)
    Dim currentTable As DumpTable = Nothing
    Dim tableHasTypes As Boolean
    Dim headerFound As Boolean
    ' Counts every physical line, skipped ones included, so ValueStartLine and ValueEndLine are
    ' positions in the file that DumpRowReader can seek by.
    Dim lineNumber As Integer

    Using reader = Me.OpenForRead()
      Do While Not reader.EndOfStream
        lineNumber = lineNumber + 1

        Dim line = reader.ReadLine()
        Dim dumpLine = Me.ReadDumpLine(line, lineNumber, currentTable)
        ' Lines the parser returns Nothing for are skipped but still counted.
        If dumpLine Is Nothing Then Continue Do

        Select Case dumpLine.LineType
          Case "#"c : Me.DetectCryptedComment(line, lineNumber)
          Case "O"c : If headerFound Then Throw New DumpFormatException(GlobalStrings.ErrDumpContainsMultipleHeaders, dumpLine.LineNumber, Nothing, dumpLine.LineType) Else headerFound = True : Me.ReadHeader(dumpLine)
          ' StartTable checks the table being closed, using its flag, before the flag is reset for
          ' the new table.
          Case "T"c : currentTable = Me.StartTable(dumpLine, currentTable, tableHasTypes) : tableHasTypes = False
          Case "F"c : EnsureCurrentTable(currentTable, dumpLine) : currentTable.UpdateColumns(dumpLine.Values)
          ' The table joins the result list here, so a table never given a type line is not
          ' listed.
          Case "X"c : DumpReader.FinishTableSchema(tables, currentTable, dumpLine) : tableHasTypes = True
          ' Only the value count is checked and the line range recorded; the values themselves are
          ' dropped.
          Case "V"c : DumpReader.RegisterDataLine(currentTable, tableHasTypes, dumpLine)
          Case Else : Throw New DumpFormatException(GlobalStrings.ErrDumpContainsUnknownLineType, dumpLine.LineNumber, currentTable?.TableName, dumpLine.LineType)
        End Select
      Loop
    End Using

    If headerFound = False Then
      Throw New DumpFormatException(GlobalStrings.ErrDumpContainsNoHeader, 0, Nothing, Nothing)
    End If

    ' The last table is not followed by a 'T' line that would check it, so it is checked here.
    If currentTable IsNot Nothing AndAlso currentTable.Count = 0 Then
      Throw New DumpFormatException(GlobalStrings.ErrLastTableBlockWithoutFields, lineNumber, currentTable.TableName, Nothing)
    End If

    If currentTable IsNot Nothing AndAlso currentTable.Count > 0 AndAlso tableHasTypes = False Then
      Throw New DumpFormatException(GlobalStrings.ErrLastTableBlockWithoutTypes, lineNumber, currentTable.TableName, Nothing)
    End If

    Return New DumpDocument(Me.Header, tables)
  End Function

  Private Function ReadDumpLine(line As String, lineNumber As Integer, currentTable As DumpTable) As DumpLine
    ' A first line that does not begin with '#' or 'O' marks the dump as crypted before that very
    ' line is parsed.
    If lineNumber = 1 AndAlso Not IsPlainInitialLine(line) Then
      Me.IsCrypted = True
      Return Me.ParseDumpLine(line, lineNumber, currentTable?.TableName)
    End If

    Return Me.ParseDumpLine(line, lineNumber, currentTable?.TableName)
  End Function

  Private Shared Function IsPlainInitialLine(line As String) As Boolean
    ' A blank first line counts as plain.
    If String.IsNullOrWhiteSpace(line) Then Return True
    Return line.TrimStart().First() = "#"c OrElse line.TrimStart().First() = "O"c
  End Function

  Private Function ParseDumpLine(line As String, lineNumber As Integer, tableName As String) As DumpLine
    Try
      Dim dumpLine = DumpLineParser.Parse(line, lineNumber, Me.IsCrypted, tableName)
      ' Lines read before the header sets legacyInput are returned without normalization.
      If Me.legacyInput Then Return LegacyDumpLineNormalizer.Normalize(dumpLine)
      Return dumpLine
    Catch e As DumpFormatException
      DbExpImpLogging.Log.Fatal(GlobalStrings.MsgInvalidDumpLinePassedThrough)
      Throw
    Catch e As Exception
      DbExpImpLogging.Log.Fatal(GlobalStrings.MsgDumpLineReadFailedPassedThrough)
      Throw New DumpFormatException(GlobalStrings.ErrDumpLineCouldNotBeRead, lineNumber, tableName, Nothing, e)
    End Try
  End Function

  Private Sub DetectCryptedComment(line As String, lineNumber As Integer)
    If lineNumber = 1 AndAlso Not line.Equals("# Uncompilierte Datei", StringComparison.CurrentCultureIgnoreCase) Then
      Me.IsCrypted = True
    End If
  End Sub

  Private Sub ReadHeader(dumpLine As DumpLine)
    Try
      ' Either the header values or the DumpFile's archive layout can mark input as legacy. The
      ' flag is set before Parse, and both line normalization and binary validation depend on it.
      Me.legacyInput = DumpHeaderParser.IsLegacy(dumpLine.Values) OrElse
                       (Me.DumpFile IsNot Nothing AndAlso Me.DumpFile.HasLegacyReportArchiveLayout)
      Me.Header = DumpHeaderParser.Parse(dumpLine.Values)
    Catch e As Exception
      DbExpImpLogging.Log.Fatal(GlobalStrings.MsgDumpHeaderReadFailedPassedThrough)
      Throw New DumpFormatException(GlobalStrings.ErrDumpHeaderCouldNotBeRead, dumpLine.LineNumber, Nothing, dumpLine.LineType, e)
    End Try
  End Sub

  Private Function StartTable(dumpLine As DumpLine, currentTable As DumpTable, tableHasTypes As Boolean) As DumpTable
    ' Example: T, F, T rejects the second 'T' because the first table has fields but no type line;
    ' a table with no fields yet is not checked here.
    If currentTable IsNot Nothing AndAlso currentTable.Count > 0 AndAlso tableHasTypes = False Then
      Throw New DumpFormatException(GlobalStrings.ErrPreviousTableBlockWithoutTypes, dumpLine.LineNumber, currentTable.TableName, dumpLine.LineType)
    End If

    Dim tableName = DumpFormat.GetTableName(dumpLine.Values)
    If String.IsNullOrWhiteSpace(tableName) Then
      Throw New DumpFormatException(GlobalStrings.ErrTableLineMissingValidTableName, dumpLine.LineNumber, Nothing, dumpLine.LineType)
    End If

    ' Names already listed, such as those from the parameter file, keep their source.
    Me.TableSelections.AddWhenNotExists(tableName, TableSelectionSource.Dump)
    Return New DumpTable(Me, tableName)
  End Function

  Private Shared Sub FinishTableSchema(tables As List(Of DumpTable), currentTable As DumpTable, dumpLine As DumpLine)
    EnsureCurrentTable(currentTable, dumpLine)

    ' An 'X' line with no preceding 'F' line would leave the table without columns.
    If currentTable.Count = 0 Then
      Throw New DumpFormatException(GlobalStrings.ErrTypeLineBeforeFieldLine, dumpLine.LineNumber, currentTable.TableName, dumpLine.LineType)
    End If

    ' Counts are matched first, so ValidateTypeCodes can look up each column by the type's
    ' position.
    EnsureValueCount(currentTable, dumpLine)
    DumpReader.ValidateTypeCodes(currentTable, dumpLine)
    currentTable.UpdateTypes(dumpLine.Values)

    tables.Add(currentTable)
  End Sub

  Private Shared Sub RegisterDataLine(currentTable As DumpTable, tableHasTypes As Boolean, dumpLine As DumpLine)
    EnsureCurrentTable(currentTable, dumpLine)

    If tableHasTypes = False Then
      Throw New DumpFormatException(GlobalStrings.ErrValueLineBeforeTypeLine, dumpLine.LineNumber, currentTable.TableName, dumpLine.LineType)
    End If

    EnsureValueCount(currentTable, dumpLine)

    If currentTable.ValueStartLine <= 0 Then
      currentTable.ValueStartLine = dumpLine.LineNumber
    End If

    currentTable.ValueEndLine = dumpLine.LineNumber
  End Sub

  Private Shared Sub EnsureCurrentTable(currentTable As DumpTable, dumpLine As DumpLine)
    If currentTable Is Nothing Then
      Throw New DumpFormatException(GlobalStrings.ErrLineOutsideTableBlock, dumpLine.LineNumber, Nothing, dumpLine.LineType)
    End If
  End Sub

  Private Shared Sub EnsureValueCount(currentTable As DumpTable, dumpLine As DumpLine)
    ' Example: a table with three fields and a value line with four values fails with 4 and 3 in
    ' the message.
    If dumpLine.Values.Count <> currentTable.Count Then
      Throw New DumpFormatException(String.Format(GlobalStrings.ErrValueCountDoesNotMatchFieldCount, dumpLine.Values.Count, currentTable.Count), dumpLine.LineNumber, currentTable.TableName, dumpLine.LineType)
    End If
  End Sub

  Private Shared Sub ValidateTypeCodes(currentTable As DumpTable, dumpLine As DumpLine)
    For index = 0 To dumpLine.Values.Count - 1
      Dim typeCodeText = dumpLine.Values(index)
      ' Only the part before the first comma is the code, so '5,20' is checked as 5.
      Dim separatorIndex = typeCodeText.IndexOf(","c)
      If separatorIndex >= 0 Then
        typeCodeText = typeCodeText.Substring(0, separatorIndex)
      End If

      Dim typeCode As Integer
      If Not Integer.TryParse(typeCodeText, typeCode) OrElse Not DumpReader.IsSupportedDumpTypeCode(typeCode) Then
        Dim fieldName = If(index < currentTable.Count, currentTable(index).ColumnName, Nothing)
        Throw New DumpFormatException(String.Format(GlobalStrings.ErrUnknownTypeCodeInColumn, typeCodeText, fieldName), dumpLine.LineNumber, currentTable.TableName, dumpLine.LineType)
      End If
    Next
  End Sub

  Private Shared Function IsSupportedDumpTypeCode(typeCode As Integer) As Boolean
    Select Case typeCode
      ' Accepts codes 0 through 10 and 99; 11, for example, is rejected.
      Case 0 To 10, 99
        Return True
      Case Else
        Return False
    End Select
  End Function

  Private Function CollectBinaryDataReferences(table As DumpTable, column As DumpColumn, binaryReader As DumpBinaryDataReader) As HashSet(Of String)
    ' Ignores case, so the later lookup of catalog file names in this set does too.
    Dim referencedFileNames As New HashSet(Of String)(StringComparer.OrdinalIgnoreCase)
    If table.RowCount = 0 Then Return referencedFileNames

    ' Opening this row reader replaces the stream via OpenForRead; readers are opened one after
    ' another here, so none is cut off mid-read.
    Using rowReader = Me.CreateRowReader(table)
      rowReader.ReadDataStart()

      Try
        Do
          ' Reads in batches of 100 until an empty batch signals the end of the table's value
          ' lines.
          Dim rows = rowReader.ReadNextRows(100)
          If rows.Count = 0 Then Exit Do

          For Each impValueRow In rows
            Dim referencedFileName = impValueRow.ValueList.Item(column.Index)
            If DumpReader.IsNullBinaryReference(referencedFileName) Then Continue For

            DumpReader.ValidateBinaryDataFileName(table, column, referencedFileName, impValueRow.LineNbr)

            If Not binaryReader.Exists(table.TableName, column.ColumnName, referencedFileName) Then
              Throw New DumpFormatException(String.Format(GlobalStrings.ErrReferencedBinaryDataFileMissing, referencedFileName), impValueRow.LineNbr, table.TableName, "V"c)
            End If

            referencedFileNames.Add(referencedFileName)
          Next

        Loop
      Finally

        ' Runs even when a check throws, so the row reader leaves its reading state before it is
        ' disposed.
        rowReader.ReadDataEnd()

      End Try
    End Using

    Return referencedFileNames
  End Function

  Private Shared Function IsNullBinaryReference(fileName As String) As Boolean
    ' Empty text, whitespace and 'NULL' in any case all mean no file is referenced.
    Return fileName Is Nothing OrElse String.IsNullOrWhiteSpace(fileName) OrElse fileName.Equals("NULL", StringComparison.OrdinalIgnoreCase)
  End Function

  Private Shared Sub ValidateBinaryDataFileName(table As DumpTable, column As DumpColumn, fileName As String, lineNumber As Integer)
    ' A value with a folder part, such as 'sub\a.bin', differs from what Path.GetFileName returns;
    ' slashes are also rejected explicitly.
    If Not String.Equals(fileName, Path.GetFileName(fileName), StringComparison.Ordinal) OrElse
       fileName.Contains("/") Then
      Throw New DumpFormatException(String.Format(GlobalStrings.ErrBinaryDataReferenceMustBeFileName, fileName), lineNumber, table.TableName, "V"c)
    End If

    ' The extension check ignores case, so 'A.BIN' passes.
    If Not fileName.EndsWith(".bin", StringComparison.OrdinalIgnoreCase) Then
      Throw New DumpFormatException(String.Format(GlobalStrings.ErrBinaryDataReferenceMustPointToBinFile, fileName), lineNumber, table.TableName, "V"c)
    End If
  End Sub

  Private Shared Sub WarnAboutUnreferencedBinaryDataFiles(table As DumpTable, column As DumpColumn, referencedFileNames As HashSet(Of String), catalog As DumpBinaryDataCatalog)
    ' Catalog entries are compared with the case-insensitive set built from the rows; unreferenced
    ' files only produce a warning.
    For Each fileName In catalog.ListFileNames(table.TableName, column.ColumnName)
      If Not referencedFileNames.Contains(fileName) Then
        DbExpImpLogging.Log.WarningFormat(GlobalStrings.MsgBinaryDataFileNotReferenced, fileName, table.TableName, column.ColumnName)
      End If
    Next
  End Sub

  Public Sub Dispose() Implements IDisposable.Dispose
    ' Closes only the current stream, which readers returned by OpenForRead also wrap.
    dataDmpFile?.Dispose()
  End Sub

End Class
