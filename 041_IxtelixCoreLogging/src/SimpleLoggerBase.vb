Option Strict On

Imports System.Collections.Concurrent
Imports System.IO
Imports System.Reflection
Imports System.Text
Imports System.Threading


''' <summary>
''' Basis-Class for implementation of logging
''' </summary>
Public MustInherit Class SimpleLoggerBase
  Implements IDisposable


#Region "   - Private member -"



#Region "   - Write files -"

  ''' <summary>
  ''' Log-Datei Endung
  ''' </summary>
  Private Const FILE_EXT As String = ".log"

  ''' <summary>
  ''' Suffix einer Zusammenfassungs-Datei
  ''' </summary>
  Private Const SUMMARY_SUFFIX As String = "Summary"

#End Region


  ''' <summary>
  ''' Synchronisation-Objekt
  ''' </summary>
  Protected ReadOnly syncObject As New Object

  ''' <summary>
  ''' Synchronisation des File-Writing
  ''' </summary>
  Private ReadOnly writeSyncObject As New Object

  ''' <summary>
  ''' Zeigt an, dass asynchrones File-Schreiben abgeschlossen ist. 
  ''' </summary>
  Private ReadOnly writeFinishedEvent As New ManualResetEventSlim(True)


  ''' <summary>
  ''' Log-Level-Flags als Wert
  ''' </summary>
  Private _WriteLogLevel As LogLevel

  ''' <summary>
  ''' Path der Log-Datei
  ''' </summary>
  Private _Path As String

  ''' <summary>
  ''' Dateiname der Log-Datei
  ''' </summary>
  Private _FileName As String

  ''' <summary>
  ''' Voll qualifizierter Filename
  ''' </summary>
  Private _fullPath As String

  ''' <summary>
  ''' Voll qualifizierter Filename der Zusammenfassungs-Datei
  ''' </summary>
  Private _fullPathSummary As String


  ''' <summary>
  ''' Kopie aller geloggten Datensätze in diesem Objekt
  ''' </summary>
  Private ReadOnly _logEntriesCache As New List(Of LogEntry)

  ''' <summary>
  ''' Caching für Summary erstellen?
  ''' </summary>
  Private _CachingLogEntriesForSummary As Boolean

  ''' <summary>
  ''' Kopie aller für das Summary gelogten Datensätze
  ''' </summary>
  Private ReadOnly _logSummaryEntriesCache As New List(Of ILogEntry)

  ''' <summary>
  ''' Log-Queue
  ''' </summary>
  Private ReadOnly logs As New ConcurrentQueue(Of LogEntry)


  ''' <summary>
  ''' Anzahl der Log-Zeilen auf Trace-Level
  ''' </summary>
  Private _CountOfTrace As Integer

  ''' <summary>
  ''' Anzahl der Log-Zeilen auf Info-Level
  ''' </summary>
  Private _CountOfInfo As Integer

  ''' <summary>
  ''' Anzahl der Log-Zeilen auf Warning-Level
  ''' </summary>
  Private _CountOfWarning As Integer

  ''' <summary>
  ''' Anzahl der Log-Zeilen auf Error-Level
  ''' </summary>
  Private _CountOfError As Integer

  ''' <summary>
  ''' Anzahl der Log-Zeilen auf Fatal-Level
  ''' </summary>
  Private _CountOfFatal As Integer

  ''' <summary>
  ''' Anzahl der Log-Zeilen auf Debug-Level
  ''' </summary>
  Private _CountOfDebug As Integer


  ''' <summary>
  ''' Flag für asynchrones Schreiben
  ''' </summary>
  Private writeInProgress As Integer

  ''' <summary>
  ''' Eventuelle Fehlermeldung beim asynchronen Schreiben
  ''' </summary>
  Private _writeException As Exception

  ''' <summary>
  ''' Flag für asynchrones Schreiben Zusammenfassung
  ''' </summary>
  Private writeSmryInProgress As Integer


  ''' <summary>
  ''' Ob die Disposing-Routine schon aufgerufen ist
  ''' </summary>
  Private disposedValue As Boolean

  ''' <summary>
  ''' Ständig erhöhter Logzähler
  ''' </summary>
  Private logCount As Integer = 0

#End Region


  ''' <summary>
  ''' Konstruktor
  ''' </summary>
  Protected Sub New()
    ' LogLevel is used as flags. SUMMARY is the default set of levels that get written.
    Me._WriteLogLevel = LogLevel.SUMMARY ' Level standard
    Me._Path = System.IO.Path.GetTempPath
    ' The FileName setter already recomputes _fullPath and _fullPathSummary and creates the
    ' directory.
    Me.FileName = CreateDefaultFileName()
    Me._fullPath = Me.CreateFullPath()

    ' The default name holds no date or time, so a file left by an earlier run with the same
    ' name is removed here.
    Me.DeleteLog()
  End Sub


#Region "   - Properties -"

  ''' <summary>
  ''' Log-Level für den Schreibvorgang  
  ''' </summary>
  Public Property WriteLogLevel As LogLevel
    Get
      Return Me._WriteLogLevel
    End Get
    Set(value As LogLevel)
      If Me._WriteLogLevel <> value Then
        Me._WriteLogLevel = value
      End If
    End Set
  End Property

  ''' <summary>
  ''' Pfad
  ''' </summary>
  Public Property Path As String
    Get
      Return Me._Path
    End Get
    Set(value As String)
      ' VB string comparison treats Nothing and "" as equal, so switching between them does not
      ' recompute the paths.
      If Me._Path <> value Then
        Me._Path = value
        ' Recomputes the summary path as well and creates the new directory if needed.
        Me._fullPath = Me.CreateFullPath()
      End If
    End Set
  End Property

  ''' <summary>
  ''' Dateiname der Log-Datei 
  ''' </summary>
  Public Property FileName As String
    Get
      Return Me._FileName
    End Get
    Set(value As String)
      If Me._FileName <> value Then
        Me._FileName = value
        Me._fullPath = Me.CreateFullPath()
      End If
    End Set
  End Property


  ''' <summary>
  ''' Voll qualifizierter Filename
  ''' </summary>
  Public ReadOnly Property FullPath As String
    Get
      Return Me._fullPath
    End Get
  End Property

  ''' <summary>
  ''' Voll qualifizierter Filename der Zusammenfassungs-Datei
  ''' </summary>
  Public ReadOnly Property FullPathSummary As String
    Get
      Return Me._fullPathSummary
    End Get
  End Property

  ''' <summary>
  ''' Caching für Einträge für Summary-Log erstellen?
  ''' </summary>
  Public Property CachingLogEntriesForSummary As Boolean
    Get
      Return Me._CachingLogEntriesForSummary
    End Get
    Set(value As Boolean)
      If Me._CachingLogEntriesForSummary <> value Then
        Me._CachingLogEntriesForSummary = value
      End If
    End Set
  End Property

  ''' <summary>
  ''' Liste aller geloggen Daten (in LogEntry-Objekt) 
  ''' </summary>
  Public ReadOnly Property LogEntriesCache As List(Of LogEntry)
    Get
      ' The lock covers only fetching the reference. The returned list is the same live list
      ' that WriteLogEntry adds to under syncObject.
      SyncLock Me.syncObject
        Return Me._logEntriesCache
      End SyncLock
    End Get
  End Property

  ''' <summary>
  ''' Liste aller geloggen Daten (in ILogEntry-Objekte) im Summary-Log eingetragen wurden
  ''' </summary>
  Public ReadOnly Property LogSummaryEntriesCache As List(Of ILogEntry)
    Get
      SyncLock Me.syncObject
        Return Me._logSummaryEntriesCache
      End SyncLock
    End Get
  End Property


  ''' <summary>
  ''' Anzahl der Log-Zeilen auf Trace-Level 
  ''' </summary>
  Public ReadOnly Property CountOfTrace As Integer
    Get
      Return Me._CountOfTrace
    End Get
  End Property

  ''' <summary>
  ''' Anzahl der Log-Zeilen auf Info-Level 
  ''' </summary>
  Public ReadOnly Property CountOfInfo As Integer
    Get
      Return Me._CountOfInfo
    End Get
  End Property

  ''' <summary>
  ''' Anzahl der Log-Zeilen auf Warning-Level 
  ''' </summary>
  Public ReadOnly Property CountOfWarning As Integer
    Get
      Return Me._CountOfWarning
    End Get
  End Property

  ''' <summary>
  ''' Anzahl der Log-Zeilen auf Error-Level
  ''' </summary>
  Public ReadOnly Property CountOfError As Integer
    Get
      Return Me._CountOfError
    End Get
  End Property

  ''' <summary>
  ''' Anzahl der Log-Zeilen auf Fatal-Level
  ''' </summary>
  Public ReadOnly Property CountOfFatal As Integer
    Get
      Return Me._CountOfFatal
    End Get
  End Property

  ''' <summary>
  ''' Anzahl der Log-Zeilen auf Debug-Level
  ''' </summary>
  Public ReadOnly Property CountOfDebug As Integer
    Get
      Return Me._CountOfDebug
    End Get
  End Property

  ''' <summary>
  ''' Anzahl der noch zu schreibenden Zeilen in der Log-Queue
  ''' </summary>
  Protected ReadOnly Property CountOfQueue As Integer
    Get
      ' A snapshot only; the writer task may dequeue entries at any moment.
      Return Me.logs.Count
    End Get
  End Property

#End Region


#Region "   - Private Methods -"

  ''' <summary>
  ''' create a filename with: [AppName].log
  ''' </summary>
  Public Shared Function CreateDefaultFileName() As String
    ' GetEntryAssembly returns Nothing when there is no managed entry point, and the name is
    ' then taken from SimpleLogger's assembly. Example: an entry assembly named "App" gives
    ' "App.log".
    Return CreateFileName((If(Assembly.GetEntryAssembly, GetType(SimpleLogger).Assembly)).GetName.Name, True, True)
  End Function

  ''' <summary>
  ''' Erzeugt aus den gegebenen Parametern einen Filenamen  
  ''' </summary>
  ''' <param name="baseName">Basisname (z.B. Projektname)</param>
  ''' <param name="noDateInName">kein Datum einbinden</param>
  ''' <param name="noTimeInName">keine Zeit einbinden</param>
  Public Shared Function CreateFileName(ByVal baseName As String,
                                        Optional ByVal noDateInName As Boolean = False,
                                        Optional ByVal noTimeInName As Boolean = False) As String

    If Not String.IsNullOrWhiteSpace(baseName) Then
      ' The length test keeps a base name of just ".log" from being cut to an empty string.
      ' Example: "App.log" becomes "App".
      If baseName.Length > FILE_EXT.Length AndAlso baseName.EndsWith(FILE_EXT, StringComparison.CurrentCultureIgnoreCase) Then
        baseName = baseName.Substring(0, baseName.Length - FILE_EXT.Length) ' Already contains File-Ext
      End If
      If baseName.Length > ".txt".Length AndAlso baseName.EndsWith(".txt", StringComparison.CurrentCultureIgnoreCase) Then
        baseName = baseName.Substring(0, baseName.Length - ".txt".Length) ' Already contains File-Ext
      End If
    End If

    ' Date comes before time, and both before the base name. Example: with both included, the
    ' name has the form "yyyyMMdd_HHmmss_App.log".
    If noDateInName AndAlso noTimeInName Then
      Return String.Format("{0}{1}", baseName, FILE_EXT)
    ElseIf noDateInName Then
      ' Built from local time, so two loggers created within the same second get the same name.
      Return String.Format("{0}_{1}{2}", GetTimeNow(), baseName, FILE_EXT)
    ElseIf noTimeInName Then
      Return String.Format("{0}_{1}{2}", GetDateNow(), baseName, FILE_EXT)
    Else
      Return String.Format("{0}_{1}_{2}{3}", GetDateNow(), GetTimeNow(), baseName, FILE_EXT)
    End If

  End Function

  ''' <summary>
  ''' Liefert den Namen eines Log-Levels
  ''' </summary>
  ''' <param name="logLevel">Log-Level</param>
  Public Shared Function GetLogLevelName(ByVal logLevel As LogLevel) As String
    Select Case logLevel
      Case LogLevel.TRACE
        Return LoggerStrings.LogLevelNameTrace
      Case LogLevel.INFO
        Return LoggerStrings.LogLevelNameInfo
      Case LogLevel.WARNING
        Return LoggerStrings.LogLevelNameWarning
      Case LogLevel.ERROR
        Return LoggerStrings.LogLevelNameError
      Case LogLevel.FATAL
        Return LoggerStrings.LogLevelNameFatal
      Case LogLevel.DEBUG
        Return LoggerStrings.LogLevelNameDebug
      Case Else
        Return LoggerStrings.LogLevelNameUnknown
    End Select
  End Function

  ''' <summary>
  ''' Aktuelles Datum als String
  ''' </summary>
  Private Shared Function GetDateNow() As String
    Return Date.Now.ToString("yyyyMMdd")
  End Function

  ''' <summary>
  ''' Aktuelle Zeit als String
  ''' </summary>
  Private Shared Function GetTimeNow() As String
    Return Date.Now.ToString("HHmmss")
  End Function

  ''' <summary>
  ''' Datei-Name und Path zusammenfügen 
  ''' </summary>
  Private Function CreateFullPath() As String
    ' An empty path or file name clears both the log path and the summary path, and no directory
    ' is created.
    If String.IsNullOrWhiteSpace(Me._Path) Then
      Me._fullPathSummary = ""
      Return ""
    End If
    If String.IsNullOrWhiteSpace(Me._FileName) Then
      Me._fullPathSummary = ""
      Return ""
    End If

    ' Ordner ggf anlegen
    Task.Run(Sub()
               If Not Directory.Exists(Me._Path) Then
                 Directory.CreateDirectory(Me._Path)
               End If
             End Sub).Wait()

    Dim result As String = System.IO.Path.Combine(Me._Path, Me._FileName)
    ' The comparison is case-sensitive. "App.LOG" becomes "App.LOG.log", which keeps the
    ' FILE_EXT suffix that CreateFullPathSummary cuts off.
    If Not result.EndsWith(FILE_EXT) Then
      result &= FILE_EXT ' immer File-Ext hinzufügen
    End If

    Me._fullPathSummary = CreateFullPathSummary(result)

    Return result
  End Function

  ''' <summary>
  ''' Kreiert aus einem Dateipfad einen Zusammenfassungspfad
  ''' </summary>
  ''' <param name="path">voll qualifizierter Dateipfad der Protokolldatei</param>
  ''' <remarks>path sollte bereits geprüft sein, z.B. von CreateFullPath</remarks>
  Private Shared Function CreateFullPathSummary(path As String) As String
    If String.IsNullOrWhiteSpace(path) Then
      Return ""
    End If

    ' Requires a path ending in FILE_EXT, which CreateFullPath guarantees. Example:
    ' "C:\Temp\App.log" gives "C:\Temp\AppSummary.log".
    Return path.Substring(0, path.Length - FILE_EXT.Length) & SUMMARY_SUFFIX & FILE_EXT

  End Function

#End Region


#Region "   - Public Methods -"

  ''' <summary>
  ''' Löscht alle File-basierten Logs
  ''' </summary>
  ''' <remarks>Es werden also nur diese gelöscht, nicht Console oder In-Memory-Logs</remarks>
  Public Sub DeleteLog()
    ' Counters, numbering and both caches start over, so numbering restarts at 1 after this
    ' call.
    Me.ResetCounts() ' Zurücksetzen der Count-Variablen
    Me.LogEntriesCache.Clear() ' Cache leeren
    Me.LogSummaryEntriesCache.Clear()
    ' Datei löschen, außer vielleicht jmd. anderes schreibt gerade hinein
    Task.Run(Sub()
               If Not String.IsNullOrWhiteSpace(Me.FullPath) Then
                 If File.Exists(Me.FullPath) Then
                   File.Delete(Me.FullPath)
                 End If
               End If
               If Not String.IsNullOrWhiteSpace(Me.FullPathSummary) Then
                 If File.Exists(Me.FullPathSummary) Then
                   File.Delete(Me.FullPathSummary)
                 End If
               End If
             End Sub).Wait()

  End Sub

  ''' <summary>
  ''' Setzt die Anzahl der Log-Einträge auf Null zurück 
  ''' </summary>
  Private Sub ResetCounts()
    Me.logCount = 0
    Me._CountOfTrace = 0
    Me._CountOfInfo = 0
    Me._CountOfWarning = 0
    Me._CountOfError = 0
    Me._CountOfFatal = 0
    Me._CountOfDebug = 0
  End Sub


  ''' <summary>
  '''  liefert den Inhalt des Logs
  ''' </summary>
  ''' <remarks>erfolgt erst nach zur Verfügung stellen des Logs</remarks>
  Public Function GetLogText() As String
    ' evtl. müssen erst noch alle Einträge geschrieben werden
    Me.WaitUntilFileIsWritten()

    If String.IsNullOrWhiteSpace(Me.FullPath) OrElse Not File.Exists(Me.FullPath) Then
      Return String.Empty
    End If
    Return File.ReadAllText(Me.FullPath)
  End Function


  ''' <summary> 
  ''' Schreibt den angegebenen Text in's Log (sofern Log-Level dafür entsprechend steht) 
  ''' </summary>
  ''' <param name="text">Text</param>
  Public Sub Trace(ByVal text As String)
    ' The level test is bitwise, so WriteLogLevel may combine several levels and each call
    ' checks only its own flag.
    If Me.WriteLogLevel.HasFlag(LogLevel.TRACE) Then
      Me.WriteFormattedLog(LogLevel.TRACE, text, Nothing)
    End If
  End Sub

  ''' <summary> 
  ''' Schreibt das angegebene LogEntry in's Log (sofern Log-Level dafür entsprechend steht) 
  ''' </summary>
  ''' <param name="logEntry">LogEntry-Objekt</param>
  Public Sub Trace(ByVal logEntry As LogEntry)
    ' The null check comes before the level test, so a null entry throws even when the level is
    ' switched off.
    If logEntry Is Nothing Then
      Throw New ArgumentNullException(NameOf(logEntry))
    End If
    If Me.WriteLogLevel.HasFlag(LogLevel.TRACE) Then
      Me.WriteFormattedLog(LogLevel.TRACE, logEntry, Nothing)
    End If
  End Sub

  ''' <summary>
  ''' Schreibt den angegebenen Text in's Log (sofern Log-Level dafür entsprechend steht) 
  ''' </summary>
  ''' <param name="Text">Text</param>
  Public Sub Info(ByVal text As String)
    If Me.WriteLogLevel.HasFlag(LogLevel.INFO) Then
      Me.WriteFormattedLog(LogLevel.INFO, text, Nothing)
    End If
  End Sub

  ''' <summary> 
  ''' Schreibt das angegebene LogEntry in's Log (sofern Log-Level dafür entsprechend steht) 
  ''' </summary>
  ''' <param name="logEntry">LogEntry-Objekt</param>
  Public Sub Info(ByVal logEntry As LogEntry)
    If logEntry Is Nothing Then
      Throw New ArgumentNullException(NameOf(logEntry))
    End If
    If Me.WriteLogLevel.HasFlag(LogLevel.INFO) Then
      Me.WriteFormattedLog(LogLevel.INFO, logEntry, Nothing)
    End If
  End Sub

  ''' <summary>
  ''' Schreibt den angegebenen Text in's Log (sofern Log-Level dafür entsprechend steht) 
  ''' </summary>
  ''' <param name="Text">Text</param>
  Public Sub Warning(ByVal text As String)
    If Me.WriteLogLevel.HasFlag(LogLevel.WARNING) Then
      Me.WriteFormattedLog(LogLevel.WARNING, text, Nothing)
    End If
  End Sub

  ''' <summary> 
  ''' Schreibt das angegebene LogEntry in's Log (sofern Log-Level dafür entsprechend steht) 
  ''' </summary>
  ''' <param name="logEntry">LogEntry-Objekt</param>
  Public Sub Warning(ByVal logEntry As LogEntry)
    If logEntry Is Nothing Then
      Throw New ArgumentNullException(NameOf(logEntry))
    End If
    If Me.WriteLogLevel.HasFlag(LogLevel.WARNING) Then
      Me.WriteFormattedLog(LogLevel.WARNING, logEntry, Nothing)
    End If
  End Sub

  ''' <summary>
  ''' Schreibt den angegebenen Text in's Log [mit Header: 'Error:'] (sofern dafür entsprechend Log-Level steht)
  ''' </summary>
  ''' <param name="text">Text</param>
  Public Sub [Error](ByVal text As String)
    If Me.WriteLogLevel.HasFlag(LogLevel.ERROR) Then
      Me.WriteFormattedLog(LogLevel.ERROR, text, Nothing)
    End If
  End Sub

  ''' <summary> 
  ''' Schreibt den Inhalt der Exception in's Log [mit Header: 'Error:'] (sofern dafür entsprechend Log-Level steht)
  ''' </summary>
  ''' <param name="ex">Exception</param>
  Public Sub [Error](ByVal ex As Exception)
    If Me.WriteLogLevel.HasFlag(LogLevel.ERROR) Then
      ' The exception-only overload logs an empty text together with the exception.
      Me.WriteFormattedLog(LogLevel.ERROR, "", ex)
    End If
  End Sub

  ''' <summary>
  ''' Schreibt die angegebene Information sowie die Exception-Informationen in's Log [mit Header: 'Error:'] 
  ''' (sofern dafür entsprechend Log-Level steht)
  ''' </summary>
  ''' <param name="errorText">Text</param>
  ''' <param name="innerEx">Exception</param>
  Public Sub [Error](ByVal errorText As String, ByVal innerEx As Exception)
    If Me.WriteLogLevel.HasFlag(LogLevel.ERROR) Then
      Me.WriteFormattedLog(LogLevel.ERROR, errorText, innerEx)
    End If
  End Sub

  ''' <summary> 
  ''' Schreibt das angegebene LogEntry in's Log (sofern Log-Level dafür entsprechend steht) 
  ''' </summary>
  ''' <param name="logEntry">LogEntry-Objekt</param>
  Public Sub [Error](ByVal logEntry As LogEntry)
    If logEntry Is Nothing Then
      Throw New ArgumentNullException(NameOf(logEntry))
    End If
    If Me.WriteLogLevel.HasFlag(LogLevel.ERROR) Then
      Me.WriteFormattedLog(LogLevel.ERROR, logEntry, Nothing)
    End If
  End Sub

  ''' <summary> 
  ''' Schreibt das angegebene LogEntry mit der übergebenen Exception in's Log (sofern Log-Level dafür entsprechend steht) 
  ''' </summary>
  ''' <param name="logEntry">LogEntry-Objekt</param>
  ''' <param name="innerEx">Exception</param>
  Public Sub [Error](ByVal logEntry As LogEntry, ByVal innerEx As Exception)
    If logEntry Is Nothing Then
      Throw New ArgumentNullException(NameOf(logEntry))
    End If
    If Me.WriteLogLevel.HasFlag(LogLevel.ERROR) Then
      Me.WriteFormattedLog(LogLevel.ERROR, logEntry, innerEx)
    End If
  End Sub


  ''' <summary>
  ''' Schreibt den angegebenen Text in's Log [mit Header: 'Fatal:'] (sofern dafür entsprechend Log-Level steht)
  ''' </summary>
  ''' <param name="text">Text</param>
  Public Sub Fatal(ByVal text As String)
    If Me.WriteLogLevel.HasFlag(LogLevel.FATAL) Then
      Me.WriteFormattedLog(LogLevel.FATAL, text, Nothing)
    End If
  End Sub

  ''' <summary> 
  ''' Schreibt den Inhalt der Exception in's Log [mit Header: 'Fatal:'] (sofern dafür entsprechend Log-Level steht)
  ''' </summary>
  ''' <param name="ex">Exception</param>
  Public Sub Fatal(ByVal ex As Exception)
    If Me.WriteLogLevel.HasFlag(LogLevel.FATAL) Then
      Me.WriteFormattedLog(LogLevel.FATAL, "", ex)
    End If
  End Sub

  ''' <summary>
  ''' Schreibt die angegebene Information sowie die Exception-Informationen in's Log [mit Header: 'Fatal:'] 
  ''' (sofern dafür entsprechend Log-Level steht)
  ''' </summary>
  ''' <param name="errorText">Text</param>
  ''' <param name="innerEx">Exception</param>
  Public Sub Fatal(ByVal errorText As String, ByVal innerEx As Exception)
    If Me.WriteLogLevel.HasFlag(LogLevel.FATAL) Then
      Me.WriteFormattedLog(LogLevel.FATAL, errorText, innerEx)
    End If
  End Sub

  ''' <summary> 
  ''' Schreibt das angegebene LogEntry in's Log (sofern Log-Level dafür entsprechend steht) 
  ''' </summary>
  ''' <param name="logEntry">LogEntry-Objekt</param>
  Public Sub Fatal(ByVal logEntry As LogEntry)
    If logEntry Is Nothing Then
      Throw New ArgumentNullException(NameOf(logEntry))
    End If
    If Me.WriteLogLevel.HasFlag(LogLevel.FATAL) Then
      Me.WriteFormattedLog(LogLevel.FATAL, logEntry, Nothing)
    End If
  End Sub

  ''' <summary> 
  ''' Schreibt das angegebene LogEntry mit der übergebenen Exception in's Log (sofern Log-Level dafür entsprechend steht) 
  ''' </summary>
  ''' <param name="logEntry">LogEntry-Objekt</param>
  ''' <param name="innerEx">Exception</param>
  Public Sub Fatal(ByVal logEntry As LogEntry, ByVal innerEx As Exception)
    If logEntry Is Nothing Then
      Throw New ArgumentNullException(NameOf(logEntry))
    End If
    If Me.WriteLogLevel.HasFlag(LogLevel.FATAL) Then
      Me.WriteFormattedLog(LogLevel.FATAL, logEntry, innerEx)
    End If
  End Sub


  ''' <summary>
  ''' Schreibt den angegebenen Text in's Log [mit Header: 'Debug:'] (sofern dafür entsprechend Log-Level steht)
  ''' </summary>
  ''' <param name="text">Text</param>
  Public Sub Debug(ByVal text As String)
    If Me.WriteLogLevel.HasFlag(LogLevel.DEBUG) Then
      Me.WriteFormattedLog(LogLevel.DEBUG, text, Nothing)
    End If
  End Sub

  ''' <summary> 
  ''' Schreibt das angegebene LogEntry in's Log (sofern Log-Level dafür entsprechend steht) 
  ''' </summary>
  ''' <param name="logEntry">LogEntry-Objekt</param>
  Public Sub Debug(ByVal logEntry As LogEntry)
    If logEntry Is Nothing Then
      Throw New ArgumentNullException(NameOf(logEntry))
    End If
    If Me.WriteLogLevel.HasFlag(LogLevel.DEBUG) Then
      Me.WriteFormattedLog(LogLevel.DEBUG, logEntry, Nothing)
    End If
  End Sub


  ''' <summary>
  ''' Schreibt den angegebenen Text in's Log (sofern Log-Level dafür entsprechend steht) 
  ''' </summary>
  ''' <param name="level">Log-Level</param>
  ''' <param name="text">Text</param>
  Private Sub WriteFormattedLog(ByVal level As LogLevel, ByVal text As String, ByVal [exception] As Exception)
    Dim logEntry = New LogEntry(level, text, [exception])
    Me.WriteLogEntry(logEntry)
  End Sub

  ''' <summary>
  ''' Schreibt das angegebene LogEntry in's Log (sofern Log-Level dafür entsprechend steht)
  ''' </summary>
  ''' <param name="level">Log-Level</param>
  ''' <param name="logEntry">LogEntry-Objekt</param>
  Private Sub WriteFormattedLog(ByVal level As LogLevel, ByVal logEntry As LogEntry, ByVal [exception] As Exception)
    If logEntry Is Nothing Then
      Throw New ArgumentNullException(NameOf(logEntry))
    End If

    ' The level and exception of the passed entry are always overwritten. A call without an
    ' exception passes Nothing, even if the entry carried one.
    logEntry.SetLogLevel(level)
    logEntry.SetException([exception])

    Me.WriteLogEntry(logEntry)
  End Sub


  ''' <summary>
  ''' Schreibt den angegebenen logEntry-Eintrag in's Log (sofern Log-Level dafür entsprechend steht) 
  ''' </summary>
  ''' <param name="logEntry">Logeintrag</param>
  Private Sub WriteLogEntry(ByVal logEntry As LogEntry)
    If logEntry Is Nothing Then
      Throw New ArgumentNullException(NameOf(logEntry))
    End If
    ' Once Dispose has run, every logging call that passes the level filter throws here.
    If Me.disposedValue Then
      Throw New ObjectDisposedException(NameOf(SimpleLoggerBase))
    End If

    ' The number is read after the increment, so the first entry after construction or DeleteLog
    ' gets 1.
    logEntry.SetNumber(Interlocked.Increment(Me.logCount))

    ' Only entries logged while caching is on can appear in a later summary. Turning it on
    ' afterwards does not recover earlier entries.
    If Me.CachingLogEntriesForSummary Then
      SyncLock Me.syncObject
        Me._logEntriesCache.Add(logEntry)
      End SyncLock
    End If

    ' Per-level counts grow for every written entry, whether or not caching is on.
    Me.IncrementLogLevelCount(logEntry.LogLevel)

    ' Event für Aufrufer auslösen
    Me.OnTextWrited(logEntry)


    ' Enqueue, Reset and the flag test share one lock with the empty check in SaveLog. An entry
    ' added after the writer's drain loop is therefore either seen by that check or starts a new
    ' task, and no queued entry is left without a writer.
    SyncLock writeSyncObject

      ' logEntry for async write to log file
      logs.Enqueue(logEntry)

      ' Waiters in WaitUntilFileIsWritten, GetLogText and Dispose block from here until a writer
      ' task has emptied the queue.
      Me.writeFinishedEvent.Reset() ' letzten Write-Vorgang rücksetzen

      ' If not already running, start a Task, running that will allowing multiple threads to
      ' queue the lines concurrently
      If Me.writeInProgress = 0 Then
        Me._writeException = Nothing
        Me.writeInProgress = 1 ' asynchrones Schreiben starten
        ' Only one writer task runs at a time, because writeInProgress is tested and set under
        ' writeSyncObject. Lines therefore reach the file in queue order.
        Task.Run(AddressOf Me.SaveLog)
      End If

    End SyncLock ' writeSyncObject

  End Sub


  ''' <summary>
  ''' Erhöht den Log-Count des angegebenen Level 
  ''' </summary>
  ''' <param name="logLevel">Log-Level</param>
  Private Sub IncrementLogLevelCount(ByVal logLevel As LogLevel)

    Select Case logLevel
      Case LogLevel.TRACE
        ' Interlocked keeps counts exact when several threads log at once. A level outside the
        ' six cases is counted nowhere.
        Interlocked.Increment(Me._CountOfTrace)
      Case LogLevel.INFO
        Interlocked.Increment(Me._CountOfInfo)
      Case LogLevel.WARNING
        Interlocked.Increment(Me._CountOfWarning)
      Case LogLevel.ERROR
        Interlocked.Increment(Me._CountOfError)
      Case LogLevel.FATAL
        Interlocked.Increment(Me._CountOfFatal)
      Case LogLevel.DEBUG
        Interlocked.Increment(Me._CountOfDebug)
    End Select

  End Sub


  ''' <summary>
  ''' Entleeren der Logs (asynchron)
  ''' </summary>
  Private Sub SaveLog()

    Try

      ' After draining, the queue is checked again under the lock. Entries that arrived during
      ' the drain loop are written by this same task before it stops.
      While True
        ' Empty queue to log file 
        Dim logEntry As LogEntry = Nothing
        While logs.TryDequeue(logEntry)
          ' Write line to log file
          Me.WriteEntryToLog(logEntry)
        End While

        ' queue is empty, falls noch Daten nachkommen, wird eine neue Task gestartet
        SyncLock writeSyncObject
          ' writeInProgress is cleared and the event set only while the lock is held, so
          ' WriteLogEntry cannot see a stale flag of 1 and skip starting a writer.
          If logs.IsEmpty Then
            Me.writeInProgress = 0
            Me.writeFinishedEvent.Set() ' weiteren Write-Vorgang starten
            Exit While
          End If
        End SyncLock

      End While

    Catch ex As Exception

      ' On failure the remaining entries stay in the queue until the next WriteLogEntry starts a
      ' task. That call also clears _writeException, so the error is reported only to waiters
      ' that come before it.
      SyncLock Me.writeSyncObject
        Me._writeException = ex
        Me.writeInProgress = 0
        Me.writeFinishedEvent.Set() ' nicht warten auf Abschluss
      End SyncLock

    End Try

  End Sub

  ''' <summary>
  ''' Einen Eintrag in's Log schreiben
  ''' </summary>
  Protected Overridable Sub WriteEntryToLog(logEntry As LogEntry)
    ' Runs on a pool thread from SaveLog. An override must not block on writeFinishedEvent,
    ' because that event is set only after this call returns.
    If String.IsNullOrWhiteSpace(Me.FullPath) Then
      Return
    End If
    Me.WriteLine(logEntry.GetFormattedText(False), Me.FullPath, True)
  End Sub

  ''' <summary> 
  ''' Schreibt die übergebene Zeile in's Log 
  ''' </summary>
  ''' <param name="text">Zeile</param>
  ''' <param name="filePath">FilePath</param>
  Private Shared Sub WriteLine(ByVal text As String, ByVal filePath As String, Optional append As Boolean = True)
    Try
      ' The file is opened and closed for every line. With Encoding.UTF8, a byte order mark is
      ' written only when the file is first created.
      Using writer = New StreamWriter(filePath, append, Encoding.UTF8)
        ' An empty or null text writes no line but still creates the file.
        If Not String.IsNullOrEmpty(text) Then
          writer.WriteLine(text)
        End If
      End Using
    Catch ex As Exception
      ' Wrapped here and caught in SaveLog, which stores it for WaitUntilFileIsWritten.
      Throw New InvalidOperationException("Fehler beim Schreiben ins Log-File.", ex)
    End Try
  End Sub


  ''' <summary>
  ''' Schreibt die gesammelten Infos in die Zusammenfassungs-Datei 
  ''' </summary>
  ''' <returns>TRUE = Zusammenfassung geschrieben</returns>
  Public Overridable Function CreateSummary(Optional smryLogLevel As LogLevel = LogLevel.SUMMARY) As Boolean
    ' Blocks the caller until the summary is done. Exceptions arrive wrapped in an
    ' AggregateException.
    Return Task.Run(Of Boolean)(Function() Me.CreateSummaryCore(smryLogLevel)).Result
  End Function

  ''' <summary>
  ''' Kern der Erstellung der Summary-Log-Datei
  ''' </summary>
  ''' <returns>TRUE: Erfolg</returns>
  Private Function CreateSummaryCore(smryLogLevel As LogLevel) As Boolean

    ' Only one summary can be built at a time. A concurrent call returns False at once and
    ' neither touches nor waits for the file.
    If Interlocked.CompareExchange(Me.writeSmryInProgress, 1, 0) <> 0 Then
      ' Schreibvorgang noch nicht fertig
      Return False ' Falscher Status
    End If

    ' warten bis alle Threads fertig sind
    Try
      Me.WaitUntilFileIsWritten()
    Catch
      Interlocked.Exchange(Me.writeSmryInProgress, 0)
      Throw
    End Try

    Try


      ' Holding the event reset keeps WaitUntilFileIsWritten callers blocked while the summary
      ' is written. The Finally block sets it again on every path through the Try.
      Me.writeFinishedEvent.Reset()
      Me.LogSummaryEntriesCache.Clear()

      If Not String.IsNullOrWhiteSpace(Me.FullPathSummary) Then
        ' File.Delete does not throw for a missing file. The old summary is removed even when
        ' the checks below then return False.
        File.Delete(Me.FullPathSummary)
      End If

      ' prüfen, ob überhaupt Caching aktiv ist
      If Not Me.CachingLogEntriesForSummary Then
        Return False
      End If
      If Me.LogEntriesCache.Count = 0 Then
        Return False
      End If


      Dim cachedEntries As List(Of LogEntry)
      SyncLock Me.syncObject
        cachedEntries = Me._logEntriesCache.ToList()
      End SyncLock

      ' Zusammenfassungs-Inhalt erstellen
      Using smryWriter = New StreamWriter(Me.FullPathSummary, True, Encoding.UTF8)

        smryWriter.WriteLine("Protokoll Zusammenfassung - " & Date.Now.ToString("G"))

        ' Fatal-Level?
        If smryLogLevel.HasFlag(LogLevel.FATAL) Then
          Dim smryFatalList = cachedEntries.Where(Function(itm) (itm IsNot Nothing) AndAlso (itm.LogLevel = LogLevel.FATAL)).ToList
          Me.WriteSummary(smryWriter, LogLevel.FATAL, smryFatalList)
        End If

        ' Error-Level?
        If smryLogLevel.HasFlag(LogLevel.ERROR) Then
          Dim smryErrorList = cachedEntries.Where(Function(itm) (itm IsNot Nothing) AndAlso (itm.LogLevel = LogLevel.ERROR)).ToList
          Me.WriteSummary(smryWriter, LogLevel.ERROR, smryErrorList)
        End If

        ' Warnings-Level?
        If smryLogLevel.HasFlag(LogLevel.WARNING) Then
          Dim smryWarningList = cachedEntries.Where(Function(itm) (itm IsNot Nothing) AndAlso (itm.LogLevel = LogLevel.WARNING)).ToList
          Me.WriteSummary(smryWriter, LogLevel.WARNING, smryWarningList)
        End If

        ' Information-Level?
        If smryLogLevel.HasFlag(LogLevel.INFO) Then
          Dim smryInfomationList = cachedEntries.Where(Function(itm) (itm IsNot Nothing) AndAlso (itm.LogLevel = LogLevel.INFO)).ToList
          Me.WriteSummary(smryWriter, LogLevel.INFO, smryInfomationList)
        End If

        ' Debug-Level?
        If smryLogLevel.HasFlag(LogLevel.DEBUG) Then
          Dim smryDebugList = cachedEntries.Where(Function(itm) (itm IsNot Nothing) AndAlso (itm.LogLevel = LogLevel.DEBUG)).ToList
          Me.WriteSummary(smryWriter, LogLevel.DEBUG, smryDebugList)
        End If

        ' Trace-Level?
        If smryLogLevel.HasFlag(LogLevel.TRACE) Then
          Dim smryTraceList = cachedEntries.Where(Function(itm) (itm IsNot Nothing) AndAlso (itm.LogLevel = LogLevel.TRACE)).ToList
          Me.WriteSummary(smryWriter, LogLevel.TRACE, smryTraceList)
        End If


      End Using

      Return True


    Finally
      Interlocked.Exchange(Me.writeSmryInProgress, 0)
      SyncLock Me.writeSyncObject
        If Me.writeInProgress = 0 Then
          Me.writeFinishedEvent.Set() ' weiteren Write-Vorgang starten
        End If
      End SyncLock
    End Try

  End Function

  ''' <summary>
  ''' Schreibt die Einträge des betreffenden Log-Levels in die Zusammenfassung
  ''' </summary>
  ''' <param name="writer">StreamWriter für das Schreiben in die Summary-Datei</param>
  ''' <param name="level">Log-Level</param>
  ''' <param name="list">Liste aller Einträge für den Log-Level</param>
  Private Sub WriteSummary(writer As StreamWriter, level As LogLevel, list As List(Of LogEntry))

    ' A level with no entries gets no section at all, not even an empty header.
    If list Is Nothing OrElse list.Count = 0 Then
      Return
    End If

    Dim countLbl As String = " - " & LoggerStrings.Count & ": "

    writer.WriteLine()
    writer.WriteLine(StrDup(80, "*"c))
    ' The heading line has the form "<level name> - <count label>: 3" for three entries of that
    ' level.
    writer.WriteLine(GetLogLevelName(level) & countLbl & list.Count.ToString)
    writer.WriteLine(StrDup(80, "*"c))

    For Each entry In list
      ' LogSummaryEntriesCache ends up holding exactly the entries written to the summary, in
      ' the order they were written.
      Me.LogSummaryEntriesCache.Add(entry)
      writer.WriteLine(entry.GetFormattedText(True))
    Next

    writer.WriteLine(StrDup(80, "*"c))

  End Sub


  ''' <summary>
  ''' wartet bis alle Threads fertig sind 
  ''' </summary>
  Public Sub WaitUntilFileIsWritten()
    ' Returns at once when nothing is queued, because the event starts in the set state.
    Me.writeFinishedEvent.Wait()
    ' ggf. Fehlermeldung auswerten
    If Me._writeException IsNot Nothing Then
      ' The stored exception is thrown again on each call until the next write clears it.
      Throw New InvalidOperationException("Fehler beim asynchronen Schreiben ins Log-File.", Me._writeException)
    End If
  End Sub


  ''' <summary> 
  ''' Event auslösen   
  ''' </summary>
  ''' <param name="logEntry">LogEntry</param>
  Protected Overridable Sub OnTextWrited(logEntry As LogEntry)
    If logEntry Is Nothing Then
      Throw New ArgumentNullException(NameOf(logEntry))
    End If
    ' Handlers run on the logging thread, before the entry is written to the file.
    RaiseEvent TextWrited(Me, New TextWritedEventArgs(logEntry))
  End Sub

  ''' <summary>
  ''' Event für Logeinträge von außerhalb 
  ''' </summary>
  Public Event TextWrited As TextWritedEventHandler

  ''' <summary>
  ''' Freigeben aller von diesem Objekt benötigten Ressourcen 
  ''' </summary>
  ''' <param name="disposing">TRUE, wenn alle Ressourcen freizugeben sind</param>
  Protected Overridable Sub Dispose(ByVal disposing As Boolean)
    If Not Me.disposedValue Then
      If disposing Then
        ' Waits for queued entries when disposing, so nothing is lost. A stored writer failure
        ' is thrown from here.
        Me.WaitUntilFileIsWritten() ' warten, bis alles geschrieben ist
      End If
      Me.disposedValue = True
    End If
  End Sub


#Region "IDisposable Support"

  ''' <summary> 
  ''' Objekt freigeben
  ''' </summary>
  Public Sub Dispose() Implements IDisposable.Dispose
    ' Do not change this code.  Put cleanup code in Dispose(disposing As Boolean) above.
    Me.Dispose(True)
    GC.SuppressFinalize(Me)
  End Sub

#End Region

#End Region

End Class
