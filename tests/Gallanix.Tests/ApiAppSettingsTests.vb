Imports Api.AppSettings
Imports Ixtelix.Data.Core
Imports Xunit

Public Class ApiAppSettingsTests

    ''' <summary>
    ''' xUnit creates a new instance per test, so this shared flag seeds the tables once per
    ''' process.
    ''' </summary>
    Private Shared tablesCreated As Boolean

    Public Sub New()
        If Not tablesCreated Then
            TestDb.CreateTables("tblSystemModules", "tblSystemParameters", "tblSystemParameterData")
            ' A single module with number 1; every parameter that AddParam inserts belongs to it.
            TestDb.Execute("INSERT INTO [tblSystemModules] ([Key], [ModuleNbr], [ModulName]) VALUES ('" & Guid.NewGuid().ToString() & "', 1, 'Systemweite Parameter')")
            ' Parameter 148 has the default "7" that GetNumberOfLastDaysWD returns until a value
            ' is set, as the first test shows. Parameter 94 is flagged as a password.
            AddParam(148, 1, "7", False)
            AddParam(94, 6, "", True)
            tablesCreated = True
        End If
    End Sub

    Private Shared Sub AddParam(code As Integer, valueType As Integer, defaultValue As String, isPassword As Boolean)
        ' SortNbr and InternalCode both take the code, and DisplayText is P followed by the code.
        ' The parameter row itself is fixed at company 1 and year 1.
        TestDb.Execute(String.Format("INSERT INTO [tblSystemParameters] ([Key], [ModuleNbr], [SortNbr], [DisplayText], [CompNbr], [BusinessYearNbr], [ValueType], [DefaultValue], [GroupingNbr], [InternalCode], [IsPassword]) " &
                                     "VALUES ('{0}', 1, {1}, 'P{1}', 1, 1, {2}, '{3}', 0, {1}, {4})", Guid.NewGuid(), code, valueType, defaultValue, If(isPassword, 1, 0)))
    End Sub

    ''' <summary>
    ''' Each call builds a new manager, so a read after a write comes from the database rather than
    ''' from a cached object. The connection is set only if the shared data set is not already on
    ''' the test database.
    ''' </summary>
    Private Function NewManager(companyNr As Integer, finYearNr As Integer) As AppSettingsManager
        Dim mgr As New AppSettingsManager(Nothing)
        If Gallanix.Dal.GallanixDataSet.GetInstance.ConnectionString <> TestDb.ConnStr Then Assert.True(mgr.SetConnection(ProviderName.Odbc, TestDb.ConnStr, Nothing))
        mgr.CompanyNr = companyNr
        mgr.FinYearNr = finYearNr
        Return mgr
    End Function

    <Fact>
    Public Sub TypedValue_IsKeptPerCompanyAndYear_AndRestoredToItsDefault()
        ' Writes 14 for company 1 and year 2024. The other year and the other company still read
        ' the default 7, and RestoreValue brings back 7 for company 1 and year 2024.
        AppSettingsHelper.SetNumberOfLastDaysWD(NewManager(1, 2024), 14)

        Assert.Equal(14, NewManager(1, 2024).GetNumberOfLastDaysWD())
        Assert.Equal(7, NewManager(1, 2025).GetNumberOfLastDaysWD())
        Assert.Equal(7, NewManager(2, 2024).GetNumberOfLastDaysWD())

        Dim param As SystemParameter = NewManager(1, 2024).SystemParameters.Single(Function(p) p.InternalCode = 148)
        param.RestoreValue()
        Assert.Equal(7, NewManager(1, 2024).GetNumberOfLastDaysWD())
    End Sub

    <Fact>
    Public Sub PasswordParameter_IsStoredUnreadable_AndReadBack()
        AppSettingsHelper.SetEMailSenderPassword(NewManager(1, 2024), "geheim")

        ' Reads the stored value with plain SQL, bypassing the manager. This checks that it is
        ' kept with an Enc: prefix and without the plain text, while the helper still returns the
        ' original text.
        Dim stored As String = CStr(Gallanix.Dal.GallanixDataSet.GetInstance.ExecuteScalar("SELECT [Value] FROM [tblSystemParameterData] d JOIN [tblSystemParameters] p ON p.[Key] = d.[ParamKey] WHERE p.[InternalCode] = 94"))
        Assert.StartsWith("Enc:", stored)
        Assert.DoesNotContain("geheim", stored)
        Assert.Equal("geheim", AppSettingsHelper.GetEMailSenderPassword(NewManager(1, 2024)))
    End Sub

    <Fact>
    Public Sub ModuleTree_AddsEditsAndDeletesSubmodules_UnderRootModulesOnly()
        Dim mgr = NewManager(1, 2024)
        ' RootSystemModules.AddNew creates a top-level module. SystemModules.AddNew on a module
        ' creates its child.
        Dim root As SystemModule = mgr.RootSystemModules.AddNew()
        root.ModuleNbr = 9001
        root.ModulName = "Tbd4"
        Assert.True(root.Save())
        Dim child As SystemModule = root.SystemModules.AddNew()
        child.ModuleNbr = 9002
        child.ModulName = "Tbd4 Sub"
        Assert.True(child.Save())
        child.ModulName = "Tbd4 Unter"
        Assert.True(child.Save())

        ' Find on RootSystemModules takes the module number. The renamed child must be the only
        ' submodule.
        Dim reloaded As SystemModule = NewManager(1, 2024).RootSystemModules.Find(9001)
        Assert.Equal("Tbd4 Unter", Assert.Single(reloaded.SystemModules).ModulName)
        Dim duplicate As SystemModule = NewManager(1, 2024).RootSystemModules.AddNew()
        duplicate.ModuleNbr = 9001
        duplicate.ModulName = "Doppelt"
        ' A second root with the same number 9001 is refused by Save.
        Assert.False(duplicate.Save())
        Dim grandChild As SystemModule = reloaded.SystemModules(0).SystemModules.AddNew()
        grandChild.ModuleNbr = 9003
        grandChild.ModulName = "Zu tief"
        ' A third level under a submodule is refused, and Cancel is then called on the refused
        ' row.
        Assert.False(grandChild.Save())
        grandChild.Cancel()

        Dim toDelete As SystemModule = reloaded.SystemModules(0)
        Assert.True(toDelete.Delete())
        ' Deleting and saving the child leaves the root without submodules when it is read through
        ' a new manager.
        Assert.True(toDelete.Save())
        Assert.Empty(NewManager(1, 2024).RootSystemModules.Find(9001).SystemModules)
    End Sub

    <Fact>
    Public Sub DialogValueTypes_KeepAColourAsItsArgbNumber_AndAMonthAsADate()
        ' These two parameters are added on top of the constructor's set, with value types from
        ' SystemParameter.ValueTypes.
        AddParam(9101, SystemParameter.ValueTypes.Color, "", False)
        AddParam(9102, SystemParameter.ValueTypes.MonthYear, "", False)
        Dim mgr = NewManager(1, 2024)
        ' The colour is given as its signed ARGB integer and the month as a Date. Each value is
        ' saved and compared with what a new manager reads, so both types must survive storage
        ' unchanged.
        For Each p In {New With {.Code = 9101, .Value = CObj(-16744320)}, New With {.Code = 9102, .Value = CObj(#3/1/2024#)}}
            Dim code = p.Code
            Dim param As SystemParameter = mgr.SystemParameters.Single(Function(s) s.InternalCode = code)
            param.Value = p.Value
            param.Save(False)
            Assert.Equal(p.Value, NewManager(1, 2024).SystemParameters.Single(Function(s) s.InternalCode = code).Value)
        Next
    End Sub
End Class
