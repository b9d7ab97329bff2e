Imports System.Windows
Imports System.Windows.Threading
Imports Ixtelix.UserManagement.Api
Imports Ixtelix.Windows.Tools
Imports System.Windows.Controls
Imports Ixtelix.Windows.Controls
Imports Ixtelix.Windows.Controls.Core

''' <summary>
''' Base window that restricts itself on load by combining the signed-in user's group rights
''' with the rights of the license group.
''' </summary>
Public Class UMWindowRights
    Inherits Window

    Private ReadOnly Property Manager As UserMngmtManager
        Get
            Return UserMngmtManager.Instance
        End Get
    End Property

    Private Sub ApplyWindowRights()
        ' Without a manager or a signed-in user, the window stays as designed with no
        ' restrictions.
        If Manager Is Nothing OrElse Manager.LoggedUser Is Nothing Then Return

        Dim UmWindowInfo = Manager.UMWindows.FirstOrDefault(
            Function(win As UMWindow)
                ' Matches on the runtime type name, so a derived window is looked up under its
                ' own class name, not UMWindowRights.
                Return win.WindowName = Me.GetType().Name
            End Function)

        ' Windows not registered in UMWindows are left unrestricted.
        If UmWindowInfo Is Nothing Then Return

        Dim UMGroupInfo As UMGroup = Manager.UMGroups.FirstOrDefault(
            Function(grp As UMGroup)
                Return grp.Key = Manager.LoggedUser.GroupKey
            End Function)
        If UMGroupInfo Is Nothing Then Return

        Dim TabinfoWin = Manager.UMWindowsToGroups.FirstOrDefault(
            Function(WinToGrp)
                ' The row with no TabKey holds the window-level right; tab-level rows always
                ' carry a TabKey.
                Return WinToGrp.GroupKey = Manager.LoggedUser.GroupKey AndAlso WinToGrp.WindowKey = UmWindowInfo.Key AndAlso WinToGrp.TabKey Is Nothing
            End Function)

        ' HasValue excludes groups without an app code, so only the license group for this
        ' application can match.
        Dim LicenseGroup = Manager.UMGroups.FirstOrDefault(Function(grp) grp.IsLicenseGroup AndAlso grp.LicenseAppCode.HasValue AndAlso grp.LicenseAppCode = UserMngmtManager.Instance.LicenseAppCode)
        Dim WindowInfoLic = GetHighestLicWindowAccess(LicenseGroup, UmWindowInfo)

        ' With no license row or no window row for the group, the window is closed before any
        ' element is touched.
        If WindowInfoLic Is Nothing OrElse TabinfoWin Is Nothing Then
            'Close
            Dispatcher.BeginInvoke(
                DispatcherPriority.Send,
                New DispatcherOperationCallback(
                    Function()
                        Me.Close()
                        MessageBox.Show("Es bestehen keine Rechte zum Öffnen dieses Fensters.", "Fehlende Rechte",
                                        MessageBoxButton.OK, MessageBoxImage.Information)
                        Return Nothing
                    End Function),
            Nothing)
            ' Returning here keeps the tree walk from running on a window that is about to
            ' close.
            Return
        End If

        ' The window itself is the root of the tree; GetChildren fills in its descendants.
        Dim root As New UIObject(New LicWindow() With {.WinName = Me.GetType().Name}, Nothing, Me)
        LicWindowHelper.GetChildren(Me, root, Nothing)

        For Each obj In UIObject.GetAllObjectsInTree(root)

            If obj.ObjType = UIObjType.Window Then
                ' KeineRechte on either side closes the window, and Exit For stops all further
                ' changes.
                If WindowInfoLic.Access = UserRights.KeineRechte OrElse TabinfoWin.Access = UserRights.KeineRechte Then
                    'Close
                    Dispatcher.BeginInvoke(
                        DispatcherPriority.Send,
                        New DispatcherOperationCallback(
                            Function()
                                Me.Close()
                                MessageBox.Show(
                                    "Sie haben keine ausreichende Rechte um dieses Fenster zu öffnen.",
                                    "Berechtigungsfehler", MessageBoxButton.OK, MessageBoxImage.Information)
                                Return Nothing
                            End Function),
                        Nothing)
                    Exit For
                End If
                ' The window node is never disabled itself; only its children are.
                Continue For
            ElseIf (obj.ObjType = UIObjType.Button OrElse obj.ObjType = UIObjType.MenuItem OrElse obj.ObjType =
               UIObjType.Unknown) AndAlso
               obj.UIElement.GetBindingExpression(Primitives.ButtonBase.CommandProperty) IsNot Nothing Then
                ' Buttons, menu items and unknown elements with a bound Command are left to
                ' their command and are not changed here.
                Continue For
            End If

            ' The order of the checks below matters: a TextBox inside a tab must take the
            ' tab's rights, so MainControl, Tab, EditButtonsControl and tab children are
            ' handled before the generic window-level case.
            If WindowInfoLic.Access = UserRights.SchreibleseRecht Then
                If TabinfoWin.Access = UserRights.SchreibleseRecht OrElse TabinfoWin.Access = UserRights.LeseRecht Then
                    If obj.ObjType = UIObjType.MainControl Then
                        Dim maincontrol = CType(obj.UIElement, MainControl)
                        SetMainCtrlRights(maincontrol, WindowInfoLic, TabinfoWin)
                        Continue For
                    End If

                    If obj.ObjType = UIObjType.Tab Then
                        SetTabRights(UmWindowInfo, obj, UMGroupInfo, LicenseGroup)
                        Continue For
                    End If

                    If obj.UIElement.GetType Is GetType(EditButtonsControl) Then
                        SetTabEditButtonsRights(UmWindowInfo, obj, UMGroupInfo, LicenseGroup)
                        Continue For
                    End If

                    If Not obj.Parent Is Nothing AndAlso obj.Parent.ObjType = UIObjType.Tab Then
                        SetElementInTabRights(UmWindowInfo, obj, UMGroupInfo, LicenseGroup)
                        Continue For
                    End If

                    ' The license is write here, so userEdit is True only when the group also
                    ' has write. Example: license write with group read makes the fields
                    ' read-only.
                    Dim userEdit = WindowInfoLic.Access = TabinfoWin.Access

                    ' The exact type is compared, so subclasses of TextBox or
                    ' ItemSelectControl fall through to the IsEnabled branch.
                    If obj.UIElement.GetType Is GetType(TextBox) Then
                        ' Read-only rather than disabled keeps the text selectable and
                        ' scrollable.
                        CType(obj.UIElement, TextBox).IsReadOnly = Not userEdit
                    ElseIf obj.UIElement.GetType Is GetType(ItemSelectControl) Then
                        CType(obj.UIElement, ItemSelectControl).IsReadOnly = Not userEdit
                    Else
                        obj.UIElement.IsEnabled = userEdit
                    End If
                End If
            ElseIf WindowInfoLic.Access = UserRights.LeseRecht AndAlso (TabinfoWin.Access = UserRights.SchreibleseRecht OrElse TabinfoWin.Access = UserRights.LeseRecht) Then
                If obj.ObjType = UIObjType.MainControl Then
                    Dim maincontrol = CType(obj.UIElement, MainControl)
                    SetMainCtrlRights(maincontrol, WindowInfoLic, TabinfoWin)
                ElseIf obj.ObjType = UIObjType.Tab Then
                    SetTabRights(UmWindowInfo, obj, UMGroupInfo, LicenseGroup)
                ElseIf obj.UIElement.GetType Is GetType(EditButtonsControl) Then
                    SetTabEditButtonsRights(UmWindowInfo, obj, UMGroupInfo, LicenseGroup)
                ElseIf Not obj.Parent Is Nothing AndAlso obj.Parent.ObjType = UIObjType.Tab Then
                    SetElementInTabRights(UmWindowInfo, obj, UMGroupInfo, LicenseGroup)
                ElseIf obj.UIElement.GetType Is GetType(TextBox) Then
                    CType(obj.UIElement, TextBox).IsReadOnly = True
                ElseIf obj.UIElement.GetType Is GetType(ItemSelectControl) Then
                    CType(obj.UIElement, ItemSelectControl).IsReadOnly = True
                Else
                    obj.UIElement.IsEnabled = False
                End If
            End If
        Next
    End Sub

    ''' <summary>
    ''' Returns the group's row for one tab of the window, or Nothing when the name is missing,
    ''' the tab is not registered for the window, or no row exists.
    ''' </summary>
    Private Function GetTabInfo(UMWindowInfo As UMWindow, TabName As String,
                        UMGroupInfo As UMGroup) As UMWindowsToGroup

        If TabName Is Nothing Then Return Nothing

        Dim TabItem As UMTab = Manager.UMTabs.FirstOrDefault(
            Function(tabitm)
                Return tabitm.WindowName = UMWindowInfo.WindowName AndAlso tabitm.TabName = TabName
            End Function)

        If TabItem Is Nothing Then Return Nothing

        Dim tabInfo As UMWindowsToGroup = Manager.UMWindowsToGroups.FirstOrDefault(
            Function(WinToGrp As UMWindowsToGroup)
                ' TabKey.HasValue keeps window-level rows out, because comparing a Nothing key
                ' would not yield True.
                Return WinToGrp.GroupKey = UMGroupInfo.Key AndAlso WinToGrp.WindowKey = UMWindowInfo.Key AndAlso
                       WinToGrp.TabKey.HasValue AndAlso WinToGrp.TabKey = TabItem.Key
            End Function)

        If tabInfo Is Nothing Then Return Nothing

        Return tabInfo
    End Function

    ''' <summary>
    ''' Picks the strongest window right the license group grants across all valid modules.
    ''' Returns Nothing only when no module has a row.
    ''' </summary>
    Private Function GetHighestLicWindowAccess(LicenseGroup As UMGroup,
                                               UMWindowInfo As UMWindow) _
        As UMWindowsToGroup
        If LicenseGroup Is Nothing Then Return Nothing

        Dim GrpValue As UMWindowsToGroup = Nothing
        For Each module_ In Manager.ValidModules
            Dim CurGrp As UMWindowsToGroup = Manager.UMWindowsToGroups.FirstOrDefault(Function(licGrp)
                                                                                          Return licGrp.GroupKey = LicenseGroup.Key AndAlso
                                                                                                 licGrp.WindowKey = UMWindowInfo.Key AndAlso
                                                                                                 Not licGrp.TabKey.HasValue AndAlso
                                                                                                 licGrp.SysModuleNbr = module_.Code
                                                                                      End Function)

            If CurGrp Is Nothing Then Continue For

            ' The first row found is the baseline, so a KeineRechte row is returned rather
            ' than Nothing when nothing better exists.
            If GrpValue Is Nothing Then GrpValue = CurGrp

            If CurGrp.Access = UserRights.KeineRechte Then Continue For

            ' LeseRecht only replaces KeineRechte, never an existing LeseRecht or
            ' SchreibleseRecht.
            If CurGrp.Access = UserRights.LeseRecht AndAlso GrpValue.Access = UserRights.KeineRechte Then
                GrpValue = CurGrp

            ElseIf CurGrp.Access = UserRights.SchreibleseRecht Then
                ' SchreibleseRecht is the highest right, so the search stops. Example: module
                ' A gives LeseRecht and module B gives SchreibleseRecht, so B's row is
                ' returned.
                If GrpValue.Access = UserRights.LeseRecht OrElse GrpValue.Access = UserRights.KeineRechte Then
                    GrpValue = CurGrp
                    Exit For
                End If

            End If
        Next

        Return GrpValue
    End Function

    ''' <summary>
    ''' Same selection as GetHighestLicWindowAccess, applied to the rows of one tab.
    ''' </summary>
    Private Function GetHighestLicTabAccess(UMWindowInfo As UMWindow, TabName As String, LicenseGroup As UMGroup) _
        As UMWindowsToGroup
        If TabName Is Nothing Then Return Nothing

        Dim GrpValue As UMWindowsToGroup = Nothing


        Dim CurrTab As UMTab = Manager.UMTabs.FirstOrDefault(
            Function(tabitm)
                Return tabitm.WindowName = UMWindowInfo.WindowName AndAlso tabitm.TabName = TabName
            End Function)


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

            If CurGrp.Access = UserRights.KeineRechte Then Continue For

            If CurGrp.Access = UserRights.LeseRecht AndAlso GrpValue.Access = UserRights.KeineRechte Then
                GrpValue = CurGrp
            ElseIf CurGrp.Access = UserRights.SchreibleseRecht Then
                If GrpValue.Access = UserRights.LeseRecht OrElse GrpValue.Access = UserRights.KeineRechte Then
                    GrpValue = CurGrp
                    Exit For
                End If
            End If
        Next

        Return GrpValue
    End Function

    ''' <summary>
    ''' The effective add and delete rights are the intersection of the license setting and the
    ''' group setting. Example: license "only delete" with group "add and delete" gives delete
    ''' only.
    ''' </summary>
    Private Sub SetMainCtrlRights(MainCtrl As MainControl, LicWinAccess As UMWindowsToGroup, WindowAccess As UMWindowsToGroup)
        If MainCtrl Is Nothing OrElse LicWinAccess Is Nothing OrElse WindowAccess Is Nothing Then Return

        If LicWinAccess.DisableAddDelete = UMUserCanAddDelete.Kannhinzufügen_Und_Löschen Then
            If WindowAccess.DisableAddDelete = UMUserCanAddDelete.KannWederHinzufügenNochLöschen Then
                MainCtrl.UserCanAdd = False
                MainCtrl.UserCanDelete = False
            ElseIf WindowAccess.DisableAddDelete = UMUserCanAddDelete.Kann_nur_Löschen Then
                MainCtrl.UserCanAdd = False
                MainCtrl.UserCanDelete = True
            ElseIf WindowAccess.DisableAddDelete = UMUserCanAddDelete.Kann_nur_Hinzufügen Then
                MainCtrl.UserCanAdd = True
                MainCtrl.UserCanDelete = False
            ElseIf WindowAccess.DisableAddDelete = UMUserCanAddDelete.Kannhinzufügen_Und_Löschen Then
                MainCtrl.UserCanAdd = True
                MainCtrl.UserCanDelete = True
            End If
        ElseIf LicWinAccess.DisableAddDelete = UMUserCanAddDelete.Kann_nur_Löschen Then
            If WindowAccess.DisableAddDelete = UMUserCanAddDelete.KannWederHinzufügenNochLöschen OrElse
                  WindowAccess.DisableAddDelete = UMUserCanAddDelete.Kann_nur_Hinzufügen Then
                MainCtrl.UserCanAdd = False
                MainCtrl.UserCanDelete = False
            Else
                MainCtrl.UserCanAdd = False
                MainCtrl.UserCanDelete = True
            End If
        ElseIf LicWinAccess.DisableAddDelete = UMUserCanAddDelete.Kann_nur_Hinzufügen Then
            If WindowAccess.DisableAddDelete = UMUserCanAddDelete.KannWederHinzufügenNochLöschen OrElse WindowAccess.DisableAddDelete = UMUserCanAddDelete.Kann_nur_Löschen Then
                MainCtrl.UserCanAdd = False
                MainCtrl.UserCanDelete = False
            Else
                MainCtrl.UserCanAdd = True
                MainCtrl.UserCanDelete = False
            End If
        ElseIf LicWinAccess.DisableAddDelete = UMUserCanAddDelete.KannWederHinzufügenNochLöschen Then
            ' Without a license for adding or deleting, the group setting is ignored.
            MainCtrl.UserCanAdd = False
            MainCtrl.UserCanDelete = False
        End If
    End Sub

    ''' <summary>
    ''' A tab is disabled when either side has KeineRechte. It is enabled only when both sides
    ''' have write. With a read license and a group read or write right, IsEnabled is left
    ''' unchanged.
    ''' </summary>
    Private Sub SetTabRights(UMWindowInfo As UMWindow, obj As UIObject, UMGroupInfo As UMGroup, LicenseGroup As UMGroup)
        'Get Info for Group for Tab
        Dim TabInfo = GetTabInfo(UMWindowInfo, obj.ObjName, UMGroupInfo)
        Dim licTabInfo = GetHighestLicTabAccess(UMWindowInfo, obj.ObjName, LicenseGroup)

        ' If either row is missing, the tab keeps its current state.
        If TabInfo Is Nothing OrElse licTabInfo Is Nothing Then Return

        If licTabInfo.Access = UserRights.SchreibleseRecht Then
            If TabInfo.Access = UserRights.KeineRechte Then
                obj.UIElement.IsEnabled = False
            ElseIf TabInfo.Access = UserRights.SchreibleseRecht Then
                obj.UIElement.IsEnabled = True
            End If
        ElseIf licTabInfo.Access = UserRights.LeseRecht Then
            If TabInfo.Access = UserRights.KeineRechte Then
                obj.UIElement.IsEnabled = False
            End If
        ElseIf licTabInfo.Access = UserRights.KeineRechte Then
            obj.UIElement.IsEnabled = False
        End If
    End Sub

    ''' <summary>
    ''' Applies the same add/delete intersection as SetMainCtrlRights to the edit buttons of a
    ''' tab. The tab is found through the parent element.
    ''' </summary>
    Private Sub SetTabEditButtonsRights(UMWindowInfo As UMWindow, obj As UIObject, UMGroupInfo As UMGroup, LicenseGroup As UMGroup)
        Dim EditButtonsCtrl = CType(obj.UIElement, EditButtonsControl)

        'Get Info for Group for Tab
        Dim UMUserTabInfo = GetTabInfo(UMWindowInfo, CommandHelper.GetTabItemName(obj.Parent), UMGroupInfo)
        Dim licTabInfo = GetHighestLicTabAccess(UMWindowInfo, CommandHelper.GetTabItemName(obj.Parent), LicenseGroup)

        ' If either row is missing, the buttons keep their current settings.
        If UMUserTabInfo Is Nothing OrElse licTabInfo Is Nothing Then Return

        If licTabInfo.DisableAddDelete = UMUserCanAddDelete.Kannhinzufügen_Und_Löschen Then
            If UMUserTabInfo.DisableAddDelete = UMUserCanAddDelete.KannWederHinzufügenNochLöschen Then
                EditButtonsCtrl.UserCanAdd = False
                EditButtonsCtrl.UserCanDelete = False
            ElseIf UMUserTabInfo.DisableAddDelete = UMUserCanAddDelete.Kann_nur_Löschen Then
                EditButtonsCtrl.UserCanAdd = False
                EditButtonsCtrl.UserCanDelete = True
            ElseIf UMUserTabInfo.DisableAddDelete = UMUserCanAddDelete.Kann_nur_Hinzufügen Then
                EditButtonsCtrl.UserCanAdd = True
                EditButtonsCtrl.UserCanDelete = False
            ElseIf UMUserTabInfo.DisableAddDelete = UMUserCanAddDelete.Kannhinzufügen_Und_Löschen Then
                EditButtonsCtrl.UserCanAdd = True
                EditButtonsCtrl.UserCanDelete = True
            End If
        ElseIf licTabInfo.DisableAddDelete = UMUserCanAddDelete.Kann_nur_Löschen Then
            If UMUserTabInfo.DisableAddDelete = UMUserCanAddDelete.KannWederHinzufügenNochLöschen OrElse
                  UMUserTabInfo.DisableAddDelete = UMUserCanAddDelete.Kann_nur_Hinzufügen Then
                EditButtonsCtrl.UserCanAdd = False
                EditButtonsCtrl.UserCanDelete = False
            Else
                EditButtonsCtrl.UserCanAdd = False
                EditButtonsCtrl.UserCanDelete = True
            End If
        ElseIf licTabInfo.DisableAddDelete = UMUserCanAddDelete.Kann_nur_Hinzufügen Then
            If UMUserTabInfo.DisableAddDelete = UMUserCanAddDelete.KannWederHinzufügenNochLöschen OrElse UMUserTabInfo.DisableAddDelete = UMUserCanAddDelete.Kann_nur_Löschen Then
                EditButtonsCtrl.UserCanAdd = False
                EditButtonsCtrl.UserCanDelete = False
            Else
                EditButtonsCtrl.UserCanAdd = True
                EditButtonsCtrl.UserCanDelete = False
            End If
        ElseIf licTabInfo.DisableAddDelete = UMUserCanAddDelete.KannWederHinzufügenNochLöschen Then
            EditButtonsCtrl.UserCanAdd = False
            EditButtonsCtrl.UserCanDelete = False
        End If
    End Sub

    ''' <summary>
    ''' An element inside a tab is editable only when both the group and the license have write
    ''' on that tab.
    ''' </summary>
    Private Sub SetElementInTabRights(UMWindowInfo As UMWindow, obj As UIObject, UMGroupInfo As UMGroup, LicenseGroup As UMGroup)
        'Get Info for Group for Tab
        Dim UMUserTabInfo = GetTabInfo(UMWindowInfo, CommandHelper.GetTabItemName(obj.Parent), UMGroupInfo)
        Dim licTabInfo = GetHighestLicTabAccess(UMWindowInfo, CommandHelper.GetTabItemName(obj.Parent), LicenseGroup)

        Dim isEditable As Boolean = (UMUserTabInfo.Access = UserRights.SchreibleseRecht AndAlso licTabInfo.Access = UserRights.SchreibleseRecht)

        If obj.UIElement.GetType Is GetType(TextBox) Then
            CType(obj.UIElement, TextBox).IsReadOnly = Not isEditable
        ElseIf obj.UIElement.GetType Is GetType(ItemSelectControl) Then
            CType(obj.UIElement, ItemSelectControl).IsReadOnly = Not isEditable
        Else
            obj.UIElement.IsEnabled = isEditable
        End If
    End Sub

    ''' <summary>
    ''' Rights are applied on Loaded so the element tree that GetChildren walks already exists.
    ''' </summary>
    Private Sub UMWindowRights_Loaded(sender As Object, e As RoutedEventArgs) Handles Me.Loaded
        ApplyWindowRights()
    End Sub
End Class
