Imports Api.Common
Imports Ixtelix.Data.Core
Imports Microsoft.Win32
Imports Xunit

Public Class ApiTests

    ' The test host has no entry assembly, which Gallanix.Dal.Extensions.GetSchemaFilePath reads;
    ' Init takes the schema file from TestDb instead.
    Private Class TestApplication
        Inherits Api.Application
        ''' <summary>
        ''' MyBase.Init is not called; this override only points the dataset at the test schema
        ''' file.
        ''' </summary>
        Protected Overrides Sub Init()
            DS.DbdfFilePath = TestDb.SchemaFilePath
        End Sub
    End Class

    Private Shared Function Connected() As Api.Application
        Dim app As New TestApplication()
        Assert.True(app.SetConnection(ProviderName.Odbc, TestDb.ConnStr, Nothing))
        Return app
    End Function

    <Fact>
    Public Sub SetConnection_EveryManagerWorksOnTheSameDataAndCompany()
        Dim app = Connected()
        app.CompanyNr = 3
        Dim root As IApplication = app
        ' Every IApplication property whose name ends in Manager is checked, so a manager added to
        ' the interface is covered without changing the test.
        For Each prop In GetType(IApplication).GetProperties().Where(Function(p) p.Name.EndsWith("Manager"))
            Dim manager As Object = prop.GetValue(root)
            Dim contract = {prop.PropertyType}.Concat(prop.PropertyType.GetInterfaces())
            ' GetProperty on an interface type does not search the interfaces it inherits, so read
            ' tries the declared type and then each of its interfaces, and uses the first one that
            ' declares the property.
            Dim read = Function(name As String) contract.Select(Function(t) t.GetProperty(name)).First(Function(p) p IsNot Nothing).GetValue(manager)
            Assert.NotNull(manager)
            ' A second read must return the same object, so each application hands out one manager
            ' instance rather than a new one per call.
            Assert.Same(manager, prop.GetValue(root))
            Assert.Same(app, read("Application"))
            ' CompanyNr is set after SetConnection and must still reach every manager.
            Assert.Equal(3, CInt(read("CompanyNr")))
            ' ConnectionString is read late-bound on the Object variable.
            Assert.Equal(TestDb.ConnStr, CStr(manager.ConnectionString))
        Next
    End Sub

    <Fact>
    Public Sub CheckGridEditable_ReadsTheGridEditableAttribute()
        Dim root As IApplication = New Api.Application()
        Assert.True(root.CheckGridEditable(GetType(Api.Parts.OrderTypes)))
        Assert.False(root.CheckGridEditable(GetType(Api.Parts.Parts)))
        ' String carries no such attribute and yields False.
        Assert.False(root.CheckGridEditable(GetType(String)))
    End Sub

    <Fact>
    Public Sub DataMigration_RecomputesCleanedHashCodes_AndSwitchesItselfOff()
        TestDb.CreateTables("tblCleaned")
        Dim cleanedKey = Guid.NewGuid()
        TestDb.Execute($"INSERT INTO [tblCleaned] ([Key], [AdrKey], [TourKey], [ContTypeKey], [CleanID], [NbrCleaned], [CleanDate]) VALUES ('{cleanedKey}', '{Guid.NewGuid()}', '{Guid.NewGuid()}', '{Guid.NewGuid()}', 'C1', 2, '2024-05-06 07:08:09')")
        ' Sets the migration flag under the current user's registry key, so StartDataMigration has
        ' work to do.
        Using key = Registry.CurrentUser.CreateSubKey("Software\IXTELIX\Gallanix")
            key.SetValue("IsDataMigrationActive", 1)
        End Using
        Dim app = Connected()

        Assert.True(Api.DataMigration.StartDataMigration(app))
        ' After a run the flag is cleared, so the migration does not run a second time.
        Assert.False(Api.DataMigration.IsDataMigrationActive())

        Dim cleaned = app.ContainersCleaningManager.Cleaneds.FindItem("Key", cleanedKey)
        ' The query has no WHERE clause and relies on the single row inserted above.
        Dim storedHash As String = Scalar("SELECT [HashCode] FROM [tblCleaned]")
        Assert.False(String.IsNullOrEmpty(storedHash))
        Assert.Equal(cleaned.CreateHashCode(), storedHash)
    End Sub

    Private Shared Function Scalar(sql As String) As String
        Using conn = TestDb.Open(), cmd As New System.Data.Odbc.OdbcCommand(sql, conn)
            Return Convert.ToString(cmd.ExecuteScalar())
        End Using
    End Function

End Class
