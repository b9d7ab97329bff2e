''' <summary>
''' Fixed file and directory names used inside a dump, kept in one place so every part of the code
''' agrees on its layout.
''' </summary>
Friend NotInheritable Class DumpArchiveLayout

    Friend Const DataDumpFileName As String = "data_dmp.txt"
    Friend Const DataStatusFileName As String = "data_sta.txt"
    Friend Const TableNamesFileName As String = "table_names.txt"
    Friend Const BinaryDataDirectoryName As String = "BinaryData"
    Friend Const ReportDirectoryName As String = "RptDir"

    Private Sub New()
    End Sub

End Class
