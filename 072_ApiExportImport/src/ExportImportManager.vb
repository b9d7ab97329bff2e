' Exports and imports database dumps through the DBExpImp export, import and dump-inspection
' services, for two kinds of dump: a full or single-company dump under ProductIdGallanix, and a
' two-table system-parameter dump under ProductIdGeneric. Export builds an ExportRequest from the
' current connection, an optional password taken from the connection string, a dump header and a
' table selection. Import reads the dump header and table list first, rejects a dump whose product
' id differs from the requested one, then builds import requests and runs each one, with or
' without a confirmation dialog. Every entry point first points the DBExpImp log at a file named
' after the operation and dump. Table selection reads the live schema on each use to find tables
' carrying a CompanyNr column.
Option Strict On
Option Explicit On
Option Infer On

Imports System.Data.Common
Imports System.IO
Imports System.Reflection
Imports System.Text
Imports System.Text.RegularExpressions
Imports System.Threading
Imports System.Windows
Imports Api.Base
Imports Ixtelix.Data
Imports Ixtelix.Data.Core
Imports Ixtelix.DBExpImp.Api
Imports Ixtelix.DBExpImp.UI
Imports Ixtelix.ReportServer.DBExpImp
Imports Gallanix.Dal

Public Module ExportImportManager

    ''' <summary>
    ''' Product ids written into each dump header on export and compared against the requested id on
    ''' import; GetProductName maps them to header names and log-file parts.
    ''' </summary>
    Private Const ProductIdGallanix As Integer = 3
    Private Const ProductIdGeneric As Integer = 4
    Private Const ProductNameGallanix As String = "GALLANIX"
    Private Const ProductNameGeneric As String = "GALLANIX Parameters"
    ''' <summary>
    ''' Header option codes that tell a full-database dump apart from a single-company dump; only
    ''' these two are accepted by ValidateGallanixDumpHeader.
    ''' </summary>
    Private Const GallanixFullDatabaseOptionCode As Integer = 1
    Private Const GallanixCompanyOptionCode As Integer = 2
    Private Const GallanixFullDatabaseOptionCodeInfo As String = "Datenbank"
    Private Const GallanixCompanyOptionCodeInfo As String = "Mandant"
    ''' <summary>
    ''' Archive folder inside the dump that holds report files, and the subfolder used when only
    ''' user reports are imported.
    ''' </summary>
    Private Const ReportArchivePath As String = "RptDir"
    Private Const ReportUserFolderName As String = "user"
    Private Const GallanixCompanyColumnName As String = "CompanyNr"
    Private Const CompaniesTableName As String = "tblCompanies"
    Private Const CompanyName1ColumnName As String = "CompanyName1"
    Private Const CompanyName2ColumnName As String = "CompanyName2"
    ''' <summary>
    ''' Width of each company name column; a generated target name of up to 100 characters is split
    ''' across CompanyName1 and CompanyName2 at this length.
    ''' </summary>
    Private Const CompanyNameColumnLength As Integer = 50
    Private Const DbExpImpLogFolderName As String = "Log"
    Private Const DbExpImpLogFilePrefix As String = "DBExpImp"
    Private Const SystemParametersTableName As String = "tblSystemParameters"
    Private Const SystemParameterDataTableName As String = "tblSystemParameterData"
    Private Const KeyColumnName As String = "Key"
    Private Const SystemParameterDataParamKeyColumnName As String = "ParamKey"
    ''' <summary>
    ''' Tables without a company filter that are still carried in company dumps; on import they are
    ''' selected with LoadType.Create and kept out of the company-filtered selections.
    ''' </summary>
    Private ReadOnly AddIfMissingReferenceTables As HashSet(Of String) = New HashSet(Of String)(StringComparer.OrdinalIgnoreCase) From {
        "tblDocSource",
        "tblVeVaCodes"}

    ''' <summary>
    ''' Blocking export of the full database or of the dataflow's company, with report files
    ''' attached; any failure is rethrown as InvalidOperationException carrying the inner message.
    ''' </summary>
    Public Function ExecuteExport(dataflow As Dataflow, app As Api.Common.IApplication) As Boolean
        Try
            If dataflow Is Nothing Then
                Throw New ArgumentNullException(NameOf(dataflow))
            End If

            ' The log is configured before the request is built, so any failure while reading the
            ' schema or the report folder is written to the file named for this dump.
            ConfigureDbExpImpLog("Export", dataflow, ProductIdGallanix, True)

            Dim request As New Ixtelix.DBExpImp.Api.ExportRequest With {
                .Connection = CreateConnectionRequest(),
                .OutputFilePath = dataflow.FilePath,
                .Encryption = CreateEncryptionRequest(dataflow.Crypted),
                .Header = CreateHeaderRequest(dataflow, ProductIdGallanix, app)}

            ' For a full-database dump no table is added, so Tables stays empty; a company dump
            ' lists each company-scoped table filtered to the company's number plus the
            ' report-catalog tables. dataflow.Company must be set here.
            If Not dataflow.IsFullDatabase Then
                request.Tables.AddRange(CreateCurrentCompanyTableSelections(dataflow.Company.CompanyNr))
                request.Tables.AddRange(CreateUserReportTableSelections())
            End If
            ' Report files are attached in both modes; a full dump includes system reports, a
            ' company dump only non-system reports.
            AddReportExportContent(request.AdditionalContents, app, dataflow.IsFullDatabase)

            ' Blocks the calling thread until the export service finishes, with no progress
            ' reporter and no cancellation.
            Call New ExportService().ExecuteAsync(request, Nothing, CancellationToken.None).GetAwaiter().GetResult()
            Return True
        Catch ex As Exception
            Throw New InvalidOperationException($"ExportData - Error: {ex.Message}", ex)
        End Try
    End Function

    ''' <summary>
    ''' Exports only the system-module and parameter tables, unencrypted, under ProductIdGeneric;
    ''' since no dataflow is passed, the header carries no option code and no company data.
    ''' </summary>
    Public Function ExecuteExport(path As String, app As Api.Common.IApplication) As Boolean
        Try
            ConfigureDbExpImpLog("Export", path, ProductIdGeneric, False)

            Dim request As New Ixtelix.DBExpImp.Api.ExportRequest With {
                                    .Connection = CreateConnectionRequest(),
                                    .OutputFilePath = path,
                                    .Header = CreateHeaderRequest(Nothing, ProductIdGeneric, app)}
            ' A Nothing filter takes each table whole; these two names fix the content of every
            ' parameter dump.
            request.Tables.Add(New TableInfo("tblSystemModules", Nothing))
            request.Tables.Add(New TableInfo("tblSystemParameters", Nothing))

            Call New ExportService().ExecuteAsync(request, Nothing, CancellationToken.None).GetAwaiter().GetResult()
            Return True
        Catch ex As Exception
            Throw New InvalidOperationException($"ExportData - Error: {ex.Message}", ex)
        End Try
    End Function

    ''' <summary>
    ''' Blocking import; when skipShowDialog is False each request goes through the confirmation
    ''' dialog, otherwise it runs at once. otherProductId picks both the product the dump must carry
    ''' and the request path used.
    ''' </summary>
    Public Function ExecuteImport(dataflow As Dataflow, app As Api.Common.IApplication, Optional skipShowDialog As Boolean = False, Optional includeReports As Boolean = False, Optional otherProductId As Integer = ProductIdGallanix) As Boolean
        Try
            If dataflow Is Nothing Then
                Throw New ArgumentNullException(NameOf(dataflow))
            End If

            ConfigureDbExpImpLog("Import", dataflow, otherProductId, includeReports)

            ' The same connection-string password used on export is derived here, so an encrypted
            ' dump is read with the password of the connection the import runs against.
            Dim encryption = CreateEncryptionRequest(dataflow.Crypted)
            Dim dumpDetails = New DumpInspectionService().ReadInfoAsync(dataflow.FilePath, encryption, CancellationToken.None).GetAwaiter().GetResult()

            ' The product check comes before any request is built, so a parameter dump can't be
            ' imported as a company dump or the other way round.
            If Not IsExpectedProduct(dumpDetails.Header, otherProductId) Then
                Throw New InvalidOperationException("Die Dump-Datei ist für das ausgewählte Produkt nicht gültig.")
            End If

            ' Each request gets its own confirmation model built from the request's load type,
            ' integrity options and additional contents.
            For Each request In CreateImportRequests(dataflow, app, dumpDetails, includeReports, otherProductId)
                Dim confirmation = CreateImportConfirmationModel(dataflow, app, dumpDetails, request)
                ExecuteImportRequest(request, confirmation, skipShowDialog)
            Next

            Return True
        Catch ex As Exception
            ' This overload turns every failure into False, including a product mismatch or a
            ' rejected schema. The caller gets no message and no exception; the cause is
            ' written to the trace output.
            System.Diagnostics.Trace.TraceError($"ImportData - Error: {ex}")
            Return False
        End Try
    End Function

    ''' <summary>
    ''' The dialog runner receives the confirmation model; the headless path runs ImportService
    ''' directly and the model goes unused.
    ''' </summary>
    Private Function ExecuteImportRequest(request As ImportRequest, confirmation As ImportConfirmationModel, skipShowDialog As Boolean) As ImportResult
        If Not skipShowDialog Then
            Return New ImportUiRunner(New ImportService()).ExecuteAsync(request, confirmation, Nothing).GetAwaiter().GetResult()
        End If

        Return New ImportService().ExecuteAsync(request, Nothing, CancellationToken.None).GetAwaiter().GetResult()
    End Function

    Private Function CreateImportRequests(dataflow As Dataflow, app As Api.Common.IApplication, dumpInfo As DumpInfo, includeReports As Boolean, productId As Integer) As IEnumerable(Of ImportRequest)
        ' Every product other than GALLANIX takes this path. GetTargetCompanyNumber returns
        ' Nothing for those products.
        If productId <> ProductIdGallanix Then
            Return CreateLegacyImportRequests(dataflow, app, dumpInfo, includeReports, productId)
        End If

        ' The header is validated first because the schema check and the branch below both read
        ' OptionCode and the company fields without null checks.
        ValidateGallanixDumpHeader(dumpInfo.Header)
        ValidateGallanixDumpSchema(dataflow, app, dumpInfo)

        If dumpInfo.Header.OptionCode = GallanixFullDatabaseOptionCode Then
            Return {CreateFullDatabaseImportRequest(dataflow, app, includeReports)}
        End If

        Return CreateCompanyImportRequests(dataflow, app, dumpInfo, includeReports)
    End Function

    ''' <summary>
    ''' Builds one Replace request; for ProductIdGeneric it adds an orphan cleanup of parameter data
    ''' and constraint revalidation after import, and report content only when includeReports is
    ''' set.
    ''' </summary>
    Private Function CreateLegacyImportRequests(dataflow As Dataflow, app As Api.Common.IApplication, dumpInfo As DumpInfo, includeReports As Boolean, productId As Integer) As IEnumerable(Of ImportRequest)
        Dim targetCompanyNumber = GetTargetCompanyNumber(dataflow, app, dumpInfo.Header, productId)

        Dim request As ImportRequest = CreateBaseImportRequest(dataflow, LoadType.Replace)
        AddSystemParameterDataCleanup(request.ReferentialCleanups, productId)
        ApplySystemParameterImportIntegrity(request, productId)

        If targetCompanyNumber.HasValue Then
            request.Tables.AddRange(CreateImportTableSelections(dumpInfo.Tables.Select(Function(table) table.TableName), targetCompanyNumber.Value, LoadType.Replace, Nothing))
        End If
        If includeReports Then AddReportImportContent(request.AdditionalContents, app, True, True)

        Return {request}
    End Function

    ''' <summary>
    ''' A full-database request carries no table selections, only the Replace load type and, if
    ''' asked, the whole report folder with overwrite.
    ''' </summary>
    Private Function CreateFullDatabaseImportRequest(dataflow As Dataflow, app As Api.Common.IApplication, includeReports As Boolean) As ImportRequest
        Dim request As ImportRequest = CreateBaseImportRequest(dataflow, LoadType.Replace)
        If includeReports Then AddReportImportContent(request.AdditionalContents, app, True, True)

        Return request
    End Function

    ''' <summary>
    ''' Builds the single request for a company dump, either replacing the selected company's data
    ''' or inserting the dump as a new company under the next free number.
    ''' </summary>
    Private Function CreateCompanyImportRequests(dataflow As Dataflow, app As Api.Common.IApplication, dumpInfo As DumpInfo, includeReports As Boolean) As IEnumerable(Of ImportRequest)
        Dim targetCompanyNumber = GetTargetCompanyNumber(dataflow, app, dumpInfo.Header, ProductIdGallanix)

        If Not targetCompanyNumber.HasValue Then
            Throw New InvalidOperationException("Für den Mandantenimport fehlt der Zielmandant.")
        End If

        Dim tableNames = dumpInfo.Tables.Select(Function(table) table.TableName).ToList()
        ' A new company needs its company row from the dump, so a dump lacking tblCompanies is
        ' refused before anything is written.
        If dataflow.IsNewClient AndAlso Not tableNames.Contains(CompaniesTableName, StringComparer.OrdinalIgnoreCase) Then
            Throw New InvalidOperationException("Der Mandantendump enthält tblCompanies nicht und kann deshalb nicht als neuer Mandant importiert werden.")
        End If

        ' Insert for a new company, Replace for an existing one; CreateImportTableSelections turns
        ' Insert into Create for the report-catalog tables.
        Dim importLoadType As LoadType = If(dataflow.IsNewClient, LoadType.Insert, LoadType.Replace)
        ' A new company is named after the source company in the dump header, a replaced company
        ' keeps its current display name; both get a timestamped import suffix, so a replaced
        ' company is renamed on each import.
        Dim companyNameParts = CreateTargetCompanyNameParts(If(dataflow.IsNewClient, dumpInfo.Header.CompanyName, CreateCompanyDisplayName(dataflow.Company)))
        Dim request As ImportRequest = CreateBaseImportRequest(dataflow, importLoadType)
        request.Tables.AddRange(CreateReferenceTableSelections(tableNames))
        request.Tables.AddRange(CreateImportTableSelections(tableNames, targetCompanyNumber.Value, importLoadType, companyNameParts))
        ' Company imports restore only the user report folder, and overwrite existing files only
        ' when an existing company is replaced.
        If includeReports Then AddReportImportContent(request.AdditionalContents, app, False, Not dataflow.IsNewClient)

        Return {request}
    End Function

    ''' <summary>
    ''' Common request settings; SkipMissingTables is False, so the import service is not told to
    ''' skip tables absent from the target.
    ''' </summary>
    Private Function CreateBaseImportRequest(dataflow As Dataflow, loadType As LoadType) As ImportRequest
        Return New ImportRequest With {
            .Connection = CreateConnectionRequest(),
            .InputFilePath = dataflow.FilePath,
            .Encryption = CreateEncryptionRequest(dataflow.Crypted),
            .LoadType = loadType,
            .SkipMissingTables = False}
    End Function

    ''' <summary>
    ''' Fills the model shown by the import dialog: a description of the target, the database
    ''' connection plus every additional-content target folder, both schema versions, and a warning
    ''' when existing data is replaced.
    ''' </summary>
    Private Function CreateImportConfirmationModel(dataflow As Dataflow, app As Api.Common.IApplication, dumpInfo As DumpInfo, request As ImportRequest) As ImportConfirmationModel
        Dim model As New ImportConfirmationModel With {
            .Header = dumpInfo.Header,
            .TargetDescription = CreateImportTargetDescription(dataflow, dumpInfo.Header),
            .LoadType = request.LoadType,
            .RequiresExplicitConfirmation = RequiresExplicitImportConfirmation(dataflow, dumpInfo.Header),
            .IntegrityCheck = request.IntegrityCheck}
        ' The database connection is always listed first, whatever the dump's mode.
        model.TargetPaths.Add(New ImportTargetPath With {
            .DisplayName = GallanixFullDatabaseOptionCodeInfo,
            .TargetPath = CreateDatabaseTargetDescription()})
        For Each content As AdditionalContent In request.AdditionalContents
            If Not String.IsNullOrWhiteSpace(content.TargetPath) Then model.TargetPaths.Add(New ImportTargetPath With {
                .DisplayName = "Zusatzinhalt",
                .TargetPath = content.TargetPath})
        Next
        If dumpInfo.Header IsNot Nothing AndAlso Not String.IsNullOrWhiteSpace(dumpInfo.Header.DatabaseSchemaVersion) Then
            model.Information.Add($"Dump-DB-Schema-Version: {dumpInfo.Header.DatabaseSchemaVersion}")
        End If
        If app IsNot Nothing Then model.Information.Add($"Aktuelle DB-Schema-Version: {app.DBSchemaVersion}")
        ' Header?.OptionCode is Nothing for a missing header, the comparison then yields Nothing,
        ' and no warning is added.
        If dumpInfo.Header?.OptionCode = GallanixFullDatabaseOptionCode Then
            model.Warnings.Add("Der Import ersetzt die vollständige aktuelle Datenbank.")
        ElseIf dumpInfo.Header?.OptionCode = GallanixCompanyOptionCode AndAlso dataflow IsNot Nothing AndAlso Not dataflow.IsNewClient Then
            model.Warnings.Add("Der Import ersetzt die Daten des ausgewählten Zielmandanten.")
        End If

        Return model
    End Function

    ''' <summary>
    ''' The checks run in order, so a parameter dump is described before any option code is looked
    ''' at, and a new-company import wins over the selected company. Example: option code 2, not a
    ''' new client, company 5 named ACME gives "Mandant 5: ACME".
    ''' </summary>
    Private Function CreateImportTargetDescription(dataflow As Dataflow, header As DumpHeader) As String
        If header Is Nothing Then Return "Import"
        If header.ProductId = ProductIdGeneric Then Return "GALLANIX-Systemparameter"
        If header.OptionCode = GallanixFullDatabaseOptionCode Then Return "Vollständige GALLANIX-Datenbank"
        If header.OptionCode = GallanixCompanyOptionCode AndAlso dataflow IsNot Nothing AndAlso dataflow.IsNewClient Then Return $"Neuer Mandant aus ""{header.CompanyName}"""
        If header.OptionCode = GallanixCompanyOptionCode AndAlso dataflow?.Company IsNot Nothing Then Return $"Mandant {dataflow.Company.CompanyNr}: {CreateCompanyDisplayName(dataflow.Company)}"
        If header.OptionCode = GallanixCompanyOptionCode Then Return $"Mandant aus ""{header.CompanyName}"""

        Return header.ProductName
    End Function

    ''' <summary>
    ''' Only GALLANIX imports can require explicit confirmation: a full replacement, or replacing
    ''' an existing company. New-client inserts and parameter imports do not.
    ''' </summary>
    Private Function RequiresExplicitImportConfirmation(dataflow As Dataflow, header As DumpHeader) As Boolean
        If header Is Nothing OrElse header.ProductId <> ProductIdGallanix Then Return False
        If header.OptionCode = GallanixFullDatabaseOptionCode Then Return True
        Return header.OptionCode = GallanixCompanyOptionCode AndAlso dataflow IsNot Nothing AndAlso Not dataflow.IsNewClient
    End Function

    ''' <summary>
    ''' Names only the provider of the current connection, not the server or database.
    ''' </summary>
    Private Function CreateDatabaseTargetDescription() As String
        Return $"Aktuelle Datenbankverbindung ({GallanixDataSet.GetInstance.ProviderName})"
    End Function

    ''' <summary>
    ''' Only for ProductIdGeneric: after parameters are replaced, rows in tblSystemParameterData
    ''' whose ParamKey has no matching Key in tblSystemParameters are to be cleaned up as orphans.
    ''' </summary>
    Private Sub AddSystemParameterDataCleanup(cleanups As List(Of ReferentialCleanupRule), productId As Integer)
        If productId <> ProductIdGeneric Then Return
        cleanups.Add(New ReferentialCleanupRule With {
            .ChildTableName = SystemParameterDataTableName,
            .ChildColumnName = SystemParameterDataParamKeyColumnName,
            .ParentTableName = SystemParametersTableName,
            .ParentColumnName = KeyColumnName,
            .CleanupMode = ReferentialCleanupMode.OrphansWithoutParent})
    End Sub

    ''' <summary>
    ''' Only for ProductIdGeneric; the same options object is handed to the confirmation model.
    ''' </summary>
    Private Sub ApplySystemParameterImportIntegrity(request As ImportRequest, productId As Integer)
        If productId <> ProductIdGeneric Then Return

        request.IntegrityCheck = New ImportIntegrityCheckOptions With {
            .RevalidateConstraintsAfterImport = True}
    End Sub

    ''' <summary>
    ''' Overload for callers holding a dataflow; a null dataflow passes a Nothing path, so the file
    ''' name falls back to "Reports" or the product name.
    ''' </summary>
    Private Sub ConfigureDbExpImpLog(operationName As String, dataflow As Dataflow, productId As Integer, includeReports As Boolean)
        ConfigureDbExpImpLog(operationName, dataflow?.FilePath, productId, includeReports)
    End Sub

    ''' <summary>
    ''' Log files go to the common application-data folder under a fixed product subfolder and Log,
    ''' whichever operation runs.
    ''' </summary>
    Private Sub ConfigureDbExpImpLog(operationName As String, filePath As String, productId As Integer, includeReports As Boolean)
        Dim logFolder = Path.Combine(Environment.GetFolderPath(Environment.SpecialFolder.CommonApplicationData), "Ixtelix", ProductNameGallanix, DbExpImpLogFolderName)
        Dim logFileName = CreateDbExpImpLogFileName(operationName, filePath, productId, includeReports)
        DbExpImpLogConfiguration.ConfigureLogPath(logFolder, logFileName)
    End Sub

    ''' <summary>
    ''' Joins prefix, operation and one identifying part with underscores, dropping empty parts.
    ''' Example: Import of a file named "Kunde 7.dmp" gives "DBExpImp_Import_Kunde_7"; with no path
    ''' and no reports, product id 4 gives the product name with its space turned into an
    ''' underscore.
    ''' </summary>
    Private Function CreateDbExpImpLogFileName(operationName As String, filePath As String, productId As Integer, includeReports As Boolean) As String
        Dim parts As New List(Of String) From {DbExpImpLogFilePrefix,
                                               NormalizeLogFileNamePart(operationName)}
        Dim dumpFileName = Path.GetFileNameWithoutExtension(filePath)

        If Not String.IsNullOrWhiteSpace(dumpFileName) Then
            parts.Add(NormalizeLogFileNamePart(dumpFileName))
        ElseIf includeReports Then
            parts.Add("Reports")
        Else
            parts.Add(NormalizeLogFileNamePart(GetProductName(productId)))
        End If

        Return String.Join("_", parts.Where(Function(part) Not String.IsNullOrWhiteSpace(part)))
    End Function

    ''' <summary>
    ''' Replaces invalid file-name characters and whitespace with underscores after trimming;
    ''' returns Nothing for blank input.
    ''' </summary>
    Private Function NormalizeLogFileNamePart(value As String) As String
        If String.IsNullOrWhiteSpace(value) Then Return Nothing

        Dim invalidFileCharacters = New HashSet(Of Char)(Path.GetInvalidFileNameChars())
        Dim fileNamePart = New StringBuilder(value.Length)

        For Each character In value.Trim()
            If invalidFileCharacters.Contains(character) OrElse Char.IsWhiteSpace(character) Then
                fileNamePart.Append("_"c)
            Else
                fileNamePart.Append(character)
            End If
        Next

        ' Trimming underscores drops leading and trailing replacements, so a value made only of
        ' invalid characters turns into an empty string that the caller's filter removes.
        Return fileNamePart.ToString().Trim("_"c)
    End Function

    ''' <summary>
    ''' Builds a new, unopened DbConnection from the shared dataset's provider and connection string
    ''' on each call.
    ''' </summary>
    Private Function CreateConnectionRequest() As DbConnectionRequest
        Dim provider = GallanixDataSet.GetInstance.ProviderName
        Dim connection = CreateDbConnection(provider)
        ' Only SQL Server and ODBC reach this line, because CreateDbConnection throws for any
        ' other provider, so every non-SQL case is ODBC.
        Dim connectionType As DataBaseType = If(provider = ProviderName.Sql, DataBaseType.MSSqlServer, DataBaseType.Odbc)

        Return New DbConnectionRequest(connection, connectionType, provider)
    End Function

    Private Function CreateDbConnection(provider As ProviderName) As DbConnection
        Select Case provider
            Case ProviderName.Sql
                Return New System.Data.SqlClient.SqlConnection(GallanixDataSet.GetInstance.ConnectionString)
            Case ProviderName.Odbc
                Return New System.Data.Odbc.OdbcConnection(GallanixDataSet.GetInstance.ConnectionString)
            Case Else
                Throw New InvalidOperationException("Der Datenbankprovider wird vom Export/Import nicht unterstützt.")
        End Select
    End Function

    ''' <summary>
    ''' Returns Nothing for an unencrypted dump; otherwise the password is the one in the current
    ''' connection string, not a user-entered value.
    ''' </summary>
    Private Function CreateEncryptionRequest(crypted As Boolean) As EncryptionRequest
        If Not crypted Then Return Nothing
        Dim connectionStringHelper As New DbConnectionStringHelper(GallanixDataSet.GetInstance.ProviderName) With {.ConnectionString = GallanixDataSet.GetInstance.ConnectionString}

        Return New EncryptionRequest With {.Password = connectionStringHelper.Password}
    End Function

    ''' <summary>
    ''' app must not be Nothing because its schema version is written into the header; ExportDate is
    ''' local time.
    ''' </summary>
    Private Function CreateHeaderRequest(dataflow As Dataflow, productId As Integer, app As Api.Common.IApplication) As DumpHeaderRequest
        Dim header As New DumpHeaderRequest With {
                        .ProductId = productId,
                        .ProductName = GetProductName(productId),
                        .DatabaseSchemaVersion = app.DBSchemaVersion.ToString,
                        .ApplicationVersion = ReadApplicationFileVersion(),
                        .ExportDate = DateTime.Now}

        ' A dataflow with a company and not in full mode makes a company dump; otherwise
        ' ProductIdGallanix gets the full-database code and ProductIdGeneric gets no option code
        ' at all.
        If dataflow IsNot Nothing AndAlso Not dataflow.IsFullDatabase AndAlso dataflow.Company IsNot Nothing Then
            header.OptionCode = GallanixCompanyOptionCode
            header.OptionCodeInfo = GallanixCompanyOptionCodeInfo
            header.CompanyNumber = dataflow.Company.CompanyNr
            header.CompanyName = CreateCompanyDisplayName(dataflow.Company)
        ElseIf productId = ProductIdGallanix Then
            header.OptionCode = GallanixFullDatabaseOptionCode
            header.OptionCodeInfo = GallanixFullDatabaseOptionCodeInfo
        End If

        Return header
    End Function

    ''' <summary>
    ''' Unknown ids fall back to their decimal text, so a log-file name part is still produced.
    ''' </summary>
    Private Function GetProductName(productId As Integer) As String
        Select Case productId
            Case ProductIdGallanix
                Return ProductNameGallanix
            Case ProductIdGeneric
                Return ProductNameGeneric
            Case Else
                Return productId.ToString()
        End Select
    End Function

    ''' <summary>
    ''' A missing header counts as a mismatch, so unreadable dumps are refused by the product check.
    ''' </summary>
    Private Function IsExpectedProduct(header As DumpHeader, expectedProductId As Integer) As Boolean
        If header Is Nothing Then Return False

        Return header.ProductId = expectedProductId
    End Function

    ''' <summary>
    ''' Returns Nothing unless this is a ProductIdGallanix company dump; a new client gets the next
    ''' position number from the company list, otherwise the selected company's number is used.
    ''' </summary>
    Private Function GetTargetCompanyNumber(dataflow As Dataflow, app As Api.Common.IApplication, header As DumpHeader, productId As Integer) As Integer?
        If productId <> ProductIdGallanix Then Return Nothing
        If header Is Nothing OrElse header.OptionCode <> GallanixCompanyOptionCode Then Return Nothing
        ' GetNextPosNr is called on the result of TryCast, so the company list must be a
        ' Base.Companies instance.
        If dataflow.IsNewClient Then Return TryCast(app.BaseDataManager.Companies, Base.Companies).GetNextPosNr()
        If dataflow.Company Is Nothing Then Return Nothing

        Return dataflow.Company.CompanyNr
    End Function

    ''' <summary>
    ''' Export selection: every company-scoped table of the live schema, sorted by name, each
    ''' filtered to companyNumber; reference tables get a Nothing filter because they have no
    ''' CompanyNr column.
    ''' </summary>
    Private Function CreateCurrentCompanyTableSelections(companyNumber As Integer) As IEnumerable(Of TableInfo)
        Dim columns = ReadTableColumns()

        Dim companyTables = CreateKnownCompanyImportTableNames(columns)

        Dim tables As New List(Of TableInfo)
        For Each table As String In companyTables.OrderBy(Function(name) name)
            tables.Add(New TableInfo(table, CreateCompanyWhereCondition(columns, table, companyNumber)))
        Next
        Return tables
    End Function

    ''' <summary>
    ''' The known set is every live table with a CompanyNr column plus each reference table that
    ''' exists in the live schema, all compared case-insensitively.
    ''' </summary>
    Private Function CreateKnownCompanyImportTableNames(columns As Dictionary(Of String, HashSet(Of String))) As HashSet(Of String)
        Dim companyTables As New HashSet(Of String)(StringComparer.OrdinalIgnoreCase)
        If columns Is Nothing Then Return companyTables

        For Each entry As KeyValuePair(Of String, HashSet(Of String)) In columns
            If HasCompanyColumn(entry.Value) Then companyTables.Add(entry.Key)
        Next

        For Each tableName As String In AddIfMissingReferenceTables
            If columns.ContainsKey(tableName) Then companyTables.Add(tableName)
        Next

        Return companyTables
    End Function

    ''' <summary>
    ''' Keeps the dump tables that the live schema knows as company or reference tables, skipping
    ''' blanks and tables with the report-server prefix; used only by the schema check.
    ''' </summary>
    Private Function FindImportableCompanyDumpTables(tableNames As IEnumerable(Of String), columns As Dictionary(Of String, HashSet(Of String))) As HashSet(Of String)
        Dim importableTables = CreateKnownCompanyImportTableNames(columns)
        Dim dumpTables As New HashSet(Of String)(StringComparer.OrdinalIgnoreCase)

        If tableNames Is Nothing Then Return dumpTables

        For Each tableName As String In tableNames
            If String.IsNullOrWhiteSpace(tableName) Then Continue For
            If IsReportServerTable(tableName) Then Continue For
            If importableTables.Contains(tableName) Then dumpTables.Add(tableName)
        Next

        Return dumpTables
    End Function

    ''' <summary>
    ''' For each dump table that has CompanyNr in the live schema, the import is scoped to the
    ''' target company and CompanyNr is forced to the target number. Example: a dump from company 2
    ''' imported as new client 7 gets the filter "[CompanyNr] = 7" and a CompanyNr value of 7.
    ''' </summary>
    Private Function CreateImportTableSelections(tableNames As IEnumerable(Of String), companyNumber As Integer, loadType As LoadType, companyNameParts As Tuple(Of String, String)) As IEnumerable(Of TableInfo)
        Dim columns = ReadTableColumns()
        Dim dumpTables As New HashSet(Of String)(tableNames.Where(Function(name) Not String.IsNullOrWhiteSpace(name)), StringComparer.OrdinalIgnoreCase)
        Dim tables As New List(Of TableInfo)
        For Each tableName As String In dumpTables
            If String.IsNullOrWhiteSpace(tableName) Then Continue For
            ' Reference tables are skipped here because CreateReferenceTableSelections adds them
            ' with their own load type.
            If AddIfMissingReferenceTables.Contains(tableName) Then Continue For
            If IsReportServerTable(tableName) Then Continue For
            ' Dump tables unknown to the live schema, or lacking CompanyNr there, are left out of
            ' the selection.
            If Not HasCompanyColumn(columns, tableName) Then Continue For

            Dim table = New TableInfo(tableName, CreateCompanyWhereCondition(columns, tableName, companyNumber))
            ' Both the number and, for tblCompanies, the two name columns are overridden with
            ' import values so rows land under the target company with the generated name.
            AddCompanyImportValue(table, columns, companyNumber)
            AddCompanyNameImportValues(table, columns, companyNameParts)
            tables.Add(table)
        Next

        ' Insert is turned into Create for report-catalog tables; Replace is passed through
        ' unchanged.
        Dim reportLoadType As LoadType = If(loadType = LoadType.Insert, LoadType.Create, loadType)
        tables.AddRange(CreateUserReportImportTableSelections(dumpTables, reportLoadType))
        Return tables
    End Function

    ''' <summary>
    ''' Adds each reference table found both in the dump and in the live schema, unfiltered and with
    ''' LoadType.Create whatever the request's load type.
    ''' </summary>
    Private Function CreateReferenceTableSelections(tableNames As IEnumerable(Of String)) As IEnumerable(Of TableInfo)
        Dim columns = ReadTableColumns()
        Dim dumpTables As New HashSet(Of String)(tableNames.Where(Function(name) Not String.IsNullOrWhiteSpace(name)), StringComparer.OrdinalIgnoreCase)
        Dim tables As New List(Of TableInfo)
        For Each tableName As String In AddIfMissingReferenceTables
            If dumpTables.Contains(tableName) AndAlso columns.ContainsKey(tableName) Then tables.Add(New TableInfo(tableName, Nothing) With {.LoadType = LoadType.Create})
        Next
        Return tables
    End Function

    ''' <summary>
    ''' Returns Nothing for tables without CompanyNr, which leaves such tables unfiltered. Example:
    ''' number 12 gives "[CompanyNr] = 12".
    ''' </summary>
    Private Function CreateCompanyWhereCondition(columns As Dictionary(Of String, HashSet(Of String)), tableName As String, companyNumber As Integer) As String
        If Not HasCompanyColumn(columns, tableName) Then Return Nothing
        Return $"[{GallanixCompanyColumnName}] = {companyNumber}"
    End Function

    ''' <summary>
    ''' Skipped for tables without CompanyNr, so tables without that column keep their dumped
    ''' values.
    ''' </summary>
    Private Sub AddCompanyImportValue(table As TableInfo, columns As Dictionary(Of String, HashSet(Of String)), companyNumber As Integer)
        If Not HasCompanyColumn(columns, table.TableName) Then Return

        table.ImportValues.Add(New ImportValue With {
            .ColumnName = GallanixCompanyColumnName,
            .Value = companyNumber})
    End Sub

    ''' <summary>
    ''' Applies only to tblCompanies and only when name parts were passed; each part is set only if
    ''' its column exists in the live table.
    ''' </summary>
    Private Sub AddCompanyNameImportValues(table As TableInfo, columns As Dictionary(Of String, HashSet(Of String)), companyNameParts As Tuple(Of String, String))
        If companyNameParts Is Nothing Then Return
        If Not String.Equals(table.TableName, CompaniesTableName, StringComparison.OrdinalIgnoreCase) Then Return

        Dim columnNames As HashSet(Of String) = Nothing
        If Not columns.TryGetValue(table.TableName, columnNames) Then Return

        If columnNames.Contains(CompanyName1ColumnName) Then
            table.ImportValues.Add(New ImportValue With {
                .ColumnName = CompanyName1ColumnName,
                .Value = companyNameParts.Item1})
        End If

        If columnNames.Contains(CompanyName2ColumnName) Then
            table.ImportValues.Add(New ImportValue With {
                .ColumnName = CompanyName2ColumnName,
                .Value = companyNameParts.Item2})
        End If
    End Sub

    ''' <summary>
    ''' Table and column names are matched case-insensitively because ReadTableColumns builds its
    ''' sets with OrdinalIgnoreCase.
    ''' </summary>
    Private Function HasCompanyColumn(columns As Dictionary(Of String, HashSet(Of String)), tableName As String) As Boolean
        Dim tableColumns As HashSet(Of String) = Nothing
        If Not columns.TryGetValue(tableName, tableColumns) Then Return False

        Return HasCompanyColumn(tableColumns)
    End Function

    Private Function HasCompanyColumn(columns As HashSet(Of String)) As Boolean
        Return columns.Contains(GallanixCompanyColumnName)
    End Function

    ''' <summary>
    ''' Reads every base-table column outside the sys and INFORMATION_SCHEMA schemas into a map of
    ''' table name to column names; tables with the same name in different schemas share one entry.
    ''' </summary>
    Private Function ReadTableColumns() As Dictionary(Of String, HashSet(Of String))
        Dim columns As New Dictionary(Of String, HashSet(Of String))(StringComparer.OrdinalIgnoreCase)

        ' Opens its own connection each time; a company import reads the schema several times,
        ' once per caller.
        Using connection As DbConnection = CreateDbConnection(GallanixDataSet.GetInstance.ProviderName)
            connection.Open()
            Using command As DbCommand = connection.CreateCommand()
                'Declare the SQL statement that you want to execute:
                command.CommandText = "SELECT c.TABLE_NAME, c.COLUMN_NAME FROM INFORMATION_SCHEMA.COLUMNS c INNER JOIN INFORMATION_SCHEMA.TABLES t ON c.TABLE_SCHEMA = t.TABLE_SCHEMA AND c.TABLE_NAME = t.TABLE_NAME WHERE c.TABLE_SCHEMA NOT IN ('sys', 'INFORMATION_SCHEMA') AND t.TABLE_TYPE = 'BASE TABLE'"

                'Execute:
                Using reader As DbDataReader = command.ExecuteReader()
                    While reader.Read()
                        Dim tableName = Convert.ToString(reader("TABLE_NAME"))
                        Dim columnName = Convert.ToString(reader("COLUMN_NAME"))
                        ' Rows with a blank table or column name are skipped so they add no empty
                        ' keys.
                        If String.IsNullOrWhiteSpace(tableName) OrElse String.IsNullOrWhiteSpace(columnName) Then Continue While

                        Dim tableColumns As HashSet(Of String) = Nothing
                        If Not columns.TryGetValue(tableName, tableColumns) Then
                            tableColumns = New HashSet(Of String)(StringComparer.OrdinalIgnoreCase)
                            columns.Add(tableName, tableColumns)
                        End If
                        tableColumns.Add(columnName)
                    End While

                End Using

            End Using
        End Using

        Return columns
    End Function

    Private Function ReadRelatedTableNames(tableNames As IEnumerable(Of String)) As IEnumerable(Of String)
        Dim tables As New HashSet(Of String)(tableNames, StringComparer.OrdinalIgnoreCase)
        Dim relatedTables As New HashSet(Of String)(StringComparer.OrdinalIgnoreCase)
        If tables.Count = 0 Then Return relatedTables

        Using connection As DbConnection = CreateDbConnection(GallanixDataSet.GetInstance.ProviderName)
            connection.Open()
            Using command As DbCommand = connection.CreateCommand()
                command.CommandText = "SELECT OBJECT_NAME(f.parent_object_id) AS FK_TABLE_NAME, OBJECT_NAME(f.referenced_object_id) AS PK_TABLE_NAME FROM sys.foreign_keys f"

                Using reader As DbDataReader = command.ExecuteReader()
                    While reader.Read()
                        Dim fkTableName = Convert.ToString(reader("FK_TABLE_NAME"))
                        Dim pkTableName = Convert.ToString(reader("PK_TABLE_NAME"))

                        If tables.Contains(fkTableName) AndAlso Not String.IsNullOrWhiteSpace(pkTableName) Then relatedTables.Add(pkTableName)
                        If tables.Contains(pkTableName) AndAlso Not String.IsNullOrWhiteSpace(fkTableName) Then relatedTables.Add(fkTableName)
                    End While
                End Using
            End Using
        End Using

        Return relatedTables
    End Function

    ''' <summary>
    ''' The report tables come from the DBExpImp table catalog rather than from the live schema, so
    ''' they are exported without a company filter.
    ''' </summary>
    Private Function CreateUserReportTableSelections() As IEnumerable(Of TableInfo)
        Return TableCatalog.CreateTables(ExportMode.Gallanix)
    End Function

    ''' <summary>
    ''' Takes the catalog's import tables that are also in the dump and sets each to the given load
    ''' type on top of the one passed to the catalog.
    ''' </summary>
    Private Function CreateUserReportImportTableSelections(dumpTables As HashSet(Of String), loadType As LoadType) As IEnumerable(Of TableInfo)
        Dim tables = TableCatalog.CreateImportTables(ExportMode.Gallanix, loadType) _
            .Where(Function(table) dumpTables.Contains(table.TableName)) _
            .ToList()

        For Each table As TableInfo In tables
            table.LoadType = loadType
        Next

        Return tables
    End Function

    ''' <summary>
    ''' Tables whose names start with tblAS, in any case, count as report-server tables and are kept
    ''' out of company selections.
    ''' </summary>
    Private Function IsReportServerTable(tableName As String) As Boolean
        Return tableName IsNot Nothing AndAlso tableName.StartsWith("tblAS", StringComparison.OrdinalIgnoreCase)
    End Function

    ''' <summary>
    ''' Without a report server of the expected type no report files are exported; with one, a blank
    ''' or missing report root throws and stops the export.
    ''' </summary>
    Private Sub AddReportExportContent(contents As List(Of AdditionalContent), app As Api.Common.IApplication, isFullDatabase As Boolean)
        ' IApplication hands the report server over as Object.
        Dim reportServer = TryCast(app?.ReportServer, Ixtelix.ReportServer.Api.ReportServerManager)
        If reportServer Is Nothing Then Return
        If String.IsNullOrWhiteSpace(reportServer.ReportPath) Then Throw New InvalidOperationException("Der Report-Root-Pfad fehlt.")
        If Not Directory.Exists(reportServer.ReportPath) Then Throw New DirectoryNotFoundException($"Das Report-Root-Verzeichnis wurde nicht gefunden: {reportServer.ReportPath}")

        Dim reportFiles As New List(Of ReportFile)
        For Each report In reportServer.Reports
            ' A full-database export takes every report; a company export takes only non-system
            ' reports.
            If isFullDatabase OrElse Not report.SystemReport Then reportFiles.Add(ReportFile.FromReport(report, reportServer.ReportPath))
        Next
        contents.AddRange(AdditionalContentFactory.CreateForExport(reportFiles))
    End Sub

    Private Sub AddReportImportContent(contents As List(Of AdditionalContent), app As Api.Common.IApplication, isFullDatabase As Boolean, overwriteExisting As Boolean)
        Dim reportServer = TryCast(app?.ReportServer, Ixtelix.ReportServer.Api.ReportServerManager)
        ' Unlike export, a missing report path skips report import silently; a blank path still
        ' continues.
        If reportServer?.ReportPath Is Nothing Then Return

        Dim targetPath As String = If(isFullDatabase, reportServer.ReportPath, Path.Combine(reportServer.ReportPath, ReportUserFolderName))
        contents.Add(New AdditionalContent With {
            .TargetPath = targetPath,
            .ArchivePath = If(isFullDatabase, ReportArchivePath, Path.Combine(ReportArchivePath, ReportUserFolderName)),
            .IncludeSubdirectories = True,
            .OverwriteExisting = overwriteExisting})
    End Sub

    ''' <summary>
    ''' Header rules for ProductIdGallanix dumps: the header must exist, the option code must be one
    ''' of the two known codes, and a company dump needs both a source company number and a
    ''' non-blank company name.
    ''' </summary>
    Private Sub ValidateGallanixDumpHeader(header As DumpHeader)
        If header Is Nothing Then Throw New InvalidOperationException("Der Dump enthält keinen gültigen Header.")
        If header.OptionCode <> GallanixFullDatabaseOptionCode AndAlso header.OptionCode <> GallanixCompanyOptionCode Then Throw New InvalidOperationException("Der Dump enthält einen unbekannten OptionCode.")
        If header.OptionCode = GallanixCompanyOptionCode AndAlso Not header.CompanyNumber.HasValue Then Throw New InvalidOperationException("Der Mandantendump enthält keine Quell-Mandantennummer.")
        If header.OptionCode = GallanixCompanyOptionCode AndAlso String.IsNullOrWhiteSpace(header.CompanyName) Then Throw New InvalidOperationException("Der Mandantendump enthält keinen Mandantennamen.")
    End Sub

    ''' <summary>
    ''' A company dump must also contain at least one table that the live schema knows as
    ''' company-scoped or reference.
    ''' </summary>
    Private Sub ValidateGallanixDumpSchema(dataflow As Dataflow, app As Api.Common.IApplication, dumpInfo As DumpInfo)
        ValidateGallanixDumpSchemaVersion(app, dumpInfo.Header)

        If dumpInfo.Header.OptionCode = GallanixCompanyOptionCode Then ValidateCompanyDumpTableNames(dumpInfo.Tables.Select(Function(table) table.TableName), ReadTableColumns())
    End Sub

    ''' <summary>
    ''' A missing or non-numeric schema version is accepted without a check; only a dump newer than
    ''' the running application is refused. Example: dump version 12 against version 11 throws,
    ''' version 10 passes.
    ''' </summary>
    Private Sub ValidateGallanixDumpSchemaVersion(app As Api.Common.IApplication, header As DumpHeader)
        Dim schemaVersion As Integer
        If header Is Nothing OrElse Not Integer.TryParse(header.DatabaseSchemaVersion, schemaVersion) Then Return

        If schemaVersion > app.DBSchemaVersion Then Throw New InvalidOperationException($"Der Dump verwendet DB-Schema-Version {schemaVersion}; unterstützt wird höchstens Version {app.DBSchemaVersion}.")
    End Sub

    ''' <summary>
    ''' Counts reference tables as well, so a dump holding only a reference table passes this check.
    ''' </summary>
    Private Sub ValidateCompanyDumpTableNames(tableNames As IEnumerable(Of String), columns As Dictionary(Of String, HashSet(Of String)))
        Dim companyTables = FindImportableCompanyDumpTables(tableNames, columns)

        If companyTables.Count <= 0 Then Throw New InvalidOperationException("Der Mandantendump enthält keine bekannte Tabelle mit CompanyNr.")
    End Sub

    ''' <summary>
    ''' Joins the trimmed, non-blank name parts with one space; a company with only CompanyName1
    ''' "ACME" gives "ACME", both parts blank give an empty string.
    ''' </summary>
    Private Function CreateCompanyDisplayName(company As Base.Company) As String
        If company Is Nothing Then Return Nothing

        Dim companyName = {company.CompanyName1, company.CompanyName2}.Where(Function(part) Not String.IsNullOrWhiteSpace(part)).Select(Function(part) part.Trim())
        Return String.Join(" ", companyName)
    End Function

    ''' <summary>
    ''' Splits the generated name at 50 characters: a 73-character name gives 50 characters in the
    ''' first part and 23 in the second; a name of up to 50 leaves the second part empty.
    ''' </summary>
    Private Function CreateTargetCompanyNameParts(sourceCompanyName As String) As Tuple(Of String, String)
        Dim importedCompanyName = CreateTargetCompanyName(sourceCompanyName)
        Dim companyName1 = Left(importedCompanyName, CompanyNameColumnLength)
        ' The generated name is at most 100 characters, so the second part never exceeds 50.
        Dim companyName2 = If(importedCompanyName.Length > CompanyNameColumnLength, importedCompanyName.Substring(CompanyNameColumnLength), String.Empty)
        If companyName2.Length > CompanyNameColumnLength Then companyName2 = Left(companyName2, CompanyNameColumnLength)

        Return Tuple.Create(companyName1, companyName2)
    End Function

    ''' <summary>
    ''' Uses the local time of the call, so two imports in the same minute produce the same suffix.
    ''' </summary>
    Private Function CreateTargetCompanyName(sourceCompanyName As String) As String
        Return CreateTargetCompanyName(sourceCompanyName, DateTime.Now)
    End Function

    ''' <summary>
    ''' Appends " - Imp " and a minute-precise timestamp, 23 characters together, to the trimmed
    ''' source name. A null source gives just the suffix.
    ''' </summary>
    Private Function CreateTargetCompanyName(sourceCompanyName As String, importTimestamp As DateTime) As String
        Dim importedAt = " - Imp " & importTimestamp.ToString("dd.MM.yyyy HH:mm")
        Dim companyName = (If(sourceCompanyName, String.Empty)).Trim()
        ' An earlier import suffix at the end is stripped first, so re-importing a dump made from
        ' an imported company replaces the suffix instead of stacking another one.
        companyName = Regex.Replace(companyName, "\s-\sImp\s\d{2}\.\d{2}\.\d{4}\s\d{2}:\d{2}$", "", RegexOptions.CultureInvariant)

        ' Keeps the total at 100 characters; a 90-character name is cut to 77 so the suffix fits
        ' exactly.
        If companyName.Length + importedAt.Length > 100 Then companyName = Left(companyName, 100 - importedAt.Length)

        Return (companyName & importedAt).Trim()
    End Function

    ''' <summary>
    ''' Reads the file version of the entry assembly, falling back to this assembly when the entry
    ''' location is empty; returns Nothing when no file can be found.
    ''' </summary>
    Private Function ReadApplicationFileVersion() As String
        Dim assemblyPath = Assembly.GetEntryAssembly()?.Location
        If String.IsNullOrWhiteSpace(assemblyPath) Then assemblyPath = Assembly.GetExecutingAssembly().Location
        If String.IsNullOrWhiteSpace(assemblyPath) OrElse Not File.Exists(assemblyPath) Then Return Nothing

        Return FileVersionInfo.GetVersionInfo(assemblyPath).FileVersion
    End Function

    ''' <summary>
    ''' Builds the same request as the blocking full or company export, then runs it through the
    ''' export UI runner with the given owner window and no completion messages.
    ''' </summary>
    Public Async Function ExecuteExportAsync(dataflow As Dataflow, app As Api.Common.IApplication, Optional owner As Window = Nothing) As Task(Of Boolean)
        Try
            If dataflow Is Nothing Then
                Throw New ArgumentNullException(NameOf(dataflow))
            End If

            ConfigureDbExpImpLog("Export", dataflow, ProductIdGallanix, True)

            Dim request As New Ixtelix.DBExpImp.Api.ExportRequest With {
                .Connection = CreateConnectionRequest(),
                .OutputFilePath = dataflow.FilePath,
                .Encryption = CreateEncryptionRequest(dataflow.Crypted),
                .Header = CreateHeaderRequest(dataflow, ProductIdGallanix, app)}

            If Not dataflow.IsFullDatabase Then
                request.Tables.AddRange(CreateCurrentCompanyTableSelections(dataflow.Company.CompanyNr))
                request.Tables.AddRange(CreateUserReportTableSelections())
            End If
            AddReportExportContent(request.AdditionalContents, app, dataflow.IsFullDatabase)

            Await New ExportUiRunner(New ExportService()).ExecuteWithoutCompletionMessagesAsync(request, owner)
            Return True
        Catch ex As Exception
            Throw New InvalidOperationException($"ExportData - Error: {ex.Message}", ex)
        End Try
    End Function

    ''' <summary>
    ''' Asynchronous import that always shows the confirmation dialog, with the same product check
    ''' and request building as the blocking overload.
    ''' </summary>
    Public Async Function ExecuteImportAsync(dataflow As Dataflow, app As Api.Common.IApplication, Optional owner As Window = Nothing, Optional includeReports As Boolean = False, Optional otherProductId As Integer = ProductIdGallanix) As Task(Of Boolean)
        Try
            If dataflow Is Nothing Then
                Throw New ArgumentNullException(NameOf(dataflow))
            End If

            ConfigureDbExpImpLog("Import", dataflow, otherProductId, includeReports)

            Dim encryption = CreateEncryptionRequest(dataflow.Crypted)
            Dim dumpDetails = Await New DumpInspectionService().ReadInfoAsync(dataflow.FilePath, encryption, CancellationToken.None)

            If Not IsExpectedProduct(dumpDetails.Header, otherProductId) Then
                Throw New InvalidOperationException("Die Dump-Datei ist für das ausgewählte Produkt nicht gültig.")
            End If

            For Each request In CreateImportRequests(dataflow, app, dumpDetails, includeReports, otherProductId)
                Dim confirmation = CreateImportConfirmationModel(dataflow, app, dumpDetails, request)
                ' Requests are awaited one after another, so a failing request stops the rest.
                Await New ImportUiRunner(New ImportService()).ExecuteAsync(request, confirmation, owner)
            Next

            Return True
        Catch ex As Exception
            ' Every failure, a product mismatch or refused schema included, is rethrown with the
            ' same invalid-data message; the actual cause stays only in the inner exception.
            Throw New InvalidOperationException("Die Datei enthält keine gültigen Daten und kann daher nicht eingelesen werden.", ex)
        End Try
    End Function

End Module
