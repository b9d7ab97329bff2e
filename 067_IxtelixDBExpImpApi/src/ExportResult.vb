' Mutable holder for the output path and the counts reported after an export, and it computes
' nothing itself.
Imports System

Public NotInheritable Class ExportResult

    Public Property OutputFilePath As String

    Public Property ExportedTableCount As Integer

    Public Property ExportedRowCount As Long

    Public Property ExportedBinaryFileCount As Long

    Public Property AdditionalContentCount As Integer

End Class
