Imports System.IO
Imports System.Threading
Imports Ixtelix.DBExpImp.Api
Imports Ixtelix.ReportServer.Api
Imports Ixtelix.ReportServer.DBExpImp
Imports Xunit

''' <summary>
''' Export and import as DbExpImpIntegration runs them, with the services themselves in place of
''' its progress and confirmation windows (WPF does not run here).
''' </summary>
Public Class IxtelixReportServerDBExpImpTests

    ''' <summary>
    ''' Runs the export synchronously with no progress receiver. GetAwaiter().GetResult() rethrows
    ''' the original exception rather than an AggregateException, so Assert.Throws sees its real
    ''' type.
    ''' </summary>
    Private Shared Sub RunExport(config As ExportConfiguration)
        Call New ExportService().ExecuteAsync(New ExportRequestBuilder().CreateRequest(config), Nothing, CancellationToken.None).GetAwaiter().GetResult()
    End Sub

    ''' <summary>
    ''' Follows the import sequence: read the dump's header and extra contents, set Mode from
    ''' validation, build the request, import, then post-process. Mode and AdditionalContents must
    ''' be on config before CreateRequest reads it.
    ''' </summary>
    Private Shared Function RunImport(config As ImportConfiguration) As RptSrvImportResult
        Dim info As DumpInfo = New DumpInspectionService().ReadInfoAsync(config.InputFilePath, Nothing, CancellationToken.None).GetAwaiter().GetResult()
        ' The validated mode overrides whatever the caller put in config.Mode. The refused-import
        ' test expects this chain to end in InvalidOperationException.
        config.Mode = DumpHeaderValidator.Validate(info.Header, config.DatabaseSchemaVersion, config.ApplicationVersion, config.CompatibleDatabaseSchemaVersions).Mode
        config.AdditionalContents.AddRange(AdditionalContentFactory.CreateForImport(info.AdditionalContents, config.ReportRootPath, config.LoadType))
        Dim request As ImportRequest = New ImportRequestBuilder().CreateRequest(config)
        ' Unticked in the confirmation window: constraint revalidation is SQL Server's only.
        request.IntegrityCheck.RevalidateConstraintsAfterImport = False
        Dim result As ImportResult = New ImportService().ExecuteAsync(request, Nothing, CancellationToken.None).GetAwaiter().GetResult()
        ' The root-group fixer and report-file verifier come from config. The refused-import test
        ' leaves them unset because it must fail before this point.
        Return New ImportPostProcessor().CompleteImport(result, request, config.RootGroupFixer, config.ReportFileVerifier)
    End Function

    ''' <summary>
    ''' The user reports, replaced by the dump's (Overwrite). Per-row updates (LoadType.Update) and
    ''' the referential cleanup of the standard reports' import need SQL Server.
    ''' </summary>
    <Fact>
    Public Sub UserReports_ExportedAndImportedAgain_AreRestored()
        Dim manager = RepSrvTestDb.NewManager()
        Dim rep = RepSrvTestDb.NewReport(manager, "Benutzer", ParType.Textbox)
        Assert.True(rep.Save())
        ' The key is kept so the restored report can be found by the same Guid after reloading.
        Dim key As Guid = rep.Key
        Dim export As New ExportConfiguration With {
            .Connection = New ConnectionRequestFactory().CreateFromManager(manager), .OutputFilePath = Path.Combine(Path.GetTempPath(), "UserRepTest.dbdmp"),
            .Mode = ExportMode.UserReports, .DatabaseSchemaVersion = "100", .ApplicationVersion = "1.0"}
        ' The report's file entry is added so its .rpt file is written into the dump with the
        ' rows.
        export.Reports.Add(ReportFile.FromReport(rep, manager.ReportPath))

        RunExport(export)
        ' The row is deleted and saved, and the .rpt file removed, so anything found afterwards
        ' can only come from the dump.
        Assert.True(rep.Delete())
        Assert.True(manager.Reports.Save(False))
        File.Delete(Path.Combine(manager.ReportPath, "Benutzer.rpt"))
        RunImport(New ImportConfiguration With {
            .Connection = New ConnectionRequestFactory().CreateFromManager(manager), .InputFilePath = export.OutputFilePath,
            .Mode = ExportMode.UserReports, .ExpectedMode = ExportMode.UserReports, .LoadType = LoadType.Overwrite,
            .DatabaseSchemaVersion = "100", .ApplicationVersion = "1.0", .ReportRootPath = manager.ReportPath,
            .RootGroupFixer = New RootGroupFixer(manager), .ReportFileVerifier = New ReportFileVerifier(New List(Of ReportFile))})
        manager.ReloadAllData()

        ' The restored report must keep the Guid it had before the export.
        Dim restored As Report = manager.Reports.FindItem("Key", key)
        Assert.Equal("Benutzer", restored.DisplayName)
        Assert.Equal("fl_p_Benutzer", Assert.Single(restored.Parameters).ParName)
        Assert.True(File.Exists(restored.ReportPath))
        Assert.Contains(restored, manager.UserGroup.Nodes)
    End Sub

    <Fact>
    Public Sub Import_OfADumpWithAnotherSchemaVersion_IsRefused()
        Dim manager = RepSrvTestDb.NewManager()
        ' A Variables export declaring schema version 100, later imported by a configuration
        ' expecting 101.
        Dim export As New ExportConfiguration With {
            .Connection = New ConnectionRequestFactory().CreateFromManager(manager), .OutputFilePath = Path.Combine(Path.GetTempPath(), "RepSrvVariables.dbdmp"),
            .Mode = ExportMode.Variables, .DatabaseSchemaVersion = "100", .ApplicationVersion = "1.0"}
        RunExport(export)

        ' A Function lambda is used because RunImport returns a value. The schema mismatch must
        ' throw before any data is imported.
        Assert.Throws(Of InvalidOperationException)(
            Function() RunImport(New ImportConfiguration With {
                .Connection = export.Connection, .InputFilePath = export.OutputFilePath, .LoadType = LoadType.Update,
                .DatabaseSchemaVersion = "101", .ApplicationVersion = "1.0", .ReportRootPath = manager.ReportPath}))
    End Sub

End Class
