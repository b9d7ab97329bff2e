Imports System.IO

''' <summary>
''' Lists the binary data files a dump holds for a table or one of its columns.
''' </summary>
Friend NotInheritable Class DumpBinaryDataCatalog

    Private ReadOnly dumpFile As DumpFile

    Friend Sub New(dumpFile As DumpFile)
        If dumpFile Is Nothing Then Throw New ArgumentNullException(NameOf(dumpFile))
        Me.dumpFile = dumpFile
    End Sub

    Friend Function ListFileNames(tableName As String) As List(Of String)
        Return ListFileNames(tableName, Nothing)
    End Function

    ''' <summary>
    ''' Without a column name, the files of every column of the table are listed.
    ''' </summary>
    Friend Function ListFileNames(tableName As String, columnName As String) As List(Of String)
        Dim folder = String.Join("/", DumpArchiveLayout.BinaryDataDirectoryName, tableName, columnName).TrimEnd("/"c) & "/"
        If dumpFile.IsArchive Then
            Return dumpFile.Archive.Entries.Select(Function(entry) entry.FullName.Replace("\"c, "/"c)).
                Where(Function(name) name.StartsWith(folder, StringComparison.OrdinalIgnoreCase) AndAlso Not name.EndsWith("/")).
                Select(Function(name) name.Substring(name.LastIndexOf("/"c) + 1)).ToList()
        End If

        Dim directory = Path.Combine(dumpFile.RootDir, folder.TrimEnd("/"c).Replace("/"c, Path.DirectorySeparatorChar))
        If Not IO.Directory.Exists(directory) Then Return New List(Of String)
        Return IO.Directory.GetFiles(directory, "*", SearchOption.AllDirectories).Select(Function(name) Path.GetFileName(name)).ToList()
    End Function

End Class
