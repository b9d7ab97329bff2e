' Groups progress callbacks, one per import stage: extraction start and per-file extraction, table
' filtering, data preparation, directory copying and temporary-file deletion.
Imports System

Friend NotInheritable Class ImportWorkflowCallbacks
    Friend Property ReportExtractStart As Action(Of String)

    Friend Property ReportExtractFile As Action(Of Integer, Integer, String)

    Friend Property ReportFilterTable As Action(Of String, Integer, Integer)

    Friend Property ReportPrepareDataStart As Action(Of String)

    Friend Property ReportCopyDirectoryStart As Action(Of String)

    Friend Property ReportDeleteTempFilesStart As Action(Of String)

End Class
