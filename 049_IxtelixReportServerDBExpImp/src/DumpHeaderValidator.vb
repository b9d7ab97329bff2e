' Checks a dump header before import. An unaccepted product id, or a schema version that is
' neither expected nor listed as compatible, aborts with an exception. A differing product name, a
' compatible schema version or a differing application version only adds warnings. The mode comes
' from DumpModeReader, which throws for an undefined OptionCode.
Imports System
Imports System.Collections.Generic
Imports Ixtelix.DBExpImp.Api

''' <summary>
''' Prüft den ReportServer-Dump-Header vor dem Start eines Imports
''' und liest den verbindlichen Importmodus ausschließlich aus dem OptionCode.
''' </summary>
Public NotInheritable Class DumpHeaderValidator
	Private Sub New()
	End Sub

	''' <summary>
	''' With no expected versions, both version checks return at once, so only product id, product
	''' name and mode are checked.
	''' </summary>
	Public Shared Function Validate(header As DumpHeader) As DumpHeaderValidationResult
		Return Validate(header, Nothing, Nothing, Nothing)
	End Function

	Public Shared Function Validate(header As DumpHeader,
		expectedDatabaseSchemaVersion As String,
		expectedApplicationVersion As String,
		compatibleDatabaseSchemaVersions As IEnumerable(Of String)) As DumpHeaderValidationResult
		If header Is Nothing Then Throw New ArgumentNullException(NameOf(header))
		' The product id is checked first, so a foreign dump fails before any warning is
		' collected.
		If Not IsReportServerProductId(header.ProductId) Then Throw New InvalidOperationException("Der Dump gehört nicht zum ReportServer.")

		Dim warnings As List(Of String) = New List(Of String)()
		If Not IsReportServerProductName(header.ProductName) Then warnings.Add("Der Dump enthält eine abweichende ReportServer-Produktbezeichnung.")
		ValidateDatabaseSchemaVersion(header.DatabaseSchemaVersion, expectedDatabaseSchemaVersion, compatibleDatabaseSchemaVersions, warnings)
		ValidateApplicationVersion(header.ApplicationVersion, expectedApplicationVersion, warnings)
		Return New DumpHeaderValidationResult(DumpModeReader.ReadMode(header), warnings)
	End Function

	Private Shared Sub ValidateDatabaseSchemaVersion(dumpVersion As String,
		expectedVersion As String,
		compatibleVersions As IEnumerable(Of String),
		warnings As List(Of String))
		Dim normalizedDumpVersion As String = dumpVersion
		' A blank expected version skips the check, and matching ignores case. Example: expected
		' "7" with dump "6" and compatible list {"6"} adds a warning; with no list it throws.
		If String.IsNullOrWhiteSpace(expectedVersion) OrElse String.Equals(normalizedDumpVersion, expectedVersion, StringComparison.OrdinalIgnoreCase) Then Return
		Dim isCompatibleVersion As Boolean = compatibleVersions IsNot Nothing AndAlso compatibleVersions.Any(Function(version) String.Equals(normalizedDumpVersion, version, StringComparison.OrdinalIgnoreCase))

		If isCompatibleVersion Then
			warnings.Add($"Der Dump verwendet die kompatible, aber abweichende Datenbankschemaversion {FormatVersion(normalizedDumpVersion)}.")
			Return
		End If

		Throw New InvalidOperationException($"Die Datenbankschemaversion des Dumps ist nicht kompatibel. Erwartet: {FormatVersion(expectedVersion)}; Dump: {FormatVersion(normalizedDumpVersion)}.")
	End Sub

	Private Shared Sub ValidateApplicationVersion(dumpVersion As String,
		expectedVersion As String,
		warnings As List(Of String))
		' A differing application version never throws; it only adds a warning.
		If String.IsNullOrWhiteSpace(expectedVersion) OrElse String.Equals(dumpVersion, expectedVersion, StringComparison.OrdinalIgnoreCase) Then Return
		warnings.Add($"Der Dump wurde mit einer abweichenden ReportServer-Version erstellt. Erwartet: {FormatVersion(expectedVersion)}; Dump: {FormatVersion(dumpVersion)}.")
	End Sub

	Private Shared Function FormatVersion(version As String) As String
		' Blank versions appear as "<leer>" in messages, so an empty value stays visible.
		If String.IsNullOrWhiteSpace(version) Then Return "<leer>"
		Return version
	End Function

	Private Shared Function IsReportServerProductId(productId As Integer) As Boolean
		' Accepts the shared ProductId constant and one further id.
		Return productId = DbExpImpConstants.ProductId OrElse productId = 5
	End Function

	Private Shared Function IsReportServerProductName(productName As String) As Boolean
		' The comparison is case-sensitive and accepts exactly two spellings; any other name gives
		' only a warning.
		Return String.Equals(productName, "ReportServer", StringComparison.Ordinal) OrElse
			String.Equals(productName, "Report Server", StringComparison.Ordinal)
	End Function

End Class
