Option Strict On

Imports System.Data.Common

''' <summary>
''' Temporary callback bridge used while ExportWorkflow replaces the public-facing execution path.
''' </summary>
Friend NotInheritable Class ExportWorkflowCallbacks

    '''<summary>Gets or sets callback for one exported table.</summary>
    Friend Property ReportTable As Action(Of String, Integer, Integer, Integer)
    '''<summary>Gets or sets callback for additional file copy count.</summary>
    Friend Property ReportCopyFilesStart As Action(Of Integer)
    '''<summary>Gets or sets callback for one copied additional file.</summary>
    Friend Property ReportCopyFile As Action(Of Integer, String)
    '''<summary>Gets or sets callback for additional directory copy start.</summary>
    Friend Property ReportCopyDirectoryStart As Action(Of String)
    '''<summary>Gets or sets callback for archive creation start.</summary>
    Friend Property ReportArchiveStart As Action(Of String)
    '''<summary>Gets or sets callback for one compressed file.</summary>
    Friend Property ReportArchiveFile As Action(Of Integer, Integer, String)
    '''<summary>Gets or sets callback for temporary directory deletion.</summary>
    Friend Property ReportDeleteTempFilesStart As Action(Of String)
    '''<summary>Gets or sets callback for the active source data reader.</summary>
    Friend Property SetCurrentDataReader As Action(Of DbDataReader)

    ''' <summary>
    ''' Converts the temporary callback bridge to the callbacks used by the current export task.
    ''' </summary>
    Friend Function ToExportTaskCallbacks() As ExportTaskCallbacks
        ' Only the table and data-reader callbacks go to the export task, because the workflow
        ' invokes the copy, archive and cleanup callbacks itself. The delegate references are
        ' copied now, so setting a property later does not reach an existing task.
        Return New ExportTaskCallbacks() With {
            .ReportTable = ReportTable,
            .SetCurrentDataReader = SetCurrentDataReader
        }
    End Function
End Class
