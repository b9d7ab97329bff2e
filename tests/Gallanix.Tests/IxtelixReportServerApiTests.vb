Imports System.IO
Imports Ixtelix.Core
Imports Ixtelix.Data.Core
Imports Ixtelix.Entity.DBShema
Imports Ixtelix.ReportServer.Api
Imports Ixtelix.ReportServer.Dal
Imports Xunit

''' <summary>
''' The report server's tables (tblAS*) on the test database, created from the program's own
''' report server schema (RepSrvDBSchema.CrReportServerDBShema), and a manager connected to them.
''' </summary>
Public Module RepSrvTestDb

    ''' <summary>
    ''' Gives each test an empty report-server database. It drops and recreates every active table
    ''' of the embedded schema, then connects a new manager and checks the two root groups.
    ''' </summary>
    Public Function NewManager() As ReportServerManager
        ReportServerManager.DoNotStoreInRegistry = True
        Dim schemaFile As String = Path.GetTempFileName()
        ' DBDefinitionFile reads from a path, so the embedded schema bytes go to a temporary file
        ' first. The file is deleted once the tables exist.
        File.WriteAllBytes(schemaFile, RepSrvDBSchema.CrReportServerDBShema)
        Using conn = TestDb.Open(), cmd = conn.CreateCommand()
            For Each tbl As Ixtelix.Entity.DBShema.Table In New DBDefinitionFile(schemaFile).LastVersionWithAllTables.ActiveTables
                ' Dropping first keeps setup repeatable: tables left by earlier tests are replaced
                ' instead of making CREATE fail.
                cmd.CommandText = "DROP TABLE IF EXISTS [" & tbl.Name & "]"
                cmd.ExecuteNonQuery()
                cmd.CommandText = TestDb.CreateTableSql(tbl)
                cmd.ExecuteNonQuery()
            Next
        End Using
        File.Delete(schemaFile)
        ' All tests share one report folder under the temp path. CurrentUser is the Windows
        ' account name, and the per-user export settings test later switches it.
        Dim manager As New ReportServerManager With {.ReportPath = Path.Combine(Path.GetTempPath(), "RepSrvTests"), .CurrentUser = Environment.UserName}
        Directory.CreateDirectory(manager.ReportPath)
        ' SetConnection reports failure as False. Asserting it here stops a test at setup with a
        ' clear cause.
        Assert.True(manager.SetConnection(ProviderName.Odbc, TestDb.ConnStr, Nothing))
        Assert.Equal(2, manager.Nodes.Count)
        Return manager
    End Function

    ''' <summary>A report in the user group with a parameter of a new parameter type.</summary>
    Public Function NewReport(manager As ReportServerManager, name As String, parType As ParType) As Report
        ' Each report gets its own parameter type. It is saved at once, so it is in the database
        ' before the report that refers to it is saved.
        Dim pt As ParameterType = manager.ParameterTypes.AddNew()
        pt.ParType = parType
        pt.ParNameD = name & " Typ"
        Assert.True(manager.ParameterTypes.Save(False))
        Dim rep As Report = manager.UserGroup.Reports.AddNew()
        rep.RptNameD = name
        rep.ReportFileName = name & ".rpt"
        ' ReportPath is read only after ReportFileName is set. Dummy text is written so the report
        ' file exists on disk.
        File.WriteAllText(rep.ReportPath, "rpt")
        Dim par As Parameter = rep.Parameters.AddNew()
        par.ParName = "fl_p_" & name
        par.ParameterType = pt
        ' The report is returned unsaved, so a test can still change it (for example blank its
        ' name) before calling Save.
        Return rep
    End Function

End Module

Public Class IxtelixReportServerApiTests

    ''' <summary>
    ''' Counts rows over a new connection, bypassing the manager's cached collections, so assertions
    ''' see what was actually written. The name is bracket-quoted and comes only from the tests.
    ''' </summary>
    Private Shared Function CountRows(table As String) As Integer
        Using conn = TestDb.Open(), cmd = conn.CreateCommand()
            cmd.CommandText = "SELECT COUNT(*) FROM [" & table & "]"
            Return CInt(cmd.ExecuteScalar())
        End Using
    End Function

    <Fact>
    Public Sub Nodes_CreateTheTwoRootGroupsOnce()
        Dim manager = RepSrvTestDb.NewManager()

        ' The names are taken into a list before ResetNodes, so they come from the first load.
        Dim roots = manager.Nodes.Cast(Of ReportTree).ToList()
        manager.ResetNodes()
        ' A second manager must still see two roots, and the table must hold only two rows. So
        ' loading again does not add root rows.
        Dim again = New ReportServerManager().Nodes

        Assert.Equal({"Benutzer Reports", "Standard Reports"}, roots.Select(Function(n) n.DisplayName).ToArray())
        Assert.Equal(2, again.Count)
        Assert.Equal(2, CountRows("tblASReportTree"))
        ' The default group's key is fixed, so it is the same in every database.
        Assert.Equal(New Guid("00000000-0000-0000-0000-000000000001"), manager.DefaultGroup.Key)
        Assert.Equal(ReportTreeType.UserTree, manager.UserGroup.TreeType)
    End Sub

    <Fact>
    Public Sub Report_SavesWithItsParametersAndDeletesThem()
        Dim manager = RepSrvTestDb.NewManager()
        Dim rep = RepSrvTestDb.NewReport(manager, "Umsatz", ParType.Textbox)
        ' A detail value is added before saving, so the save is shown to reach parameter details
        ' too.
        rep.Parameters(0).ParameterDetails.AddNew().Value = "A"
        Dim path As String = rep.ReportPath

        Assert.True(rep.Save())
        ' After ReloadAllData, FindbyPath returns the freshly loaded report rather than the rep
        ' object built above.
        manager.ReloadAllData()
        Dim loaded = manager.Reports.FindbyPath(path)

        Assert.Equal("Umsatz", loaded.DisplayName)
        Assert.Equal(manager.UserGroup.Key, loaded.ReportTreeKey)
        Assert.Equal("fl_p_Umsatz", Assert.Single(loaded.Parameters).ParName)
        Assert.Equal("A", Assert.Single(loaded.Parameters(0).ParameterDetails).Value)
        Assert.Contains(loaded, manager.UserGroup.Nodes)

        ' The counts are checked only after Reports.Save(False), which writes the deletion.
        ' Parameters and their details must be removed with the report.
        Assert.True(loaded.Delete())
        Assert.True(manager.Reports.Save(False))
        Assert.Equal(0, CountRows("tblASParameters"))
        Assert.Equal(0, CountRows("tblASParameterDetails"))
    End Sub

    <Fact>
    Public Sub Report_WithoutNameIsNotSaved()
        Dim manager = RepSrvTestDb.NewManager()
        Dim rep = RepSrvTestDb.NewReport(manager, "Leer", ParType.Textbox)
        ' With an empty name, Save must return False and write nothing: the report table stays
        ' empty.
        rep.RptNameD = ""

        Assert.False(rep.Save())
        Assert.Equal(0, CountRows("tblASReports"))
    End Sub

    <Fact>
    Public Sub ExportSettings_AreSavedPerUser()
        Dim manager = RepSrvTestDb.NewManager()
        Dim rep = RepSrvTestDb.NewReport(manager, "Liste", ParType.Textbox)
        Assert.True(rep.Save())

        ' The same report is saved a second time, now with an export path. Reloading as the same
        ' user returns it, while another CurrentUser must get an empty path, so the setting is
        ' stored per user.
        rep.ExportSettings.ExportPath = "C:\Export"
        Assert.True(rep.Save())
        manager.ReloadAllData()
        Dim mine = manager.Reports.FindbyPath(rep.ReportPath).ExportSettings.ExportPath
        manager.CurrentUser = "other"
        manager.ReloadAllData()

        Assert.Equal("C:\Export", mine)
        Assert.Equal("", manager.Reports.FindbyPath(rep.ReportPath).ExportSettings.ExportPath)
    End Sub

    <Fact>
    Public Sub Variables_ComputeTheDateRanges()
        Dim manager = RepSrvTestDb.NewManager()
        ' Each name becomes a Variable parameter type whose AppVarName equals the name. All are
        ' saved before InitVariables(True) is called.
        For Each name In {"@BeginActualWeek", "@EndMonth", "@BegQtr", "@ActUser"}
            Dim pt As ParameterType = manager.ParameterTypes.AddNew()
            pt.ParType = ParType.Variable
            pt.ParNameD = name
            pt.AppVarName = name
        Next
        Assert.True(manager.ParameterTypes.Save(False))
        manager.InitVariables(True)

        manager.Variables.RefreshVariables()
        Dim today As Date = Date.Today

        ' Worked case: on Wednesday the 10th the result must be Monday the 8th. On a Sunday it is
        ' the Monday six days back, which is why the range starts at -6.
        Assert.Equal(DayOfWeek.Monday, CDate(manager.Variables("@BeginActualWeek")).DayOfWeek)
        Assert.InRange(CDate(manager.Variables("@BeginActualWeek")), today.AddDays(-6), today)
        ' Only the date part is compared, so a time of day is allowed. In a leap-year February the
        ' expected day is the 29th.
        Assert.Equal(New Date(today.Year, today.Month, Date.DaysInMonth(today.Year, today.Month)), CDate(manager.Variables("@EndMonth")).Date)
        ' Worked case: in August (8 - 1) \ 3 * 3 + 1 = 7, so 1 July is expected. There is no .Date
        ' here, so the value must carry no time.
        Assert.Equal(New Date(today.Year, ((today.Month - 1) \ 3) * 3 + 1, 1), manager.Variables("@BegQtr"))
        ' Update returns True for a known variable and False for an unknown name; it does not add
        ' the unknown one.
        Assert.True(manager.Variables.Update(RptVariables.ActUser, "max"))
        Assert.False(manager.Variables.Update("@NoSuchVariable", 1))
        Assert.Equal("max", manager.Variables("@ActUser"))
    End Sub

    <Fact>
    Public Sub TableComboBox_WithoutDisplayFields_ListsTheValuesAsTheirText()
        Dim manager = RepSrvTestDb.NewManager()
        ' Combo items are queried through the report-data connection. It points at the test
        ' database, so tblASReportTree exists there.
        manager.RepDataProviderName = ProviderName.Odbc
        manager.RepDataConnectionString = TestDb.ConnStr
        Dim par = RepSrvTestDb.NewReport(manager, "Gruppen", ParType.TableComboBox).Parameters(0)
        par.ParameterDetail.DetTable = "tblASReportTree"
        ' Only a selection value is set, with no display fields, so each value must appear as both
        ' DisplayMember and ValueMember. Distinct plus sorting gives each root name once, in
        ' alphabetical order.
        par.ParameterDetail.DetSelectionVal = "NodeDescD"
        par.ParameterDetail.Distinct = True
        par.ParameterDetail.DetSortType = True

        Dim items = par.GetItemsSource()

        Assert.Equal({"Benutzer Reports", "Standard Reports"}, items.Rows.Cast(Of DataRow).Select(Function(r) CStr(r("DisplayMember"))).ToArray())
        Assert.Equal("Benutzer Reports", items.Rows(0)("ValueMember"))
    End Sub

    <Fact>
    Public Sub BooleanParameter_TakesOnlyWholeOneOrZero()
        Dim value As Boolean
        ' Only whole 1 or 0 is accepted. Fractions fail, and 3000000000 fails because it is above
        ' Integer.MaxValue (2147483647).
        Assert.True(ParameterExtensions.TryParseToParamType(ParCrType.Boolean, "1", value))
        Assert.True(value)
        Assert.False(ParameterExtensions.TryParseToParamType(ParCrType.Boolean, "0.5", value))
        Assert.False(ParameterExtensions.TryParseToParamType(ParCrType.Boolean, "1.4", value))
        Assert.False(ParameterExtensions.TryParseToParamType(ParCrType.Boolean, "3000000000", value))
    End Sub

    <Fact>
    Public Sub View_WithLtrimIsCreated_AndAFailedStatementIsReported()
        Dim manager = RepSrvTestDb.NewManager()
        manager.RepDataProviderName = ProviderName.Odbc
        manager.RepDataConnectionString = TestDb.ConnStr
        Using conn = TestDb.Open(), cmd = conn.CreateCommand()
            ' The view is dropped first, so CreateUpdateSqlView has to create it rather than find
            ' an old one.
            cmd.CommandText = "DROP VIEW IF EXISTS [vwGruppen]"
            cmd.ExecuteNonQuery()
        End Using
        Dim view As View = manager.Views.AddNew()
        view.Name = "vwGruppen"
        view.Statement = "SELECT LTRIM(RTRIM(NodeDescD)) AS Gruppe FROM [tblASReportTree]"

        ' The nested LTRIM(RTRIM(...)) statement must be accepted and the view must then exist in
        ' the report-data database.
        Assert.True(view.CreateUpdateSqlView())
        Assert.True(manager.RepDataDBInfo.ExistsView("vwGruppen", True))
        view.Statement = "SELECT NoSuchColumn FROM [tblASReportTree]"
        ' A statement naming an unknown column must make the call return False instead of
        ' throwing.
        Assert.False(view.CreateUpdateSqlView())
    End Sub

End Class
