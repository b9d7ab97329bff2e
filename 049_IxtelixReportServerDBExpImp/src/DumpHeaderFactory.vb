' Turns an export configuration into the dump header request, checking the mode through
' TableCatalog first.
Imports Ixtelix.DBExpImp.Api

''' <summary>
''' Erzeugt den ReportServer-Dump-Header.
''' </summary>
Public NotInheritable Class DumpHeaderFactory
	Private Sub New()
	End Sub

	Public Shared Function CreateHeader(configuration As ExportConfiguration) As DumpHeaderRequest
		If configuration Is Nothing Then Throw New ArgumentNullException(NameOf(configuration))
		TableCatalog.ValidateMode(configuration.Mode)
		' OptionCode carries the mode as its enum integer, and on import DumpModeReader maps only
		' this value back to ExportMode.
		Return New DumpHeaderRequest() With {
			.OptionCode = CInt(configuration.Mode),
			.OptionCodeInfo = OptionCodeInfoProvider.GetOptionCodeInfo(configuration.Mode, configuration.OptionCodeInfo),
			.ProductId = configuration.ProductId,
			.ProductName = configuration.ProductName,
			.DatabaseSchemaVersion = configuration.DatabaseSchemaVersion,
			.ApplicationVersion = configuration.ApplicationVersion,
			.ExportDate = configuration.ExportDate
		}
	End Function
End Class
