' Opens a dump for reading, either a plain data file or a zip archive holding data_dmp.txt and an
' optional table_names.txt, and hands both streams to a DumpReader that then supplies the header.
' The constructor fixes the order: detect the archive, validate entry paths and counts, open the
' table list, open the data, build the reader, then check that non-legacy archives carry no
' data_sta.txt. Dispose releases the archive, both streams and the reader. The constructor calls
' it itself on any failure, so a half-built instance leaves nothing open.
Imports System.IO
Imports System.IO.Compression

Friend Class DumpFile
	Implements IDisposable
	Private ReadOnly dumpFilePath As String
	Private ReadOnly zipArchive As ZipHelper
	Private ReadOnly dmpFile As Stream
	Private ReadOnly dmpFileTableInfos As Stream
	Private disposedValue As Boolean

	Public Sub New(
	               dumpFilePath As String,
	               Optional isArchive As Boolean = False)
		If String.IsNullOrWhiteSpace(dumpFilePath) Then Throw New ArgumentNullException(NameOf(dumpFilePath))
		If File.Exists(dumpFilePath) = False Then
			Throw New FileNotFoundException(String.Format(GlobalStrings.ErrFileNotFound,
			                                              dumpFilePath), dumpFilePath)
		End If
		_IsArchive = isArchive
		' The isArchive argument can only turn archive handling on. A file that opens as a zip is
		' treated as an archive even when False is passed.
		If DumpFile.IsArchiveFile(dumpFilePath) Then _IsArchive = True
		Me.dumpFilePath = dumpFilePath
		_RootDir = Path.GetDirectoryName(dumpFilePath)

		Try
			If Me.IsArchive Then
				zipArchive = New ZipHelper(dumpFilePath,
				                           ZipArchiveMode.Read)
				ValidateArchiveBeforeRead()
			End If
			' Both streams must exist before DumpReader is built. The after-read check depends on
			' the reader's IsLegacyInput.
			dmpFileTableInfos = OpenTableInfos()
			dmpFile = OpenDataDump()
			_DumpReader = New DumpReader(Me,
			                         dmpFile,
			                         dmpFileTableInfos)
			If Me.IsArchive Then ValidateArchiveAfterRead()
		Catch
			Me.Dispose()
			Throw
		End Try
	End Sub

	Public ReadOnly Property RootDir As String

	Public ReadOnly Property IsArchive As Boolean

	Public ReadOnly Property Header As DumpHeader
		Get
			Return Me.DumpReader.Header
		End Get
	End Property

	Public ReadOnly Property DumpReader As DumpReader

	Friend ReadOnly Property Archive As ZipHelper
		Get
			Return Me.zipArchive
		End Get
	End Property

	Friend ReadOnly Property HasLegacyReportArchiveLayout As Boolean
		Get
			Return Me.IsArchive AndAlso
				Me.zipArchive IsNot Nothing AndAlso
				Me.zipArchive.HasEntry("data_sta.txt") AndAlso
				Me.zipArchive.ExistsDirectory("RptDir")
		End Get
	End Property

	Friend Function OpenDataDump() As Stream
		If IsArchive AndAlso
		  zipArchive IsNot Nothing Then
			Dim inputStream = zipArchive.OpenFileStreamFromArchive("data_dmp.txt")
			If inputStream Is Nothing Then Throw New ArgumentException(String.Format(GlobalStrings.ErrDumpFileNotFound, dumpFilePath))
			Return inputStream
		End If
		' Outside an archive the dump path itself is the data file. It is opened with
		' FileShare.None, so no other handle can share it while this instance holds it.
		Return New FileStream(dumpFilePath, FileMode.Open, FileAccess.Read, FileShare.None)
	End Function
	Friend Function OpenTableInfos() As Stream
		If IsArchive AndAlso
		   zipArchive IsNot Nothing Then
			Return zipArchive.OpenFileStreamFromArchive("table_names.txt")
		End If
		' For a plain dump, table_names.txt is looked up in the same directory as the dump file.
		Return New FileStream(Path.Combine(Path.GetDirectoryName(dumpFilePath),
		                                         "table_names.txt"),
		                      FileMode.OpenOrCreate,
		                      FileAccess.Read,
		                      FileShare.None)
	End Function
	''' <summary>
	''' A file counts as an archive only if ZipFile.OpenRead succeeds. InvalidDataException means it
	''' is not a zip; other errors, such as access failures, propagate.
	''' </summary>
	Friend Shared Function IsArchiveFile(filePath As String) As Boolean
		If String.IsNullOrWhiteSpace(filePath) Then Return False
		If Not File.Exists(filePath) Then Return False
		Try
			Using archive As ZipArchive = ZipFile.OpenRead(filePath)
				Return True
			End Using
		Catch ex As InvalidDataException
			Return False
		End Try
	End Function

	Private Sub ValidateArchiveBeforeRead()
		zipArchive.ValidateEntryPaths()

		' Exactly one data_dmp.txt entry is required because OpenDataDump reads it by name.
		' table_names.txt may be absent or appear once.
		If zipArchive.CountEntries("data_dmp.txt") <> 1 Then _
			Throw New DumpFormatException(String.Format(GlobalStrings.ErrZipArchiveMustContainExactlyOneDataDump,
			 "data_dmp.txt"),
		     0, Nothing, ControlChars.NullChar)
		If zipArchive.CountEntries("table_names.txt") > 1 Then _
			Throw New DumpFormatException(String.Format(GlobalStrings.ErrZipArchiveMustNotContainTableNamesMoreThanOnce,
			                                             "table_names.txt"),
										  0, Nothing, ControlChars.NullChar)
	End Sub

	Private Sub ValidateArchiveAfterRead()
		If Me.DumpReader?.IsLegacyInput = True Then Return
		If zipArchive.HasEntry("data_sta.txt") Then _
			Throw New DumpFormatException(String.Format(GlobalStrings.ErrNewDumpsMustNotContainDataStatus,
			                                              "data_sta.txt"),
										  0, Nothing, ControlChars.NullChar)
	End Sub


#Region "IDisposable Support"
	Protected Overridable Sub Dispose(disposing As Boolean)
		If disposedValue = False Then
			If disposing Then
				zipArchive?.Dispose()
				If dmpFile IsNot Nothing Then
					dmpFile.Close()
					dmpFile.Dispose()
				End If
				If dmpFileTableInfos IsNot Nothing Then
					dmpFileTableInfos.Close()
					dmpFileTableInfos.Dispose()
				End If
				Me.DumpReader?.Dispose()
			End If
		End If
		disposedValue = True
	End Sub

	Public Sub Dispose() Implements IDisposable.Dispose
		Dispose(True)
	End Sub
#End Region

End Class
