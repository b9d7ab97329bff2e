Imports System.IO

''' <summary>
''' Reads the files of binary columns, kept as BinaryData/table/column/file.bin beside
''' data_dmp.txt or in the archive.
''' </summary>
Friend NotInheritable Class DumpBinaryDataReader

    ''' <summary>
    ''' Set once by the constructor; its IsArchive flag decides whether every lookup goes to archive
    ''' entries or to files under RootDir.
    ''' </summary>
    Private ReadOnly dumpFile As DumpFile

    Friend Sub New(dumpFile As DumpFile)
        If dumpFile Is Nothing Then Throw New ArgumentNullException(NameOf(dumpFile))
        Me.dumpFile = dumpFile
    End Sub

    ''' <summary>
    ''' Both branches build the same BinaryData/table/column/file path: as a '/'-joined entry name
    ''' in the archive, or with the platform separator on disk.
    ''' </summary>
    Friend Function Exists(tableName As String, columnName As String, fileName As String) As Boolean
        If dumpFile.IsArchive Then Return dumpFile.Archive.HasEntry(GetEntryName(tableName, columnName, fileName))
        Return File.Exists(GetFilePath(dumpFile.RootDir, tableName, columnName, fileName))
    End Function

    ''' <summary>
    ''' Existence is checked first so a missing referenced file raises FileNotFoundException
    ''' carrying its name. An archive entry is then copied into a MemoryStream to obtain the byte
    ''' array.
    ''' </summary>
    Friend Function Read(table As DumpTable, fileName As String, columnName As String) As Byte()
        If table Is Nothing Then Throw New ArgumentNullException(NameOf(table))
        If Not Exists(table.TableName, columnName, fileName) Then
            Throw New FileNotFoundException(String.Format(GlobalStrings.ErrReferencedBinaryDataFileNotFound, fileName), fileName)
        End If
        If Not dumpFile.IsArchive Then Return File.ReadAllBytes(GetFilePath(dumpFile.RootDir, table.TableName, columnName, fileName))

        Using stream = dumpFile.Archive.OpenFileStreamFromArchive(GetEntryName(table.TableName, columnName, fileName)),
              buffer As New MemoryStream()
            stream.CopyTo(buffer)
            Return buffer.ToArray()
        End Using
    End Function

    ''' <summary>
    ''' Uses Path.Combine, so the separator is the platform's; the export writer uses this too when
    ''' it stores the files.
    ''' </summary>
    Friend Shared Function GetFilePath(rootDirectory As String, tableName As String, columnName As String, fileName As String) As String
        Return Path.Combine(rootDirectory, DumpArchiveLayout.BinaryDataDirectoryName, tableName, columnName, fileName)
    End Function

    ''' <summary>
    ''' Always '/'-joined, e.g. table Orders, column Photo, file 3.bin gives the binary data
    ''' directory name followed by /Orders/Photo/3.bin.
    ''' </summary>
    Friend Shared Function GetEntryName(tableName As String, columnName As String, fileName As String) As String
        Return String.Join("/", DumpArchiveLayout.BinaryDataDirectoryName, tableName, columnName, fileName)
    End Function

End Class
