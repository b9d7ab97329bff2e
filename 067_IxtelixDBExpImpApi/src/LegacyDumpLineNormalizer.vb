Imports System
Imports System.Collections.Generic
Imports System.Linq

Friend NotInheritable Class LegacyDumpLineNormalizer

	Private Sub New()
	End Sub

	Private Const LegacySpacePlaceholder As String = "@1"

       Friend Shared Function Normalize(dumpLine As DumpLine) As DumpLine

		' Nothing in, Nothing out.
		If dumpLine Is Nothing Then Return Nothing

		Dim values = NormalizeValues(dumpLine.Values)
		'Alte Export können eine überzählige erste Spalte haben
		If dumpLine.LineType = "T"c AndAlso values.Count = 2 AndAlso String.IsNullOrWhiteSpace(values(0)) Then
			values = New List(Of String) From {values(1)}
		End If

		Return New DumpLine(dumpLine.LineNumber, dumpLine.RawText, dumpLine.LineType, values)

       End Function


	Private Shared Function NormalizeValues(values As IEnumerable(Of String)) As List(Of String)

		If values Is Nothing Then Return New List(Of String)
		Return values.Select(AddressOf NormalizeValue).ToList()

       End Function

       'Mit alten Dumps entstehen Leerzeichen in Spaltennamen (um sie als Variable übergeben zu können). Das wird bereinigt.
       Private Shared Function NormalizeValue(value As String) As String
           If value Is Nothing Then Return Nothing
           ' Applied to every value of every line type. Example: "Order@1Date" becomes "Order
           ' Date".
           Return value.Replace(LegacySpacePlaceholder, " ")
       End Function

End Class
