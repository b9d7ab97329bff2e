Imports Ixtelix.LicReader
Imports Ixtelix.UserManagement.Api
Imports Ixtelix.UserManagement.UI
Imports Xunit

' User management screens (077) through their view models and rules, without a window, on the
' tables of IxtelixUserManagementApiTests.
Public Class IxtelixUserManagementUITests

    ''' <summary>
    ''' The shared manager instance that PrepareDb resets before each test.
    ''' </summary>
    Private ReadOnly Manager As UserMngmtManager = UserMngmtManager.Instance

    Public Sub New()
        ' Uses the API tests' preparation, so each UI test starts on empty tables with a reset
        ' manager.
        IxtelixUserManagementApiTests.PrepareDb()
    End Sub

    Private Function NewUser(login As String, password As String, group As UMGroup, Optional inactive As Boolean = False) As UMUser
        Dim usr As UMUser = Manager.UMUsers.AddNew()
        usr.Login = login
        usr.Password = password
        usr.GroupKey = group.Key
        usr.IsInactiv = inactive
        Assert.True(usr.Save(False))
        Return usr
    End Function

    ''' <summary>
    ''' A Nothing tab makes a window-wide row, and the module number is only set for licence rows.
    ''' DisableAddDelete is always DisableDeleteBtn so the copy test can check that it carries over.
    ''' </summary>
    Private Function NewWindowRight(group As UMGroup, window As UMWindow, access As AccessType, Optional moduleNbr As Integer? = Nothing, Optional tab As UMTab = Nothing) As UMWindowsToGroup
        Dim row As UMWindowsToGroup = Manager.UMWindowsToGroups.AddNew()
        row.GroupKey = group.Key
        row.WindowKey = window.Key
        row.TabKey = tab?.Key
        row.SysModuleNbr = moduleNbr
        row.Access = access
        row.DisableAddDelete = ButtonAccess.DisableDeleteBtn
        Assert.True(row.Save(False))
        Return row
    End Function

    Private Function NewWindow(name As String) As UMWindow
        Dim win As UMWindow = Manager.UMWindows.AddNew()
        win.WindowName = name
        win.WindowTitle = name
        Assert.True(win.Save(False))
        Return win
    End Function

    <Fact>
    Public Sub Login_PrefillsLastUserAndChecksPasswordAndInactiveUser()
        Dim grp = IxtelixUserManagementApiTests.NewGroup(Manager, "Benutzer")
        Dim anna = NewUser("anna", "geheim", grp)
        NewUser("bert", "x", grp, inactive:=True)
        ' A sign-on audit row for this login, which the login view model is expected to use to
        ' prefill UserName.
        Manager.CreateLCProofEntry(EntryType.Normal, True, "anna")

        Dim vm As New LoginViewModel(Manager)
        Assert.Equal("anna", vm.UserName)
        Dim inactive As Boolean

        vm.UserPassword = "falsch"
        ' A wrong password fails without flagging inactive and leaves nobody signed in.
        Assert.False(vm.SignIn(inactive))
        Assert.False(inactive)
        Assert.Null(Manager.LoggedUser)

        vm.UserName = "bert"
        vm.UserPassword = "x"
        ' The right password for an inactive user still fails, and this is reported through the
        ' ByRef argument.
        Assert.False(vm.SignIn(inactive))
        Assert.True(inactive)
        Assert.Null(Manager.LoggedUser)

        vm.UserName = "anna"
        vm.UserPassword = "geheim"
        Assert.True(vm.SignIn(inactive))
        ' LoggedUser must be the same instance as the saved user object, not a reloaded copy.
        Assert.Same(anna, Manager.LoggedUser)
    End Sub

    <Fact>
    Public Sub CopyGroup_CopiesCommandAndWindowRights()
        Dim grp = IxtelixUserManagementApiTests.NewGroup(Manager, "Lager")
        Dim cmd As UMCommand = Manager.UMCommands.AddNew()
        cmd.cmdName = "SaveCommand"
        Assert.True(cmd.Save(False))
        Dim grpToCmd As UMGroupsToCommand = Manager.UMGroupsToCommands.AddNew()
        grpToCmd.GroupKey = grp.Key
        grpToCmd.CommandKey = cmd.Key
        ' Module 7 is used on both the command and window rights, so the copy is shown to keep
        ' SysModuleNbr.
        grpToCmd.SysModuleNbr = 7
        grpToCmd.Access = True
        Assert.True(grpToCmd.Save(False))
        Dim win = NewWindow("PartsWindow")
        Dim tab As UMTab = Manager.UMTabs.AddNew()
        tab.WindowName = "PartsWindow"
        tab.TabName = "tbPrices"
        Assert.True(tab.Save(False))
        NewWindowRight(grp, win, AccessType.ViewOnly, 7)
        NewWindowRight(grp, win, AccessType.Hidden, 7, tab)

        Dim vm As New GroupViewModel(Manager)
        vm.CurrentGroup = grp
        vm.NewGroupName = "Lager 2"
        ' Copies the group held in CurrentGroup under NewGroupName, together with its rights.
        vm.CopyGroup()

        Manager.ResetCollections(False)
        Dim copy = Manager.UMGroups.Single(Function(g) g.Groupname = "Lager 2")
        Dim cmdRight = Manager.UMGroupsToCommands.Single(Function(r) r.GroupKey = copy.Key)
        Assert.Equal(cmd.Key, cmdRight.CommandKey)
        Assert.True(cmdRight.Access)
        Assert.Equal(7, cmdRight.SysModuleNbr)
        Dim winRights = Manager.UMWindowsToGroups.Where(Function(r) r.GroupKey = copy.Key).ToList()
        Assert.Equal(2, winRights.Count)
        ' Access is compared through CInt, so the stored value is numeric.
        Assert.Equal(CInt(AccessType.ViewOnly), winRights.Single(Function(r) Not r.TabKey.HasValue).Access)
        Dim tabRight = winRights.Single(Function(r) r.TabKey.HasValue)
        Assert.Equal(tab.Key, tabRight.TabKey.Value)
        Assert.Equal(CInt(AccessType.Hidden), tabRight.Access)
        Assert.Equal(CInt(ButtonAccess.DisableDeleteBtn), tabRight.DisableAddDelete)
        ' The source group's two window rows must still be there after copying.
        Assert.Equal(2, Manager.UMWindowsToGroups.Where(Function(r) r.GroupKey = grp.Key).Count())
    End Sub

    <Fact>
    Public Sub WindowRights_CombineTheUsersGroupRowWithTheBestLicenceRow()
        Dim grp = IxtelixUserManagementApiTests.NewGroup(Manager, "Benutzer")
        Dim lic = IxtelixUserManagementApiTests.NewGroup(Manager, "Lizenz 3000", isLicenseGroup:=True, appCode:=3000)
        Dim win = NewWindow("AddressesWindow")
        ' The user group can Edit; the licence group has ViewOnly, Edit and Hidden rows for
        ' modules 1, 2 and 3.
        Dim userRow = NewWindowRight(grp, win, AccessType.Edit)
        NewWindowRight(lic, win, AccessType.ViewOnly, 1)
        Dim licEdit = NewWindowRight(lic, win, AccessType.Edit, 2)
        Dim licHidden = NewWindowRight(lic, win, AccessType.Hidden, 3)
        Dim rule As New UMWindowRightsRule(Manager)

        ' Nobody signed in: the window stays unrestricted.
        Assert.False(rule.Load("AddressesWindow"))

        Manager.LoggedUser = NewUser("anna", "geheim", grp)
        Manager.LicenseAppCode = 3000
        ' The modules are added out of order (1, 3, 2), yet the Edit row for module 2 must be
        ' chosen. So the best right wins, not the first module listed.
        For Each nbr In {1, 3, 2}
            Manager.ValidModules.Add(New LicensedModule With {.Code = nbr})
        Next
        Assert.True(rule.Load("AddressesWindow"))
        Assert.Same(userRow, rule.TabinfoWin)
        Assert.Same(licEdit, rule.WindowInfoLic)

        ' Only the module without rights: its row closes the window.
        Manager.ValidModules.Clear()
        ' With only module 3 licensed, its Hidden row is the only licence row left and is chosen.
        Manager.ValidModules.Add(New LicensedModule With {.Code = 3})
        Assert.True(rule.Load("AddressesWindow"))
        Assert.Same(licHidden, rule.WindowInfoLic)

        ' No licence group for the app code: no licence row, the window closes.
        Manager.LicenseAppCode = 4000
        ' Load still returns True because the window is registered, but no licence row matches app
        ' code 4000.
        Assert.True(rule.Load("AddressesWindow"))
        Assert.Null(rule.WindowInfoLic)

        ' A window not registered stays unrestricted.
        Assert.False(rule.Load("PartsWindow"))
    End Sub

    <Fact>
    Public Sub UMRelayCommand_FollowsTheCommandRightOfTheSignedInUsersGroup()
        Dim grp = IxtelixUserManagementApiTests.NewGroup(Manager, "Kasse")
        Dim cmd As UMCommand = Manager.UMCommands.AddNew()
        cmd.cmdName = "DeleteCommand"
        cmd.ViewModelName = "PartsViewModel"
        Assert.True(cmd.Save(False))
        Dim right As UMGroupsToCommand = Manager.UMGroupsToCommands.AddNew()
        right.GroupKey = grp.Key
        right.CommandKey = cmd.Key
        right.Access = False
        Assert.True(right.Save(False))
        ' The action does nothing. The right is looked up by view model name and command name,
        ' which match the saved command.
        Dim delete As New UMRelayCommand("PartsViewModel", Sub() Return, "DeleteCommand")

        ' Nobody signed in: no restriction.
        Manager.LoggedUser = Nothing
        Assert.True(delete.CanExecute(Nothing))
        Manager.LoggedUser = NewUser("carl", "x", grp)
        Assert.False(delete.CanExecute(Nothing))
        ' Access is changed without saving, and the test expects CanExecute to follow the change
        ' at once.
        right.Access = True
        Assert.True(delete.CanExecute(Nothing))
        ' The signed-in user is cleared so the shared manager carries no user into later tests.
        Manager.LoggedUser = Nothing
    End Sub

End Class
