' Bundles ReportServer export and import behind two calls for the shell's menus and dialogs.
' Export builds a request from the configuration and hands it to the export runner. Import first
' reads the dump's info. It checks the header, the expected mode, the expected tables and the
' additional contents, and writes the detected mode back into the configuration. It then builds
' the request and a confirmation model, runs the import runner with both, and passes the outcome
' to the post-processor. The steps must keep this order because later ones read what earlier ones
' wrote into the configuration.
Imports System.Threading
Imports System.Threading.Tasks
Imports System.Windows
Imports Ixtelix.DBExpImp.Api
Imports Ixtelix.DBExpImp.UI

''' <summary>
''' Stabile Integrationsfassade zwischen dem ReportServer-Shell-Projekt und der
''' eigenständigen Ixtelix.DBExpImp-Export- und Importlogik.
''' </summary>
''' <remarks>
''' Kapselt Request-Konventionen, API-Aufrufe, UI-Bestätigungen, Ergebnisse sowie
''' ReportServer-Post-Import-Hooks zu einer festen Schnittstelle.
''' Dadurch müssen Menü-/Dialogcode des Shell-Projekts keine ExportUiRunner,
''' ImportUiRunner, ExportResult oder ImportResult direkt orchestrieren.
''' </remarks>
Public NotInheritable Class DbExpImpIntegration
	''' <summary>
	''' The collaborators are held as delegates plus one post-processor, so each step can be
	''' replaced; the constructor ensures none of them is Nothing.
	''' </summary>
	Private ReadOnly _exportRunner As Func(Of ExportRequest, Window, Task(Of ExportResult))
	Private ReadOnly _importRunner As Func(Of ImportRequest, ImportConfirmationModel, Window, Task(Of ImportResult))
	Private ReadOnly _infoReader As Func(Of String, Task(Of DumpInfo))
	Private ReadOnly _postProcessor As ImportPostProcessor

	''' <summary>
	''' In the default wiring, every export or import call creates a fresh UI runner around a new
	''' service, and the info reader inspects the dump without cancellation.
	''' </summary>
	Public Sub New()
		Me.New(
			Function(request, owner) New ExportUiRunner(New ExportService()).ExecuteAsync(request, owner),
			Function(request, confirmation, owner) New ImportUiRunner(New ImportService()).ExecuteAsync(request, confirmation, owner),
			Function(dumpFilePath) New DumpInspectionService().ReadInfoAsync(dumpFilePath, Nothing, CancellationToken.None),
			New ImportPostProcessor())
	End Sub

	''' <summary>
	''' Callers can supply their own runners, reader and post-processor; any Nothing argument throws
	''' ArgumentNullException.
	''' </summary>
	Public Sub New(exportRunner As Func(Of ExportRequest, Window, Task(Of ExportResult)),
	               importRunner As Func(Of ImportRequest, ImportConfirmationModel, Window, Task(Of ImportResult)),
	               infoReader As Func(Of String, Task(Of DumpInfo)),
	               postProcessor As ImportPostProcessor)
		If exportRunner Is Nothing Then Throw New ArgumentNullException(NameOf(exportRunner))
		If importRunner Is Nothing Then Throw New ArgumentNullException(NameOf(importRunner))
		If infoReader Is Nothing Then Throw New ArgumentNullException(NameOf(infoReader))
		If postProcessor Is Nothing Then Throw New ArgumentNullException(NameOf(postProcessor))

		_exportRunner = exportRunner
		_importRunner = importRunner
		_infoReader = infoReader
		_postProcessor = postProcessor
	End Sub

	''' <summary>
	''' Export has no header check and no post-processing: the configuration becomes a request, and
	''' the runner's task is returned unchanged.
	''' </summary>
	Public Function ExportAsync(configuration As ExportConfiguration, owner As Window) As Task(Of ExportResult)
		Dim request As ExportRequest = New ExportRequestBuilder().CreateRequest(configuration)
		Return _exportRunner.Invoke(request, owner)
	End Function

	''' <summary>
	''' The mode read from the dump header, not one chosen by the caller, becomes configuration.Mode
	''' before the request and the confirmation are built, because the confirmation's mode line and
	''' overwrite text both read it.
	''' </summary>
	Public Async Function ImportAsync(configuration As ImportConfiguration, owner As Window) As Task(Of RptSrvImportResult)
		If configuration Is Nothing Then Throw New ArgumentNullException(NameOf(configuration))

		' ConfigureAwait(True) resumes on the captured context, so in a WPF app the later steps
		' and the runner, which receives the owner window, continue on the UI thread.
		Dim validation As DumpHeaderValidationResult = Await ValidateImportInfoAsync(configuration).ConfigureAwait(True)
		configuration.Mode = validation.Mode
		' The request is built only after validation, so that additional contents added to the
		' configuration from the dump are already there.
		Dim request As ImportRequest = New ImportRequestBuilder().CreateRequest(configuration)
		Dim confirmation As ImportConfirmationModel = CreateImportConfirmation(configuration, request, validation.Header, validation.Warnings)
		Dim result As ImportResult = Await _importRunner.Invoke(request, confirmation, owner).ConfigureAwait(True)
		' The post-processor's return value is what the caller gets; it receives the raw import
		' result, the request, and the configuration's root group fixer and report file verifier.
		Return _postProcessor.CompleteImport(result, request, configuration.RootGroupFixer, configuration.ReportFileVerifier)
	End Function

	''' <summary>
	''' Validate returns no header, so the result is rebuilt with dumpInfo.Header and a copy of its
	''' warnings, extended by the additional-content warning. Checks run as header, expected mode,
	''' expected tables, then additional contents, and a failed check throws before the import
	''' runner is reached.
	''' </summary>
	Private Async Function ValidateImportInfoAsync(configuration As ImportConfiguration) As Task(Of DumpHeaderValidationResult)
		Dim dumpInfo As DumpInfo = Await _infoReader.Invoke(configuration.InputFilePath).ConfigureAwait(True)
		If dumpInfo Is Nothing Then Throw New InvalidOperationException("Die Dump-Inspektion hat keine DumpInfo geliefert.")
		Dim validation As DumpHeaderValidationResult = DumpHeaderValidator.Validate(
			dumpInfo.Header,
			configuration.DatabaseSchemaVersion,
			configuration.ApplicationVersion,
			configuration.CompatibleDatabaseSchemaVersions)
		ValidateExpectedMode(configuration, validation.Mode)
		ValidateExpectedTables(validation.Mode, configuration.LoadType, dumpInfo.Tables)
		AddAdditionalContents(configuration, validation.Mode, dumpInfo)
		Dim warnings As List(Of String) = New List(Of String)(validation.Warnings)
		AddAdditionalContentWarning(validation.Mode, dumpInfo, warnings)
		Return New DumpHeaderValidationResult(validation.Mode, dumpInfo.Header, warnings)
	End Function

	Private Shared Sub ValidateExpectedMode(configuration As ImportConfiguration, actualMode As ExportMode)
		' The check applies only when the caller set an expected mode; for example, expecting
		' AllReports from a dump whose OptionCode reads as SingleReport throws.
		If configuration.ExpectedMode.HasValue AndAlso configuration.ExpectedMode.Value <> actualMode Then Throw New InvalidOperationException($"Der Dump enthält den Importmodus {actualMode}; erwartet wurde {configuration.ExpectedMode.Value}.")
	End Sub
	Private Shared Sub ValidateExpectedTables(mode As ExportMode, loadType As LoadType, dumpTables As IEnumerable(Of DumpInfoTable))
		' Names are compared ignoring case, and null entries or blank names are skipped, so a dump
		' table "TBLX" satisfies an expected "tblX".
		Dim dumpTableNames As HashSet(Of String) = New HashSet(Of String)(StringComparer.OrdinalIgnoreCase)

		If dumpTables IsNot Nothing Then
			For Each dumpTable As DumpInfoTable In dumpTables
				If dumpTable IsNot Nothing AndAlso Not String.IsNullOrWhiteSpace(dumpTable.TableName) Then dumpTableNames.Add(dumpTable.TableName)
			Next
		End If

		' Every table the catalog lists for this mode and load type must be present, and extra
		' dump tables are allowed. Example: catalog A, B, C and dump a, C gives a message listing
		' only B.
		Dim missingTableNames As List(Of String) = (From table In TableCatalog.CreateImportTables(mode, loadType)
			Where Not dumpTableNames.Contains(table.TableName)
			Select table.TableName).ToList()

		If missingTableNames.Count <> 0 Then Throw New InvalidOperationException($"Der Dump enthält nicht alle für den ReportServer-Import erwarteten Tabellen: {String.Join(", ", missingTableNames)}.")
	End Sub

	Private Shared Sub AddAdditionalContents(configuration As ImportConfiguration,
	                                         mode As ExportMode,
	                                         info As DumpInfo)
		' Variables mode never takes additional contents.
		If mode = ExportMode.Variables Then Return
		' Contents the caller already placed in the configuration take precedence; only an empty
		' list is filled from the dump's listing, mapped against ReportRootPath and LoadType.
		If configuration.AdditionalContents.Count <= 0 AndAlso info.AdditionalContents.Count <> 0 Then configuration.AdditionalContents.AddRange(AdditionalContentFactory.CreateForImport(info.AdditionalContents, configuration.ReportRootPath, configuration.LoadType))
	End Sub

	Private Shared Sub AddAdditionalContentWarning(mode As ExportMode,
	                                               info As DumpInfo,
	                                               warnings As List(Of String))
		' This matches the rule above: outside Variables mode, a dump with no additional-content
		' listing gives a warning rather than an error.
		If mode = ExportMode.Variables OrElse info.AdditionalContents.Count > 0 Then Return
		warnings.Add("Der Dump enthält keine Zusatzinhaltsübersicht für Reportdateien.")
	End Sub

	Private Shared Function CreateImportConfirmation(configuration As ImportConfiguration,
																	request As ImportRequest,
																	header As DumpHeader,
																	warnings As IEnumerable(Of String)) As ImportConfirmationModel
		' RequiresExplicitConfirmation is set only for LoadType.Overwrite. Information lines
		' follow a fixed order: mode, overwrite scope, cleanup note, then validation warnings;
		' target paths are kept in a separate list.
		Dim confirmation As ImportConfirmationModel = New ImportConfirmationModel() With {
			.Header = header,
			.LoadType = configuration.LoadType,
			.TargetDescription = configuration.TargetDescription,
			.RequiresExplicitConfirmation = (configuration.LoadType = LoadType.Overwrite),
			.IntegrityCheck = request.IntegrityCheck
		}
		confirmation.Information.Add($"ReportServer-Importmodus: {configuration.Mode}")
		Dim overwriteDescription As String = CreateOverwriteDescription(configuration)
		' CreateOverwriteDescription returns Nothing outside Overwrite, so the line is then left
		' out.
		If Not String.IsNullOrWhiteSpace(overwriteDescription) Then confirmation.Information.Add(overwriteDescription)

		AddReferentialCleanupInformation(confirmation, request)
		AddTargetPaths(confirmation, request)
		If warnings IsNot Nothing Then confirmation.Information.AddRange(warnings)
		Return confirmation
	End Function

	Private Shared Sub AddReferentialCleanupInformation(confirmation As ImportConfirmationModel,
	                                         request As ImportRequest)
		If request.ReferentialCleanups.Count = 0 Then Return
		confirmation.Information.Add("Lokale Report-Einstellungen und Favoriten zu Reportdefinitionen, die durch den Import entfernt werden, werden referenziell bereinigt.")
	End Sub

	Private Shared Sub AddTargetPaths(confirmation As ImportConfirmationModel,
										  request As ImportRequest)
		' Each additional content in the request gives one target entry, and a blank ArchivePath
		' is shown as the generic label "Reportdatei".
		For Each content As AdditionalContent In request.AdditionalContents
			confirmation.TargetPaths.Add(New ImportTargetPath() With {
				.DisplayName = If(String.IsNullOrWhiteSpace(content.ArchivePath), "Reportdatei", content.ArchivePath),
				.TargetPath = content.TargetPath
			})
		Next
	End Sub

	Private Shared Function CreateOverwriteDescription(configuration As ImportConfiguration) As String
		' Each mode gets a description of what Overwrite replaces and what stays; any mode not
		' listed yields Nothing, and so no line.
		If configuration.LoadType <> LoadType.Overwrite Then Return Nothing
		Select Case configuration.Mode
			Case ExportMode.AllReports
				Return "Overwrite ersetzt den vollständigen Reportumfang in der Datenbank. Physische Reportdateien, die nicht im Dump enthalten sind, bleiben bestehen."
			Case ExportMode.StandardReports
				Return "Overwrite ersetzt die vollständigen Standardreport-Definitionen in der Datenbank. Benutzerreports und nicht im Dump enthaltene physische Dateien bleiben bestehen."
			Case ExportMode.UserReports
				Return "Overwrite ersetzt Benutzerreport-Definitionen im importierten Umfang. Nicht im Dump enthaltene physische Dateien bleiben bestehen."
			Case ExportMode.ReportGroup
				Return "Overwrite ersetzt Reportdefinitionen im importierten Gruppenumfang. Nicht im Dump enthaltene Reports und Dateien bleiben bestehen."
			Case ExportMode.SingleReport
				Return "Overwrite ersetzt den importierten Einzelreport. Nicht im Dump enthaltene Reports und Dateien bleiben bestehen."
			Case ExportMode.Variables
				Return "Overwrite ersetzt die vollständige Tabelle tblASParameterTypes. Reportdefinitionen und Reportdateien bleiben unberührt."
			Case Else
				Return Nothing
		End Select
	End Function

End Class
