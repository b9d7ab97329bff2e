Imports System.IO
Imports Ixtelix.Entity.DBShema
Imports Xunit

''' <summary>
''' Tests that the schema file round-trips through the schema classes, that relations link both
''' tables, and that later versions merge into a view. Schema paths and the loaded schema come from
''' TestDb.
''' </summary>
Public Class IxtelixEntityDBShemaTests

    <Fact>
    Public Sub ShippedSchemaFile_ReadsAndWritesBackEqual()
        Dim dbdf As New DBDefinitionFile(TestDb.SchemaFilePath)
        ' GetTempFileName creates an empty file, which Save then overwrites. The Finally removes
        ' it even when the text comparison fails.
        Dim copy As String = Path.GetTempFileName()
        Try
            dbdf.Save(copy)
            ' The whole text is compared, so any change Save makes to order, formatting or
            ' whitespace fails the test.
            Assert.Equal(File.ReadAllText(TestDb.SchemaFilePath), File.ReadAllText(copy))
        Finally
            File.Delete(copy)
        End Try
        Assert.Equal("Gallanix", dbdf.Product)
        Assert.Equal(100, dbdf.GetLastVersion().Number)
    End Sub

    <Fact>
    Public Sub Relations_LinkForeignKeyAndPrimaryKeyTables()
        Dim finYears As Table = TestDb.Schema.Tables.Find("tblFinYears")
        ' The test reads GetRelations(True) as the relations in which tblFinYears holds the
        ' foreign key. Single fails if no such relation, or more than one, points at tblCompanies.
        Dim rel As Relation = finYears.GetRelations(True).Single(Function(r) r.PkTable.Name = "tblCompanies")
        Assert.Equal("CompanyNr", rel.RelationColumns(0).FkColumn.Name)
        Assert.Equal("CompanyNr", rel.RelationColumns(0).PkColumn.Name)
        ' An equal relation must also be listed in the primary-key table's PkRelations, so the
        ' relation is reachable from both ends.
        Assert.Contains(rel, TestDb.Schema.Tables.Find("tblCompanies").PkRelations)
    End Sub

    <Fact>
    Public Sub View_MergesEarlierVersionsAndLeavesOutDeletedTables()
        Dim dbdf As New DBDefinitionFile()
        Dim v100 As New DBVersion With {.Number = 100}
        Dim v101 As New DBVersion With {.Number = 101}
        dbdf.Versions.Add(v100)
        dbdf.Versions.Add(v101)
        Dim a As New Table With {.Name = "tblA"}
        a.Columns.Add(New Column With {.Name = "Key", .IsKey = True})
        v100.Tables.Add(a)
        v100.Tables.Add(New Table With {.Name = "tblGone", .Deleted = True})
        ' Version 101 adds a column to tblA: the same table (Id) with only the new column.
        Dim a2 As New Table With {.Id = a.Id, .Name = "tblA"}
        a2.Columns.Add(New Column With {.Name = "Text", .Number = 1})
        v101.Tables.Add(a2)

        ' Worked case: the view merges 100 and 101 by table Id. tblA gets Key from 100 and Text
        ' from 101, and tblGone is left out because it is marked Deleted.
        Dim view As DBVersion = dbdf.LastVersionWithAllTables
        Assert.True(view.IsView)
        Assert.Equal({"tblA"}, view.Tables.Select(Function(t) t.Name))
        Assert.Equal({"Key", "Text"}, view.Tables(0).ActiveColumns.Select(Function(c) c.Name))
        ' Building the view must not change version 101's own table, which still holds its single
        ' column.
        Assert.Equal(1, v101.Tables(0).Columns.Count)
    End Sub

End Class
