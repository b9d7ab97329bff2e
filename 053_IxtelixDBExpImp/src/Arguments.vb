' Turns command-line switches into typed settings, and then into export or import requests for the
' DBExpImp API. Arguments registers the accepted switch names with its CmdArgsAnalyzer base. Each
' of its properties reads one switch on demand and falls back to a fixed default when the switch
' is absent. CommandLineRequestFactory takes a parsed Arguments object and validates the mandatory
' values first. It then assembles an ExportRequest or ImportRequest from connection, encryption,
' integrity, header, table-selection and extra-directory parts. Values are not cached, so a bad
' switch value raises its exception only when the property or factory step that needs it runs.
Imports Ixtelix.DBExpImp.Api
Imports Ixtelix.Data.Core
Imports Ixtelix.Core

Public Class Arguments
	Inherits CmdArgsAnalyzer

	''' <summary>
	''' Switch names handed to the base analyzer. Both spellings of flavour are registered, and help
	''' can be requested as "help", "?" or "h".
	''' </summary>
	Private Shared ReadOnly ArgumentNames As String() = {
			"i",
			"e",
			"buyr",
			"impexname",
			"odbc",
			"server",
			"log",
			"dbname",
			"login",
			"pw",
			"tblnames",
			"dbtype",
			"conn",
			"flavor",
			"flavour",
			"help",
			"?",
			"h",
			"mndname",
			"silent",
			"crypted",
			"loadtype",
			"babdir",
			"zipdir",
			"rptdir",
			"version",
			"skipmissingtables",
			"exportintegrity",
			"importintegrity"}

	Public Sub New()
		MyBase.New(ArgumentNames)
	End Sub

	''' <summary>
	''' Initializes a new instance of <see cref="Arguments"/> and analyzes the given command line arguments.
	''' </summary>
	''' <param name="commandLineArgs">The command line arguments (usually <c>Environment.GetCommandLineArgs()</c>).</param>
	Public Sub New(commandLineArgs As IEnumerable(Of String))
		' Chains to the parameterless constructor so the switch names are registered before any
		' analysis. A Nothing argument list skips AnalyzeArgs entirely.
		Me.New()
		If commandLineArgs IsNot Nothing Then
			AnalyzeArgs(commandLineArgs.ToArray())
		End If
	End Sub

	Public ReadOnly Property ProcessType As ImpExpProcess
		Get
			' Only the presence of -e decides the mode. Without -e the result is Import, whether
			' or not -i was given.
			Return If(HasArgValue("e"), ImpExpProcess.Export, ImpExpProcess.Import)
		End Get
	End Property

	''' <summary>
	''' Returns the numeric flavour identifier of the command line argument <c>-flavour</c>.
	''' </summary>
	''' <remarks>
	''' This property supports numeric values (legacy) as well as textual aliases (Obolus/Columna/Gallanix/Generic/Sage50).
	''' </remarks>
	Public ReadOnly Property Flavour As Integer
		Get
			' Defaults to 1 when neither spelling is present. GetFlavourValue decides which
			' spelling wins when both are given.
			Return If(HasArgValue("flavour") OrElse HasArgValue("flavor"), GetFlavourValue(), 1)
		End Get
	End Property

	Public ReadOnly Property DbType As DataBaseType
		Get
			' Defaults to Obolus. An explicit value goes through the base enum parser, so "None"
			' is accepted here and rejected later by ValidateMandatoryValues.
			Return If(HasArgValue("dbtype"), GetArgEnumValue(Of DataBaseType)("dbtype"), DataBaseType.Obolus)
		End Get
	End Property

	Public ReadOnly Property Conn As ConnType
		Get
			' Defaults to ODBC. Together with the Obolus default above, a command line that sets
			' neither -dbtype nor -conn still passes the type checks in ValidateMandatoryValues.
			Return If(HasArgValue("conn"), GetArgEnumValue(Of ConnType)("conn"), ConnType.ODBC)
		End Get
	End Property

	Public ReadOnly Property Odbc As String
		Get
			Return If(HasArgValue("odbc"), GetArgValue(Of String)("odbc"), String.Empty)
		End Get
	End Property

	Public ReadOnly Property Server As String
		Get
			Return If(HasArgValue("server"), GetArgValue(Of String)("server"), String.Empty)
		End Get
	End Property

	Public ReadOnly Property DbName As String
		Get
			Return If(HasArgValue("dbname"), GetArgValue(Of String)("dbname"), String.Empty)
		End Get
	End Property

	Public ReadOnly Property Login As String
		Get
			Return If(HasArgValue("login"), GetArgValue(Of String)("login"), String.Empty)
		End Get
	End Property

	Public ReadOnly Property Pw As String
		Get
			Return If(HasArgValue("pw"), GetArgValue(Of String)("pw"), String.Empty)
		End Get
	End Property

	Public ReadOnly Property ImpexName As String
		Get
			Return If(HasArgValue("impexname"), GetArgValue(Of String)("impexname"), String.Empty)
		End Get
	End Property

	Public ReadOnly Property Log As String
		Get
			Return If(HasArgValue("log"), GetArgValue(Of String)("log"), String.Empty)
		End Get
	End Property

	Public ReadOnly Property TblNamesFile As String
		Get
			Return If(HasArgValue("tblnames"), GetArgValue(Of String)("tblnames"), String.Empty)
		End Get
	End Property

	Public ReadOnly Property MndNbr As Integer
		Get
			' The -mndname value is read as an integer, not a name. Zero is the "not given"
			' marker, and CreateHeaderRequest turns it into a null company number.
			Return If(HasArgValue("mndname"), GetArgValue(Of Integer)("mndname"), 0)
		End Get
	End Property

	Public ReadOnly Property Buyr As Integer
		Get
			' Zero means no business year. CreateHeaderRequest maps it to Nothing in the dump
			' header.
			Return If(HasArgValue("buyr"), GetArgValue(Of Integer)("buyr"), 0)
		End Get
	End Property

	Public ReadOnly Property LoadType As LoadType
		Get
			If Not HasArgValue("loadtype") Then
				Return LoadType.Append
			End If

			' The value is lower-cased before matching, so "U" and "u" both select UpdateInsert.
			Select Case GetArgValue(Of String)("loadtype").ToLowerInvariant()
				Case "a", "add", "append"
					Return LoadType.Append
				Case "o"
					Return LoadType.OnlyIfTableIsEmpty
				Case "u"
					Return LoadType.UpdateInsert
				Case "n"
					Return LoadType.Insert
				Case Else
					' Anything that is not one of the short aliases, for example the full enum
					' member name, is handed to the base enum parser.
					Return (GetArgEnumValue(Of LoadType)("loadtype"))
			End Select
		End Get
	End Property

	Public ReadOnly Property Silent As Boolean
		Get
			Return If(HasArgValue("silent"), GetArgValue(Of Boolean)("silent"), False)
		End Get
	End Property

	Public ReadOnly Property Crypted As Boolean
		Get
			Return If(HasArgValue("crypted"), GetArgValue(Of Boolean)("crypted"), False)
		End Get
	End Property

	Public ReadOnly Property SkipMissingTables As Boolean
		Get
			Return If(HasArgValue("skipmissingtables"), GetArgValue(Of Boolean)("skipmissingtables"), False)
		End Get
	End Property

	Public ReadOnly Property HasExportIntegrity As Boolean
		Get
			' ExportIntegrity and HasImportIntegrity, for example, depend on presence alone. The
			' factory uses this to reject the switch belonging to the other mode.
			Return HasArgValue("exportintegrity")
		End Get
	End Property

	Public ReadOnly Property ExportIntegrity As String
		Get
			' The default "none" makes CreateExportIntegrityCheckOptions return Nothing, so no
			' checks are requested.
			Return If(HasExportIntegrity, GetArgValue(Of String)("exportintegrity"), "none")
		End Get
	End Property

	Public ReadOnly Property HasImportIntegrity As Boolean
		Get
			Return HasArgValue("importintegrity")
		End Get
	End Property

	Public ReadOnly Property ImportIntegrity As String
		Get
			' The default "standard" makes CreateImportIntegrityCheckOptions return Nothing.
			Return If(HasImportIntegrity, GetArgValue(Of String)("importintegrity"), "standard")
		End Get
	End Property
	''' <summary>
	''' Report Directory value of the -rptdir command line argument.
	''' </summary>
	''' <value>String</value>
	''' <returns>String</returns>
	''' <remarks>Default = empty string</remarks>
	Public ReadOnly Property RptDir As String
		Get
			Return If(HasArgValue("rptdir"), GetArgValue(Of String)("rptdir"), String.Empty)
		End Get
	End Property
	''' <summary>
	''' System.export.BAB Directory value of the -babdir command line argument.
	''' </summary>
	''' <value>String</value>
	''' <returns>String</returns>
	''' <remarks>Default = empty string</remarks>
	Public ReadOnly Property BabDir As String
		Get
			Return If(HasArgValue("babdir"), GetArgValue(Of String)("babdir"), String.Empty)
		End Get
	End Property
	''' <summary>
	''' Zip.Extension Directory value of the -zipdir command line argument.
	''' </summary>
	''' <value>String</value>
	''' <returns>String</returns>
	''' <remarks>Default = empty string</remarks>
	Public ReadOnly Property ZipDir As String
		Get
			Return If(HasArgValue("zipdir"), GetArgValue(Of String)("zipdir"), String.Empty)
		End Get
	End Property
	''' <summary>
	''' Returns True if an cmd args help option is given
	''' </summary>
	''' <returns>Boolean</returns>
	Public ReadOnly Property Help As Boolean
		Get
			' Help is also reported when no switch value was recognized at all. Starting the
			' program without arguments therefore behaves like asking for help.
			Return ArgValues.Count = 0 OrElse
					HasArgValue("help") OrElse
					HasArgValue("?") OrElse
						HasArgValue("h")
		End Get
	End Property

	Public ReadOnly Property Version As Boolean
		Get
			Return HasArgValue("version")
		End Get
	End Property

	''' <summary>
	''' Resolves the value of <c>-flavour</c> to a numeric flavour id.
	''' Supports numeric values (legacy) as well as textual aliases.
	''' </summary>
	Private Function GetFlavourValue() As Integer
		' When both spellings are present, -flavour takes precedence over -flavor.
		Dim argName As String = If(HasArgValue("flavour"), "flavour", "flavor")
		Dim rawValue As String = GetArgValue(Of String)(argName)

		Dim parsedValue As Integer
		' Numeric input is returned as is, with no range check. For example, "7" yields 7, and
		' GetProductName then reports the name as "7".
		If Integer.TryParse(rawValue, parsedValue) Then
			Return parsedValue
		End If

		' Trimming and lower-casing let " Sage 50 " match the "sage 50" case below and yield 4.
		Dim normalized = rawValue?.Trim().ToLowerInvariant()

		Select Case normalized
			Case "obolus"
				Return 1
			Case "columna"
				Return 2
			Case "gallanix"
				Return 3
			Case "generic", "generisch", "sage50", "sage 50"
				Return 4
			Case "reportserver", "auswertungsserver"
				Return 5
			Case Else
				' Any unknown text ends the run with an exception rather than falling back to the
				' default flavour.
				Throw New InvalidOperationException($"Ungültiger Flavour-Wert: {rawValue}")
		End Select
	End Function
End Class

Friend NotInheritable Class CommandLineRequestFactory
	Private Sub New()
	End Sub

	''' <summary>
	''' Builds the export request. Validation runs before any part is created, so a missing value
	''' fails before a database connection object exists.
	''' </summary>
	Friend Shared Function CreateExportRequest(args As Arguments) As ExportRequest
		If args Is Nothing Then Throw New ArgumentNullException(NameOf(args))

		ValidateMandatoryValues(args)

		' Export carries a dump header and an integrity option set. LoadType and SkipMissingTables
		' are import-only and are not set here.
		Dim request As New ExportRequest() With {
				.OutputFilePath = args.ImpexName,
				.Encryption = CreateEncryptionRequest(args),
				.Header = CreateHeaderRequest(args),
				.IntegrityCheck = CreateExportIntegrityCheckOptions(args),
				.Connection = CreateConnectionRequest(args)
				}

		AddTableSelections(request.Tables, args)
		AddExportAdditionalContents(request.AdditionalContents, args)
		Return request
	End Function

	''' <summary>
	''' Mirrors CreateExportRequest. The input path, load type and missing-table handling replace
	''' the header, and import integrity options are used instead.
	''' </summary>
	Friend Shared Function CreateImportRequest(args As Arguments) As ImportRequest
		If args Is Nothing Then Throw New ArgumentNullException(NameOf(args))

		ValidateMandatoryValues(args)

		Dim request As New ImportRequest() With {
				.InputFilePath = args.ImpexName,
				.LoadType = args.LoadType,
				.SkipMissingTables = args.SkipMissingTables,
				.Encryption = CreateEncryptionRequest(args),
				.IntegrityCheck = CreateImportIntegrityCheckOptions(args),
				.Connection = CreateConnectionRequest(args)
				}

		AddTableSelections(request.Tables, args)
		AddImportAdditionalContents(request.AdditionalContents, args)
		Return request
	End Function

	Private Shared Sub AddTableSelections(tables As List(Of TableInfo), args As Arguments)
		' Copies the parsed selection into the list the request already owns instead of replacing
		' it.
		For Each tableInfo In ReadTableSelections(args.TblNamesFile)
			tables.Add(tableInfo)
		Next
	End Sub

	Private Shared Function CreateExportIntegrityCheckOptions(args As Arguments) As ExportIntegrityCheckOptions
		' Export and import integrity switches exclude each other by mode. Giving -importintegrity
		' during an export throws even if its value would be valid.
		If args.HasImportIntegrity Then
			Throw New InvalidOperationException("-importintegrity ist nur im Importmodus zulässig.")
		End If

		Select Case NormalizeOption(args.ExportIntegrity)
			Case "none"
				Return Nothing
			' "warn" and "strict" run the same checks and differ only in TreatWarningsAsErrors.
			' "full" additionally checks for existing foreign-key violations.
			Case "warn"
				Return New ExportIntegrityCheckOptions() With {
						.CheckForeignKeyTrust = True,
						.CheckDisabledForeignKeys = True,
						.CheckExistingForeignKeyViolations = False,
						.TreatWarningsAsErrors = False
						}
			Case "strict"
				Return New ExportIntegrityCheckOptions() With {
						.CheckForeignKeyTrust = True,
						.CheckDisabledForeignKeys = True,
						.CheckExistingForeignKeyViolations = False,
						.TreatWarningsAsErrors = True
						}
			Case "full"
				Return New ExportIntegrityCheckOptions() With {
						.CheckForeignKeyTrust = True,
						.CheckDisabledForeignKeys = True,
						.CheckExistingForeignKeyViolations = True,
						.TreatWarningsAsErrors = True
						}
			Case Else
				Throw New InvalidOperationException($"Ungültiger Wert für -exportintegrity: {args.ExportIntegrity}")
		End Select
	End Function

	Private Shared Function CreateImportIntegrityCheckOptions(args As Arguments) As ImportIntegrityCheckOptions
		' The same mode check as on export, in the other direction.
		If args.HasExportIntegrity Then
			Throw New InvalidOperationException("-exportintegrity ist nur im Exportmodus zulässig.")
		End If

		Select Case NormalizeOption(args.ImportIntegrity)
			Case "standard"
				Return Nothing
			' "tolerant" and "strict" both allow untrusted constraints. Only "strict" rejects
			' referential violations and revalidates constraints after the import.
			Case "tolerant"
				Return New ImportIntegrityCheckOptions() With {
					.AllowUntrustedConstraints = True,
					.AllowImportWithReferentialViolations = True,
					.RevalidateConstraintsAfterImport = False
					}
			Case "strict"
				Return New ImportIntegrityCheckOptions() With {
					.AllowUntrustedConstraints = True,
					.AllowImportWithReferentialViolations = False,
					.RevalidateConstraintsAfterImport = True
					}
			Case Else
				Throw New InvalidOperationException($"Ungültiger Wert für -importintegrity: {args.ImportIntegrity}")
		End Select
	End Function

	''' <summary>
	''' The company and business year become null when zero. The product id and name both come from
	''' Flavour, and the export timestamp is the local time at request creation.
	''' </summary>
	Private Shared Function CreateHeaderRequest(args As Arguments) As DumpHeaderRequest
		Return New DumpHeaderRequest() With {
				.CompanyNumber = ToNullableNumber(args.MndNbr),
				.BusinessYearNumber = ToNullableNumber(args.Buyr),
				.ProductId = args.Flavour,
				.ProductName = GetProductName(args.Flavour),
				.ExportDate = Date.Now
				}
	End Function

	Private Shared Function CreateEncryptionRequest(args As Arguments) As EncryptionRequest
		' Encryption is requested only when -crypted is true. It reuses the -pw value that also
		' serves as the database password.
		If Not args.Crypted Then Return Nothing

		Return New EncryptionRequest() With {.Password = args.Pw}
	End Function

	''' <summary>
	''' Each of the three directory switches maps to a fixed archive folder name in the same order.
	''' A blank switch simply adds nothing.
	''' </summary>
	Private Shared Sub AddExportAdditionalContents(contents As List(Of AdditionalContent), args As Arguments)
		AddExportAdditionalContent(contents, args.ZipDir, "ZipDir")
		AddExportAdditionalContent(contents, args.BabDir, "BabDir")
		AddExportAdditionalContent(contents, args.RptDir, "RptDir")
	End Sub

	Private Shared Sub AddImportAdditionalContents(contents As List(Of AdditionalContent), args As Arguments)
		AddImportAdditionalContent(contents, args.ZipDir, "ZipDir")
		AddImportAdditionalContent(contents, args.BabDir, "BabDir")
		AddImportAdditionalContent(contents, args.RptDir, "RptDir")
	End Sub

	Private Shared Sub AddExportAdditionalContent(contents As List(Of AdditionalContent), sourcePath As String, archivePath As String)
		If String.IsNullOrWhiteSpace(sourcePath) Then Return

		contents.Add(New AdditionalContent() With {
				.SourcePath = sourcePath,
				.ArchivePath = archivePath,
				.IncludeSubdirectories = True})
	End Sub

	''' <summary>
	''' On import the same archive folders are written back to the given target paths.
	''' Subdirectories are included and existing files are overwritten.
	''' </summary>
	Private Shared Sub AddImportAdditionalContent(contents As List(Of AdditionalContent), targetPath As String, archivePath As String)
		If String.IsNullOrWhiteSpace(targetPath) Then Return

		contents.Add(New AdditionalContent() With {
				.TargetPath = targetPath,
				.ArchivePath = archivePath,
				.IncludeSubdirectories = True,
				.OverwriteExisting = True})
	End Sub

	Private Shared Function ToNullableNumber(value As Integer) As Integer?
		' For example, MndNbr 0 gives an empty Integer? and 12 gives 12.
		Return If(value = 0, New Integer?(), New Integer?(value))
	End Function

	Private Shared Function NormalizeOption(value As String) As String
		' A Nothing value becomes an empty string, so it reaches the Case Else branch of the
		' caller and throws.
		Return (If(value, String.Empty)).Trim().ToLowerInvariant()
	End Function

	Private Shared Function GetProductName(productId As Integer) As String
		Select Case productId
			Case 1
				Return "OBOLUS"
			Case 2
				Return "COLUMNA"
			Case 3
				Return "GALLANIX"
			Case 4
				Return "Generic"
			Case 5
				Return "Auswertungsserver"
			Case Else
				' Flavour ids outside 1 to 5 keep their number as the product name.
				Return productId.ToString()
		End Select
	End Function

	Private Shared Function CreateConnectionRequest(args As Arguments) As DbConnectionRequest
		' The provider depends only on DbType, while -conn only chooses which connection-string
		' fields are filled. The connection object is constructed here but not opened.
		Dim provider = GetProvider(args)
		Dim connectionString = CreateConnectionString(args, provider)
		Dim connection = CreateConnection(provider, connectionString)
		Return New DbConnectionRequest(connection, args.DbType, provider)
	End Function

	''' <summary>
	''' Checks run in a fixed order, and the first missing value stops the run. A password is
	''' required even when -crypted is off.
	''' </summary>
	Private Shared Sub ValidateMandatoryValues(args As Arguments)
		If String.IsNullOrWhiteSpace(args.ImpexName) Then
			Throw New InvalidOperationException("Es wurde kein Import-/Exportpfad angegeben.")
		End If

		If args.DbType = DataBaseType.None Then
			Throw New InvalidOperationException("Es wurde kein Datenbanktyp angegeben.")
		End If

		If args.Conn = ConnType.None Then
			Throw New InvalidOperationException("Es wurde keine Verbindungsart angegeben.")
		End If

		If String.IsNullOrWhiteSpace(args.Login) Then
			Throw New InvalidOperationException("Es wurde kein Login angegeben.")
		End If

		If String.IsNullOrWhiteSpace(args.Pw) Then
			Throw New InvalidOperationException("Es wurde kein Passwort angegeben.")
		End If

		' ODBC needs a data source name, and Manual needs both a server and a database. Any other
		' ConnType has no extra requirement here.
		Select Case args.Conn
			Case ConnType.ODBC
				If String.IsNullOrWhiteSpace(args.Odbc) Then
					Throw New InvalidOperationException("Es wurde keine ODBC-Datenquelle angegeben.")
				End If

			Case ConnType.Manual
				If String.IsNullOrWhiteSpace(args.Server) Then
					Throw New InvalidOperationException("Es wurde kein Server angegeben.")
				End If

				If String.IsNullOrWhiteSpace(args.DbName) Then
					Throw New InvalidOperationException("Es wurde kein Datenbankname angegeben.")
				End If
		End Select
	End Sub

	Private Shared Function GetProvider(args As Arguments) As ProviderName
		' Obolus databases use the SQL client provider. Every other database type uses ODBC.
		Return If(args.DbType = DataBaseType.Obolus,
				ProviderName.Sql,
				ProviderName.ODBC)
	End Function

	Private Shared Function CreateConnectionString(args As Arguments, provider As ProviderName) As String
		Dim helper As New DbConnectionStringHelper(provider) With {
				.UserName = args.Login,
				.Password = args.Pw
		}

		' ODBC connections are addressed by DSN. Every other connection type is addressed by
		' server and database name.
		If args.Conn = ConnType.ODBC Then
			helper.DSN = args.Odbc
		Else
			helper.DbServer = args.Server
			helper.Database = args.DbName
		End If

		Return helper.ConnectionString
	End Function

	Private Shared Function CreateConnection(provider As ProviderName, connectionString As String) As System.Data.Common.DbConnection
		Select Case provider
			Case ProviderName.Sql
				Return New System.Data.SqlClient.SqlConnection(connectionString)
			Case ProviderName.ODBC
				Return New System.Data.Odbc.OdbcConnection(connectionString)
			Case Else
				Throw New InvalidOperationException("Es wurde kein Datenbankprovider angegeben.")
		End Select
	End Function

	Private Shared Function ReadTableSelections(tblNames As String) As IEnumerable(Of TableInfo)
		Dim result As New List(Of TableInfo)()

		If String.IsNullOrWhiteSpace(tblNames) Then
			Return result
		End If

		' A blank value and "*" both produce an empty selection list.
		If tblNames = "*" Then
			Return result
		End If

		' A value is treated as a file path only if it contains a backslash. For example,
		' "tables.txt" without a folder is read as a single table named "tables.txt".
		If tblNames.Contains("\") Then
			If Not IO.File.Exists(tblNames) Then
				Throw New IO.FileNotFoundException($"Die Tabellenliste wurde nicht gefunden: {tblNames}", tblNames)
			End If

			For Each line In IO.File.ReadAllLines(tblNames)
				AddTableSelectionFromLine(result, line)
			Next

			Return result
		End If

		' Comma-separated names are trimmed and blanks are skipped. For example, "A, B,,C" yields
		' A, B and C, each with a Nothing second value.
		For Each item In tblNames.Split(","c)
			If Not String.IsNullOrWhiteSpace(item) Then
				result.Add(New TableInfo(item.Trim(), Nothing))
			End If
		Next

		Return result
	End Function

	Private Shared Sub AddTableSelectionFromLine(result As List(Of TableInfo), line As String)
		If String.IsNullOrWhiteSpace(line) Then Return

		' Each line is split on "|". The first field is the table name, taken untrimmed, and the
		' optional second field is the second TableInfo value. "Orders|x|y" yields ("Orders",
		' "x"), and further fields are ignored.
		Dim fields = line.Split("|"c)
		If fields.Length = 0 OrElse String.IsNullOrWhiteSpace(fields(0)) Then Return

		result.Add(New TableInfo(fields(0), If(fields.Length > 1, fields(1), Nothing)))
	End Sub
End Class
