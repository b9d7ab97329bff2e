' Builds two shared, sorted views of the many-to-many link between system modules and windows, and
' keeps them in step with the manager's relation rows when a window is dropped, moved, copied or
' removed in a tree. AllWindowsToModules groups windows, sorted by title, under each module,
' sorted by row number. AllModuleToWindows does the reverse: modules by row number under each
' window by title. Drop operations change the link rows in the manager, patch both collections and
' re-sort the touched entries. Group access rows follow each module/window link: they are created
' hidden, copied from the source module, or deleted with it.
Imports System.ComponentModel

Public Class TreeViewModel
    Implements INotifyPropertyChanged
    Private _Manager As Api.UserMngmtManager
    Private _WinModuleDefViewModel As WinModuleDefViewModel
    Private _CommandDefinitionViewModel As CommandDefinitionViewModel

    ''' <summary>
    ''' Shared, so every instance reads and edits the same two collections; the first constructor
    ''' taking a second view model fills each one only while it is empty.
    ''' </summary>
    Public Shared Property AllWindowsToModules As New ObjectModel.ObservableCollection(Of Api.WinToModule)
    Public Shared Property AllModuleToWindows As New ObjectModel.ObservableCollection(Of Api.ModuleToWin)

    Public Sub New(manager As Api.UserMngmtManager, WinModuleDefViewModel As WinModuleDefViewModel)
        _Manager = manager
        _WinModuleDefViewModel = WinModuleDefViewModel
        If AllWindowsToModules.Count = 0 Then
            LoadWinToModuleCollection()
        End If
        If AllModuleToWindows.Count = 0 Then
            LoadAllModuleToWindows()
        End If
    End Sub

    Public Sub New(Manager As Api.UserMngmtManager, CommandDefinitionViewModel As CommandDefinitionViewModel)
        _Manager = Manager
        _CommandDefinitionViewModel = CommandDefinitionViewModel
        If AllWindowsToModules.Count = 0 Then
            LoadWinToModuleCollection()
        End If
        If AllModuleToWindows.Count = 0 Then
            LoadAllModuleToWindows()
        End If
    End Sub

    ''' <summary>
    ''' Leaves the shared collections as they are and both view model properties Nothing.
    ''' </summary>
    Public Sub New(Manager As Api.UserMngmtManager)
        _Manager = Manager
    End Sub

    Public ReadOnly Property Manager As Api.UserMngmtManager
        Get
            Return _Manager
        End Get
    End Property

    Public ReadOnly Property WinModuleDefViewModel As WinModuleDefViewModel
        Get
            Return _WinModuleDefViewModel
        End Get
    End Property

    Public ReadOnly Property CommandDefinitionViewModel As CommandDefinitionViewModel
        Get
            Return _CommandDefinitionViewModel
        End Get
    End Property

    ''' <summary>
    ''' Rebuilds the module view from scratch. For each module it scans every window and keeps those
    ''' with a link row matching the module's row number and the window key. Example: modules
    ''' numbered 3 and 1, windows titled "B" and "A" both linked to 3, gives entry 1 (empty) then
    ''' entry 3 holding A, B. Modules without links still get an entry with no windows.
    ''' </summary>
    Friend Sub LoadWinToModuleCollection()
        AllWindowsToModules.Clear()
        Dim CurrentList As List(Of Api.WinToModule) = New List(Of Api.WinToModule)
        Dim WindowsList As List(Of Api.UMWindow) = New List(Of Api.UMWindow)
        For Each SysMod In Manager.SysModulesCollection
            Dim ModuleEntry As Api.WinToModule = New Api.WinToModule With {
                    .SystemModule = SysMod
            }
            For Each win In Manager.UMWindows
                If Manager.UMWindowsToModules.FirstOrDefault(Function(WinToMod) WinToMod.SysModuleNbr = SysMod.UMRowNbr AndAlso
                                                                 WinToMod.WindowKey = win.Key) IsNot Nothing Then
                    WindowsList.Add(win)
                End If
            Next
            WindowsList = WindowsList.OrderBy(Function(Win) Win.WindowTitle).ToList
            ModuleEntry.WindowInfos.Clear()
            For Each win As Api.UMWindow In WindowsList
                ModuleEntry.WindowInfos.Add(win)
            Next

            CurrentList.Add(ModuleEntry)
            ' WindowsList is reused for every module; clearing it keeps one module's windows from
            ' carrying into the next entry.
            WindowsList.Clear()
        Next
        ' Sorting after all entries are built orders the collection by module row number whatever
        ' order SysModulesCollection has.
        CurrentList = CurrentList.OrderBy(Function(WinToMod) WinToMod.SystemModule.UMRowNbr).ToList
        ' Filling the existing collection keeps the shared instance in place; each Add raises a
        ' collection change.
        For Each WinToMod As Api.WinToModule In CurrentList
            AllWindowsToModules.Add(WinToMod)
        Next
    End Sub

    ''' <summary>
    ''' Mirror of LoadWinToModuleCollection with windows outside and modules inside; a window with
    ''' no linked module still gets an entry with an empty ModuleInfos.
    ''' </summary>
    Friend Sub LoadAllModuleToWindows()
        AllModuleToWindows.Clear()
        Dim CurrentList As List(Of Api.ModuleToWin) = New List(Of Api.ModuleToWin)
        Dim ModulesList As List(Of Api.IUMRow) = New List(Of Api.IUMRow)
        For Each win In Manager.UMWindows
            Dim ModToWin As Api.ModuleToWin = New Api.ModuleToWin With {
                    .Window = win
            }
            For Each SysMod In Manager.SysModulesCollection
                If Manager.UMWindowsToModules.FirstOrDefault(Function(WinToMod) WinToMod.SysModuleNbr = SysMod.UMRowNbr AndAlso
                                                                 WinToMod.WindowKey = win.Key) IsNot Nothing Then
                    ModulesList.Add(SysMod)
                End If
            Next
            ModulesList = ModulesList.OrderBy(Function(SysMod) SysMod.UMRowNbr).ToList
            ModToWin.ModuleInfos.Clear()
            For Each umRow As Api.IUMRow In ModulesList
                ModToWin.ModuleInfos.Add(umRow)
            Next

            CurrentList.Add(ModToWin)
            ' Same reuse as WindowsList above; without the clear, modules would accumulate across
            ' windows.
            ModulesList.Clear()
        Next
        CurrentList = CurrentList.OrderBy(Function(ModToWin) ModToWin.Window.WindowTitle).ToList
        For Each ModToWin As Api.ModuleToWin In CurrentList
            AllModuleToWindows.Add(ModToWin)
        Next
    End Sub

    ''' <summary>
    ''' Restores sort order after an add or remove: the module's windows by title and the window's
    ''' modules by row number, each by copying, sorting, clearing and re-adding. Does nothing when
    ''' either argument is Nothing; otherwise AllModuleToWindows must hold an entry with the
    ''' window's key.
    ''' </summary>
    Friend Sub UpdateCollections(draggedSysMod As Api.WinToModule, draggedWindow As Api.UMWindow)
        If draggedSysMod IsNot Nothing AndAlso draggedWindow IsNot Nothing Then
            Dim windowList = New List(Of Api.UMWindow)
            For Each win As Api.UMWindow In draggedSysMod.WindowInfos
                windowList.Add(win)
            Next

            windowList = windowList.OrderBy(Function(Win) Win.WindowTitle).ToList
            draggedSysMod.WindowInfos.Clear()
            For Each win As Api.UMWindow In windowList
                draggedSysMod.WindowInfos.Add(win)
            Next

            Dim CurrentList As New List(Of Api.IUMRow)
            Dim modToWin = AllModuleToWindows.FirstOrDefault(Function(Win) Win.Window.Key = draggedWindow.Key)
            For Each UmRow As Api.IUMRow In modToWin.ModuleInfos
                CurrentList.Add(UmRow)
            Next
            CurrentList = CurrentList.OrderBy(Function(SysMod) SysMod.UMRowNbr).ToList
            modToWin.ModuleInfos.Clear()
            For Each umRow As Api.IUMRow In CurrentList
                modToWin.ModuleInfos.Add(umRow)
            Next
        End If
    End Sub

    ''' <summary>
    ''' Removes the window from the module's entry, found by module key rather than by reference,
    ''' and the module from the window's entry, re-sorts, then deletes every group row for that
    ''' module/window pair. Both lookups expect a matching entry. The link row itself is removed by
    ''' the caller.
    ''' </summary>
    Friend Sub RemoveFromCollections(draggedModule As Api.WinToModule, draggedWindow As Api.UMWindow)
        AllWindowsToModules.FirstOrDefault(Function(WinToMod) WinToMod.SystemModule.Key = draggedModule.SystemModule.Key).WindowInfos.Remove(draggedWindow)
        AllModuleToWindows.FirstOrDefault(Function(ModToWin) ModToWin.Window.Key = draggedWindow.Key).ModuleInfos.Remove(draggedModule.SystemModule)
        UpdateCollections(draggedModule, draggedWindow)
        DeleteWindowToGroup(draggedModule, draggedWindow)
    End Sub

    ''' <summary>
    ''' Adds the window under the target module in both views, then creates and saves the link row.
    ''' draggedModule is needed only when IsCopyWindow is True, as the source of the copied group
    ''' rows. The call to UpdateCollections comes last so the new items are sorted into place.
    ''' </summary>
    Friend Sub AddToCollections(draggedWindow As Api.UMWindow, SysModule As Api.WinToModule, Optional draggedModule As Api.WinToModule = Nothing,
                                  Optional IsCopyWindow As Boolean = False)
        SysModule.WindowInfos.Add(draggedWindow)
        AllModuleToWindows.FirstOrDefault(Function(ModToWin) ModToWin.Window.Key = draggedWindow.Key).ModuleInfos.Add(SysModule.SystemModule)

        Dim winToMod = Manager.UMWindowsToModules.AddNew
        winToMod.SysModuleNbr = SysModule.SystemModule.UMRowNbr
        winToMod.WindowKey = draggedWindow.Key
        winToMod.Save(False)
        ' MoveOrCopyDroppedWindow passes its IsCopy here, so a move creates fresh hidden group
        ' rows under the target instead of carrying over the source access; only a copy keeps it.
        If IsCopyWindow Then
            CopyPreviusRelation(draggedModule, draggedWindow, SysModule)
        Else
            CreateWindowToGroupRelation(draggedWindow, SysModule)
        End If

        UpdateCollections(SysModule, draggedWindow)
    End Sub

    ''' <summary>
    ''' The target link is always added first. On a move, the old link row is then removed and
    ''' saved, and the source side is cleared from the collections and group rows. Example: moving
    ''' window W from module 2 to module 5 creates link (5, W) with hidden rows, removes link (2,
    ''' W), and drops W from module 2's entry, module 2 from W's entry and all group rows for (2,
    ''' W). If no old row is found, W stays listed under both modules.
    ''' </summary>
    Friend Sub MoveOrCopyDroppedWindow(draggedModule As Api.WinToModule, draggedWindow As Api.UMWindow, SysModule As Api.WinToModule, IsCopy As Boolean)
        AddToCollections(draggedWindow, SysModule, draggedModule, IsCopy)
        If Not IsCopy Then
            Dim oldRelation = Manager.UMWindowsToModules.FirstOrDefault(Function(WinToMod) WinToMod.SysModuleNbr = draggedModule.SystemModule.UMRowNbr AndAlso
                                                                                        WinToMod.WindowKey = draggedWindow.Key)
            If oldRelation IsNot Nothing Then
                Manager.UMWindowsToModules.Remove(oldRelation)
                Manager.UMWindowsToModules.Save(False)
                RemoveFromCollections(draggedModule, draggedWindow)
            End If
        End If
    End Sub

    ''' <summary>
    ''' For each group that has no row yet for this window and module, it writes one window-level
    ''' row without a TabKey and one row per tab, all Hidden with both buttons enabled. Example: two
    ''' groups and a window with three tabs give eight rows. The existence check matches any row of
    ''' the triple, tab rows included, so a group that already has any row gets none.
    ''' </summary>
    Friend Sub CreateWindowToGroupRelation(draggedWindow As Api.UMWindow, SysModule As Api.WinToModule)
        If Manager.UMGroups.Count > 0 Then
            For Each grp In Manager.UMGroups
                If Manager.UMWindowsToGroups.FirstOrDefault(
                        Function(WinToGrp) WinToGrp.GroupKey = grp.Key AndAlso
                        WinToGrp.WindowKey = draggedWindow.Key AndAlso
                        WinToGrp.SysModuleNbr = SysModule.SystemModule.UMRowNbr) Is Nothing Then
                    Dim winToGrp = Manager.UMWindowsToGroups.AddNew()
                    winToGrp.WindowKey = draggedWindow.Key
                    winToGrp.SysModuleNbr = SysModule.SystemModule.UMRowNbr
                    winToGrp.GroupKey = grp.Key
                    winToGrp.Access = Api.AccessType.Hidden
                    winToGrp.DisableAddDelete = ButtonAccess.BothEnable
                    winToGrp.Save(False)
                    For Each tab As Api.UMTab In draggedWindow.TabItemInfos
                        Dim winToGrpTab = Manager.UMWindowsToGroups.AddNew()
                        winToGrpTab.WindowKey = draggedWindow.Key
                        winToGrpTab.TabKey = tab.Key
                        winToGrpTab.SysModuleNbr = SysModule.SystemModule.UMRowNbr
                        winToGrpTab.GroupKey = grp.Key
                        winToGrpTab.Access = Api.AccessType.Hidden
                        winToGrpTab.DisableAddDelete = ButtonAccess.BothEnable
                        winToGrpTab.Save(False)
                    Next
                End If
            Next
        End If
    End Sub

    ''' <summary>
    ''' For each group it collects all window-level and tab rows of the module/window pair, removes
    ''' them and saves once. ToList takes a snapshot so removing does not alter the sequence being
    ''' enumerated; an empty list just leads to a save with nothing removed.
    ''' </summary>
    Private Sub DeleteWindowToGroup(draggedModule As Api.WinToModule, draggedWindow As Api.UMWindow)
        If Manager.UMGroups.Count > 0 Then
            For Each grp In Manager.UMGroups
                Dim WinsToGroupList As List(Of Api.UMWindowsToGroup) = Manager.UMWindowsToGroups.
                    Where(Function(WinToGrp) WinToGrp.SysModuleNbr = draggedModule.SystemModule.UMRowNbr AndAlso
                        WinToGrp.WindowKey = draggedWindow.Key AndAlso
                        WinToGrp.GroupKey = grp.Key).ToList
                If WinsToGroupList IsNot Nothing Then
                    For Each winToGrp As Api.UMWindowsToGroup In WinsToGroupList
                        Manager.UMWindowsToGroups.Remove(winToGrp)
                    Next
                    Manager.UMWindowsToGroups.Save(False)
                End If
            Next
        End If
    End Sub

    ''' <summary>
    ''' Duplicates every group row of the source module/window pair under the target module. ToList
    ''' snapshots the source rows first, because AddNew adds to the same collection inside the loop.
    ''' DisableAddDelete is not taken over from the source row.
    ''' </summary>
    Private Sub CopyPreviusRelation(draggedModule As Api.WinToModule, draggedWindow As Api.UMWindow, SysModule As Api.WinToModule)
        If Manager.UMGroups.Count > 0 Then
            For Each grp In Manager.UMGroups
                Dim WinsToGroupList As List(Of Api.UMWindowsToGroup) = Manager.UMWindowsToGroups.
                    Where(Function(WinToGrp) WinToGrp.SysModuleNbr = draggedModule.SystemModule.UMRowNbr AndAlso
                        WinToGrp.WindowKey = draggedWindow.Key AndAlso
                        WinToGrp.GroupKey = grp.Key).ToList
                If WinsToGroupList IsNot Nothing Then
                    For Each winToGrp As Api.UMWindowsToGroup In WinsToGroupList
                        Dim winGroup = Manager.UMWindowsToGroups.AddNew()
                        winGroup.WindowKey = draggedWindow.Key
                        winGroup.SysModuleNbr = SysModule.SystemModule.UMRowNbr
                        winGroup.GroupKey = grp.Key
                        ' Tab and Access are taken over from the source row. Each source row
                        ' yields one new row under the target module.
                        winGroup.TabKey = winToGrp.TabKey
                        winGroup.Access = winToGrp.Access
                        winGroup.Save(False)
                    Next
                End If
            Next
        End If
    End Sub

    ''' <summary>
    ''' Raises PropertyChanged for the given property name; RaiseEvent does nothing when no handler
    ''' is attached.
    ''' </summary>
    Protected Overridable Sub OnPropertyChanged(ByVal propertyName As String)
        RaiseEvent PropertyChanged(Me,
            New PropertyChangedEventArgs(propertyName))
    End Sub
    Public Event PropertyChanged As PropertyChangedEventHandler Implements INotifyPropertyChanged.PropertyChanged
End Class
