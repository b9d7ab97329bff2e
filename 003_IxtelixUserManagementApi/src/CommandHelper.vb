Imports Ixtelix.Core.Logging
Imports System.IO
Imports Ixtelix.Data.Windows.Tools
Imports System.Windows
Imports System.Windows.Controls
Imports System.Collections.ObjectModel
Imports Ixtelix.Windows.Tools

Public Module CommandHelper

#Region "Fields and Properties"
    Private Property IsExcelCreated As Boolean = False
    Private Property MissingTabString As String
    Private Property Logger As SimpleLogger
    Private AccessInfoManager As AccessInfoManager

    Public ReadOnly Property Manager As UserMngmtManager
        Get
            Return UserMngmtManager.Instance
        End Get
    End Property
#End Region

    ''' <summary>
    ''' Runs in this order: reset the found flags, scan every window AccessInfoManager supplies,
    ''' write the missing-tab report, then delete what was not found. The logger, report text and
    ''' report flag are module-level, so calls must not overlap.
    ''' </summary>
    Public Sub CommandSearching()

        Logger = SimpleLogger.Log
        Logger.WriteLogLevel = LogLevel.Warning

        ' The directory must exist before the logger is pointed at it.
        If Not Directory.Exists(Manager.UserMngmtLogDir) Then
            Directory.CreateDirectory(Manager.UserMngmtLogDir)
        End If

        Logger.Path = Manager.UserMngmtLogDir
        Logger.FileName = SimpleLoggerBase.CreateFileName("UserManagement", False, True)
        Logger.DeleteLog()

        Dim currentAssembly As Reflection.Assembly = Reflection.Assembly.GetExecutingAssembly()
        Dim versionAttribute As Reflection.AssemblyInformationalVersionAttribute = CType(Attribute.GetCustomAttribute(currentAssembly, GetType(Reflection.AssemblyInformationalVersionAttribute)), Reflection.AssemblyInformationalVersionAttribute)

        Dim copyrightAttribute As Reflection.AssemblyCopyrightAttribute = CType(Attribute.GetCustomAttribute(currentAssembly, GetType(Reflection.AssemblyCopyrightAttribute)), Reflection.AssemblyCopyrightAttribute)

        Dim version As String = ""
        If (versionAttribute IsNot Nothing) Then version = versionAttribute.InformationalVersion
        Dim copyright As String = ""
        If (copyrightAttribute IsNot Nothing) Then copyright = copyrightAttribute.Copyright

        Logger.Trace("UserManagement")
        Logger.Trace(copyright)
        Logger.Trace("Version " & version)

        Try

            Logger.Info("Starting UserManagement command searching process...")
            AccessInfoManager = New AccessInfoManager(Manager)

            ' Maps a window title, or a joined list of titles, to its order of first appearance in
            ' this run, starting at 1. If "Orders", "Stock" and "Orders, Stock" are seen in that
            ' order, they get 1, 2 and 3. The numbering starts over on every run.
            Dim GroupSortMenu As New Dictionary(Of String, Integer)()

            'Since the commands not founded will be deleted, and they have been restored every time that this command is searched in the interface, when running this command again
            'we need to rest the properties before we set them to true. CommandToDelete list should be empty always
            'the same with TabItemToDelete and WindowsToDeleteList

            'This block of code is mainly used for developers and if something is not working properly, the user should never use it
            If Manager.UMCommands.Count > 0 Then
                ' Clearing the joined fields keeps them from growing. The scan appends each
                ' window, title and tab it meets to these comma-separated lists, so without this
                ' reset every run would add the same names again. IsCommandFound = False marks the
                ' command for deletion unless the scan finds it again.
                For Each cmd In Manager.UMCommands
                    cmd.WindowTitle = Nothing
                    cmd.DisplayName = Nothing
                    cmd.WindowName = Nothing
                    cmd.TabName = Nothing
                    cmd.IsCommandFound = False
                    cmd.Save(False)
                Next
                Logger.Info(Manager.UMCommands.Count.ToString() & " Commands have been reset its properties: WindowTitle, DisplayName, WindowName, TabName and IsCommandFound = False")
            End If

            If Manager.UMWindows.Count > 0 Then
                ' Only windows already flagged need changing. The flag is not saved here; the
                ' deletion step reads it back from Manager.UMWindows.
                Dim WindowToResetList As List(Of UMWindow) = Manager.UMWindows.Where(Function(win) win.IsWindowFound).ToList()
                For Each window As UMWindow In WindowToResetList
                    window.IsWindowFound = False
                Next

                If WindowToResetList.Count > 0 Then
                    Logger.Info(WindowToResetList.Count.ToString() & " Windows have been reset its property: IsWindowFound = False")
                End If
            End If

            If Manager.UMTabs.Count > 0 Then
                Dim TabToResetList As List(Of UMTab) = Manager.UMTabs.Where(Function(Tabitm) Tabitm.IsTabFound).ToList()
                For Each Tabitm As UMTab In TabToResetList
                    Tabitm.IsTabFound = False
                Next

                If TabToResetList.Count > 0 Then
                    Logger.Info(TabToResetList.Count.ToString() & " TabItems have been reset its property: IsTabFound = False")
                End If
            End If

            For Each window As LicWindow In AccessInfoManager.LicWindows

                ' Windows are matched by WindowName alone. A new window is saved at once, already
                ' flagged as found.
                Dim commandWindow As UMWindow = Manager.UMWindows.FirstOrDefault(Function(win) win.WindowName = window.WinName)
                If commandWindow Is Nothing Then
                    Dim NewWindow As UMWindow = Manager.UMWindows.AddNew
                    NewWindow.WindowName = window.WinName
                    NewWindow.WindowTitle = window.WinTitle
                    NewWindow.IsWindowFound = True
                    NewWindow.Save(False)
                Else
                    'This should be false, only when command will be deleted everything should be false and reset to start over
                    commandWindow.IsWindowFound = True
                End If

                For Each Access As AccessInfo In window.AccessInfos

                    If Access.UIObject.ObjType = UIObjType.Tab Then
                        ' Tabs are identified by tab name together with window name.
                        Dim commandTab As UMTab = Manager.UMTabs.FirstOrDefault(Function(tab) tab.TabName = Access.UIObject.ObjName AndAlso
                                                                             tab.WindowName = window.WinName)
                        If commandTab Is Nothing Then
                            Dim NewTab As UMTab = Manager.UMTabs.AddNew
                            NewTab.WindowName = window.WinName
                            NewTab.TabName = Access.UIObject.ObjName
                            NewTab.TabDisplayName = GetTabItemDisplayName(Access.UIObject.UIElement)

                            'Checking the TabName is not blank, otherwise the record won't be saved to the database, instead will be cancelled (Delete from entity collection)
                            If NewTab.TabName IsNot Nothing AndAlso Not String.Equals(NewTab.TabName, String.Empty) Then
                                NewTab.Save(False)
                            Else
                                GenerateMissingTabString(NewTab)

                                NewTab.Cancel()
                            End If

                            NewTab.IsTabFound = True
                        Else

                            'In case the Tab # was changed in XAML
                            If Not String.Equals(commandTab.TabName, Access.UIObject.ObjName) Then
                                commandTab.TabName = Access.UIObject.ObjName
                                commandTab.Save(False)
                            End If

                            'In case the TabItem Header letter changed
                            If Not String.Equals(commandTab.TabDisplayName, GetTabItemDisplayName(Access.UIObject.UIElement)) Then
                                commandTab.TabDisplayName = GetTabItemDisplayName(Access.UIObject.UIElement)
                                commandTab.Save(False)
                            End If

                            'Once it's founded
                            'This should be false, only when command will be deleted everything should be false and reset to start over
                            commandTab.IsTabFound = True
                        End If
                    End If

                    ' A command is identified by the pair of command name and view model name.
                    ' Accesses lacking either one are not recorded.
                    If Not Access.Command Is Nothing AndAlso Not Access.ViewModelName Is Nothing Then
                        Dim GetCmd As UMCommand = Manager.UMCommands.FirstOrDefault(Function(command) command.cmdName = Access.Command AndAlso
                                                                                                       command.ViewModelName = Access.ViewModelName)
                        If Not GetCmd Is Nothing Then

                            'Let's update the values if they have been changed
                            'The UMCommand from database can have more than one window assigned, in case that WindowTitle is not the same as ActualWindow, We need to
                            'check if the actualWindow is already within the WindowTitle and if not we are going to add it to the Title
                            If Not String.Equals(GetCmd.WindowTitle, window.WinTitle) AndAlso (GetCmd.WindowTitle Is Nothing OrElse Not GetCmd.WindowTitle.Contains(window.WinTitle)) Then
                                'First Window Name comes in WindowName property, 
                                Dim UpdateWindowName As String
                                'In case the command has more than one window assigned to
                                If Not String.IsNullOrWhiteSpace(GetCmd.WindowName) Then
                                    UpdateWindowName = GetCmd.WindowName + ", " + window.WinName
                                Else
                                    UpdateWindowName = window.WinName
                                End If

                                'The window can be changed, when a menu item is duplicated
                                GetCmd.WindowName = UpdateWindowName

                                'First tile will be initialize to String.Empty
                                Dim UpdateTitle As String
                                'In case the command have more than one window
                                If Not String.IsNullOrWhiteSpace(GetCmd.WindowTitle) Then
                                    UpdateTitle = GetCmd.WindowTitle + ", " + window.WinTitle
                                Else
                                    UpdateTitle = window.WinTitle
                                End If

                                'The window can be changed, when a menu item is duplicated
                                GetCmd.WindowTitle = UpdateTitle

                                ' The key is the joined title, so a command shared by two windows
                                ' gets its own sort group, separate from each single window.
                                If GroupSortMenu.ContainsKey(UpdateTitle) Then
                                    GetCmd.SortOrderMenu = GroupSortMenu.Item(UpdateTitle)
                                Else
                                    'Saving the number of window that has been identified for each command, because they are part of different windows, 
                                    'this is helpful in case it's needed to remove the menu item from the SystemMenu, it's easier to manage sort menu by groupName
                                    GroupSortMenu.Add(UpdateTitle, GroupSortMenu.Count + 1)
                                    GetCmd.SortOrderMenu = GroupSortMenu.Item(UpdateTitle)
                                End If
                            End If

                            'If it's part of different Windows, the displayName value will be for the first window identified
                            'this is not a big problem because we are not using displayName anymore, but, so far I'm keeping it by compatibility
                            If Not Access.UIObject.DisplayName Is Nothing AndAlso Not String.Equals(GetCmd.DisplayName, Access.UIObject.DisplayName) AndAlso
                                (GetCmd.DisplayName Is Nothing OrElse Not GetCmd.DisplayName.Contains(Access.UIObject.DisplayName)) Then
                                'In case there is already value in Command.DisplayName property
                                Dim UpdateDisplayName As String
                                ' A stored DisplayName of "0" counts as empty and is replaced
                                ' instead of appended to.
                                If Not String.IsNullOrWhiteSpace(GetCmd.DisplayName) AndAlso Not String.Equals(GetCmd.DisplayName, "0") Then
                                    UpdateDisplayName = GetCmd.DisplayName + ", " + Access.UIObject.DisplayName
                                Else
                                    UpdateDisplayName = Access.UIObject.DisplayName
                                End If

                                GetCmd.DisplayName = UpdateDisplayName
                            End If
                            'Let's move cmdDisplayName outside of Displayname Null in case the displayName is null but there is info on cmdDisplayName
                            If Not String.Equals(GetCmd.cmdDisplayName, Access.UIObject.cmdDisplayName) Then
                                GetCmd.cmdDisplayName = Access.UIObject.cmdDisplayName
                            End If
                            Dim TabItemName As String = GetTabItemName(Access.UIObject.Parent)

                            If Not TabItemName Is Nothing AndAlso Not String.Equals(GetCmd.TabName, TabItemName) AndAlso (GetCmd.TabName Is Nothing OrElse Not GetCmd.TabName.Contains(TabItemName)) Then
                                Dim UpdateTabName As String
                                If Not String.IsNullOrWhiteSpace(GetCmd.TabName) Then
                                    UpdateTabName = GetCmd.TabName + ", " + TabItemName
                                Else
                                    UpdateTabName = TabItemName
                                End If
                                'In case the tab name has been changed
                                GetCmd.TabName = UpdateTabName
                            End If

                            'Once it's found
                            GetCmd.IsCommandFound = True

                            'In case there was any change in the command
                            GetCmd.Save(False)
                        End If

                        ' GetCmd is not reassigned above, so this is the not-found case of the
                        ' lookup.
                        If GetCmd Is Nothing Then

                            'It will add a new Window into the collection of SystemMenu
                            Dim NewCommand As UMCommand = Manager.UMCommands.AddNew

                            NewCommand.cmdName = Access.Command
                            NewCommand.GroupName = window.GroupName

                            NewCommand.WindowTitle = window.WinTitle
                            NewCommand.WindowName = window.WinName

                            NewCommand.TabName = GetTabItemName(Access.UIObject.Parent)
                            NewCommand.DisplayName = Access.UIObject.DisplayName
                            NewCommand.cmdDisplayName = Access.UIObject.cmdDisplayName
                            NewCommand.ViewModelName = Access.ViewModelName

                            ' Here the key is the single window title, since a new command belongs
                            ' to one window so far.
                            If GroupSortMenu.ContainsKey(window.WinTitle) Then
                                NewCommand.SortOrderMenu = GroupSortMenu.Item(window.WinTitle)
                            Else
                                'Saving the number of window that has been identified for each command, because they are part of different windows, 
                                'this is helpful in case it's needed to remove the menu item from the SystemMenu, it's easier to manage sort menu by groupName
                                GroupSortMenu.Add(window.WinTitle, GroupSortMenu.Count + 1)
                                NewCommand.SortOrderMenu = GroupSortMenu.Item(window.WinTitle)
                            End If

                            'Once it's found
                            NewCommand.IsCommandFound = True
                            NewCommand.Save(False)
                        End If
                    End If
                Next

            Next

            ' The report exists only when a tab with a blank name was met during this run. It goes
            ' to the user's Documents folder under a name stamped yyyyMMdd_HHmmss, so runs in
            ' different seconds get separate files.
            If IsExcelCreated Then
                Logger.Info("Missing Tab information have been found")
                Logger.Info("Starting MissingTab Generation report...")

                Dim FolderPath As String = Environment.GetFolderPath(Environment.SpecialFolder.Personal)
                Dim currentDateTime As String = DateTime.Now.ToString("yyyyMMdd_HHmmss")
                Dim fileName As String = String.Format("MissingTabs_{0}.csv", currentDateTime)
                Dim FullPath As String = Path.Combine(FolderPath, fileName)

                Try
                    Using writer As New StreamWriter(FullPath, False, System.Text.Encoding.UTF8)
                        writer.Write(MissingTabString)

                        writer.Close()
                    End Using
                    ' Opens the file with whatever program the shell associates with .csv.
                    Process.Start(FullPath)
                Catch ex As Exception
                    Logger.Fatal($"Error saving Missing Tabs CSV file: {ex.Message}", ex)
                Finally
                    ' Resetting the flag makes the next run start the report text again with its
                    ' header line.
                    IsExcelCreated = False
                    Logger.Info($"MissingTab report have been created Successfully. Path: {FullPath}")
                End Try
            End If

            ' Everything still unflagged after the scan is deleted, so this must run after the
            ' whole scan, and the flags must have been reset at the start. For example, 120
            ' commands with 5 left unflagged are logged as 115 added or updated, and those 5 go to
            ' deletion.
            Dim DeleteCmdList = Manager.UMCommands.Where(Function(cmd) cmd.IsCommandFound = False).ToList
            Dim DeleteWindowList As List(Of UMWindow) = Manager.UMWindows.Where(Function(Win) Win.IsWindowFound = False).ToList
            Dim DeleteTabList As List(Of UMTab) = Manager.UMTabs.Where(Function(tabitm) tabitm.IsTabFound = False).ToList

            Dim UpdateUMCmd As Integer = Manager.UMCommands.Count - DeleteCmdList.Count
            Dim UpdateUMWin As Integer = Manager.UMWindows.Count - DeleteWindowList.Count
            Dim UpdateUMTab As Integer = Manager.UMTabs.Count - DeleteTabList.Count

            Logger.Info(UpdateUMCmd.ToString() & " Commands have been added or updated succefully")
            Logger.Info(UpdateUMWin.ToString() & " Windows have been added or updated succefully")
            Logger.Info(UpdateUMTab.ToString() & " TabItems have been added or updated succefully")

            If DeleteCmdList.Count > 0 OrElse DeleteWindowList.Count > 0 OrElse DeleteTabList.Count > 0 Then

                DeleteAndAddToReport(DeleteCmdList, DeleteWindowList, DeleteTabList)

            End If
            Logger.Info("UserManagement command searching have been finished succefully")

        Catch ex As Exception
            Logger.Fatal(ex)

        Finally
            ' The log window is shown even when the run failed, pointing at this run's log file.
            Dim win As New Core.Logging.Wpf.LogWindow

            win.LogFilePath = Logger.FullPath
            win.WindowState = WindowState.Normal
            win.Focus()

            UIHelper.RemoveWaitCursor()

            win.Show()
        End Try

    End Sub

    ''' <summary>
    ''' Gives every group a link to every command. Normal groups get one link per command with no
    ''' module. License groups go through every window-to-group row, which sets the module. Access
    ''' is true only for the group named "Administrator"; other groups get links with no access.
    ''' Existing links are left unchanged, so running this twice adds nothing. The work grows as
    ''' groups × commands × window-to-group rows.
    ''' </summary>
    Public Sub CreateDefaultGroupToCommands()
        'During the UM process, if an button has GroupName field was removed from the relay command, we assume that commands were added to every window 
        'but not to group
        For Each Group As UMGroup In Manager.UMGroups
            For Each command As UMCommand In Manager.UMCommands

                If Group.IsLicenseGroup Then
                    For Each window As UMWindowsToGroup In Manager.UMWindowsToGroups
                        DefaultLicenseGroupToCommands(window, Group, command)
                    Next

                Else
                    Dim AccessToAdd As UMGroupsToCommand = Manager.UMGroupsToCommands.FirstOrDefault(Function(GrpToCmd) GrpToCmd.GroupKey = Group.Key AndAlso
                                                                                                                          GrpToCmd.CommandKey = command.Key)
                    If AccessToAdd Is Nothing Then
                        Dim NewGrpToCmd As UMGroupsToCommand = Manager.UMGroupsToCommands.AddNew
                        NewGrpToCmd.GroupKey = Group.Key
                        NewGrpToCmd.CommandKey = command.Key
                        NewGrpToCmd.Access = Group.Groupname = "Administrator"
                        NewGrpToCmd.Save(False)
                    End If
                End If
            Next
        Next
    End Sub

    ''' <summary>
    ''' Gives every group access to every window of every system module and to each of the window's
    ''' tabs, with Access 1 and DisableAddDelete 0. Rows that already exist are kept as they are, so
    ''' repeated runs only fill gaps.
    ''' </summary>
    Public Sub CreateDefaultWindowToGroups()
        'Getting the list of WinToModule loading all the windows related with each System Module
        Dim LstWinToModule As New ObservableCollection(Of WinToModule)
        LstWinToModule = LoadWinToModuleCollection()

        For Each WinToModule As WinToModule In LstWinToModule
            For Each window As UMWindow In WinToModule.WindowInfos
                'During the command searching, if any command was not added to a window or to a TabItem because, they were not inside of the grid or submenu 
                'won't been identified, all the commands available for the user will be added to this window or tab
                For Each Group As UMGroup In Manager.UMGroups
                    Dim Access As UMWindowsToGroup = Nothing

                    'Now we need to check is the relation already exists
                    Access = Manager.UMWindowsToGroups.FirstOrDefault(Function(WinToGrp) WinToGrp.SysModuleNbr = WinToModule.SystemModule.UMRowNbr AndAlso
                                                                                         WinToGrp.WindowKey = window.Key AndAlso WinToGrp.GroupKey = Group.Key)

                    If Access Is Nothing Then
                        Dim NewWinToGrp As UMWindowsToGroup = Manager.UMWindowsToGroups.AddNew
                        NewWinToGrp.WindowKey = window.Key
                        NewWinToGrp.GroupKey = Group.Key
                        NewWinToGrp.SysModuleNbr = WinToModule.SystemModule.UMRowNbr
                        NewWinToGrp.Access = 1
                        NewWinToGrp.DisableAddDelete = 0
                        NewWinToGrp.Save(False)
                    End If

                    For Each tabitm As UMTab In window.TabItemInfos
                        Dim AccessTab As UMWindowsToGroup = Nothing

                        'Now we need to check is the relation already exists
                        AccessTab = Manager.UMWindowsToGroups.FirstOrDefault(Function(WinToGrp) WinToGrp.WindowKey = window.Key AndAlso WinToGrp.GroupKey = Group.Key AndAlso
                                                                                         WinToGrp.TabKey.HasValue AndAlso WinToGrp.TabKey = tabitm.Key AndAlso
                                                                                         WinToGrp.SysModuleNbr = WinToModule.SystemModule.UMRowNbr)

                        If AccessTab Is Nothing Then
                            Dim NewWinToGrp As UMWindowsToGroup = Manager.UMWindowsToGroups.AddNew
                            NewWinToGrp.WindowKey = window.Key
                            NewWinToGrp.GroupKey = Group.Key
                            NewWinToGrp.TabKey = tabitm.Key
                            NewWinToGrp.SysModuleNbr = WinToModule.SystemModule.UMRowNbr
                            NewWinToGrp.Access = 1
                            NewWinToGrp.DisableAddDelete = 0
                            NewWinToGrp.Save(False)
                        End If
                    Next
                Next
            Next
        Next
    End Sub

    ''' <summary>
    ''' Returns one entry per system module, including modules with no linked windows, whose
    ''' WindowInfos stay empty.
    ''' </summary>
    Private Function LoadWinToModuleCollection() As ObservableCollection(Of WinToModule)
        Dim ListWinToModule As New ObservableCollection(Of WinToModule)

        For Each SysModule As IUMRow In Manager.SysModulesCollection
            Dim WinToModule As New WinToModule()

            WinToModule.SystemModule = SysModule
            'Let's get all the window for the System Module list
            For Each window As UMWindow In Manager.UMWindows

                'Let's check first if there is a relation between the Window and the System Module
                If Manager.UMWindowsToModules.FirstOrDefault(Function(WinToMod) WinToMod.SysModuleNbr = SysModule.UMRowNbr AndAlso
                                                                                WinToMod.WindowKey = window.Key) IsNot Nothing Then
                    'Now we are going to load the WindowInfos object in WinToModule
                    WinToModule.WindowInfos.Add(window)
                End If
            Next
            ListWinToModule.Add(WinToModule)
        Next

        Return ListWinToModule
    End Function

    ''' <summary>
    ''' Creates at most one link per command, group and module, and only when the command's window
    ''' list names the window of this row. Command.WindowName must not be Nothing and WindowKey must
    ''' match a UMWindow, or the lines below throw.
    ''' </summary>
    Private Sub DefaultLicenseGroupToCommands(WinToGrp As UMWindowsToGroup, Group As UMGroup, Command As UMCommand)
        Dim LicenseWin = Manager.UMWindows.FirstOrDefault(Function(Win) Win.Key = WinToGrp.WindowKey)

        'Need to loop in case there is more than one window in the command
        For Each GrpWin In Command.WindowName.Split(","c)
            If GrpWin.Trim() = LicenseWin.WindowName Then
                ' The loop exits once the window is matched, whether the link already existed or
                ' was just created.
                If Manager.UMGroupsToCommands.FirstOrDefault(Function(GrpToCmd) GrpToCmd.CommandKey = Command.Key AndAlso GrpToCmd.GroupKey = Group.Key AndAlso
                                                                                GrpToCmd.SysModuleNbr = WinToGrp.SysModuleNbr) IsNot Nothing Then
                    Exit For
                End If
                Dim NewGrpToCmd As UMGroupsToCommand = Manager.UMGroupsToCommands.AddNew

                NewGrpToCmd.CommandKey = Command.Key
                NewGrpToCmd.GroupKey = Group.Key
                NewGrpToCmd.SysModuleNbr = WinToGrp.SysModuleNbr
                NewGrpToCmd.Access = Group.Groupname = "Administrator"
                NewGrpToCmd.Save(False)

                Exit For
            End If
        Next
    End Sub

    ''' <summary>
    ''' TabElement must be a TabItem, or the cast throws. The header can be a plain string, a
    ''' HeaderedContentControl whose Content is a DockPanel, or a DockPanel itself; in the panel
    ''' cases the text of the first TextBlock is used. Any other header, or a panel with no
    ''' TextBlock, gives Nothing.
    ''' </summary>
    Private Function GetTabItemDisplayName(TabElement As FrameworkElement) As String
        Dim Tab As TabItem = CType(TabElement, TabItem)
        Dim HeaderText As String

        If Tab.Header IsNot Nothing AndAlso Tab.Header.GetType() = GetType(String) Then
            HeaderText = Tab.Header.ToString()
        ElseIf Tab.Header IsNot Nothing AndAlso TypeOf (Tab.Header) Is HeaderedContentControl Then
            Dim HeaderContent As HeaderedContentControl = CType(Tab.Header, HeaderedContentControl)
            If TypeOf (HeaderContent.Content) Is DockPanel Then
                Dim HeaderDock As DockPanel = CType(HeaderContent.Content, DockPanel)

                For Each element In HeaderDock.Children
                    If TypeOf (element) Is TextBlock Then
                        Dim HeaderText2 As TextBlock = CType(element, TextBlock)

                        If HeaderText2 IsNot Nothing And HeaderText2.Text.GetType() = GetType(String) Then
                            HeaderText = HeaderText2.Text
                            Exit For
                        End If
                    End If
                Next
            End If

        ElseIf Tab.Header IsNot Nothing AndAlso TypeOf (Tab.Header) Is DockPanel Then
            Dim HeaderContent As DockPanel = CType(Tab.Header, DockPanel)

            For Each element In HeaderContent.Children
                If TypeOf (element) Is TextBlock Then
                    Dim HeaderText2 As TextBlock = CType(element, TextBlock)

                    If HeaderText2 IsNot Nothing And HeaderText2.Text.GetType() = GetType(String) Then
                        HeaderText = HeaderText2.Text
                        Exit For
                    End If
                End If
            Next
        Else
            HeaderText = Nothing
        End If

        Return HeaderText
    End Function

    ''' <summary>
    ''' Save information of the Tab that is not possible to save to database, because Tab Element is empty
    '''</summary>
    Private Sub GenerateMissingTabString(Newtab As UMTab)

        If Not IsExcelCreated Then
            IsExcelCreated = True

            MissingTabString = String.Empty
            MissingTabString = "Window Name;Tab Name;Tab DisplayName" & Environment.NewLine
        End If

        'In case the value was not founded in the database
        MissingTabString += String.Format("{0};{1};{2}{3}", Newtab.WindowName, Newtab.TabName, Newtab.TabDisplayName, Environment.NewLine)
    End Sub

    ''' <summary>
    ''' Walks up from UIParent to the nearest element whose type is exactly TabItem; a subclass of
    ''' TabItem is passed over. Each UIObject on the way must have a UIElement. Returns Nothing when
    ''' no such ancestor exists, and otherwise the tab's Name, which may be empty.
    ''' </summary>
    Public Function GetTabItemName(UIParent As UIObject) As String
        Dim par As UIObject = UIParent

        Do While par IsNot Nothing

            If par.UIElement.GetType() = GetType(TabItem) Then
                Return CType(par.UIElement, TabItem).Name
            End If

            par = par.Parent
        Loop

        Return Nothing 'In case is not tab item parent available
    End Function

    ''' <summary>
    ''' Deletes commands first, then windows, then tabs. A failed TryDelete is logged as an error
    ''' and the loop goes on; an exception stops the remaining deletions and is logged as fatal.
    ''' </summary>
    Private Sub DeleteAndAddToReport(CmdToDeleteList As List(Of UMCommand), WindowToDeleteList As List(Of UMWindow), TabToDeleteList As List(Of UMTab))

        Try
            Logger.Info("Old elements have been found to be removed")
            Logger.Info("Starting UserManagement deletion report...")

            'Start Deleting the commandHelper that no longer exists
            Dim DeleteResult As String = Nothing

            If CmdToDeleteList.Count > 0 Then
                Logger.Info("Elements Deleted from tblUMCommands: ")

                For Each command As UMCommand In CmdToDeleteList
                    DeleteResult = String.Format("Key: {0}, cmdName: {1}, ViewModelName: {2}, WindowName: {3} - Status: ",
                                                 command.Key, command.cmdName, command.ViewModelName, command.WindowName)

                    If DataUIHelper.TryDelete(command) Then
                        DeleteResult += "Successful deletion" & Environment.NewLine
                        Logger.Info(DeleteResult)
                    Else
                        DeleteResult += "Failed Deletion" & Environment.NewLine
                        Logger.Error(DeleteResult)
                    End If

                Next
            End If

            If WindowToDeleteList.Count > 0 Then
                Logger.Info("Elements Deleted from tblUMWindows: ")
                For Each Win As UMWindow In WindowToDeleteList
                    DeleteResult = String.Format("Key: {0}, WindowName: {1}, WindowTitle: {2} - Status: ", Win.Key, Win.WindowName, Win.WindowTitle)

                    If DataUIHelper.TryDelete(Win) Then
                        DeleteResult += "Successful deletion" & Environment.NewLine
                        Logger.Info(DeleteResult)
                    Else
                        DeleteResult += "Failed Deletion" & Environment.NewLine
                        Logger.Error(DeleteResult)
                    End If

                Next
            End If

            If TabToDeleteList.Count > 0 Then
                Logger.Info("Elements Deleted from tblUMTabs: ")
                For Each tabitm As UMTab In TabToDeleteList
                    DeleteResult = String.Format("Key: {0}, WindowName: {1}, TabName: {2}, TabDisplayName: {3} - Status: ",
                                                 tabitm.Key, tabitm.WindowName, tabitm.TabName, tabitm.TabDisplayName)

                    If DataUIHelper.TryDelete(tabitm) Then
                        DeleteResult += "Successful deletion" & Environment.NewLine
                        Logger.Info(DeleteResult)
                    Else
                        DeleteResult += "Failed Deletion" & Environment.NewLine
                        Logger.Error(DeleteResult)
                    End If
                Next
            End If


        Catch ex As Exception
            Logger.Fatal($"Error saving ""UserManagement"" .Log Report: {ex.Message}", ex)
        Finally
            Logger.Info("UserManagement deletion report have been created successfully")
        End Try

    End Sub

End Module
