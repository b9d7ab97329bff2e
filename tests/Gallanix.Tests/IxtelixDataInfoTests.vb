Imports Ixtelix.Data.Core
Imports Ixtelix.Data.Info
Imports Xunit

Public Class IxtelixDataInfoTests

    <Fact>
    Public Sub GetDelSqlStmnts_DeletesTheChildRowsOfEachRelationToTheParent()
        ' The child refers to the parent twice, as creator and as modifier.
        TestDb.Execute("DROP TABLE IF EXISTS [tblTestChild], [tblTestParent]")
        TestDb.Execute("CREATE TABLE [tblTestParent] ([Key] int PRIMARY KEY)")
        TestDb.Execute("CREATE TABLE [tblTestChild] ([Id] int PRIMARY KEY, [CreatorKey] int, [ModifierKey] int, " &
                       "CONSTRAINT [FK_tblTestChild_CreatorKey] FOREIGN KEY ([CreatorKey]) REFERENCES [tblTestParent]([Key]), " &
                       "CONSTRAINT [FK_tblTestChild_ModifierKey] FOREIGN KEY ([ModifierKey]) REFERENCES [tblTestParent]([Key]))")
        Try
            ' Child 10 refers to parent 1 as creator and child 20 refers to it as modifier, so
            ' deleting parent 1 reaches each child through a different relation.
            TestDb.Execute("INSERT INTO [tblTestParent] VALUES (1), (2)")
            TestDb.Execute("INSERT INTO [tblTestChild] VALUES (10, 1, 2), (20, 2, 1)")
            Using dbInfo As New DatabaseInfo(ProviderName.Odbc, TestDb.ConnStr)
                ' Asks for the statements that delete parent 1 together with the rows that depend
                ' on it.
                Dim stmnts As List(Of String) = DelDataWithDependencies.GetDelSqlStmnts(dbInfo, "tblTestParent", "[Key] = 1")
                ' MariaDB gives the table names in lower case.
                Assert.Equal(3, stmnts.Count)
                ' The first two statements are expected to be the child deletes, one per relation,
                ' creator before modifier; the third is not inspected.
                Assert.StartsWith("DELETE [tblTestChild] WHERE ([CreatorKey] = ", stmnts(0), StringComparison.OrdinalIgnoreCase)
                Assert.StartsWith("DELETE [tblTestChild] WHERE ([ModifierKey] = ", stmnts(1), StringComparison.OrdinalIgnoreCase)
            End Using
        Finally
            ' The tables are dropped whether or not the assertions pass.
            TestDb.Execute("DROP TABLE IF EXISTS [tblTestChild], [tblTestParent]")
        End Try
    End Sub

End Class
