' Immutable outcome of an export run: success flag, total rows, tables started, and the number of
' binary data files written.
Imports System.Data.Common

Friend NotInheritable Class ExportTaskResult

	Friend Sub New(isSuccessful As Boolean, countAllData As Integer, exportedTableCount As Integer, exportedBinaryFileCount As Integer)
		_IsSuccessful = isSuccessful
		_CountAllData = countAllData
		_ExportedTableCount = exportedTableCount
		_ExportedBinaryFileCount = exportedBinaryFileCount
	End Sub

	Friend ReadOnly Property IsSuccessful As Boolean

	Friend ReadOnly Property CountAllData As Integer

	Friend ReadOnly Property ExportedTableCount As Integer

	''' <summary>
	''' Same value as CountAllData widened to Long, so it includes any initial count passed to
	''' ExportTables.
	''' </summary>
	Friend ReadOnly Property ExportedRowCount As Long
		Get
			Return CountAllData
		End Get
	End Property

	Friend ReadOnly Property ExportedBinaryFileCount As Integer

End Class
