Imports System.IO
Imports System.Runtime.CompilerServices
Imports System.Threading
Imports Ixtelix.Core
Imports Ixtelix.Core.Logging
#Region "Imports"

#End Region ' Imports
''' <summary>
''' Message logger which stores entries in an sql database.
''' </summary>
''' <remarks>Save to Database can be done with <see cref="SaveProtocol"/></remarks>
Public Class DBLogger
   Inherits SimpleLoggerBase
   ''' <summary>
   ''' thread sync object
   ''' </summary>
   Private Shared ReadOnly instanceSyncObject As New Object
   ''' <summary>
   ''' the single instance of the logger
   ''' </summary>
   Private Shared instance As DBLogger

   ''' <summary>
   ''' Gets the single instance of the logger
   ''' </summary>
   ''' <value>The log.</value>
   Public Shared ReadOnly Property Log As DBLogger
      Get
         ' The lock makes concurrent first calls share one instance.
         SyncLock instanceSyncObject
            If instance Is Nothing Then
               instance = New DBLogger
            End If
         End SyncLock
         Return instance
      End Get
   End Property


   ''' <summary>
   ''' Initializes a new instance of the <see cref="DBLogger"/> class. As a singleton, 
   ''' only private constructors are allowed
   ''' </summary>
   Private Sub New()
   End Sub

   ''' <summary>
   ''' Gets the technical data manager that is used to read/write protocols.
   ''' </summary>
   ''' <value>The tech manager.</value>
   Public ReadOnly Property TechManager As TechnicalDataManager


   ''' <summary>
   ''' Gets the protocol type code.
   ''' </summary>
   ''' <value>The type of the protocol.</value>
   Public ReadOnly Property ProtocolTypeCode As ProtcolTypeCode


   ''' <summary>
   ''' Gets the key of the created protocol.
   ''' </summary>
   ''' <value>The cur protocol key.</value>
   Public ReadOnly Property CurProtocolKey As Guid
      Get
         Return If(curProtocol?.Key, Guid.Empty)
      End Get
   End Property


   ''' <summary>
   ''' Gets or sets the protocol description.
   ''' </summary>
   ''' <value>The description.</value>
   Public Property Description As String
      Get
         Return curProtocol?.ProtocolDesc
      End Get
      Set(value As String)
         ' With no open protocol the value is dropped, and the getter returns Nothing.
         If curProtocol IsNot Nothing AndAlso Not Object.Equals(curProtocol.ProtocolDesc, value) Then
            curProtocol.ProtocolDesc = value
         End If
      End Set
   End Property

   ''' <summary>
   ''' Current instance of the created protocol
   ''' </summary>
   Private curProtocol As Protocol

   ''' <summary>
   ''' Backing field for <see cref="StoreLogFile"/>
   ''' </summary>
   Private _StoreLogFile As Boolean

   ''' <summary>
   ''' Defines if the complete log file should be stored into database. If not the
   ''' not filtered log entries are stored as single entries in the database.
   ''' </summary>
   Public Property StoreLogFile As Boolean
      Get
         Return _StoreLogFile
      End Get
      Set(value As Boolean)
         _StoreLogFile = value
      End Set
   End Property

   ''' <summary>
   ''' Writes a message with log level debug.
   ''' </summary>
   ''' <param name="text">The text.</param>
   ''' <param name="logDesc">The log desc.</param>
   Public Overloads Sub Debug(text As String, Optional logDesc As String = Nothing)
      ' Wrapping the text in a DBLogEntry lets logDesc reach the LogDesc column.
      MyBase.Debug(New DBLogEntry(text, logDesc))
   End Sub


   ''' <summary>
   ''' Creates the new protocol in database.
   ''' </summary>
   ''' <param name="protocolTypeCode">The protocol type code.</param>
   ''' <param name="protocolName">The protocol name.</param>
   ''' <param name="description">The description.</param>
   ''' <param name="techMngr">The technical data manager used to read/write protocols.</param>
   ''' <returns>Protocol.</returns>
   ''' <exception cref="ArgumentNullException">
   ''' techMngr
   ''' or
   ''' protocolName
   ''' </exception>
   ''' <exception cref="ArgumentException">Missing protocol type code.;protcolTypeCode</exception>
   ''' <exception cref="InvalidOperationException">Zusammenfassung kann erst erstellt werden, wenn zuvor das 
   ''' Protokoll gespeichert wurde.</exception>
   Public Function CreateDBSummary(techMngr As TechnicalDataManager, protocolTypeCode As ProtcolTypeCode, protocolName As String, Optional description As String = "",
                                   Optional smryLogLevel As LogLevel = LogLevel.Error Or LogLevel.Warning Or LogLevel.Info Or LogLevel.Success) As Protocol

      ' When no entries are cached, no protocol is created and Nothing is returned.
      If Not CachingLogEntriesForSummary Then Return Nothing
      If LogEntriesCache.Count = 0 Then Return Nothing
      ' An open protocol is rejected, because InitNewProtocol would hand it back, the summary
      ' would mix with its entries, and the closing SaveProtocol would end it.
      If curProtocol IsNot Nothing Then
         Throw New InvalidOperationException("Zusammenfassung kann erst erstellt werden, wenn zuvor das Protokoll gespeichert wurde.")
      End If

      Dim protSaveState = StoreLogFile
      ' StoreLogFile must be False before InitNewProtocol runs, because that call starts the
      ' bulk import only in detail mode; the summary rows always go to detail rows. The
      ' previous value is restored after the save.
      StoreLogFile = False

      ' create the protocol
      Dim dbProt As Protocol = InitNewProtocol(techMngr, protocolTypeCode, protocolName, description)

      ' Sort starts at 0 and is passed ByRef, so numbering runs on across levels. Example: 3
      ' failures take rows 1 to 7 (3 banner rows, 3 entries, 1 closing row), so warnings start
      ' at 8.
      Dim sort As Integer

      ' write summary of Fehler
      If smryLogLevel.HasFlag(LogLevel.Error) Then
         ' Matched by equality, not HasFlag, so each entry lands only in the group of its exact
         ' level.
         Dim errList As List(Of LogEntry) = (From itm In LogEntriesCache
                                             Where itm.LogLevel = LogLevel.Error).ToList
         WriteSummary(LogLevel.Error, errList, sort)
      End If

      ' write summary of Warnungen
      If smryLogLevel.HasFlag(LogLevel.Warning) Then
         Dim warnList As List(Of LogEntry) = (From itm In LogEntriesCache
                                              Where itm.LogLevel = LogLevel.Warning).ToList
         WriteSummary(LogLevel.Warning, warnList, sort)
      End If

      ' write summary of Info
      If smryLogLevel.HasFlag(LogLevel.Info) Then
         Dim infoList As List(Of LogEntry) = (From itm In LogEntriesCache
                                              Where itm.LogLevel = LogLevel.Info).ToList
         WriteSummary(LogLevel.Info, infoList, sort)
      End If
      ' write summary of Erfolge
      If smryLogLevel.HasFlag(LogLevel.Success) Then
         Dim succList As List(Of LogEntry) = (From itm In LogEntriesCache
                                              Where itm.LogLevel = LogLevel.Success).ToList
         WriteSummary(LogLevel.Success, succList, sort)
      End If

      ' write summary of Prognosefehler
      If smryLogLevel.HasFlag(LogLevel.Prognosefehler) Then
         Dim progList As List(Of LogEntry) = (From itm In LogEntriesCache
                                              Where itm.LogLevel = LogLevel.Prognosefehler).ToList
         WriteSummary(LogLevel.Prognosefehler, progList, sort)
      End If

      ' write summary of Debug
      If smryLogLevel.HasFlag(LogLevel.Debug) Then
         Dim debugList As List(Of LogEntry) = (From itm In LogEntriesCache
                                               Where itm.LogLevel = LogLevel.Debug).ToList
         WriteSummary(LogLevel.Debug, debugList, sort)
      End If
      ' SaveProtocol clears curProtocol. dbProt still holds the saved object for the caller.
      SaveProtocol()
      StoreLogFile = protSaveState
      Return dbProt
   End Function

   ''' <summary>
   ''' Creates the new protocol in database asynchronously.
   ''' </summary>
   ''' <param name="techMngr">The technical data manager used to read/write protocols.</param>
   ''' <param name="protocolTypeCode">The protocol type code.</param>
   ''' <param name="protocolName">The protocol name.</param>
   ''' <param name="description">The description.</param>
   ''' <param name="smryLogLevel">The log levels written to the summary.</param>
   ''' <returns>Protocol.</returns>
   Public Async Function CreateDBSummaryAsync(techMngr As TechnicalDataManager, protocolTypeCode As ProtcolTypeCode, protocolName As String, Optional description As String = "",
                                              Optional smryLogLevel As LogLevel = LogLevel.Error Or LogLevel.Warning Or LogLevel.Info Or LogLevel.Success) As Task(Of Protocol)
      ' CreateDBSummary runs on a thread-pool thread. Protocol creation is still passed to the
      ' dispatcher inside InitNewProtocol.
      Return Await Task.Run(Function() CreateDBSummary(techMngr, protocolTypeCode, protocolName, description, smryLogLevel))
   End Function

   ''' <summary>
   ''' Writes all entries to summary.
   ''' </summary>
   ''' <param name="level">The level.</param>
   ''' <param name="list">The list.</param>
   ''' <param name="sort">The sort.</param>
   Private Sub WriteSummary(level As LogLevel, list As List(Of LogEntry), ByRef sort As Integer)
      ' An empty level writes no banner and uses no sort numbers.
      If list Is Nothing OrElse list.Count = 0 Then Return

      sort += 1
      ' An 80-character row of asterisks frames each level's block.
      Dim lgEntry = New DBLogEntry(StrDup(80, "*"c))
      lgEntry.SetLogLevel(level)
      WriteEntryToLog(lgEntry, sort)
      sort += 1
      lgEntry = New DBLogEntry(level.ToString + " - Count: " + list.Count.ToString)
      lgEntry.SetLogLevel(level)
      WriteEntryToLog(lgEntry, sort)
      sort += 1
      lgEntry = New DBLogEntry(StrDup(80, "*"c))
      lgEntry.SetLogLevel(level)
      WriteEntryToLog(lgEntry, sort)

      For Each errEntry In list
         sort += 1
         WriteEntryToLog(errEntry, sort)
      Next

      sort += 1
      lgEntry = New DBLogEntry(StrDup(80, "*"c))
      lgEntry.SetLogLevel(level)
      WriteEntryToLog(lgEntry, sort)
   End Sub


   ''' <summary>
   ''' Adds the date to proposed protocol name.
   ''' </summary>
   ''' <param name="name">name of the logfile</param>
   ''' <returns>name + today date</returns>
   Public Shared Function AddDateToProtName(name As String) As String

      ' A missing name yields "", not a bare date.
      If String.IsNullOrWhiteSpace(name) Then Return ""
      ' "g" is the short date and short time of the current culture.
      Return name.Trim & " - " & DateTime.Now.ToString("g")

   End Function


   ''' <summary>
   ''' Initialize a new protocol for log entries.
   ''' </summary>
   ''' <param name="techMngr">The tech mngr.</param>
   ''' <param name="protocolTypeCode">The protocol type code.</param>
   ''' <param name="protocolName">Name of the protocol.</param>
   ''' <param name="description">The description.</param>
   ''' <returns>the <see cref="Protocol"/> object</returns>
   ''' <exception cref="ArgumentNullException">techMngr or protocolName</exception>
   ''' <exception cref="ArgumentException">missing protocol type code</exception>
   Public Function InitNewProtocol(techMngr As TechnicalDataManager, protocolTypeCode As ProtcolTypeCode,
                                   protocolName As String, Optional description As String = "") As Protocol

      ' return last protocol if no new one should be created
      If curProtocol IsNot Nothing Then Return curProtocol
      ' These checks come after the early return, so while a protocol is open it is returned
      ' even for null or empty arguments.
      If techMngr Is Nothing Then Throw New ArgumentNullException(NameOf(techMngr))
      If String.IsNullOrWhiteSpace(protocolName) Then Throw New ArgumentNullException(NameOf(protocolName))
      If protocolTypeCode = ProtcolTypeCode.None Then Throw New ArgumentException(TechnicalDataStrings.ErrMissingProtTypeCode, "protcolTypeCode")

      ' Set before the dispatcher call, because the lambda reads TechManager.
      _TechManager = techMngr
      _ProtocolTypeCode = protocolTypeCode

      ' Perform the task on the UI thread
      WpfRaiseEventHelper.SafeRaiseEventOnDispatcher(
      Sub()
         ' Protocol creation runs through the dispatcher helper, on the UI thread as noted
         ' above.
         curProtocol = TechManager.Protocols.AddNew()
         curProtocol.ProtocolTypeKey = TechManager.GetProtocolType(protocolTypeCode).Key
         curProtocol.ProtocolTypeCode = TechManager.GetProtocolType(protocolTypeCode).TypeCode
         curProtocol.ProtocolName = protocolName
         curProtocol.ProtocolDesc = description
         curProtocol.ProtocolDate = DateTime.Now
         curProtocol.ProtocolSource = False

         ' Saved before any detail rows are added.
         curProtocol.Save(False)

         ' Bulk import is started only in detail mode and ended only by SaveProtocol in that
         ' mode, so StoreLogFile must not change between InitNewProtocol and SaveProtocol.
         If Not StoreLogFile Then
            curProtocol.ProtocolDetails.BeginBulkImport()
         End If

      End Sub)

      ' Publishes the new key so the report service can refer to this protocol.
      _TechManager.Application.ReportServer.Variables.Update(Ixtelix.ReportServer.Api.RptVariables.ActProtocolKey, curProtocol.Key)


      Return curProtocol
   End Function

   ''' <summary>
   ''' Saves the protocol to database. Can be started after logger has been updated with <see cref="InitNewProtocol"/>
   ''' </summary>
   ''' <param name="description">The description (optional).</param>
   ''' <param name="protocolName">Name of the protocol (optional).</param>
   Public Sub SaveProtocol(Optional description As String = "", Optional protocolName As String = "")
      ' Blocks until the save finishes. Exceptions come back wrapped in an AggregateException.
      SaveProtocolAsync(description, protocolName).Wait()
   End Sub

   ''' <summary>
   ''' Saves the protocol to database asynchronously.
   ''' </summary>
   ''' <param name="description">The description (optional).</param>
   ''' <param name="protocolName">Name of the protocol (optional).</param>
   Public Async Function SaveProtocolAsync(Optional description As String = "", Optional protocolName As String = "") As Task
      Await Task.Run(
      Sub()
         If curProtocol IsNot Nothing Then
            WaitUntilFileIsWritten()
            ' Empty or whitespace arguments keep the name and description already set.
            If Not String.IsNullOrWhiteSpace(protocolName) Then
               curProtocol.ProtocolName = protocolName
            End If
            If Not String.IsNullOrWhiteSpace(description) Then
               curProtocol.ProtocolDesc = description
            End If

            ' ProtocolSource records where the content lives: False for the stored file text,
            ' True for detail rows.
            If StoreLogFile Then
               ' store the complete log file
               Dim logText As String = File.ReadAllText(FullPath)
               curProtocol.ProtocolSource = False
               curProtocol.ProtocolText = logText
               curProtocol.Save(False)
            Else
               curProtocol.ProtocolSource = True
               curProtocol.Save(False)
               curProtocol.ProtocolDetails.EndBulkImport(True)
            End If

            If _TechManager IsNot Nothing Then
               _TechManager.Application.ReportServer.Variables.Update(Ixtelix.ReportServer.Api.RptVariables.ActProtocolKey, curProtocol.Key)
            End If
            ' Cleared so the next InitNewProtocol creates a new protocol instead of returning
            ' this one.
            curProtocol = Nothing
         End If
      End Sub).ConfigureAwait(False)
   End Function

   ''' <summary>
   ''' Cancels the protocol. 
   ''' </summary>
   Public Sub CancelProtocol()
      ' Blocks until the cancel finishes. Exceptions come back wrapped in an
      ' AggregateException.
      CancelProtocolAsync().Wait()
   End Sub

   ''' <summary>
   ''' Cancels the protocol asynchronously and deletes it from database.
   ''' </summary>
   Public Async Function CancelProtocolAsync() As Task
      Await Task.Run(
      Sub()
         If curProtocol IsNot Nothing Then
            WaitUntilFileIsWritten()
            curProtocol.Delete()
            curProtocol.Save(False)
            If _TechManager IsNot Nothing Then
               ' Nothing clears the published key, since the protocol no longer exists.
               _TechManager.Application.ReportServer.Variables.Update(Ixtelix.ReportServer.Api.RptVariables.ActProtocolKey, Nothing)
            End If
            curProtocol = Nothing
         End If
      End Sub).ConfigureAwait(False)
   End Function


   ''' <summary>
   ''' Each entry goes to the database first and then to the base log, so both receive it.
   ''' </summary>
   Protected Overrides Sub WriteEntryToLog(logEntry As LogEntry)
      If logEntry Is Nothing Then Throw New ArgumentNullException(NameOf(logEntry))
      WriteEntryToLog(logEntry, -1)
      MyBase.WriteEntryToLog(logEntry)
   End Sub


   ''' <summary>
   ''' Writes the entry to database.
   ''' </summary>
   ''' <param name="logEntry">The log entry.</param>
   ''' <exception cref="ArgumentNullException">logEntry</exception>
   Private Overloads Sub WriteEntryToLog(logEntry As LogEntry, sort As Integer)
      If logEntry Is Nothing Then Throw New ArgumentNullException(NameOf(logEntry))

      ' Every failure here, including a missing protocol, is written as a Failure entry to the
      ' base log instead of being thrown, so logging before InitNewProtocol does not stop the
      ' caller.
      Try
         If curProtocol Is Nothing Then
            Throw New InvalidOperationException(TechnicalDataStrings.ErrProtocolNotInitialized)
         End If


         ' In file mode nothing is written per entry. The whole file is read into ProtocolText
         ' at save time.
         If Not StoreLogFile Then
            ' log directly in database'
            Dim newDetail = curProtocol.ProtocolDetails.AddNew()
            newDetail.LogDate = logEntry.LogDate
            newDetail.LogLevel = logEntry.LogLevel.ToDBLogLevel()
            newDetail.LogText = CheckTextLength(logEntry.GetFormattedText(True))
            ' Only a DBLogEntry carries a description. Other entries leave LogDesc unset.
            If TypeOf logEntry Is DBLogEntry Then
               Dim tmpEntry = TryCast(logEntry, DBLogEntry)
               If tmpEntry IsNot Nothing Then
                  newDetail.LogDesc = tmpEntry.LogDesc
               End If
            End If
            ' Sort -1 means the entry's own number is used. Summary rows pass their own
            ' positive running number.
            newDetail.Sort = If(sort > -1, sort, logEntry.Number)
            newDetail.Creator = TechManager.CurrentUser
         End If

      Catch ex As Exception
         ' Do not check everything for no log
         Dim tmp As New LogEntry(String.Empty, ex)
         tmp.SetLogLevel(LogLevel.Error)
         MyBase.WriteEntryToLog(tmp)
      End Try
   End Sub


   ''' <summary>
   ''' Checks the length of the text. Longer text is cropped after 1497 letters
   ''' and marked with "...".
   ''' </summary>
   ''' <param name="text">The text.</param>
   ''' <returns>String.</returns>
   Private Function CheckTextLength(text As String) As String
      If String.IsNullOrWhiteSpace(text) Then Return ""
      ' 1497 characters plus "..." keep the stored text at 1500 characters at most. Null, empty
      ' or whitespace-only text becomes "".
      If text.Length > 1497 Then
         Return text.Substring(0, 1497) + "..."
      Else
         Return text
      End If
   End Function

End Class

''' <summary>
''' Log entry for Database
''' </summary>
Public Class DBLogEntry
   Inherits LogEntry

   ''' <summary>
   ''' Initializes a new instance of the <see cref="DBLogEntry" /> class.
   ''' </summary>
   ''' <param name="text">The text.</param>
   ''' <param name="exception">The exception.</param>
   Public Sub New(text As String, exception As Exception, Optional logDesc As String = Nothing)
      MyBase.New(text, exception)
      _LogDesc = logDesc
   End Sub

   ''' <summary>
   ''' Initializes a new instance of the <see cref="DBLogEntry" /> class.
   ''' </summary>
   ''' <param name="text">The text.</param>
   Public Sub New(text As String, Optional logDesc As String = Nothing)
      MyBase.New(text)
      _LogDesc = logDesc
   End Sub

   ''' <summary>
   ''' Set only through the constructors.
   ''' </summary>
   Public ReadOnly Property LogDesc As String
End Class
