' Backs a WPF user-management screen where a user group's rights on commands, windows and tabs are
' viewed and edited. The constructor has the manager create default group records, then builds a
' grouped list of windows from the command catalogue and, when modules exist, a tree model. Every
' selection setter funnels into OnPropertyChanged, which reloads the command grid (tab index 0 by
' window, 1 by module window or tab) and updates the caption and enable state. Edits are written
' back to the manager's group-to-command and window-to-group records through Save. Two flags stop
' the select-all check box from rewriting every command while a selection is being reloaded.
Imports System.ComponentModel
Imports System.Windows
Imports System.Windows.Data
Imports System.Windows.Input
Imports Ixtelix.UserManagement.Api
Imports Ixtelix.Windows.Controls.Core

Public Class CommandDefinitionViewModel
    Implements INotifyPropertyChanged

#Region " Fields "

    Private _allWindowGroups As ListCollectionView
    Private _selectedWin As LicWindow
    Private _selectedWinToMod As UMWindow
    Private _selectedTabItem As UMTab
    Private _selectedCmd As UMCommand
    Private _selectedGroup As UMGroup
    Private _selectedSysMod As WinToModule

    Private _windowTabItemText As String
    ''' <summary>
    ''' Set while a window, group, tab or tab index change is being handled, so that the reset of
    ''' IsAllSelected to False during the reload does not reach UpdateAllSelection and overwrite
    ''' every listed command's access.
    ''' </summary>
    Private ChangingSelectedGrpWin As Boolean
    Private _isAllSelected As Boolean
    ''' <summary>
    ''' 0 selects the window/group view driven by SelectedWin; 1 selects the module view driven by
    ''' SelectedWinToMod or SelectedTabItem. The change methods that write window or tab records do
    ''' nothing while this is 0.
    ''' </summary>
    Private _selTabIndex As Integer

    ''' <summary>
    ''' Access level of the currently shown window or tab record; it is cast to and from the Integer
    ''' stored in the window-to-group record.
    ''' </summary>
    Private _selectedWinToModAccess As AccessType

    Private _isDisableAddBtn As Boolean
    Private _isDisableDeleteBtn As Boolean

#End Region ' Fields

#Region "Constructors"

    ''' <summary>
    ''' The manager must already hold commands, groups and modules. Defaults are created first so
    ''' the lookups done while loading find a record for each group and command.
    ''' </summary>
    Public Sub New(ByVal manager As UserMngmtManager, Optional CurrentGroup As UMGroup = Nothing)

        _Manager = manager
        manager.CreateDefaultWindowToGroups()
        manager.CreateDefaultGroupToCommands()


        ' The backing field is assigned directly, bypassing the property, so no command load or
        ' enable-state update runs here. Without a passed group, the first group is taken only
        ' when both groups and commands exist; otherwise SelectedGroup stays Nothing.
        If CurrentGroup IsNot Nothing Then
            _selectedGroup = CurrentGroup
        ElseIf manager.UMGroups.Count > 0 AndAlso manager.UMCommands.Count > 0 Then
            _selectedGroup = manager.UMGroups.FirstOrDefault
        End If

        ' Assigned through the property so the change notification is raised once the window list
        ' is built.
        AllWindowGroups = New ListCollectionView(GenerateLicWindowsCollection())

        ' With no window-to-module records the tree model is not created, and TreeViewModel stays
        ' Nothing.
        If manager.UMWindowsToModules.Count > 0 Then
            _TreeViewModel = New TreeViewModel(manager, Me)
        End If

        IsOpeningWindow = False

    End Sub

#End Region

#Region "Properties"

    Private _Manager As UserMngmtManager
    Public ReadOnly Property Manager As UserMngmtManager
        Get
            Return _Manager
        End Get
    End Property

    Private _TreeViewModel As TreeViewModel
    Public ReadOnly Property TreeViewModel As TreeViewModel
        Get
            Return _TreeViewModel
        End Get

    End Property


    ''' <summary>
    ''' Source for the command grid. The load methods swap its Source for a freshly sorted list and
    ''' refresh the view; UpdateAllSelected and UpdateAllSelection read the commands back through
    ''' View.
    ''' </summary>
    Public Property DGCommandsCollection As New CollectionViewSource

    Friend Property IsOpeningWindow As Boolean = False

    ''' <summary>
    ''' Grouping by GroupName and sorting by GroupName then WinTitle are applied to the view when
    ''' the property is read, not when it is set.
    ''' </summary>
    Public Property AllWindowGroups As ListCollectionView
        Get
            If _allWindowGroups IsNot Nothing Then
                _allWindowGroups.GroupDescriptions.Add(New PropertyGroupDescription("GroupName"))
                _allWindowGroups.SortDescriptions.Add(New SortDescription("GroupName", ComponentModel.ListSortDirection.Ascending))
                _allWindowGroups.SortDescriptions.Add(New SortDescription("WinTitle", ComponentModel.ListSortDirection.Ascending))
            End If

            Return _allWindowGroups
        End Get
        Set(ByVal value As ListCollectionView)
            If Not Equals(_allWindowGroups, value) Then
                _allWindowGroups = value
                OnPropertyChanged("AllWindowGroups")
            End If
        End Set
    End Property
    Public Property SelectedWin As LicWindow
        Get
            Return _selectedWin
        End Get
        Set(ByVal value As LicWindow)
            If Not Equals(_selectedWin, value) Then
                _selectedWin = value
                OnPropertyChanged("SelectedWin")
            End If
        End Set
    End Property


    Public Property SelectedCmd As UMCommand
        Get
            Return _selectedCmd
        End Get
        Set(ByVal value As UMCommand)
            If Not Equals(_selectedCmd, value) Then
                _selectedCmd = value
                OnPropertyChanged("SelectedCmd")
            End If
        End Set
    End Property

    Public Property SelectedGroup As UMGroup
        Get
            Return _selectedGroup
        End Get
        Set(ByVal value As UMGroup)
            If Not Equals(_selectedGroup, value) Then
                _selectedGroup = value
                OnPropertyChanged("SelectedGroup")
            End If
        End Set
    End Property

    Public Property IsAllSelected As Boolean
        Get
            Return _isAllSelected
        End Get
        Set(ByVal value As Boolean)
            If _isAllSelected <> value Then
                _isAllSelected = value
                OnPropertyChanged("IsAllSelected")
            End If
        End Set
    End Property

    Public Property SelTabIndex As Integer
        Get
            Return _selTabIndex
        End Get
        Set(ByVal value As Integer)
            If _selTabIndex <> value Then
                _selTabIndex = value
                OnPropertyChanged("SelTabIndex")
            End If
        End Set
    End Property
    ''' <summary>
    ''' Unlike the other selection setters, this one has no equality check, so assigning the same
    ''' window again still raises the change and reloads the module commands.
    ''' </summary>
    Public Property SelectedWinToMod As UMWindow
        Get
            Return _selectedWinToMod
        End Get
        Set(ByVal value As UMWindow)
            _selectedWinToMod = value
            OnPropertyChanged("SelectedWinToMod")
        End Set
    End Property
    Public Property SelectedWinToModAccess As AccessType
        Get
            Return _selectedWinToModAccess
        End Get
        Set(ByVal value As AccessType)
            If Not Equals(_selectedWinToModAccess, value) Then
                _selectedWinToModAccess = value

                OnPropertyChanged("SelectedWinToModAccess")
            End If
        End Set
    End Property


    ''' <summary>
    ''' A change to this or IsDisableDeleteBtn is written straight to the current window or tab
    ''' record through ChangeDisableBtnAccess. That includes changes made by LoadButtonsAccess while
    ''' records are being loaded.
    ''' </summary>
    Public Property IsDisableAddBtn As Boolean
        Get
            Return _isDisableAddBtn
        End Get
        Set(ByVal value As Boolean)
            If Not Equals(_isDisableAddBtn, value) Then
                _isDisableAddBtn = value
                OnPropertyChanged("IsDisableAddBtn")
            End If
        End Set
    End Property

    Public Property IsDisableDeleteBtn As Boolean
        Get
            Return _isDisableDeleteBtn
        End Get
        Set(ByVal value As Boolean)
            If Not Equals(_isDisableDeleteBtn, value) Then
                _isDisableDeleteBtn = value
                OnPropertyChanged("IsDisableDeleteBtn")
            End If
        End Set
    End Property

    Public Property SelectedSysMod As WinToModule
        Get
            Return _selectedSysMod
        End Get
        Set(ByVal value As WinToModule)
            If Not Equals(_selectedSysMod, value) Then
                _selectedSysMod = value

                OnPropertyChanged("SelectedSysMod")
            End If
        End Set
    End Property

    Public Property SelectedTabItem As UMTab
        Get
            Return _selectedTabItem
        End Get
        Set(ByVal value As UMTab)
            If Not Equals(_selectedTabItem, value) Then
                _selectedTabItem = value
                OnPropertyChanged("SelectedTabItem")
            End If
        End Set
    End Property

    Public Property WindowTabItemText As String
        Get
            Return _windowTabItemText
        End Get
        Set(ByVal value As String)
            If Not Equals(_windowTabItemText, value) Then
                _windowTabItemText = value
                OnPropertyChanged("WindowTabItemText")
            End If
        End Set
    End Property

    Private _adminMode As Boolean
    ''' <summary>
    ''' Together with the group, this decides whether the Administrator group and license groups can
    ''' be edited; see ManageIsEnableControls.
    ''' </summary>
    Public Property AdminMode As Boolean
        Get
            Return _adminMode
        End Get
        Set(value As Boolean)
            If _adminMode <> value Then
                _adminMode = value
                OnPropertyChanged("AdminMode")
            End If
        End Set
    End Property

    Private _isEnableToChange As Boolean
    Public Property IsEnableToChange As Boolean
        Get
            Return _isEnableToChange
        End Get
        Set(value As Boolean)
            If _isEnableToChange <> value Then
                _isEnableToChange = value
                OnPropertyChanged("IsEnableToChange")
            End If
        End Set
    End Property


#End Region ' Properties

#Region " Private Methods "


    ''' <summary>
    ''' Produces one LicWindow per distinct WindowName across all commands. The first command seen
    ''' for a name supplies the title and the Tag. For example, SortOrderMenu 3, GroupName "Stamm"
    ''' and title "Kunden" give the Tag "3|Stamm|Kunden". Later commands with the same WindowName
    ''' are skipped whatever their group or title.
    ''' </summary>
    Private Function GenerateLicWindowsCollection() As List(Of LicWindow)
        Dim ListLicWin As List(Of LicWindow) = New List(Of LicWindow)

        For Each cmd As UMCommand In Manager.UMCommands
            Dim fi = cmd

            ' A linear search of the list built so far serves as the duplicate check on
            ' WindowName.
            If ListLicWin.FirstOrDefault(Function(lw) lw.WinName = fi.WindowName) Is Nothing Then

                Dim licWin As LicWindow = New LicWindow With {
                                          .WinName = fi.WindowName,
                                          .WinTitle = fi.WindowTitle,
                                          .Tag = fi.SortOrderMenu.ToString & "|" & fi.GroupName & "|" & fi.WindowTitle
                                          }
                ListLicWin.Add(licWin)
            End If
        Next

        Return ListLicWin
    End Function

    ''' <summary>
    ''' Fills the grid for the window view. With no window selected the grid is cleared. With no
    ''' group selected the grid keeps whatever it showed before.
    ''' </summary>
    Private Sub LoadWinGroupCommands()
        If SelectedWin Is Nothing Then
            DGCommandsCollection.Source = Nothing
            Return
        End If

        If SelectedGroup IsNot Nothing Then

            ' The window view has no window-level access record, so the shown window access is
            ' reset to Disabled.
            SelectedWinToModAccess = AccessType.Disabled

            Dim listCmdsWin As New List(Of UMCommand)

            DGCommandsCollection.Source = Nothing
            For Each cmd As UMCommand In Manager.UMCommands
                Dim fi = cmd
                ' Looks up the selected group's record for this command. When none exists, the
                ' command is still listed, but its CmdAccess keeps whatever value it already held.
                Dim grpcmd = Manager.UMGroupsToCommands.FirstOrDefault(Function(GrpToCmd) GrpToCmd.CommandKey = fi.Key AndAlso
                                                                       GrpToCmd.GroupKey = SelectedGroup.Key)

                ' Exact match on both WindowName and GroupName. Unlike the module view, the name
                ' is not split on commas here.
                If SelectedWin.WinName = fi.WindowName AndAlso SelectedWin.GroupName = fi.GroupName Then
                    If grpcmd IsNot Nothing Then
                        fi.CmdAccess = grpcmd.Access
                    End If
                    listCmdsWin.Add(cmd)
                End If
            Next


            ' Sorted by DisplayName and materialised with ToList, so the view works on a snapshot
            ' list and not on the manager's collection.
            DGCommandsCollection.Source = listCmdsWin.OrderBy(Function(cmd) cmd.DisplayName).ToList
            DGCommandsCollection.View.Refresh()

        End If

    End Sub

    ''' <summary>
    ''' Fills the grid for the module view. It also loads the access level and Add/Delete button
    ''' state from the matching window-to-group record. A selected tab takes precedence over a
    ''' selected window.
    ''' </summary>
    Private Sub LoadWinModuleCommands()

        ' Nothing selected in the tree: the grid is cleared and the access and button state are
        ' reset. Because both button flags go through their setters, ChangeDisableBtnAccess runs,
        ' but it finds no record with neither window nor tab selected.
        If SelectedWinToMod Is Nothing AndAlso SelectedTabItem Is Nothing Then

            SelectedWinToModAccess = AccessType.Disabled
            DGCommandsCollection.Source = Nothing
            IsDisableAddBtn = False
            IsDisableDeleteBtn = False
            Exit Sub

        End If

        ' Needs both a group and a module. Without either, the grid and access values keep what
        ' they showed before.
        If SelectedGroup IsNot Nothing AndAlso SelectedSysMod IsNot Nothing Then

            Dim listCmdsWin As New List(Of UMCommand)

            DGCommandsCollection.Source = Nothing

            ' License groups match group-to-command records per module. User groups match on group
            ' and command only.
            If SelectedGroup.IsLicenseGroup Then
                listCmdsWin = GetLicenseGroupCommands()
            Else
                listCmdsWin = GetUserGroupCommands()
            End If

            If SelectedTabItem IsNot Nothing Then

                Dim Window As UMWindow = Manager.UMWindows.FirstOrDefault(Function(win) win.WindowName = SelectedTabItem.WindowName)

                ' A tab-level record is identified by window key, group, tab key and module row
                ' number.
                Dim winGrp = Manager.UMWindowsToGroups.FirstOrDefault(Function(WinToGrp) (WinToGrp.WindowKey = Window.Key AndAlso
                                                                                          WinToGrp.GroupKey = SelectedGroup.Key AndAlso
                                                                                          WinToGrp.TabKey = SelectedTabItem.Key) AndAlso
                                                                                          WinToGrp.SysModuleNbr = SelectedSysMod.SystemModule.UMRowNbr)

                ' If no record matches, SelectedWinToModAccess and the button flags keep their
                ' previous values.
                If winGrp IsNot Nothing Then
                    SelectedWinToModAccess = CType(winGrp.Access, AccessType)
                    LoadButtonsAccess(winGrp.DisableAddDelete)
                End If

            Else

                ' A window-level record is the one whose TabKey is Nothing, within the same group
                ' and module.
                Dim winGrp = Manager.UMWindowsToGroups.FirstOrDefault(Function(WinToGrp) (WinToGrp.WindowKey = SelectedWinToMod.Key AndAlso
                                                                                          WinToGrp.GroupKey = SelectedGroup.Key AndAlso
                                                                                          WinToGrp.TabKey Is Nothing) AndAlso
                                                                                          WinToGrp.SysModuleNbr = SelectedSysMod.SystemModule.UMRowNbr)
                If winGrp IsNot Nothing Then
                    SelectedWinToModAccess = CType(winGrp.Access, AccessType)
                    LoadButtonsAccess(winGrp.DisableAddDelete)
                End If

            End If

            DGCommandsCollection.Source = listCmdsWin.OrderBy(Function(cmd) cmd.DisplayName).ToList
            DGCommandsCollection.View.Refresh()

        End If

    End Sub

    ''' <summary>
    ''' Persists the CmdAccess of the command just edited in the grid to the selected group's
    ''' record, then recomputes the select-all check box. For a license group the record must also
    ''' match the selected module, and nothing is written while no module is selected.
    ''' </summary>
    Friend Sub ChangedCmdAccess()

        If SelectedCmd Is Nothing OrElse SelectedGroup Is Nothing Then
            Exit Sub
        End If

        If SelectedGroup.IsLicenseGroup AndAlso SelectedSysMod IsNot Nothing Then

            Dim grpcmd = Manager.UMGroupsToCommands.FirstOrDefault(Function(GrpToCmd) GrpToCmd.GroupKey = SelectedGroup.Key AndAlso
                                                                                       GrpToCmd.CommandKey = SelectedCmd.Key AndAlso
                                                                                       GrpToCmd.SysModuleNbr = SelectedSysMod.SystemModule.UMRowNbr)

            If grpcmd IsNot Nothing Then
                grpcmd.Access = SelectedCmd.CmdAccess

                grpcmd.Save(False)

                UpdateAllSelected()
            End If

        ElseIf Not SelectedGroup.IsLicenseGroup Then


            Dim grpcmd = Manager.UMGroupsToCommands.FirstOrDefault(Function(GrpToCmd) GrpToCmd.GroupKey = SelectedGroup.Key AndAlso
                                                                                       GrpToCmd.CommandKey = SelectedCmd.Key)

            If grpcmd IsNot Nothing Then
                grpcmd.Access = SelectedCmd.CmdAccess

                grpcmd.Save(False)

                UpdateAllSelected()
            End If

        End If
    End Sub

    ''' <summary>
    ''' Re-entrancy guard shared by UpdateAllSelected and UpdateAllSelection. Setting IsAllSelected
    ''' inside either method raises a change that calls UpdateAllSelection, which must return at
    ''' once instead of rewriting all commands.
    ''' </summary>
    Private UpdatingAllSelInProgress As Boolean

    ''' <summary>
    ''' Ticks the select-all box only when every command in the grid has CmdAccess set. For example,
    ''' 5 listed with 5 set gives True, 5 with 4 set gives False. An empty grid compares 0 with 0
    ''' and gives True.
    ''' </summary>
    Private Sub UpdateAllSelected()

        If UpdatingAllSelInProgress Then
            Return
        End If

        UpdatingAllSelInProgress = True

        If DGCommandsCollection.View.Cast(Of UMCommand).Count = DGCommandsCollection.View.Cast(Of UMCommand).Count(Function(cmd) cmd.CmdAccess) Then
            IsAllSelected = True
        Else
            IsAllSelected = False
        End If

        UpdatingAllSelInProgress = False

    End Sub


    ''' <summary>
    ''' Runs when the user toggles the select-all box. Each listed command whose CmdAccess differs
    ''' from IsAllSelected is set to it and saved to the group's record. Nothing happens while a
    ''' selection change is being processed or while UpdateAllSelected is setting the box.
    ''' </summary>
    Private Sub UpdateAllSelection()


        If UpdatingAllSelInProgress OrElse ChangingSelectedGrpWin Then
            Return
        End If

        UpdatingAllSelInProgress = True

        If DGCommandsCollection IsNot Nothing Then

            For Each cmd In DGCommandsCollection.View.Cast(Of UMCommand)

                ' Only commands that actually change are touched, so their records are the only
                ' ones saved.
                If Not Equals(cmd.CmdAccess, IsAllSelected) Then

                    cmd.CmdAccess = IsAllSelected

                    ' Same record matching as ChangedCmdAccess: license groups also match on the
                    ' selected module's row number.
                    If SelectedGroup.IsLicenseGroup Then

                        Dim grpcmd = Manager.UMGroupsToCommands.FirstOrDefault(Function(GrpToCmd) GrpToCmd.GroupKey = SelectedGroup.Key AndAlso
                                                                                       GrpToCmd.CommandKey = cmd.Key AndAlso
                                                                                       GrpToCmd.SysModuleNbr = SelectedSysMod.SystemModule.UMRowNbr)

                        If grpcmd IsNot Nothing Then

                            grpcmd.Access = cmd.CmdAccess

                            grpcmd.Save(False)

                        End If

                    Else

                        Dim grpcmd = Manager.UMGroupsToCommands.FirstOrDefault(Function(GrpToCmd) GrpToCmd.GroupKey = SelectedGroup.Key AndAlso
                                                                       GrpToCmd.CommandKey = cmd.Key)

                        If grpcmd IsNot Nothing Then
                            grpcmd.Access = cmd.CmdAccess
                            grpcmd.Save(False)
                        End If
                    End If

                End If
            Next


        End If

        ' Refreshes the grid so the changed CmdAccess values are shown.
        DGCommandsCollection.View.Refresh()


        UpdatingAllSelInProgress = False
    End Sub

    ''' <summary>
    ''' Writes the chosen window access into the selected window's window-level record (TabKey
    ''' Nothing) for the current group and module. It does nothing in the window view (tab index 0)
    ''' or without a window and group.
    ''' </summary>
    Friend Sub ChangeWindowAccess()

        If SelectedWinToMod Is Nothing OrElse SelectedGroup Is Nothing OrElse SelTabIndex = 0 Then
            Exit Sub
        End If

        Dim winGrp = Manager.UMWindowsToGroups.FirstOrDefault(Function(WinToGrp) (WinToGrp.WindowKey = SelectedWinToMod.Key AndAlso
                                                                                  WinToGrp.GroupKey = SelectedGroup.Key AndAlso
                                                                                  WinToGrp.TabKey Is Nothing) AndAlso
                                                                                  WinToGrp.SysModuleNbr = SelectedSysMod.SystemModule.UMRowNbr)
        If winGrp IsNot Nothing Then

            ' The enum is stored as its Integer value; LoadWinModuleCommands casts it back when
            ' loading.
            winGrp.Access = CType(SelectedWinToModAccess, Integer)
            winGrp.Save(False)

        End If

    End Sub

    ''' <summary>
    ''' Tab counterpart of ChangeWindowAccess. It resolves the tab's window by WindowName first,
    ''' then updates the tab-level record for that window, tab, group and module.
    ''' </summary>
    Friend Sub ChangeTabItemAccess()

        If SelectedTabItem Is Nothing OrElse SelectedGroup Is Nothing OrElse SelTabIndex = 0 Then
            Exit Sub
        End If

        Dim win As UMWindow = Manager.UMWindows.FirstOrDefault(Function(w) w.WindowName = SelectedTabItem.WindowName)
        Dim winGrp = Manager.UMWindowsToGroups.FirstOrDefault(Function(WinToGrp) (WinToGrp.WindowKey = win.Key AndAlso
                                                                                  WinToGrp.GroupKey = SelectedGroup.Key AndAlso
                                                                                  WinToGrp.TabKey = SelectedTabItem.Key) AndAlso
                                                                                  WinToGrp.SysModuleNbr = SelectedSysMod.SystemModule.UMRowNbr)
        If winGrp IsNot Nothing Then

            winGrp.Access = CType(SelectedWinToModAccess, Integer)
            winGrp.Save(False)

        End If

    End Sub

    ''' <summary>
    ''' Turns the two disable flags back into one ButtonAccess value and saves it on the current tab
    ''' record, or on the window record when no tab is selected.
    ''' </summary>
    Private Sub ChangeDisableBtnAccess()

        If SelectedGroup Is Nothing OrElse SelTabIndex = 0 Then
            Exit Sub
        End If

        Dim winGrp As UMWindowsToGroup = Nothing

        If SelectedTabItem IsNot Nothing Then
            Dim win As UMWindow = Manager.UMWindows.FirstOrDefault(Function(w) w.WindowName = SelectedTabItem.WindowName)
            winGrp = Manager.UMWindowsToGroups.FirstOrDefault(Function(WinToGrp) (WinToGrp.WindowKey = win.Key AndAlso
                                                                                  WinToGrp.GroupKey = SelectedGroup.Key AndAlso
                                                                                  WinToGrp.TabKey = SelectedTabItem.Key) AndAlso
                                                                                  WinToGrp.SysModuleNbr = SelectedSysMod.SystemModule.UMRowNbr)
        ElseIf SelectedWinToMod IsNot Nothing Then

            winGrp = Manager.UMWindowsToGroups.FirstOrDefault(Function(WinToGrp) (WinToGrp.WindowKey = SelectedWinToMod.Key AndAlso
                                                                                  WinToGrp.GroupKey = SelectedGroup.Key AndAlso
                                                                                  WinToGrp.TabKey Is Nothing) AndAlso
                                                                                  WinToGrp.SysModuleNbr = SelectedSysMod.SystemModule.UMRowNbr)
        End If

        If winGrp IsNot Nothing Then

            ' The four branches cover every combination of the two flags, so exactly one
            ' ButtonAccess value is written.
            If Not IsDisableAddBtn AndAlso Not IsDisableDeleteBtn Then
                winGrp.DisableAddDelete = ButtonAccess.BothEnable
            ElseIf IsDisableAddBtn AndAlso Not IsDisableDeleteBtn Then
                winGrp.DisableAddDelete = ButtonAccess.DisableAddBtn
            ElseIf Not IsDisableAddBtn AndAlso IsDisableDeleteBtn Then
                winGrp.DisableAddDelete = ButtonAccess.DisableDeleteBtn
            ElseIf IsDisableAddBtn AndAlso IsDisableDeleteBtn Then
                winGrp.DisableAddDelete = ButtonAccess.BothDisable
            End If

            winGrp.Save(False)

        End If

    End Sub

    ''' <summary>
    ''' Collects the commands for a user group in the module view. WindowName and TabName may list
    ''' several names separated by commas, and each part is trimmed before comparing. For example,
    ''' "WinA, WinB" matches a selected window named "WinB".
    ''' </summary>
    Private Function GetUserGroupCommands() As List(Of UMCommand)

        Dim listCmds As New List(Of UMCommand)

        If SelectedTabItem IsNot Nothing Then
            For Each cmd As UMCommand In Manager.UMCommands
                Dim fi = cmd
                Dim grpcmd = Manager.UMGroupsToCommands.FirstOrDefault(Function(GrpToCmd) GrpToCmd.CommandKey = fi.Key AndAlso
                                                                       GrpToCmd.GroupKey = SelectedGroup.Key)

                Dim ArrWin = fi.WindowName.Split(",")
                Dim ArrTabName = fi.TabName.Split(",")

                ' FirstOrDefault on the string array returns Nothing when no part matches, which
                ' the test below relies on.
                Dim sWinTab = ArrWin.FirstOrDefault(Function(tabwin) tabwin.Trim = SelectedTabItem.WindowName)
                Dim sTabName = ArrTabName.FirstOrDefault(Function(tabname) tabname.Trim = SelectedTabItem.TabName)

                ' On the tab path a command appears only when it names both the window and the tab
                ' and the group has a record for it.
                If sWinTab IsNot Nothing AndAlso sTabName IsNot Nothing AndAlso grpcmd IsNot Nothing Then
                    fi.CmdAccess = grpcmd.Access
                    listCmds.Add(cmd)
                End If

            Next
        Else

            For Each cmd As UMCommand In Manager.UMCommands
                Dim fi = cmd
                Dim grpcmd = Manager.UMGroupsToCommands.FirstOrDefault(Function(GrpToCmd) GrpToCmd.CommandKey = fi.Key AndAlso
                                                                       GrpToCmd.GroupKey = SelectedGroup.Key)
                Dim ArrWin = fi.WindowName.Split(",")
                For Each winText As String In ArrWin
                    ' On the window path a command appears as soon as one of its window names
                    ' matches, even without a group record. Exit For keeps a command from being
                    ' added twice when its name list repeats the window.
                    If winText.Trim = SelectedWinToMod.WindowName Then

                        If grpcmd IsNot Nothing Then
                            fi.CmdAccess = grpcmd.Access
                        End If
                        listCmds.Add(cmd)
                        Exit For

                    End If
                Next
            Next

        End If

        Return listCmds

    End Function

    ''' <summary>
    ''' License-group counterpart of GetUserGroupCommands. Here every command needs a
    ''' group-to-command record for the selected module, on the window path as well as the tab path.
    ''' </summary>
    Private Function GetLicenseGroupCommands() As List(Of UMCommand)

        Dim listCmds As New List(Of UMCommand)

        If SelectedTabItem IsNot Nothing Then
            For Each cmd As UMCommand In Manager.UMCommands
                Dim fi = cmd

                ' Substring Contains is only a cheap pre-filter. The split-and-trim comparison
                ' below does the exact per-name matching.
                If fi.TabName.Contains(SelectedTabItem.TabName) AndAlso fi.WindowName.Contains(SelectedTabItem.WindowName) Then

                    Dim grpcmd = Manager.UMGroupsToCommands.FirstOrDefault(Function(GrpToCmd) GrpToCmd.CommandKey = fi.Key AndAlso
                                                                           GrpToCmd.GroupKey = SelectedGroup.Key AndAlso
                                                                           GrpToCmd.SysModuleNbr = SelectedSysMod.SystemModule.UMRowNbr)

                    Dim ArrWin = fi.WindowName.Split(",")
                    Dim ArrTabName = fi.TabName.Split(",")

                    Dim sWinTab = ArrWin.FirstOrDefault(Function(tabwin) tabwin.Trim = SelectedTabItem.WindowName)
                    Dim sTabName = ArrTabName.FirstOrDefault(Function(tabname) tabname.Trim = SelectedTabItem.TabName)

                    If sWinTab IsNot Nothing AndAlso sTabName IsNot Nothing AndAlso grpcmd IsNot Nothing Then
                        fi.CmdAccess = grpcmd.Access
                        listCmds.Add(cmd)
                    End If

                End If
            Next
        Else

            For Each cmd As UMCommand In Manager.UMCommands
                Dim fi = cmd
                Dim grpcmd = Manager.UMGroupsToCommands.FirstOrDefault(Function(GrpToCmd) GrpToCmd.CommandKey = fi.Key AndAlso
                                                                       GrpToCmd.GroupKey = SelectedGroup.Key AndAlso
                                                                       GrpToCmd.SysModuleNbr = SelectedSysMod.SystemModule.UMRowNbr)
                ' Commands without a record for this module are left out entirely, unlike the
                ' user-group window path.
                If grpcmd IsNot Nothing Then
                    Dim ArrWin = fi.WindowName.Split(",")

                    For Each winText As String In ArrWin
                        If winText.Trim = SelectedWinToMod.WindowName Then

                            If grpcmd IsNot Nothing Then
                                fi.CmdAccess = grpcmd.Access
                            End If
                            listCmds.Add(cmd)
                            Exit For
                        End If
                    Next
                End If
            Next

        End If

        Return listCmds

    End Function

#End Region ' Private Methods

#Region "Text Generated"

    ''' <summary>
    ''' Builds the caption shown above the rights controls. In the module view a selected window
    ''' takes precedence over a selected tab. Any other state falls back to the placeholder text.
    ''' </summary>
    Private Sub GenerateWindowTabItemText()
        Dim txt As String = Nothing

        If SelTabIndex = 0 AndAlso SelectedWin IsNot Nothing Then
            txt = $"Fenster zugriff: {SelectedWin.MenuName}"
        ElseIf SelTabIndex = 1 AndAlso SelectedWinToMod IsNot Nothing Then
            txt = $"Fenster zugriff: {SelectedWinToMod.WindowTitle}"
        ElseIf SelTabIndex = 1 AndAlso SelectedTabItem IsNot Nothing Then
            txt = $"Tab zugriff: {SelectedTabItem.TabDisplayName}"
        Else
            txt = "Fenster zugriff: -"
        End If

        WindowTabItemText = txt

    End Sub

#End Region

#Region "DisableBtn"

    ''' <summary>
    ''' Maps the stored ButtonAccess value onto the two disable flags. Each assignment goes through
    ''' its setter, so it can trigger ChangeDisableBtnAccess. Values outside the four listed leave
    ''' both flags unchanged.
    ''' </summary>
    Private Sub LoadButtonsAccess(ByVal BtnAccess As ButtonAccess)

        Select Case BtnAccess
            Case Is = ButtonAccess.BothEnable
                IsDisableAddBtn = False
                IsDisableDeleteBtn = False
            Case Is = ButtonAccess.DisableAddBtn
                IsDisableAddBtn = True
                IsDisableDeleteBtn = False
            Case Is = ButtonAccess.DisableDeleteBtn
                IsDisableAddBtn = False
                IsDisableDeleteBtn = True
            Case Is = ButtonAccess.BothDisable
                IsDisableAddBtn = True
                IsDisableDeleteBtn = True
            Case Else

        End Select

    End Sub

    ''' <summary>
    ''' Decides whether the rights controls are editable. With no group they are not. With a module
    ''' selected but neither a window nor a tab, they are not. The Administrator group and license
    ''' groups are editable only in AdminMode. Every other group is editable.
    ''' </summary>
    Private Sub ManageIsEnableControls()

        If SelectedGroup Is Nothing Then
            IsEnableToChange = False
        Else
            If SelectedWinToMod Is Nothing AndAlso SelectedTabItem Is Nothing AndAlso SelectedSysMod IsNot Nothing Then

                IsEnableToChange = False

            ElseIf SelectedGroup.Groupname = "Administrator" OrElse SelectedGroup.IsLicenseGroup Then

                If Not AdminMode Then
                    IsEnableToChange = False
                Else
                    IsEnableToChange = True
                End If
            Else
                IsEnableToChange = True
            End If
        End If

    End Sub

#End Region

#Region "Commands"

    Private _Close As ICommand
    Public ReadOnly Property CloseCommand As ICommand
        Get
            If _Close Is Nothing Then
                ' The close command runs only when a parameter is supplied. A parameter that is
                ' not a Window becomes Nothing through TryCast and is ignored.
                _Close = New RelayCommand(Of Object)(Sub(win) Close(TryCast(win, Window)), Function(win) win IsNot Nothing)
            End If
            Return _Close
        End Get
    End Property

    Private Sub Close(win As Window)

        If win IsNot Nothing Then
            win.Close()
        End If

    End Sub
    Private _SearchCommands As ICommand
    Public ReadOnly Property SearchCommands As ICommand
        Get
            If _SearchCommands Is Nothing Then
                _SearchCommands = New RelayCommand(Sub() SearchSolutionCommands(), Function() True)
            End If

            Return _SearchCommands
        End Get
    End Property

    ''' <summary>
    ''' After confirmation, runs the command search, rebuilds the window list from the refreshed
    ''' commands, has the manager create missing default records, clears the selections and reloads
    ''' the module tree.
    ''' </summary>
    Private Sub SearchSolutionCommands()

        If MessageBox.Show(UserManagementStrings.MsgCommandSearching, UserManagementStrings.TitleCommandSearching, MessageBoxButton.YesNo, MessageBoxImage.Question) = MessageBoxResult.No Then
            Return
        End If

        CommandHelper.CommandSearching()

        AllWindowGroups = New ListCollectionView(GenerateLicWindowsCollection())

        Manager.CreateDefaultGroupToCommands()        'Imposto i Win-Tab licenziati ===== Solo per Administrator e Gruppi di licenza
        Manager.CreateDefaultWindowToGroups()

        ' Clearing these raises their changes, which empties the grid and resets the caption and
        ' enable state before the tree is reloaded.
        SelectedWin = Nothing
        SelectedSysMod = Nothing
        SelectedWinToMod = Nothing
        SelectedTabItem = Nothing

        TreeViewModel.LoadWinToModuleCollection()

    End Sub

    Private _OpenImpExpWindow As ICommand
    Public ReadOnly Property OpenImpExpWindowCommand As ICommand
        Get
            If _OpenImpExpWindow Is Nothing Then
                ' Opens the import/export window with a view model that shares this manager.
                _OpenImpExpWindow = New RelayCommand(Sub() WindowsManager.OpenWindow(Of ImportExportWindow)(New ImpExpViewModel(Manager), False, "", Nothing), Function() True)
            End If

            Return _OpenImpExpWindow
        End Get
    End Property

    Private _CopyWindowRightToTabs As ICommand
    Public ReadOnly Property CopyWindowRightToTabsCommand As ICommand
        Get
            If _CopyWindowRightToTabs Is Nothing Then
                ' Unavailable without a selected window. With a window but no group it is
                ' available. For the Administrator group or a license group it follows AdminMode.
                ' For any other group it is available.
                _CopyWindowRightToTabs = New RelayCommand(Sub() CopyWindowRightToTabs(), Function() If(SelectedWinToMod Is Nothing, False, If(SelectedGroup IsNot Nothing, If(SelectedGroup.Groupname = "Administrator" OrElse SelectedGroup.IsLicenseGroup, If(AdminMode, True, False), True), True)))
            End If

            Return _CopyWindowRightToTabs
        End Get
    End Property

    ''' <summary>
    ''' Copies the window-level access and Add/Delete setting of the selected window onto each of
    ''' its tab records for the same group and module. The user is asked to confirm first. Only tab
    ''' records that differ are saved, and tabs without a record are skipped.
    ''' </summary>
    Private Sub CopyWindowRightToTabs()

        If SelectedWinToMod Is Nothing OrElse SelectedGroup Is Nothing Then
            Exit Sub
        End If

        If MessageBox.Show($"Sind Sie sicher, dass Sie die Rechte aller Tabs mit den Rechten vom Fenster ersetzen wollen?", "Bestätigen Sie die Änderung", MessageBoxButton.YesNo, MessageBoxImage.Warning) = MessageBoxResult.No Then
            Exit Sub
        End If

        Dim winGrp = Manager.UMWindowsToGroups.FirstOrDefault(Function(WinToGrp) (WinToGrp.WindowKey = SelectedWinToMod.Key AndAlso
                                                                      WinToGrp.GroupKey = SelectedGroup.Key AndAlso
                                                                      WinToGrp.TabKey Is Nothing) AndAlso
                                                                      WinToGrp.SysModuleNbr = SelectedSysMod.SystemModule.UMRowNbr)

        ' Without a window-level record there is nothing to copy from, so no tab is changed.
        If winGrp Is Nothing Then
            Exit Sub
        End If

        For Each Tab As UMTab In SelectedWinToMod.TabItemInfos

            Dim TabInfo = Tab
            Dim winGrpTab = Manager.UMWindowsToGroups.FirstOrDefault(Function(WinToGrp) (WinToGrp.WindowKey = SelectedWinToMod.Key AndAlso
                                                                                 WinToGrp.GroupKey = SelectedGroup.Key AndAlso
                                                                                 WinToGrp.TabKey = TabInfo.Key) AndAlso
                                                                                 WinToGrp.SysModuleNbr = SelectedSysMod.SystemModule.UMRowNbr)

            If winGrpTab IsNot Nothing Then

                If winGrpTab.Access <> winGrp.Access OrElse winGrpTab.DisableAddDelete <> winGrp.DisableAddDelete Then
                    winGrpTab.Access = winGrp.Access
                    winGrpTab.DisableAddDelete = winGrp.DisableAddDelete
                    winGrpTab.Save(False)
                End If
            End If
        Next

    End Sub

    Private _CopyWindowRightToWindows As ICommand
    Public ReadOnly Property CopyWindowRightToWindowsCommand As ICommand
        Get
            If _CopyWindowRightToWindows Is Nothing Then
                ' Same availability rule as CopyWindowRightToTabsCommand.
                _CopyWindowRightToWindows = New RelayCommand(Sub() CopyWindowRightToWindows(), Function() If(SelectedWinToMod Is Nothing, False, If(SelectedGroup IsNot Nothing, If(SelectedGroup.Groupname = "Administrator" OrElse SelectedGroup.IsLicenseGroup, If(AdminMode, True, False), True), True)))
            End If

            Return _CopyWindowRightToWindows
        End Get
    End Property

    ''' <summary>
    ''' Spreads the selected window's access and Add/Delete setting to every window of the selected
    ''' module and to each of their tabs, for the current group, after confirmation. The source
    ''' window is also visited, but since it already matches it is not saved again.
    ''' </summary>
    Private Sub CopyWindowRightToWindows()

        If SelectedWinToMod Is Nothing OrElse SelectedGroup Is Nothing Then
            Exit Sub
        End If

        If MessageBox.Show($"Sind Sie sicher, dass Sie die Rechte aller Fenster und Tabs in diesem Modul mit den Rechten vom ausgewählten Fenster ersetzen wollen?", "Bestätigen Sie die Änderung", MessageBoxButton.YesNo, MessageBoxImage.Warning) = MessageBoxResult.No Then
            Exit Sub
        End If

        Dim winGrp = Manager.UMWindowsToGroups.FirstOrDefault(Function(WinToGrp) (WinToGrp.WindowKey = SelectedWinToMod.Key AndAlso
                                                                                  WinToGrp.GroupKey = SelectedGroup.Key AndAlso
                                                                                  WinToGrp.TabKey Is Nothing) AndAlso
                                                                                  WinToGrp.SysModuleNbr = SelectedSysMod.SystemModule.UMRowNbr)

        If winGrp Is Nothing Then
            Exit Sub
        End If

        For Each Window In SelectedSysMod.WindowInfos

            Dim WinInfo = Window
            Dim winGrpWin = Manager.UMWindowsToGroups.FirstOrDefault(Function(WinToGrp) (WinToGrp.WindowKey = WinInfo.Key AndAlso
                                                                                 WinToGrp.GroupKey = SelectedGroup.Key AndAlso
                                                                                 WinToGrp.TabKey Is Nothing) AndAlso
                                                                                 WinToGrp.SysModuleNbr = SelectedSysMod.SystemModule.UMRowNbr)

            ' A window with no record for this group and module is skipped along with all of its
            ' tabs.
            If winGrpWin IsNot Nothing Then

                If winGrpWin.Access <> winGrp.Access OrElse winGrpWin.DisableAddDelete <> winGrp.DisableAddDelete Then
                    winGrpWin.Access = winGrp.Access
                    winGrpWin.DisableAddDelete = winGrp.DisableAddDelete
                    winGrpWin.Save(False)
                End If

                For Each Tab As UMTab In WinInfo.TabItemInfos

                    Dim TabInfo = Tab
                    Dim winGrpTab = Manager.UMWindowsToGroups.FirstOrDefault(Function(WinToGrp) (WinToGrp.WindowKey = WinInfo.Key AndAlso
                                                                                         WinToGrp.GroupKey = SelectedGroup.Key AndAlso
                                                                                         WinToGrp.TabKey = TabInfo.Key) AndAlso
                                                                                         WinToGrp.SysModuleNbr = SelectedSysMod.SystemModule.UMRowNbr)

                    If winGrpTab IsNot Nothing Then

                        If winGrpTab.Access <> winGrp.Access OrElse winGrpTab.DisableAddDelete <> winGrp.DisableAddDelete Then
                            winGrpTab.Access = winGrp.Access
                            winGrpTab.DisableAddDelete = winGrp.DisableAddDelete
                            winGrpTab.Save(False)
                        End If


                    End If
                Next

            End If

        Next


    End Sub

#End Region ' Commands

#Region "PropertyChanged"

    ''' <summary>
    ''' Runs the side effects of a property change before the event is raised, so bound views see
    ''' the reloaded state. Setters called inside these branches raise their own events first. The
    ''' lock flag set around each reload keeps the IsAllSelected reset from rewriting the commands'
    ''' access.
    ''' </summary>
    Protected Overridable Sub OnPropertyChanged(propertyName As String)
        Select Case propertyName

            Case "SelectedWin"

                ChangingSelectedGrpWin = True

                IsAllSelected = False
                GenerateWindowTabItemText()
                LoadWinGroupCommands()


                ChangingSelectedGrpWin = False

            Case "SelectedGroup"

                ' Lock selecting commands from trigger IsAllSelected property
                ChangingSelectedGrpWin = True

                IsAllSelected = False
                GenerateWindowTabItemText()

                ' A new group reloads whichever view is active, then re-evaluates whether the
                ' controls can be edited.
                If SelTabIndex = 0 Then
                    LoadWinGroupCommands()
                ElseIf SelTabIndex = 1 Then
                    LoadWinModuleCommands()
                End If


                ManageIsEnableControls()
                ChangingSelectedGrpWin = False

            Case "IsAllSelected"

                ' Reached both when the user toggles the box and when the code sets it;
                ' UpdateAllSelection returns early in the second case because of the flags.
                UpdateAllSelection()

            Case "SelectedWinToMod", "SelectedTabItem"

                ' Lock selecting commands from trigger IsAllSelected property
                ChangingSelectedGrpWin = True

                IsAllSelected = False
                GenerateWindowTabItemText()
                LoadWinModuleCommands()

                ManageIsEnableControls()
                ChangingSelectedGrpWin = False

            Case "SelTabIndex"

                ' Lock selecting commands from trigger IsAllSelected property
                ChangingSelectedGrpWin = True

                IsAllSelected = False
                GenerateWindowTabItemText()

                ' Changing the tab index only reloads the grid; ManageIsEnableControls is not
                ' re-run here.
                If SelTabIndex = 0 Then
                    LoadWinGroupCommands()
                ElseIf SelTabIndex = 1 Then
                    LoadWinModuleCommands()
                End If


                ChangingSelectedGrpWin = False

            Case "IsDisableAddBtn", "IsDisableDeleteBtn"

                ' Each flag change is saved at once, so setting both flags in turn writes the
                ' record twice.
                ChangeDisableBtnAccess()

            Case "AdminMode", "SelectedSysMod"
                ManageIsEnableControls()

        End Select

        RaiseEvent PropertyChanged(Me, New PropertyChangedEventArgs(propertyName))

    End Sub

    Public Event PropertyChanged As PropertyChangedEventHandler Implements System.ComponentModel.INotifyPropertyChanged.PropertyChanged

#End Region

End Class
