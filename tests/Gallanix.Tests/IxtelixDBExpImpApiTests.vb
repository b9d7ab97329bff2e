Imports System.Data.Odbc
Imports System.IO
Imports System.IO.Compression
Imports System.Security.Cryptography
Imports System.Threading
Imports Ixtelix.Data.Core
Imports Ixtelix.DBExpImp.Api
Imports Xunit

Public Class IxtelixDBExpImpApiTests

    ''' <summary>
    ''' Read once from the environment and shared with the command-line tests, so every helper in
    ''' both classes works on the one database this string names.
    ''' </summary>
    Friend Shared ReadOnly ConnStr As String = Environment.GetEnvironmentVariable("GALLANIX_TEST_CONNSTR")

    ''' <summary>
    ''' Runs all statements on a single open connection in the order given, so a later statement
    ''' sees the effect of an earlier one (a DROP before its CREATE, a CREATE before its INSERT); a
    ''' failing statement throws and the rest are not run.
    ''' </summary>
    Friend Shared Sub Exec(ParamArray statements As String())
        Using connection As New OdbcConnection(ConnStr)
            connection.Open()
            For Each statement In statements
                Using command As New OdbcCommand(statement, connection)
                    command.ExecuteNonQuery()
                End Using
            Next
        End Using
    End Sub

    ''' <summary>
    ''' Every row of the table as one text, ordered by the first column; bytes as Base64.
    ''' </summary>
    Friend Shared Function ReadRows(table As String) As List(Of String)
        Dim rows As New List(Of String)
        ' ORDER BY 1 sorts by the first column, so two readings of the same rows compare equal
        ' position by position whatever order the server returns them in.
        Using connection As New OdbcConnection(ConnStr), command As New OdbcCommand($"SELECT * FROM [{table}] ORDER BY 1", connection)
            connection.Open()
            Using reader = command.ExecuteReader()
                While reader.Read()
                    ' Each field becomes text: DBNull as "<null>", byte arrays as Base64 so binary
                    ' columns compare by content, anything else through Convert.ToString; the row
                    ' is only compared as a whole, so a value holding "|" does no harm.
                    rows.Add(String.Join("|", Enumerable.Range(0, reader.FieldCount).Select(
                        Function(i) If(reader.IsDBNull(i), "<null>", If(TypeOf reader.GetValue(i) Is Byte(), Convert.ToBase64String(DirectCast(reader.GetValue(i), Byte())), Convert.ToString(reader.GetValue(i)))))))
                End While
            End Using
        End Using
        Return rows
    End Function

    Friend Shared Sub CreateItemsTable()
        ' The first row fills every column, including a name with a pipe, CR/LF and a lone LF; the
        ' second leaves all but Id and Active NULL, so NULLs must survive the round trip. Only the
        ' first row has binary values, and it has two, which matches the two binary files the
        ' export test expects.
        Exec("DROP TABLE IF EXISTS [dump_items]",
             "CREATE TABLE [dump_items] ([Id] CHAR(36) NOT NULL PRIMARY KEY, [Name] VARCHAR(200) NULL, [Amount] DECIMAL(10,2) NULL, [Active] BIT NULL, [Created] DATETIME NULL, [Data] VARBINARY(100) NULL, [Logo] LONGBLOB NULL)",
             "INSERT INTO [dump_items] VALUES ('0b6f3c1e-8d1a-4c55-9a39-2f7f2a5b1c01', 'pipe | and\r\ntwo lines\nend', 12.50, 1, '2024-03-01 10:20:30', 0x00FF10, 0x89504E47)",
             "INSERT INTO [dump_items] VALUES ('0b6f3c1e-8d1a-4c55-9a39-2f7f2a5b1c02', NULL, NULL, 0, NULL, NULL, NULL)")
    End Sub

    Private Shared Function Connection() As DbConnectionRequest
        ' Each call wraps a fresh OdbcConnection, so export and import never share a connection
        ' object.
        Return New DbConnectionRequest(New OdbcConnection(ConnStr), DataBaseType.Odbc, ProviderName.Odbc)
    End Function

    ''' <summary>
    ''' A password of Nothing writes an unencrypted dump; the header's ProductId 3 is what
    ''' EncryptedDumpNeedsItsPassword reads back. The async service is waited on synchronously with
    ''' no progress handler and no cancellation.
    ''' </summary>
    Private Shared Function Export(path As String, password As String, ParamArray tables As String()) As ExportResult
        Dim request As New ExportRequest With {
            .Connection = Connection(),
            .OutputFilePath = path,
            .Encryption = If(password Is Nothing, Nothing, New EncryptionRequest With {.Password = password}),
            .Header = New DumpHeaderRequest With {.ProductId = 3, .ProductName = "GALLANIX", .OptionCode = 1, .ExportDate = Date.Now}}
        ' Tables go into the request in the order the caller names them.
        request.Tables.AddRange(tables.Select(Function(table) New TableInfo(table)))
        Return New ExportService().ExecuteAsync(request, Nothing, CancellationToken.None).GetAwaiter().GetResult()
    End Function

    Private Shared Function Import(path As String, loadType As LoadType, Optional password As String = Nothing) As ImportResult
        Dim request As New ImportRequest With {
            .Connection = Connection(),
            .InputFilePath = path,
            .LoadType = loadType,
            .Encryption = If(password Is Nothing, Nothing, New EncryptionRequest With {.Password = password})}
        Return New ImportService().ExecuteAsync(request, Nothing, CancellationToken.None).GetAwaiter().GetResult()
    End Function

    <Fact>
    Public Sub ExportAndOverwriteImportReproduceTheRows()
        CreateItemsTable()
        Dim expected = ReadRows("dump_items")
        Dim path = IO.Path.Combine(IO.Path.GetTempPath(), "dump_items.dbdmp")

        Dim exported = Export(path, Nothing, "dump_items")
        Assert.Equal(2, exported.ExportedRowCount)
        Assert.Equal(2, exported.ExportedBinaryFileCount)

        ' The replacement row's Id is not in the dump, so the final comparison shows that an
        ' Overwrite import drops it and brings back both exported rows.
        Exec("DELETE FROM [dump_items]", "INSERT INTO [dump_items] ([Id], [Name]) VALUES ('0b6f3c1e-8d1a-4c55-9a39-2f7f2a5b1c09', 'replaced')")
        Import(path, LoadType.Overwrite)

        Assert.Equal(expected, ReadRows("dump_items"))
    End Sub

    <Fact>
    Public Sub EncryptedDumpNeedsItsPassword()
        CreateItemsTable()
        Dim path = IO.Path.Combine(IO.Path.GetTempPath(), "dump_items_crypted.dbdmp")
        Export(path, "secret", "dump_items")

        Dim inspection As New DumpInspectionService()
        ' Reading the header of an encrypted dump is expected to throw InvalidOperationException
        ' without an encryption request, CryptographicException with a wrong password, and to give
        ' the exported ProductId with the right one.
        Assert.Throws(Of InvalidOperationException)(Sub() inspection.ReadHeaderAsync(path, Nothing, CancellationToken.None).GetAwaiter().GetResult())
        Assert.Throws(Of CryptographicException)(Sub() inspection.ReadHeaderAsync(path, New EncryptionRequest With {.Password = "wrong"}, CancellationToken.None).GetAwaiter().GetResult())
        Assert.Equal(3, inspection.ReadHeaderAsync(path, New EncryptionRequest With {.Password = "secret"}, CancellationToken.None).GetAwaiter().GetResult().ProductId)
    End Sub

    <Fact>
    Public Sub ImportOrdersParentTablesFirst()
        ' The child is dropped first because its foreign key refers to the parent. The names sort
        ' the child (achild) before the parent (zparent), so the expected order can only come from
        ' the foreign key, not from the names.
        Exec("DROP TABLE IF EXISTS [dump_achild]", "DROP TABLE IF EXISTS [dump_zparent]",
             "CREATE TABLE [dump_zparent] ([Id] INT NOT NULL PRIMARY KEY)",
             "CREATE TABLE [dump_achild] ([Id] INT NOT NULL PRIMARY KEY, [ParentId] INT NULL, CONSTRAINT [FK_dump_achild_parent] FOREIGN KEY ([ParentId]) REFERENCES [dump_zparent] ([Id]))")
        Dim path = IO.Path.Combine(IO.Path.GetTempPath(), "dump_order.dbdmp")
        ' The child is also named first in the export, so neither the dump's order nor the names
        ' put the parent first.
        Export(path, Nothing, "dump_achild", "dump_zparent")
        Dim folder = IO.Path.Combine(IO.Path.GetTempPath(), "dump_order")
        ' A folder left by an earlier run is removed, because ZipFile.ExtractToDirectory fails on
        ' files that already exist.
        If Directory.Exists(folder) Then Directory.Delete(folder, True)
        ZipFile.ExtractToDirectory(path, folder)

        Dim request As New ImportRequest With {.Connection = Connection(), .InputFilePath = path}
        ' The context reads the extracted data_dmp.txt directly. It is opened before its
        ' DumpReader's tables are read.
        Using context As New ImportRunContext(request, IO.Path.Combine(folder, "data_dmp.txt"), Nothing, CancellationToken.None)
            context.Open()
            ' Names are lower-cased because the database may report them in another case.
            Dim order = New ImportTableOrder(context).OrderForDataImport(context.DumpReader.Tables).Select(Function(table) table.TableName.ToLowerInvariant())
            Assert.Equal({"dump_zparent", "dump_achild"}, order)
        End Using
    End Sub

End Class
