#If API_APPLICATION Then
' Kept out of the build until 010_Api compiles (it waits for managers of other parts); then drop
' this #If/#End If pair and reference 010_Api/src/Api.csproj from the test project.
Imports Api.Common
Imports Ixtelix.Data.Core
Imports Microsoft.Win32
Imports Xunit

Public Class ApiTests

    Private Shared Function Connected() As Api.Application
        Dim app As New Api.Application()
        Assert.True(app.SetConnection(ProviderName.Odbc, TestDb.ConnStr, Nothing))
        Return app
    End Function

    <Fact>
    Public Sub SetConnection_EveryManagerWorksOnTheSameDataAndCompany()
        Dim app = Connected()
        app.CompanyNr = 3
        Dim root As IApplication = app
        For Each prop In GetType(IApplication).GetProperties().Where(Function(p) p.Name.EndsWith("Manager"))
            Dim manager As Object = prop.GetValue(root)
            Assert.NotNull(manager)
            Assert.Same(manager, prop.GetValue(root))
            Assert.Same(app, prop.PropertyType.GetProperty("Application").GetValue(manager))
            Assert.Equal(3, CInt(prop.PropertyType.GetProperty("CompanyNr").GetValue(manager)))
            Assert.Equal(TestDb.ConnStr, CStr(manager.ConnectionString))
        Next
    End Sub

    <Fact>
    Public Sub CheckGridEditable_ReadsTheGridEditableAttribute()
        Dim root As IApplication = New Api.Application()
        Assert.True(root.CheckGridEditable(GetType(Api.Parts.OrderTypes)))
        Assert.False(root.CheckGridEditable(GetType(Api.Parts.Parts)))
        Assert.False(root.CheckGridEditable(GetType(String)))
    End Sub

    <Fact>
    Public Sub StartDataMigration_RecomputesHashCodesAndRawPartNames_ThenTurnsItselfOff()
        TestDb.CreateTables("tblCleaned", "tblDocDetail", "tblDocDetailHist", "tblWasteData")
        Dim cleanedKey = Guid.NewGuid()
        Const rtf As String = "{\rtf1\ansi{\fonttbl{\f0 Arial;}}\f0 Hallo Welt\par}"
        TestDb.Execute($"INSERT INTO [tblCleaned] ([Key], [AdrKey], [TourKey], [ContTypeKey], [CleanID], [NbrCleaned], [CleanDate]) VALUES ('{cleanedKey}', '{Guid.NewGuid()}', '{Guid.NewGuid()}', '{Guid.NewGuid()}', 'C1', 2, '2024-05-06 07:08:09')")
        TestDb.Execute($"INSERT INTO [tblDocDetail] ([Key], [PosiSort], [PartName]) VALUES ('{Guid.NewGuid()}', 1, '{rtf}')")
        TestDb.Execute($"INSERT INTO [tblDocDetailHist] ([Key], [PosiSort], [PartName]) VALUES ('{Guid.NewGuid()}', 1, '{rtf}')")
        Using key = Registry.CurrentUser.CreateSubKey("Software\IXTELIX\Gallanix")
            key.SetValue("IsDataMigrationActive", 1)
        End Using
        Dim app = Connected()

        Assert.True(Api.DataMigration.IsDataMigrationActive())
        Assert.True(Api.DataMigration.StartDataMigration(app))
        Assert.False(Api.DataMigration.IsDataMigrationActive())

        Dim cleaned = app.ContainersCleaningManager.Cleaneds.FindItem("Key", cleanedKey)
        Dim storedHash As String = Scalar("SELECT [HashCode] FROM [tblCleaned]")
        Assert.False(String.IsNullOrEmpty(storedHash))
        Assert.Equal(cleaned.CreateHashCode(), storedHash)
        Assert.Equal("Hallo Welt", Scalar("SELECT [PartNameRaw] FROM [tblDocDetail]").Trim())
        Assert.Equal("Hallo Welt", Scalar("SELECT [PartNameRaw] FROM [tblDocDetailHist]").Trim())
    End Sub

    Private Shared Function Scalar(sql As String) As String
        Using conn = TestDb.Open(), cmd As New System.Data.Odbc.OdbcCommand(sql, conn)
            Return Convert.ToString(cmd.ExecuteScalar())
        End Using
    End Function

End Class
#End If
