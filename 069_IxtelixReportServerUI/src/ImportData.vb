' Imports a dump or ZIP file into the report server held by a ReportServerManager. The public
' Import and ImportAsync overloads only choose a target description, either a fixed text or a
' report tree's or report's display name, and all of them end in the private ImportAsync. That
' method asks for a file and stores its folder in user settings. It then builds an
' ImportConfiguration and hands it to DbExpImpIntegration. The synchronous variants wait on the
' async task through a nested dispatcher frame. Cancellations and errors are reported in message
' boxes and give False.
Imports System.Windows
Imports Ixtelix.ReportServer.Api
Imports Ixtelix.ReportServer.DBExpImp
Imports Ixtelix.Windows.Tools
Imports Microsoft.Win32

Public Class ImportData
   Private ReadOnly _RootServerManager As Api.ReportServerManager

   Public Sub New(repServerManager As Api.ReportServerManager)
     If repServerManager Is Nothing Then Throw New ArgumentNullException("repServerManager")
     _RootServerManager = repServerManager
   End Sub

   Public ReadOnly Property RootServerManager As Api.ReportServerManager
     Get
       Return _RootServerManager
     End Get
   End Property

   Public Property LastPathOfImport As String
     Get
       Return ControlSettings.Default.LastImportPath
     End Get
     Set(value As String)
       ' Writes and saves the setting only on a real change, so repeated imports from the same
       ' folder do not save each time.
       If Object.Equals(LastPathOfImport, value) = False Then
         ControlSettings.Default.LastImportPath = value
         ControlSettings.Default.Save()
       End If
     End Set
   End Property

   Public Function ImportAll() As Boolean
     Return ImportData.WaitForResult(ImportAllAsync(Nothing))
   End Function

   Public Function ImportAllAsync(owner As Window) As Task(Of Boolean)
     Return Me.ImportAsync("ReportServer", owner)
   End Function

   Public Function Import(ByVal reportTree As Api.ReportTree) As Boolean
     Return ImportData.WaitForResult(ImportAsync(reportTree, Nothing))
   End Function

   Public Function ImportAsync(ByVal reportTree As Api.ReportTree, owner As Window) As Task(Of Boolean)
     If reportTree Is Nothing Then Throw New ArgumentNullException("reportTree")
     Return Me.ImportAsync(reportTree.DisplayName, owner)
   End Function

   Public Function Import(ByVal report As Api.Report) As Boolean
     Return ImportData.WaitForResult(Me.ImportAsync(report, Nothing))
   End Function

   Public Function ImportAsync(ByVal report As Api.Report, owner As Window) As Task(Of Boolean)
     If report Is Nothing Then Throw New ArgumentNullException("report")
     Return Me.ImportAsync(report.DisplayName, owner)
   End Function

   Public Function ImportVariables() As Boolean
     Return ImportData.WaitForResult(ImportVariablesAsync(Nothing))
   End Function

   ''' <summary>
   ''' Pushes a nested DispatcherFrame so the UI thread keeps pumping messages while waiting. This
   ''' is needed because the private ImportAsync resumes on the UI thread, and a plain blocking wait
   ''' would deadlock. The continuation on the default scheduler ends the frame once the task
   ''' completes, and GetResult then returns the result or rethrows the task's exception unwrapped.
   ''' </summary>
   Private Shared Function WaitForResult(ByVal pending As System.Threading.Tasks.Task(Of Boolean)) As Boolean
     Dim frame As New System.Windows.Threading.DispatcherFrame()
     pending.ContinueWith(Sub(t) frame.Continue = False, System.Threading.Tasks.TaskScheduler.Default)
     System.Windows.Threading.Dispatcher.PushFrame(frame)
     Return pending.GetAwaiter().GetResult()
   End Function

   Public Function ImportVariablesAsync(owner As Window) As Task(Of Boolean)
     Return Me.ImportAsync("ReportServer-Variablen", owner)
   End Function

   Private Function SelectInputFile() As String
     Dim ofd As New OpenFileDialog() With {
       .Title = RptSrvUIStrings.TitleSelectFileForImport,
       .Filter = "DBExpImp Dump|*.dbdmp|Legacy ReportServer ZIP|*.zip|Alle unterstützten Dateien|*.dbdmp;*.zip"
     }
     ' Falls back to My Documents when no folder is stored or the stored folder no longer exists.
     If String.IsNullOrWhiteSpace(Me.LastPathOfImport) = True OrElse
            System.IO.Directory.Exists(Me.LastPathOfImport) = False Then

       ofd.InitialDirectory = Environment.GetFolderPath(Environment.SpecialFolder.MyDocuments)
     Else
       ofd.InitialDirectory = Me.LastPathOfImport
     End If
     ' ShowDialog returns a nullable Boolean, and a cancelled or undecided dialog yields Nothing,
     ' which ImportAsync treats as an abort.
     If ofd.ShowDialog().GetValueOrDefault(False) = True Then
       Return ofd.FileName
     Else
       Return Nothing
     End If
   End Function

   Private Function CreateConfiguration(ByVal inputFilePath As String, ByVal targetDescription As String) As ImportConfiguration
     Dim cfg As New ImportConfiguration

     ' Builds a connection from the manager and configures an insert load. The schema version is
     ' formatted with the invariant culture so its text does not depend on the user's locale.
     cfg.Connection = (New ConnectionRequestFactory()).CreateFromManager(Me.RootServerManager)
     cfg.InputFilePath = inputFilePath
     cfg.LoadType = Global.Ixtelix.DBExpImp.Api.LoadType.Insert
     cfg.DatabaseSchemaVersion = ReportServerManager.GetDBShemaVersion().ToString(System.Globalization.CultureInfo.InvariantCulture)
     cfg.ApplicationVersion = ReportServerManager.GetProductVersion()
     cfg.TargetDescription = targetDescription
     cfg.ReportRootPath = Me.RootServerManager.ReportPath
     cfg.RootGroupFixer = New RootGroupFixer(Me.RootServerManager)
     cfg.ReportFileVerifier = Me.CreateReportFileVerifier()

     Return cfg
   End Function

   ''' <summary>
   ''' Lists every report the manager knows, resolved against its ReportPath, so the importer can
   ''' check report files against them.
   ''' </summary>
   Private Function CreateReportFileVerifier() As IReportFileVerifier
     Dim res As New List(Of ReportFile)()

     For Each rep As Report In Me.RootServerManager.Reports
       res.Add(ReportFile.FromReport(rep, Me.RootServerManager.ReportPath))
     Next

     Return New ReportFileVerifier(res)
   End Function

   Private Shared Sub ShowWarnings(ByVal result As RptSrvImportResult)
     ' Shows nothing when there is no result or it has no warnings; otherwise it shows the
     ' warnings one per line.
     If result IsNot Nothing AndAlso result.HasWarnings = True Then
       MessageBox.Show(String.Join(System.Environment.NewLine, result.Warnings), RptSrvUIStrings.MsgTitleInformation, MessageBoxButton.OK, MessageBoxImage.Information)
     End If
   End Sub

   Private Async Function ImportAsync(ByVal targetDescription As String, owner As Window) As Task(Of Boolean)

     Dim inputFile As String = Me.SelectInputFile()

     ' A cancelled file dialog returns False before any busy state or settings change happens.
     If String.IsNullOrWhiteSpace(inputFile) = True Then
       Return False
     End If
     Try
       UIServices.SetBusyState()
       ' The folder is remembered before the import runs, so it is kept even when the import later
       ' fails.
       Me.LastPathOfImport = System.IO.Path.GetDirectoryName(inputFile)

       Dim cfg As ImportConfiguration = Me.CreateConfiguration(inputFile, targetDescription)

       ' ConfigureAwait(True) resumes on the UI thread, which the message boxes that follow rely
       ' on.
       Dim res As RptSrvImportResult = Await (New DbExpImpIntegration()).ImportAsync(cfg, owner).ConfigureAwait(True)

       ImportData.ShowWarnings(res)

       Return True
     Catch ex As OperationCanceledException
       MessageBox.Show(ex.Message, RptSrvUIStrings.MsgTitleInformation, MessageBoxButton.OK, MessageBoxImage.Information)
     Catch ex As Exception
       MessageBox.Show(ex.Message, "Error", MessageBoxButton.OK, MessageBoxImage.Exclamation)
     End Try

     Return False
   End Function
 End Class
