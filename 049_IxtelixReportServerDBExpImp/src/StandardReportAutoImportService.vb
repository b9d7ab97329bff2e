' Runs a start-up import of standard reports from a dump file with no confirmation step. The
' public constructor builds the runner from a DbExpImpIntegration whose import path skips
' confirmation and whose export path always fails. The Friend constructor lets any other runner be
' supplied. ImportAsync checks its inputs, builds an ImportConfiguration in StandardReports mode
' with Overwrite loading, and passes it to the runner together with the owner window.
Imports System
Imports System.IO
Imports System.Threading.Tasks
Imports System.Windows
Imports Ixtelix.ReportServer.Api

''' <summary>
''' Importiert Standardreports beim Start ohne zusätzliche UI-Bestätigung.
''' </summary>
Public NotInheritable Class StandardReportAutoImportService
    '----------------------------------------------------------------------------------------------------------------------------------
    ' Member
    '----------------------------------------------------------------------------------------------------------------------------------
    Private ReadOnly _importRunner As Func(Of ImportConfiguration, Window, Task(Of RptSrvImportResult))

    '----------------------------------------------------------------------------------------------------------------------------------
    ' Konstruktoren/Destruktoren
    '----------------------------------------------------------------------------------------------------------------------------------
    Public Sub New()
        ' The integration is built anew on each call of the runner, so every import gets its own
        ' ImportUiRunner and ImportService.
        Me.New(Function(configuration, owner) CreateNoConfirmationIntegration().ImportAsync(configuration, owner))
    End Sub

    ''' <summary>
    ''' A runner can be injected here in place of the real integration; a null runner fails at
    ''' construction rather than on the first import.
    ''' </summary>
    Friend Sub New(ByVal importRunner As Func(Of ImportConfiguration, Window, Task(Of RptSrvImportResult)))
        If importRunner Is Nothing Then Throw New ArgumentNullException(NameOf(importRunner))

        _importRunner = importRunner
    End Sub

    '----------------------------------------------------------------------------------------------------------------------------------
    ' Methoden
    '----------------------------------------------------------------------------------------------------------------------------------
    Public Function Import(ByVal reportServerManager As ReportServerManager, ByVal inputFilePath As String, ByVal owner As Window) As RptSrvImportResult
        ' Blocks until ImportAsync completes; GetResult rethrows the task's original exception
        ' rather than wrapping it in an AggregateException.
        Return ImportAsync(reportServerManager, inputFilePath, owner).GetAwaiter().GetResult()
    End Function

    ''' <summary>
    ''' The checks run synchronously in this order: manager, blank path, missing file. They throw
    ''' before the runner is called, so no task is created for invalid input.
    ''' </summary>
    Public Function ImportAsync(ByVal reportServerManager As ReportServerManager, ByVal inputFilePath As String, ByVal owner As Window) As Task(Of RptSrvImportResult)
        If reportServerManager Is Nothing Then Throw New ArgumentNullException(NameOf(reportServerManager))

        If String.IsNullOrWhiteSpace(inputFilePath) Then Throw New ArgumentException("Für den AutoImport fehlt der Dump-Pfad.", NameOf(inputFilePath))

        If Not File.Exists(inputFilePath) Then Throw New FileNotFoundException("Die AutoImport-Dumpdatei wurde nicht gefunden.", inputFilePath)

        Return _importRunner(CreateConfiguration(reportServerManager, inputFilePath), owner)
    End Function

    Private Shared Function CreateConfiguration(ByVal reportServerManager As ReportServerManager, ByVal inputFilePath As String) As ImportConfiguration
        ' StandardReports with Overwrite makes CreateImportTables apply the SystemReport = 1
        ' and NodeSecurity = 1 filters.
        Return New ImportConfiguration() With {
            .Connection = New ConnectionRequestFactory().CreateFromManager(reportServerManager),
            .InputFilePath = inputFilePath,
            .Mode = ExportMode.StandardReports,
            .ExpectedMode = ExportMode.StandardReports,
            .LoadType = Ixtelix.DBExpImp.Api.LoadType.Overwrite,
            .DatabaseSchemaVersion = Ixtelix.ReportServer.Api.ReportServerManager.GetDBShemaVersion().ToString(System.Globalization.CultureInfo.InvariantCulture),
            .ApplicationVersion = Ixtelix.ReportServer.Api.ReportServerManager.GetProductVersion(),
            .TargetDescription = "Standard Reports AutoImport",
            .ReportRootPath = reportServerManager.ReportPath,
            .RootGroupFixer = New RootGroupFixer(reportServerManager),
            .ReportFileVerifier = CreateReportFileVerifier(reportServerManager)}
    End Function

    ''' <summary>
    ''' The list is filled from the manager's Reports as they stand when the configuration is built,
    ''' which is before the runner starts the import.
    ''' </summary>
    Private Shared Function CreateReportFileVerifier(ByVal reportServerManager As ReportServerManager) As IReportFileVerifier
        Dim reportFiles As New List(Of ReportFile)()
        For Each report As Report In reportServerManager.Reports
            ' Each report is paired with the manager's ReportPath, the same root that
            ' CreateConfiguration sets as ReportRootPath.
            reportFiles.Add(ReportFile.FromReport(report, reportServerManager.ReportPath))
        Next

        Return New ReportFileVerifier(reportFiles)
    End Function

    ''' <summary>
    ''' The export delegate returns a faulted task instead of throwing, so a caller awaiting it sees
    ''' the InvalidOperationException through the task. The import delegate ignores its confirmation
    ''' argument. Dump inspection passes Nothing as its second argument and CancellationToken.None,
    ''' so it cannot be cancelled.
    ''' </summary>
    Private Shared Function CreateNoConfirmationIntegration() As DbExpImpIntegration
        Return New DbExpImpIntegration(
            Function(request, owner) Task.FromException(Of Ixtelix.DBExpImp.Api.ExportResult)(New InvalidOperationException("Der Standardreport-AutoImport unterstützt keinen Export.")),
            Function(request, confirmation, owner) New Ixtelix.DBExpImp.UI.ImportUiRunner(New Ixtelix.DBExpImp.Api.ImportService()).ExecuteWithoutConfirmationAsync(request, owner),
            Function(dumpFilePath) New Ixtelix.DBExpImp.Api.DumpInspectionService().ReadInfoAsync(dumpFilePath, Nothing, Threading.CancellationToken.None),
            New ImportPostProcessor())
    End Function
End Class
