' Turns a tokenized header line into a DumpHeader. A list of exactly 14 tokens is the current
' layout, and any other list the legacy converter accepts is converted. Everything else is
' rejected with ArgumentException.
Imports Ixtelix.Data.Info

Friend NotInheritable Class DumpHeaderParser

	Private Sub New()
	End Sub

	''' <summary>
	''' Parses the tokenized header line into a
	'''  <see cref="DumpHeader"/> instance.
	''' </summary>
	Friend Shared Function Parse(values As List(Of String)) As DumpHeader
		If values Is Nothing Then Throw New ArgumentNullException("values")
		If values.Count = 14 Then
			Return New DumpHeader(values)
		End If
		If LegacyDumpHeaderConverter.CanConvert(values) Then
			Return LegacyDumpHeaderConverter.Convert(values)
		End If
		Throw New ArgumentException(GlobalStrings.ErrInvalidArraySize,
		                                        "values")
	End Function

	Friend Shared Function IsLegacy(values As List(Of String)) As Boolean
		Return LegacyDumpHeaderConverter.CanConvert(values)
	End Function

End Class
