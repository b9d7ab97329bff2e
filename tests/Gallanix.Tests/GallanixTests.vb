Imports System.IO
Imports System.Text.RegularExpressions
Imports Gallanix
Imports Ixtelix.Data.Core
Imports Xunit

' The main program (006): MainApp's connection, the employees it hands to user management and the
' button → window table of the menu, favourites, ribbon and support window.
Public Class GallanixTests

    Private Shared tablesCreated As Boolean

    Public Sub New()
        If Not tablesCreated Then
            TestDb.CreateTables("tblAddresses", "tblContacts", "tblEmployees")
            RepSrvTestDb.NewManager()
            tablesCreated = True
        End If
        IxtelixUserManagementApiTests.PrepareDb()
    End Sub

    ''' <summary>The source folder of 006, found upwards of the test folder.</summary>
    Private Shared Function SourceFile(name As String) As String
        Dim dir As String = AppDomain.CurrentDomain.BaseDirectory
        Do While dir IsNot Nothing
            Dim file As String = Path.Combine(dir, "006_Gallanix", "src", name)
            If IO.File.Exists(file) Then Return file
            dir = Path.GetDirectoryName(dir.TrimEnd(Path.DirectorySeparatorChar))
        Loop
        Throw New FileNotFoundException(name)
    End Function

    ''' <summary>
    ''' A good string first runs the schema migration (DBMigration.exe, a WF4 program that Mono
    ''' cannot run), so only the refusal runs here: a wrong string fails before anything connects.
    ''' </summary>
    <Fact>
    Public Sub SetConnection_WrongStringIsRefused_CheckDBBrowserFiltersTableAsksTheDatabase()
        Dim wrong As String = TestDb.ConnStr.Replace("Database=", "Database=missing_")
        Assert.False(MainApp.Instance.SetConnection(ProviderName.Odbc, wrong))
        Assert.NotEqual(wrong, MainApp.Instance.ConnectionString)
        Assert.NotEqual(wrong, MainApp.Instance.UMManager.ConnectionString)
        Assert.True(MainApp.CheckDBBrowserFiltersTable(ProviderName.Odbc, TestDb.ConnStr))
        Assert.False(MainApp.CheckDBBrowserFiltersTable(ProviderName.Odbc, wrong))
    End Sub

    ''' <summary>
    ''' The first start without a stored key, the connection dialog answered with ODBC: the start
    ''' stores the provider, then the string, which is encrypted with that provider.
    ''' </summary>
    <Fact>
    Public Sub FirstStart_TheChosenProviderEncryptsTheStoredConnectionString()
        Global.Gallanix.Dal.ConnStrExtensions.SetProviderToRegistry(ProviderName.None)
        Microsoft.Win32.Registry.CurrentUser.DeleteSubKeyTree("Software\IXTELIX\Gallanix", False)
        Assert.Equal("", Global.Gallanix.Dal.ConnStrExtensions.GetConnStrFromRegistry())
        Global.Gallanix.Dal.ConnStrExtensions.SetProviderToRegistry(ProviderName.Odbc)
        Global.Gallanix.Dal.ConnStrExtensions.SetConnStrToRegistry(TestDb.ConnStr)
        Dim prov As ProviderName = Global.Gallanix.Dal.ConnStrExtensions.GallanixProvider
        Assert.Equal(ProviderName.Odbc, prov)
        Assert.True(MainApp.Instance.Application.SetConnection(prov, Global.Gallanix.Dal.ConnStrExtensions.GetConnStrFromRegistry(), Nothing))
    End Sub

    <Fact>
    Public Sub FillInfoEmployees_HandsTheEmployeesWithTheirContactNamesToUserManagement()
        Dim main = MainApp.Instance
        ' Connected without the migration, as the other tests do (see above).
        If main.ConnectionString <> TestDb.ConnStr Then Assert.True(main.Application.SetConnection(ProviderName.Odbc, TestDb.ConnStr, Nothing))
        Dim adr As Api.Address.Address = New Api.Address.AddressManager(Nothing).Addresses.AddNew()
        adr.Name1 = "Muster AG"
        Assert.True(adr.Save(False))
        Dim con As Api.Address.Contact = adr.Contacts.AddNew()
        con.Name = "Meier"
        con.Surname = "Anna"
        Assert.True(con.Save(False))
        Dim emp As Api.Base.Employee = main.Application.BaseDataManager.Employees.AddNew()
        emp.ContactKey = con.Key
        Assert.True(emp.Save(False))

        main.FillInfoEmployees()
        main.UMManager.FillEmployeesCollection(main.InfoEmployees)

        Dim row = main.UMManager.EmployeesCollection.Single(Function(r) r.Key = emp.Key)
        Assert.Equal(con.Key, row.ContactKey)
        Assert.Equal("Meier Anna", row.UMRowName)
    End Sub

    ''' <summary>
    ''' Every button of the menu, favourites, ribbon and support window opens a window that
    ''' WinService.OpenWindow has a case for, or runs an action. cmdClose closes the main window in
    ''' its own handler.
    ''' </summary>
    <Fact>
    Public Sub EveryButton_MapsToAWindowWinServiceOpens_OrToAnAction()
        Dim cases = Regex.Matches(File.ReadAllText(SourceFile("WinService.vb")), "Case ""(\w+)""").Cast(Of Match)().Select(Function(m) m.Groups(1).Value).ToList()
        For Each pair In MainApp.MenuWindows
            Assert.True(cases.Contains(pair.Value), pair.Key & " → " & pair.Value & " has no case in WinService.OpenWindow")
        Next
        Dim buttons As New List(Of String)
        For Each xaml In {"MenuControl.xaml", "FavouritesControl.xaml", "TopRibbonPanel.xaml", "SupportWindow.xaml"}
            buttons.AddRange(Regex.Matches(File.ReadAllText(SourceFile(xaml)), "<Button\s+(?:x:)?Name\s*=\s*""(\w+)""").Cast(Of Match)().Select(Function(m) m.Groups(1).Value))
        Next
        Assert.True(buttons.Count > 100)
        For Each name In buttons.Except({"cmdClose"})
            Assert.True(MainApp.MenuWindows.ContainsKey(name) OrElse MainApp.MenuActions.ContainsKey(name), name & " opens nothing")
        Next
    End Sub

End Class
