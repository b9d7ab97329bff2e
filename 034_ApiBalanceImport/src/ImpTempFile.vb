''' <summary>
''' Klasse zum Lesen und Schreiben der Import-Temp-Datei mit ObjectNbr und Datum
''' </summary>
''' <remarks></remarks>

Public Class ImpTempFile
    Implements IDisposable

    ''' <summary>
    ''' Dateiname der Default-Export-Datei = "BalanceImport.txt"
    ''' </summary>
    ''' <remarks></remarks>
    Friend Const DefaultFileName As String = "BalanceImport.txt"

    Private Shared _Delimiter As Char
    Private disposedValue As Boolean
    Private streamWriter As IO.StreamWriter
    Private streamReader As IO.StreamReader


#Region "Parameters Config File"

    Private _Mode As TempFileMode
    Private _FilePath As String
#End Region

#Region "Properties"
    Private _Records As New List(Of ImpTempFileRecord)

#End Region

    ''' <summary>
    ''' Im Schreibmodus wird eine evtl. vorhandene Datei eingelesen.
    ''' </summary>
    ''' <param name="mode"></param>
    ''' <param name="filePath"></param>
    ''' <param name="delimiter"></param>
    ''' <remarks></remarks>
    Public Sub New(mode As TempFileMode, Optional filePath As String = Nothing, Optional delimiter As Char = ControlChars.Tab)
        ' A null, empty or whitespace path falls back to BalanceImport.txt in the user's temp
        ' folder, so every instance created without a path uses the same file.
        If String.IsNullOrWhiteSpace(filePath) Then
            filePath = GetDefaultFilePath()
        End If
        Me._FilePath = filePath
        Me._Mode = mode
        ' The delimiter is stored in a shared field, so each new instance changes it for every
        ' other instance. ImpTempFileRecord also reads it when it writes and splits lines, which
        ' is why it must be set before ReadFile runs.
        _Delimiter = delimiter
        If mode = TempFileMode.Read Then
            If Not IO.File.Exists(filePath) Then
                Throw New ArgumentException(String.Format(BalanceImpStrings.ExFileNotFound, filePath), "filePath")
            End If
            ' In read mode the reader stays open after a successful read until Dispose. If parsing
            ' fails, the reader is closed and the exception is passed on.
            streamReader = New IO.StreamReader(filePath)
            Try
                ReadFile()
            Catch
                CloseReader()
                Throw
            End Try
        Else
            ' In write mode an existing file is loaded into Records and the reader is closed at
            ' once, which frees the file for OpenWriter. No writer is opened here, so Add needs
            ' OpenWriter to have been called first.
            If IO.File.Exists(filePath) Then
                OpenReader()
                Try
                    ReadFile()
                Finally
                    CloseReader()
                End Try
            End If
        End If

    End Sub

#Region "Properties"

    Public ReadOnly Property Mode As TempFileMode
        Get
            Return _Mode
        End Get
    End Property

    ''' <summary>
    ''' Dateipfad der Temp-Datei
    ''' </summary>
    ''' <value></value>
    ''' <returns></returns>
    ''' <remarks></remarks>
    Public ReadOnly Property FilePath As String
        Get
            Return _FilePath
        End Get
    End Property

    ''' <summary>
    ''' Spalten-Delimiter im TempFile
    ''' </summary>
    ''' <value></value>
    ''' <returns></returns>
    ''' <remarks></remarks>
    Public Shared ReadOnly Property Delimiter As Char
        Get
            Return _Delimiter
        End Get
    End Property

    Public ReadOnly Property Records As List(Of ImpTempFileRecord)
        Get
            Return _Records
        End Get
    End Property

    Public ReadOnly Property ErrorRecors As List(Of ImpTempFileRecord)
        Get
            ' Builds a new list of the same record objects, filtered on the CanNotInsert flag.
            ' Adding to or removing from the result leaves Records unchanged.
            Return New List(Of ImpTempFileRecord)(Records.Where(Function(itm) itm.ErrorCode.HasFlag(ImpErrorCodes.CanNotInsert)))
        End Get
    End Property
#End Region

    ''' <summary>
    ''' Add
    ''' </summary>
    ''' <remarks></remarks>
    Public Sub Add(record As ImpTempFileRecord)
        If Mode = TempFileMode.Read Then
            Throw New InvalidOperationException("Im Lese-Modus können keine Daten hinzugefügt werden.")
        End If
        ' When a record is merged into an earlier one, nothing is written to the stream. The
        ' earlier record's line in the file keeps its old totals until WriteFile rewrites the
        ' whole file.
        If CheckXXXRecord(record) Then
            ' is schon gelaufen
        Else
            Records.Add(record)
            streamWriter.WriteLine(record.CreateLine)
            streamWriter.Flush()
        End If
    End Sub

    Private Function CheckXXXRecord(record As ImpTempFileRecord) As Boolean
        ' Only an ObjectNbr of exactly "XXXXX" (case-sensitive) can be merged. The partner record
        ' is looked up by ObjectNbrFull (ignoring case) and by the full Date value.
        If record.ObjectNbr = "XXXXX" Then
            Dim xRecExists As ImpTempFileRecord = GetXXXRec(record)
            If xRecExists IsNot Nothing Then
                ' For example, if the existing record has gross 100 and SumCount 1, adding a
                ' record with gross 50 gives gross 150 and SumCount 2, and CalcStatus is then
                ' built from 2.
                xRecExists.GrossWheight += record.GrossWheight
                xRecExists.NetWheight += record.NetWheight
                xRecExists.NetWheightRnd += record.NetWheightRnd
                xRecExists.TareWheight += record.TareWheight
                xRecExists.SumCount += 1
                xRecExists.CalcStatus = String.Format(BalanceImpStrings.CalcStatusSum, xRecExists.SumCount)
                Return True
            End If
        End If
        Return False
    End Function

    Private Function GetXXXRec(impRec As ImpTempFileRecord) As ImpTempFileRecord
        If impRec Is Nothing Then Throw New ArgumentNullException(NameOf(impRec))
        If Records.Count = 0 Then Return Nothing
        ' FirstOrDefault picks the earliest matching record in insertion order, so later merges
        ' all go into that one record.
        Dim xrec = Records.Where(Function(itm) String.Equals(itm.ObjectNbrFull, impRec.ObjectNbrFull, StringComparison.InvariantCultureIgnoreCase) AndAlso
                                        itm.Date = impRec.Date).FirstOrDefault
        Return xrec
    End Function

    Public Function GetRecCountOfErrors() As Integer
        If Records.Count = 0 Then Return 0
        Return Records.Where(Function(rec) rec.CanInsert = False).Count
    End Function

    Public Function GetRecCountOfCanInsert() As Integer
        If Records.Count = 0 Then Return 0
        Return Records.Where(Function(rec) rec.CanInsert).Count
    End Function

    Public Function GetFirstCont() As String
        If Records.Count = 0 Then Return ""
        For i = 0 To Records.Count - 1
            ' ContFound is never written to the file, so records that were read back always have
            ' False here, and this method then returns "".
            If Records(i).ContFound Then
                Return Records(i).ObjectNbrFull
            End If
        Next
        Return ""
    End Function

    Public Function GetLastCont() As String
        If Records.Count = 0 Then Return ""
        For i = Records.Count - 1 To 0 Step -1
            If Records(i).ContFound Then
                Return Records(i).ObjectNbrFull
            End If
        Next
        Return ""
    End Function

    ''' <summary>
    ''' Records werden in File geschrieben
    ''' </summary>
    ''' <remarks></remarks>
    Public Sub WriteFile()
        ' WriteFile replaces the whole file with a header plus one line per record. It closes the
        ' writer first so that WriteAllLines can open the file. After this call, Add needs
        ' OpenWriter again.
        If Records.Count = 0 Then
            Throw New InvalidOperationException("Keine Daten zum schreiben vorhanden.")
        End If
        Dim lns As New List(Of String) From {ImpTempFileRecord.CreateHeaderLine}
        For Each itm In Records
            lns.Add(itm.CreateLine)
        Next
        CloseWriter()
        System.IO.File.WriteAllLines(FilePath, lns)
    End Sub

    ''' <summary>
    ''' File lesen und @records erstellen
    ''' </summary>
    ''' <remarks></remarks>
    Private Sub ReadFile()
        Dim cnt As Integer = 0
        While streamReader.EndOfStream = False
            Dim line = streamReader.ReadLine
            ' Blank lines are skipped and not counted, so the first non-blank line is treated as
            ' the header.
            If String.IsNullOrWhiteSpace(line) = False Then
                cnt += 1
                If cnt = 1 Then
                    ' The header replaces the shared column list. The data lines that follow are
                    ' therefore parsed in the file's column order, and lines written later in this
                    ' process use that order too.
                    ImpTempFileRecord.ReadHeaderLine(line, Delimiter)
                Else
                    Dim impRec As New ImpTempFileRecord
                    impRec.ReadLine(line)
                    Me.Records.Add(impRec)
                End If
            End If
        End While
    End Sub

    Private Sub OpenReader()
        If streamReader Is Nothing Then
            streamReader = New IO.StreamReader(FilePath)
        End If
    End Sub

    Private Sub CloseReader()
        If Me.streamReader IsNot Nothing Then
            streamReader.Close()
            streamReader.Dispose()
            streamReader = Nothing
        End If
    End Sub

    Friend Sub OpenWriter(append As Boolean)
        If streamWriter Is Nothing Then
            ' Opening with append False empties the file and starts it with a header. Append True
            ' keeps the existing content, which matches Records after the write-mode constructor
            ' has loaded the file.
            streamWriter = New IO.StreamWriter(FilePath, append, System.Text.Encoding.UTF8)
            If append = False Then
                streamWriter.WriteLine(ImpTempFileRecord.CreateHeaderLine)
                streamWriter.Flush()
            End If
        End If
    End Sub

    Friend Sub CloseWriter()
        If streamWriter IsNot Nothing Then
            streamWriter.Close()
            streamWriter.Dispose()
            streamWriter = Nothing
        End If
    End Sub

    Public Shared Function GetDefaultFilePath() As String
        Return IO.Path.Combine(IO.Path.GetTempPath, DefaultFileName)
    End Function

#Region "IDisposable Support"

    ''' <summary>
    ''' disposedValue makes repeated calls do nothing. The writer is closed before the reader.
    ''' </summary>
    Protected Overridable Sub Dispose(disposing As Boolean)
        If Not Me.disposedValue Then
            If disposing Then
                ' Dispose-Aufrufe für verwaltete Objekte hier durchführen.
                CloseWriter()
                CloseReader()
                ' Records is cleared in place, so any list that was obtained earlier from the
                ' Records property is empty from now on.
                Records.Clear()
            End If

            Me.disposedValue = True
        End If
    End Sub

    Public Sub Dispose() Implements IDisposable.Dispose
        Me.Dispose(True)
        GC.SuppressFinalize(Me)
    End Sub
#End Region
End Class
