Imports System
Imports Ixtelix.DBExpImp.Api

''' <summary>
''' Liest den ReportServer-Importmodus ausschließlich aus dem OptionCode.
''' OptionCodeInfo wird nie zur Modusbestimmung verwendet.
''' </summary>
Public NotInheritable Class DumpModeReader
	Private Sub New()
	End Sub

	Public Shared Function ReadMode(header As DumpHeader) As ExportMode
		If header Is Nothing Then Throw New ArgumentNullException(NameOf(header))
		Return ReadMode(header.OptionCode)
	End Function

	Public Shared Function ReadMode(optionCode As Integer) As ExportMode
		' IsDefined rejects any integer not declared in ExportMode. An unknown OptionCode
		' therefore throws instead of being cast to an unnamed enum value.
		If Not [Enum].IsDefined(GetType(ExportMode), optionCode) Then Throw New InvalidOperationException($"Unbekannter ReportServer-OptionCode: {optionCode}.")
		Return CType(optionCode, ExportMode)
	End Function

End Class
