' Reads the value lines of one table by the physical line range that DumpReader recorded while
' parsing. In streaming mode it takes a StreamReader from OpenForRead and moves forward, filling
' dumpRows with one batch per call. In caching mode the constructor loads the whole range into
' dumpRows once, and later calls page through it by currentPosition. Callers must run
' ReadDataStart, then ReadNextRows until it returns an empty list, then ReadDataEnd before
' starting again. Because OpenForRead closes the previous stream, any other OpenForRead on the
' same DumpReader ends this reader's stream.
Imports System.IO
Imports Ixtelix.Core.Logging

''' <summary>
''' Der Reader, der zum Lesen der Datenzeilen eingesetzt wird.
''' </summary>
Friend Class DumpRowReader
  Implements IDisposable

  ''' <summary>
  ''' Streaming mode keeps only the current batch here; caching mode keeps every row of the table.
  ''' </summary>
  Private ReadOnly dumpRows As New List(Of DumpValueRow)
  Private ReadOnly cachingAllRows As Boolean
  Private reader As StreamReader

  Private readingInProgressValue As Boolean
  ''' <summary>
  ''' Rows handed out since ReadDataStart, capped at the table's RowCount; caching mode also skips
  ''' this many rows.
  ''' </summary>
  Private currentPosition As Integer
  ''' <summary>
  ''' Last physical line read from the stream; zero means the stream is still at its start.
  ''' </summary>
  Private lineNumber As Integer

  Private _DumpReader As DumpReader
  Friend ReadOnly Property DumpReader As DumpReader
    Get
      Return _DumpReader
    End Get
  End Property


  Private _ImpTable As DumpTable

  Friend ReadOnly Property ImpTable As DumpTable
    Get
      Return _ImpTable
    End Get
  End Property


  Public ReadOnly Property ReadingInProgress As Boolean
    Get
      Return readingInProgressValue
    End Get
  End Property

  Public ReadOnly Property CountOfReadedRows As Integer
    Get
      Return currentPosition
    End Get
  End Property

  Friend Sub New(dumpReader As DumpReader, impTable As DumpTable, Optional cachingAllRows As Boolean = False)
    If dumpReader Is Nothing Then Throw New ArgumentNullException("dumpReader")
    If impTable Is Nothing Then Throw New ArgumentNullException("impTable")

    Me._DumpReader = dumpReader
    Me._ImpTable = impTable
    Me.cachingAllRows = cachingAllRows

    If cachingAllRows Then
      Me.LoadRowsToList()
      Return
    End If
    ' The stream is only positioned later, by ReadDataStart.
    Me.reader = dumpReader.OpenForRead()
  End Sub


  Public Sub ReadDataStart()
    If Me.ReadingInProgress Then Throw New InvalidOperationException("Beenden Sie zuerst den zuvor gestarteten Lese-Prozess.")
    Me.readingInProgressValue = True
    Me.currentPosition = 0

    ' Streaming mode seeks to the table's values; caching mode simply starts again at row 0.
    If Me.cachingAllRows = False Then Me.SkipToFirstDataLine()
  End Sub


  ''' <summary>
  ''' Liest mehrere Datenzeilen aus Dump. 
  ''' Dabei muss der Cursor auf eine beliebige Position vor der aktuellen Startposition stehen. 
  ''' Liest weiter ab der Position des Cursors. 
  ''' </summary>
  ''' <param name="count">Anzahl der zu lesenden Datenzeilen</param>
  Friend Function ReadNextRows(count As Integer) As IReadOnlyList(Of DumpValueRow)
    If Me.ReadingInProgress = False Then Throw New InvalidOperationException("Bevor Sie dies Methode ausführen können müssen Sie ReadDataStart aufrufen.")
    ' A count of zero or less still reads one row.
    If count <= 0 Then count = 1

    Dim rows = If(Me.cachingAllRows, Me.ReadCachedRows(count), Me.ReadStreamRows(count))
    Me.currentPosition = Math.Min(Me.currentPosition + rows.Count, Me.ImpTable.RowCount)

    Return rows

  End Function

  Public Sub ReadDataEnd()
    If Me.ReadingInProgress = False Then Throw New InvalidOperationException("Bevor Sie dies Methode ausführen können müssen Sie ReadDataStart aufrufen.")
    Me.readingInProgressValue = False
    ' The cache survives, so a later ReadDataStart can page through it again.
    If Me.cachingAllRows = False Then Me.dumpRows.Clear()
    Me.currentPosition = 0
  End Sub

  Private Sub SkipToFirstDataLine()
    ' Once lines have been read, the forward-only stream is reopened from the start.
    If lineNumber > 0 Then
      reader.Dispose()
      reader = DumpReader.OpenForRead()
    End If
    lineNumber = 0
    Do While Not reader.EndOfStream
      reader.ReadLine()
      lineNumber += 1
      If lineNumber = ImpTable.ValueStartLine - 1 Then Exit Do
    Loop
  End Sub

  Private Function ReadStreamRows(count As Integer) As IReadOnlyList(Of DumpValueRow)
    dumpRows.Clear()

    Do While dumpRows.Count < count
      If reader.EndOfStream Then Exit Do

      lineNumber += 1
      ' Stops early once the table's last value line has been loaded.
      If LoadRowToList(reader.ReadLine(), lineNumber) Then Exit Do

    Loop

    ' Returns a copy, since the next call clears dumpRows.
    Return dumpRows.ToList()
  End Function

  Private Function ReadCachedRows(count As Integer) As IReadOnlyList(Of DumpValueRow)

    Return dumpRows.Skip(currentPosition).Take(count).ToList()

  End Function

  Private Function LoadRowsToList() As List(Of DumpValueRow)
    Dim lineNumber As Integer
    Me.dumpRows.Clear()

    Using reader = Me.DumpReader.OpenForRead()
      Do While reader.EndOfStream = False
        lineNumber += 1
        If LoadRowToList(reader.ReadLine(), lineNumber) Then Exit Do
      Loop
    End Using

    Return Me.dumpRows
  End Function

  Private Function LoadRowToList(line As String, rowNumber As Integer) As Boolean
    ' Returning False means keep reading; True means the range is done.
    If rowNumber < ImpTable.ValueStartLine Then Return False

    If rowNumber > ImpTable.ValueEndLine Then Return True

    ' Blank lines inside the range add no row.
    If String.IsNullOrWhiteSpace(line) Then Return rowNumber = ImpTable.ValueEndLine

    Dim lineType As Char
    Dim list = Me.DumpReader.LineToList(line, lineType)

    ' Every non-blank line in the range must be a value line with one value per field.
    If lineType <> "V"c Then Throw New DumpFormatException(GlobalStrings.ErrNoDataRowRead, rowNumber, ImpTable.TableName, lineType)
    If list.Count <> ImpTable.Count Then Throw New DumpFormatException(String.Format(GlobalStrings.ErrValueCountDoesNotMatchFieldCount, list.Count, ImpTable.Count), rowNumber, ImpTable.TableName, lineType)

    Me.dumpRows.Add(New DumpValueRow(rowNumber, lineType, list))

    Return rowNumber = ImpTable.ValueEndLine
  End Function

  Public Sub Dispose() Implements IDisposable.Dispose
    Me.dumpRows.Clear()
    Me.currentPosition = 0
    reader?.Dispose()

  End Sub
End Class
