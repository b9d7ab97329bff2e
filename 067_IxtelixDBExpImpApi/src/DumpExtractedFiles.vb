' Opens the data dump text extracted into an import directory as UTF-8, choosing the filtered or
' the full file. It checks that the first non-blank line can be read as a dump header, and deletes
' the directory when it cannot.
Imports System.IO

Friend NotInheritable Class DumpExtractedFiles

	Private Sub New()
	End Sub

	Friend Shared Function OpenDataDumpReader(
	                path As String,
	                filter As Boolean) As StreamReader
		Dim sFilePath As String = String.Empty
		If filter Then
			sFilePath = $"{path}\data_dmp_filter.txt"
		Else
			sFilePath = System.IO.Path.Combine(path, "data_dmp.txt")
		End If
		Return New StreamReader(sFilePath,
								System.Text.Encoding.UTF8)
	End Function

	Friend Shared Function HasReadableDataDumpMarker(pathDirectoryImport As String,
		                                             filter As Boolean,
			                                         crypted As Boolean) As Boolean
		' Only the first non-blank line decides. After optional decryption it passes if it equals
		' the marker text or parses as an O-type line. An empty file or any other first line
		' deletes pathDirectoryImport and returns False.
		Using reader As StreamReader = OpenDataDumpReader(pathDirectoryImport, filter)
			While reader.EndOfStream = False
				Dim sLine As String = reader.ReadLine

				If String.IsNullOrWhiteSpace(sLine) = False Then

					If crypted Then
						sLine = DecryptData.DecryptLine(sLine)
					End If
					If sLine.Equals("# Uncompilierte Datei",
					   StringComparison.CurrentCultureIgnoreCase) Then Return True
					If DumpExtractedFiles.IsCurrentHeaderLine(sLine) = False Then
						Exit While
					End If

					Return True
				End If
			End While
		End Using
		FileSystemHelper.DeleteDirectory(pathDirectoryImport)
		Return False
	End Function

	Private Shared Function IsCurrentHeaderLine(line As String) As Boolean
		Try
			Return DumpLineParser.Parse(line, 1, False, Nothing).LineType = "O"c
		Catch ex As DumpFormatException
			Return False
		End Try
	End Function
End Class
