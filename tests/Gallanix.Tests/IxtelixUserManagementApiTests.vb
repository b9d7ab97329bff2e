Imports System.IO
Imports Ixtelix.Data.Core
Imports Ixtelix.Entity.DBShema
Imports Ixtelix.UserManagement.Api
Imports Xunit

' User management (003) on MariaDB: the tblUM* tables come from the schema the manager embeds
' (DbdfResources.UserMngmtDBShema, handed out as the migration's schema data).
Public Class IxtelixUserManagementApiTests

    ''' <summary>
    ''' xUnit creates a new class instance for each test, so this shared flag lets the tables be
    ''' created only once per test process.
    ''' </summary>
    Private Shared tablesCreated As Boolean
    ''' <summary>
    ''' The tables emptied before every test; the UI tests reuse this list through PrepareDb.
    ''' </summary>
    Friend Shared ReadOnly UMTables As String() = {"tblUMLCProof", "tblUMGroupsToCommands", "tblUMWindowsToGroups", "tblUMWindowsToModules", "tblUMCompaniesToUsers", "tblUMTabs", "tblUMWindows", "tblUMCommands", "tblUMUsers", "tblUMGroups"}

    ''' <summary>
    ''' The manager is a single shared instance, so PrepareDb resets its state before each test.
    ''' </summary>
    Friend ReadOnly Manager As UserMngmtManager = UserMngmtManager.Instance

    ''' <summary>
    ''' Runs before each test, so every test starts on empty tables.
    ''' </summary>
    Public Sub New()
        PrepareDb()
    End Sub

    ''' <summary>
    ''' Creates the tables once, empties them and drops the manager's cached tables.
    ''' </summary>
    Friend Shared Sub PrepareDb()
        If Not tablesCreated Then
            Dim file As String = Path.GetTempFileName()
            ' The manager's embedded schema bytes go to a temporary file because DBDefinitionFile
            ' reads from a path.
            IO.File.WriteAllBytes(file, UserMngmtManager.GetDBMigOptions().DBShemaFileData)
            Dim schema As DBVersion = New DBDefinitionFile(file).LastVersionWithAllTables
            IO.File.Delete(file)
            For Each tbl As Table In schema.ActiveTables
                TestDb.Execute("DROP TABLE IF EXISTS [" & tbl.Name & "]")
                TestDb.Execute(TestDb.CreateTableSql(tbl))
            Next
            tablesCreated = True
        End If
        Dim manager As UserMngmtManager = UserMngmtManager.Instance
        ' Reconnects only when the connection string differs, so repeated preparation keeps the
        ' existing connection.
        If manager.ConnectionString <> TestDb.ConnStr Then Assert.True(manager.SetConnection(ProviderName.Odbc, TestDb.ConnStr, Nothing))
        For Each name In UMTables
            TestDb.Execute("DELETE FROM [" & name & "]")
        Next
        ' After the DELETEs, the cached collections are dropped so the manager reloads empty
        ' tables. The signed-in user, licensed modules and app code are cleared so no state
        ' carries into the next test.
        manager.ResetCollections(False)
        manager.LoggedUser = Nothing
        manager.ValidModules.Clear()
        manager.LicenseAppCode = 0
    End Sub

    ''' <summary>
    ''' Saves the group immediately so its Key can be used in rights rows; also used by the UI
    ''' tests.
    ''' </summary>
    Friend Shared Function NewGroup(manager As UserMngmtManager, name As String, Optional isLicenseGroup As Boolean = False, Optional appCode As Integer? = Nothing) As UMGroup
        Dim grp As UMGroup = manager.UMGroups.AddNew()
        grp.Groupname = name
        grp.IsLicenseGroup = isLicenseGroup
        grp.LicenseAppCode = appCode
        Assert.True(grp.Save(False))
        Return grp
    End Function

    Private Function NewCommand(name As String) As UMCommand
        Dim cmd As UMCommand = Manager.UMCommands.AddNew()
        cmd.cmdName = name
        cmd.WindowName = "UserWindow"
        cmd.TabName = ""
        Assert.True(cmd.Save(False))
        Return cmd
    End Function

    <Fact>
    Public Sub CreateDefaultGroupToCommands_GivesOnlyAdministratorEveryCommand()
        Dim admin = NewGroup(Manager, "Administrator")
        Dim users = NewGroup(Manager, "Benutzer")
        Dim cmd1 = NewCommand("SaveCommand")
        Dim cmd2 = NewCommand("DeleteCommand")

        ' Called twice: the second call must not add rows that already exist.
        Manager.CreateDefaultGroupToCommands()
        ' A second run adds nothing.
        Manager.CreateDefaultGroupToCommands()

        Manager.ResetCollections(False)
        Dim rows = Manager.UMGroupsToCommands.ToList()
        ' Worked count: 2 groups × 2 commands gives exactly 4 rows, one per pair.
        Assert.Equal(4, rows.Count)
        For Each cmd In {cmd1, cmd2}
            ' Only the group named Administrator gets Access; every other group's row is created
            ' with Access False.
            Assert.True(rows.Single(Function(r) r.GroupKey = admin.Key AndAlso r.CommandKey = cmd.Key).Access)
            Assert.False(rows.Single(Function(r) r.GroupKey = users.Key AndAlso r.CommandKey = cmd.Key).Access)
        Next
    End Sub

    <Fact>
    Public Sub CreateLCProofEntry_WritesTheSignOnAuditRow()
        ' The asserts below tie the arguments to columns: login to APPLogin, True to SignOnOff,
        ' 3000 to LicenseAppCode and the text to CheckingText. Windows user and machine name are
        ' filled in by the call.
        Manager.CreateLCProofEntry(EntryType.Normal, True, "anna", 3000, "Anmeldung")

        Using conn = TestDb.Open(), cmd As New Odbc.OdbcCommand("SELECT [APPLogin], [SignOnOff], [LicenseAppCode], [WindowsLogin], [DeviceName], [EntryType], [CheckingText], [SignOnOffTime] FROM [tblUMLCProof]", conn), rd = cmd.ExecuteReader()
            Assert.True(rd.Read())
            Assert.Equal("anna", rd.GetString(0))
            Assert.True(rd.GetBoolean(1))
            Assert.Equal(3000, rd.GetInt32(2))
            Assert.Equal(Environment.UserName, rd.GetString(3))
            Assert.Equal(Environment.MachineName, rd.GetString(4))
            Assert.Equal(CInt(EntryType.Normal), rd.GetInt32(5))
            Assert.Equal("Anmeldung", rd.GetString(6))
            ' The window allows five minutes back and one forward, so small clock differences
            ' between database and test do not fail it.
            Assert.InRange(rd.GetDateTime(7), Date.Now.AddMinutes(-5), Date.Now.AddMinutes(1))
            ' Exactly one audit row must have been written.
            Assert.False(rd.Read())
        End Using
    End Sub

    <Fact>
    Public Sub ClearingRegistryValuesThatWereNeverStored_DoesNothing()
        ' With False, DeleteSubKeyTree does not throw when the key is missing. The setters
        ' therefore run against values that were never stored and must not throw.
        Microsoft.Win32.Registry.CurrentUser.DeleteSubKeyTree(ConnStrExtensions.constAppRegKeyPath, False)
        Try
            ConnStrExtensions.SetConnStrToRegistry("")
            ConnStrExtensions.SetProviderToRegistry(ProviderName.None)
            ConnStrExtensions.SetRepSrvProviderToRegistry(ProviderName.None)
            ConnStrExtensions.SetRepSrvConnStrToRegistry("")
        Finally
            Microsoft.Win32.Registry.CurrentUser.DeleteSubKeyTree(ConnStrExtensions.constAppRegKeyPath, False)
        End Try
    End Sub

End Class
