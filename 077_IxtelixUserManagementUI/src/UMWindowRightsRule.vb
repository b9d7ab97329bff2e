' Looks up the user-management rows that decide how the signed-in user may use a window and its
' tabs: the registered window, the user's group with its row for the window, and the licence
' group's row. Load must run first; it fills the public properties, and the tab lookups take the
' window and groups it found. Window rows and tab rows are told apart by TabKey, which is Nothing
' on a window row and set on a tab row. A licence group may have one row per valid module, and the
' highest access among them is taken.
Imports Ixtelix.UserManagement.Api

''' <summary>
''' The rows that UMWindowRights applies to a window: the window registered under its class name,
''' the signed-in user's group with its window row, and the licence group of the licence's app code
''' with its best window row across the licensed modules. It holds no WPF type, so the rule runs
''' without a window.
''' </summary>
Public Class UMWindowRightsRule

    ''' <summary>
    ''' The manager whose tables every lookup reads; it is set once, in the constructor.
    ''' </summary>
    Private ReadOnly _manager As UserMngmtManager

    Public Sub New(manager As UserMngmtManager)
        _manager = manager
    End Sub

    Private ReadOnly Property Manager As UserMngmtManager
        Get
            Return _manager
        End Get
    End Property

    ''' <summary>
    ''' Load sets these in order and returns at the first one it cannot find, so the properties
    ''' after that point keep the values of an earlier call.
    ''' </summary>
    Public Property UmWindowInfo As UMWindow
    Public Property UMGroupInfo As UMGroup
    Public Property TabinfoWin As UMWindowsToGroup
    Public Property LicenseGroup As UMGroup
    Public Property WindowInfoLic As UMWindowsToGroup

    ''' <summary>
    ''' Finds the rows for the window of that class name. False when the window stays unrestricted.
    ''' With True, a Nothing TabinfoWin or WindowInfoLic means the window must close.
    ''' </summary>
    Public Function Load(windowName As String) As Boolean
        If Manager Is Nothing OrElse Manager.LoggedUser Is Nothing Then Return False

        UmWindowInfo = Manager.UMWindows.FirstOrDefault(
            Function(win As UMWindow)
                Return win.WindowName = windowName
            End Function)

        If UmWindowInfo Is Nothing Then Return False

        UMGroupInfo = Manager.UMGroups.FirstOrDefault(
            Function(grp As UMGroup)
                Return grp.Key = Manager.LoggedUser.GroupKey
            End Function)
        If UMGroupInfo Is Nothing Then Return False

        ' The group's row for the whole window is the one without a tab key; the rows of its tabs
        ' are found by GetTabInfo.
        TabinfoWin = Manager.UMWindowsToGroups.FirstOrDefault(
            Function(WinToGrp)
                Return WinToGrp.GroupKey = Manager.LoggedUser.GroupKey AndAlso WinToGrp.WindowKey = UmWindowInfo.Key AndAlso WinToGrp.TabKey Is Nothing
            End Function)

        ' The app code is read from UserMngmtManager.Instance, not from Manager; when no licence
        ' group matches it, WindowInfoLic ends as Nothing.
        LicenseGroup = Manager.UMGroups.FirstOrDefault(Function(grp) grp.IsLicenseGroup AndAlso grp.LicenseAppCode.HasValue AndAlso grp.LicenseAppCode = UserMngmtManager.Instance.LicenseAppCode)
        WindowInfoLic = GetHighestLicWindowAccess(LicenseGroup, UmWindowInfo)
        Return True
    End Function

    Friend Function GetTabInfo(UMWindowInfo As UMWindow, TabName As String,
                        UMGroupInfo As UMGroup) As UMWindowsToGroup

        ' Returns Nothing when there is no tab name, no tab of that name on the window, or no row
        ' for the group and tab.
        If TabName Is Nothing Then Return Nothing

        Dim TabItem As UMTab = Manager.UMTabs.FirstOrDefault(
            Function(tabitm)
                Return tabitm.WindowName = UMWindowInfo.WindowName AndAlso tabitm.TabName = TabName
            End Function)

        If TabItem Is Nothing Then Return Nothing

        Dim tabInfo As UMWindowsToGroup = Manager.UMWindowsToGroups.FirstOrDefault(
            Function(WinToGrp As UMWindowsToGroup)
                Return WinToGrp.GroupKey = UMGroupInfo.Key AndAlso WinToGrp.WindowKey = UMWindowInfo.Key AndAlso
                       WinToGrp.TabKey.HasValue AndAlso WinToGrp.TabKey = TabItem.Key
            End Function)

        If tabInfo Is Nothing Then Return Nothing

        Return tabInfo
    End Function

    Private Function GetHighestLicWindowAccess(LicenseGroup As UMGroup,
                                               UMWindowInfo As UMWindow) _
        As UMWindowsToGroup
        ' Without a licence group there is no row to rank.
        If LicenseGroup Is Nothing Then Return Nothing

        Dim GrpValue As UMWindowsToGroup = Nothing
        ' Ranks the licence group's window rows of the valid modules. For example, with rows for
        ' three modules in the order Hidden, ViewOnly, Edit: the Hidden row becomes the start
        ' value, the ViewOnly row replaces it, and the Edit row replaces that and ends the loop.
        For Each module_ In Manager.ValidModules
            Dim CurGrp As UMWindowsToGroup = Manager.UMWindowsToGroups.FirstOrDefault(Function(licGrp)
                                                                                          Return licGrp.GroupKey = LicenseGroup.Key AndAlso
                                                                                                 licGrp.WindowKey = UMWindowInfo.Key AndAlso
                                                                                                 Not licGrp.TabKey.HasValue AndAlso
                                                                                                 licGrp.SysModuleNbr = module_.Code
                                                                                      End Function)

            If CurGrp Is Nothing Then Continue For

            ' The first row found is the result even when it is Hidden, so a Hidden row is
            ' returned when no module grants more.
            If GrpValue Is Nothing Then GrpValue = CurGrp

            If CurGrp.Access = AccessType.Hidden Then Continue For

            If CurGrp.Access = AccessType.ViewOnly AndAlso GrpValue.Access = AccessType.Hidden Then
                GrpValue = CurGrp

            ElseIf CurGrp.Access = AccessType.Edit Then
                If GrpValue.Access = AccessType.ViewOnly OrElse GrpValue.Access = AccessType.Hidden Then
                    GrpValue = CurGrp
                    Exit For
                End If

            End If
        Next

        Return GrpValue
    End Function

    Friend Function GetHighestLicTabAccess(UMWindowInfo As UMWindow, TabName As String, LicenseGroup As UMGroup) _
        As UMWindowsToGroup
        If TabName Is Nothing Then Return Nothing

        Dim GrpValue As UMWindowsToGroup = Nothing


        Dim CurrTab As UMTab = Manager.UMTabs.FirstOrDefault(
            Function(tabitm)
                Return tabitm.WindowName = UMWindowInfo.WindowName AndAlso tabitm.TabName = TabName
            End Function)


        ' Ranks the licence group's rows for this tab in the same way as GetHighestLicWindowAccess
        ' ranks the window rows.
        For Each module_ In Manager.ValidModules
            Dim CurGrp As UMWindowsToGroup = Manager.UMWindowsToGroups.FirstOrDefault(
                Function(WinToGrp As UMWindowsToGroup)
                    Return WinToGrp.GroupKey = LicenseGroup.Key AndAlso
                           WinToGrp.WindowKey = UMWindowInfo.Key AndAlso
                           WinToGrp.TabKey.HasValue AndAlso
                           WinToGrp.TabKey = CurrTab.Key
                End Function)

            If CurGrp Is Nothing Then Continue For

            If GrpValue Is Nothing Then GrpValue = CurGrp

            If CurGrp.Access = AccessType.Hidden Then Continue For

            If CurGrp.Access = AccessType.ViewOnly AndAlso GrpValue.Access = AccessType.Hidden Then
                GrpValue = CurGrp
            ElseIf CurGrp.Access = AccessType.Edit Then
                If GrpValue.Access = AccessType.ViewOnly OrElse GrpValue.Access = AccessType.Hidden Then
                    GrpValue = CurGrp
                    Exit For
                End If
            End If
        Next

        Return GrpValue
    End Function

End Class
