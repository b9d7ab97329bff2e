Imports DBMigration.SqlScriptGenerator
Imports Ixtelix.Data.Info
Imports Ixtelix.Entity.DBShema
Imports Xunit

Public Class DBMigrationSqlScriptGeneratorTests

    <Fact>
    Public Sub SqlCreateTable_WritesColumnsKeysDefaultsAndForeignKeys()
        ' With False the foreign keys follow the table as ALTER TABLE statements; the final check
        ' passes True and gets none.
        Dim sql As String = TestDb.Schema.Tables.Find("tblFinYears").SqlCreateTable(False, DBAppType.MSSql)

        Assert.StartsWith("CREATE TABLE [dbo].[tblFinYears](", sql)
        ' Each column sits on its own tab-indented line, ending in a comma and a line break.
        Assert.Contains(vbTab & "[Key] uniqueidentifier NOT NULL," & Environment.NewLine, sql)
        Assert.Contains(vbTab & "[UserEdited] nvarchar(25) NULL", sql)
        ' Column defaults become named constraints, built from DF_ plus the table and column
        ' names, that hold the default expression.
        Assert.Contains("[Open] bit NULL CONSTRAINT [DF_tblFinYears_Open] DEFAULT(0)", sql)
        Assert.Contains("[DateEdited] datetime NULL CONSTRAINT [DF_tblFinYears_DateEdited] DEFAULT(getdate())", sql)
        ' Key constraints use the same naming with PK_ and UIX_ plus the table name; the unique
        ' one lists its columns in order.
        Assert.Contains("CONSTRAINT [PK_tblFinYears] PRIMARY KEY CLUSTERED ([Key])", sql)
        Assert.Contains("CONSTRAINT [UIX_tblFinYears] UNIQUE NONCLUSTERED ([FinYearNr],[CompanyNr])", sql)
        Assert.Contains("ALTER TABLE [dbo].[tblFinYears]" & Environment.NewLine & vbTab & "WITH CHECK ADD CONSTRAINT [FK_tblFinYears_CompanyNr]" & Environment.NewLine &
                        vbTab & "FOREIGN KEY([CompanyNr])" & Environment.NewLine & vbTab & "REFERENCES [dbo].[tblCompanies]([CompanyNr])", sql)
        ' Without relations the script ends with the table.
        Assert.DoesNotContain("FOREIGN KEY", TestDb.Schema.Tables.Find("tblFinYears").SqlCreateTable(True, DBAppType.MSSql))
    End Sub

    <Fact>
    Public Sub SqlUpdateTable_CopiesTheDataOfAChangedColumnThroughATemporaryTable()
        ' Version 101 changes the column Open of tblFinYears from bit to int.
        Dim dbdf As New DBDefinitionFile(TestDb.SchemaFilePath)
        Dim v100 As DBVersion = dbdf.GetLastVersion()
        ' The changed copy goes into a new version 101, so v100 keeps the original table for the
        ' comparison.
        Dim v101 As New DBVersion With {.Number = 101}
        dbdf.Versions.Add(v101)
        v101.Tables.CopyTableAndAdd(v100.Tables.Find("tblFinYears")).Columns.Find("Open").DataType = DataType.Int

        Dim newTbl As Table = v101.View.Tables.Find("tblFinYears")
        Dim sql As String = newTbl.SqlUpdateTable(v100.View.Tables.Find("tblFinYears"), False, False, Nothing, DBAppType.MSSql)
        ' SplitBatches cuts the script into its batches; trimming lets the StartsWith and EndsWith
        ' checks ignore surrounding white space.
        Dim batches As List(Of String) = ExecuteSqlScript.SplitBatches(sql).Select(Function(b) b.Trim()).ToList()

        Dim create As Integer = batches.FindIndex(Function(b) b.StartsWith("CREATE TABLE [dbo].[Tmp_tblFinYears]("))
        Dim copy As Integer = batches.FindIndex(Function(b) b.Contains("INSERT INTO [dbo].[Tmp_tblFinYears]"))
        Dim drop As Integer = batches.FindIndex(Function(b) b.EndsWith("DROP TABLE [dbo].[tblFinYears]"))
        Dim rename As Integer = batches.FindIndex(Function(b) b.StartsWith("EXEC sp_rename 'dbo.Tmp_tblFinYears', 'tblFinYears'"))
        ' The data must reach Tmp_tblFinYears before the old table is dropped, and the rename only
        ' works once the old name is free; the full script serves as the failure message.
        Assert.True(create >= 0 AndAlso create < copy AndAlso copy < drop AndAlso drop < rename, sql)
        Assert.Contains(vbTab & "[Open] int NULL", batches(create))
        ' Each old bit value is converted to int, and a value that is NULL or cannot be converted
        ' becomes 0.
        Assert.Contains("ISNULL(TRY_CONVERT(int, [Open]), 0)", batches(copy))
        ' The source table is held under an exclusive table lock for the whole copy.
        Assert.Contains("FROM [dbo].[tblFinYears] With (HOLDLOCK TABLOCKX)", batches(copy))
        ' Dropping the old table removed its foreign key, so the key is added back after the
        ' rename.
        Assert.Contains(batches, Function(b) b.Contains("ADD CONSTRAINT [FK_tblFinYears_CompanyNr]") AndAlso batches.IndexOf(b) > rename)
    End Sub

    ''' <summary>
    ''' The copy batch of tblFinYears when UserEdited (nvarchar(25)) goes from oldSize to newSize
    ''' (-1 = MAX).
    ''' </summary>
    Private Shared Function CopyBatchOfResizedText(oldSize As Integer, newSize As Integer) As String
        Dim dbdf As New DBDefinitionFile(TestDb.SchemaFilePath)
        Dim v100 As DBVersion = dbdf.GetLastVersion()
        ' The old size is set on v100 before copying, so the v101 copy starts from it and only the
        ' new size differs.
        v100.Tables.Find("tblFinYears").Columns.Find("UserEdited").Size = oldSize
        Dim v101 As New DBVersion With {.Number = 101}
        dbdf.Versions.Add(v101)
        v101.Tables.CopyTableAndAdd(v100.Tables.Find("tblFinYears")).Columns.Find("UserEdited").Size = newSize
        Dim sql As String = v101.View.Tables.Find("tblFinYears").SqlUpdateTable(v100.View.Tables.Find("tblFinYears"), False, False, Nothing, DBAppType.MSSql)
        Return ExecuteSqlScript.SplitBatches(sql).Single(Function(b) b.Contains("INSERT INTO [dbo].[Tmp_tblFinYears]"))
    End Function

    <Fact>
    Public Sub SqlUpdateTable_CutsATextOnlyToASmallerSize()
        ' Only shrinking truncates: 25 to 10 and MAX to 25 copy through LEFT with the new size,
        ' while growing to 50 or to MAX copies the text unchanged.
        Assert.Contains("LEFT([UserEdited], 10)", CopyBatchOfResizedText(25, 10))
        Assert.Contains("LEFT([UserEdited], 25)", CopyBatchOfResizedText(-1, 25))
        Assert.DoesNotContain("LEFT(", CopyBatchOfResizedText(25, 50))
        Assert.DoesNotContain("LEFT(", CopyBatchOfResizedText(25, -1))
    End Sub

    <Fact>
    Public Sub ExportToCsv_DoublesTheQuotesInsideAText()
        Dim dt As New Data.DataTable()
        dt.Columns.Add("Name", GetType(String))
        dt.Columns.Add("Nr", GetType(Integer))
        dt.Rows.Add("Kiosk ""Zum Eck""", 7)
        Dim csv As String = IO.Path.GetTempFileName()
        dt.ExportToCsv(csv)
        ' Semicolons separate the fields and a header row comes first; the text is quoted with
        ' each inner quote doubled, while the integer stays unquoted.
        Assert.Equal({"Name;Nr", """Kiosk """"Zum Eck"""""";7"}, IO.File.ReadAllLines(csv))
    End Sub

    <Fact>
    Public Sub CheckTable_FindsTheChangedColumnBetweenVersions()
        Dim dbdf As New DBDefinitionFile(TestDb.SchemaFilePath)
        Dim oldTbl As Table = dbdf.GetLastVersion().Tables.Find("tblFinYears")
        Dim newTbl As Table = New DBVersion With {.Number = 101}.Tables.CopyTableAndAdd(oldTbl)
        ' On the copy one column is resized and one is marked deleted, so the diff must report
        ' exactly those two and show the unchanged primary key as None.
        newTbl.Columns.Find("UserEdited").Size = 50
        newTbl.Columns.Find("DateEnd").Deleted = True

        Dim diff As ShemaDiffList = CheckSchema.CheckTable(newTbl, oldTbl)

        Assert.Equal({"Changed UserEdited", "Delete DateEnd"}, diff.Select(Function(d) d.DiffStatus.ToString() & " " & d.Name))
        Assert.Equal(DiffStatus.None, diff.PrimaryKeyStatus.DiffStatus)
    End Sub

    <Fact>
    Public Sub SqlDropRelations_WithoutDatabaseInfoDropsTheGivenRelations()
        ' Without database info the relations passed in are dropped as given, here the CompanyNr
        ' foreign key.
        Dim sql As String = DatabaseExtensions.SqlDropRelations(TestDb.Schema.Tables.Find("tblFinYears").Relations, Nothing)
        Assert.Contains("DROP CONSTRAINT [FK_tblFinYears_CompanyNr]", sql)
    End Sub

End Class
