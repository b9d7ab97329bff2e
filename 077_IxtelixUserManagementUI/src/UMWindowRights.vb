' Restricts a window's own controls according to two access rows, one for the user's group and one
' for the license, each loaded by UMWindowRightsRule. When the window loads, ApplyWindowRights
' loads the rule under the window's runtime type name. If either row is missing or hidden, it
' closes the window with a message. Otherwise it builds a UIObject tree of the window's children
' and walks it, sending main controls, tabs, edit-button bars and tab children to the Set*Rights
' helpers. It sets every other element to read-only or disabled itself. The helpers read the
' shared _rule field, so they only work after ApplyWindowRights has created and loaded it.
Imports System.Windows
Imports System.Windows.Threading
Imports Ixtelix.UserManagement.Api
Imports Ixtelix.Windows.Tools
Imports System.Windows.Controls
Imports Ixtelix.Windows.Controls
Imports Ixtelix.Windows.Controls.Core

Public Class UMWindowRights
    Inherits Window

    ''' <summary>
    ''' Reads the singleton on every access; the rule is built from it.
    ''' </summary>
    Private ReadOnly Property Manager As UserMngmtManager
        Get
            Return UserMngmtManager.Instance
        End Get
    End Property

    ''' <summary>
    ''' A new rule is created on each ApplyWindowRights call, and the Set*Rights helpers query it
    ''' for tab rows.
    ''' </summary>
    Private _rule As UMWindowRightsRule

    Private Sub ApplyWindowRights()
        ' The rows that decide the window's rights; without them the window stays as designed.
        _rule = New UMWindowRightsRule(Manager)
        ' Me.GetType() gives the runtime type, so a derived window looks up rows under its own
        ' class name, not UMWindowRights.
        If Not _rule.Load(Me.GetType().Name) Then Return
        Dim UmWindowInfo = _rule.UmWindowInfo
        Dim UMGroupInfo As UMGroup = _rule.UMGroupInfo
        Dim TabinfoWin = _rule.TabinfoWin
        Dim LicenseGroup = _rule.LicenseGroup
        Dim WindowInfoLic = _rule.WindowInfoLic

        ' A missing license or group row is treated as having no rights. The close is queued on
        ' the dispatcher instead of being done inside the Loaded handler. The method then returns,
        ' so no element is touched.
        If WindowInfoLic Is Nothing OrElse TabinfoWin Is Nothing Then
            'Close
            Dispatcher.BeginInvoke(
                DispatcherPriority.Send,
                New DispatcherOperationCallback(
                    Function()
                        ' Close runs before the message box, so the message appears after the
                        ' window has gone.
                        Me.Close()
                        MessageBox.Show("Es bestehen keine Rechte zum Öffnen dieses Fensters.", "Fehlende Rechte",
                                        MessageBoxButton.OK, MessageBoxImage.Information)
                        Return Nothing
                    End Function),
            Nothing)
            Return
        End If

        ' The root stands for this window. GetChildren fills the tree beneath it from the window's
        ' visual content.
        Dim root As New UIObject(New LicWindow() With {.WinName = Me.GetType().Name}, Nothing, Me)
        LicWindowHelper.GetChildren(Me, root, Nothing)

        For Each obj In UIObject.GetAllObjectsInTree(root)

            If obj.ObjType = UIObjType.Window Then
                ' The window object itself is never disabled. It either triggers a close, after
                ' which Exit For stops all further changes, or it is skipped.
                If WindowInfoLic.Access = AccessType.Hidden OrElse TabinfoWin.Access = AccessType.Hidden Then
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
                Continue For
            ElseIf (obj.ObjType = UIObjType.Button OrElse obj.ObjType = UIObjType.MenuItem OrElse obj.ObjType =
               UIObjType.Unknown) AndAlso
               obj.UIElement.GetBindingExpression(Primitives.ButtonBase.CommandProperty) IsNot Nothing Then
                ' Buttons, menu items and unknown objects whose Command is data-bound are left
                ' untouched, so their state stays with the command's own logic.
                Continue For
            End If

            ' Only an Edit or ViewOnly license is handled below. Any other license value, or a
            ' group value other than Edit or ViewOnly, leaves the element as designed.
            If WindowInfoLic.Access = AccessType.Edit Then
                If TabinfoWin.Access = AccessType.Edit OrElse TabinfoWin.Access = AccessType.ViewOnly Then
                    ' The checks run in a fixed order, and Continue For makes the first match win.
                    ' For example, an EditButtonsControl directly inside a tab is handled as edit
                    ' buttons, not as a tab element.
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

                    ' The license is already Edit here, so this is true only when the group row is
                    ' Edit too. Example: license Edit and group ViewOnly give False, so a TextBox
                    ' becomes read-only.
                    Dim userEdit = WindowInfoLic.Access = TabinfoWin.Access

                    ' This is an exact type match, so a class derived from TextBox falls through
                    ' to the IsEnabled branch.
                    If obj.UIElement.GetType Is GetType(TextBox) Then
                        ' A TextBox is made read-only, not disabled, so it stays enabled.
                        CType(obj.UIElement, TextBox).IsReadOnly = Not userEdit
                    ElseIf obj.UIElement.GetType Is GetType(ItemSelectControl) Then
                        CType(obj.UIElement, ItemSelectControl).IsReadOnly = Not userEdit
                    Else
                        obj.UIElement.IsEnabled = userEdit
                    End If
                End If
            ElseIf WindowInfoLic.Access = AccessType.ViewOnly AndAlso (TabinfoWin.Access = AccessType.Edit OrElse TabinfoWin.Access = AccessType.ViewOnly) Then
                If obj.ObjType = UIObjType.MainControl Then
                    Dim maincontrol = CType(obj.UIElement, MainControl)
                    ' The window's license row is passed as LicWinAccess and the group row as
                    ' WindowAccess.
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
    ''' Add and Delete each stay allowed only if neither the license nor the group disables them.
    ''' For example, license DisableAddBtn with group DisableDeleteBtn turns both off. A
    ''' DisableAddDelete value outside the four handled ones leaves the flags unchanged.
    ''' </summary>
    Private Sub SetMainCtrlRights(MainCtrl As MainControl, LicWinAccess As UMWindowsToGroup, WindowAccess As UMWindowsToGroup)
        ' With any argument missing, the control keeps its current Add/Delete state.
        If MainCtrl Is Nothing OrElse LicWinAccess Is Nothing OrElse WindowAccess Is Nothing Then Return

        If LicWinAccess.DisableAddDelete = ButtonAccess.BothEnable Then
            If WindowAccess.DisableAddDelete = ButtonAccess.BothDisable Then
                MainCtrl.UserCanAdd = False
                MainCtrl.UserCanDelete = False
            ElseIf WindowAccess.DisableAddDelete = ButtonAccess.DisableAddBtn Then
                MainCtrl.UserCanAdd = False
                MainCtrl.UserCanDelete = True
            ElseIf WindowAccess.DisableAddDelete = ButtonAccess.DisableDeleteBtn Then
                MainCtrl.UserCanAdd = True
                MainCtrl.UserCanDelete = False
            ElseIf WindowAccess.DisableAddDelete = ButtonAccess.BothEnable Then
                MainCtrl.UserCanAdd = True
                MainCtrl.UserCanDelete = True
            End If
        ElseIf LicWinAccess.DisableAddDelete = ButtonAccess.DisableAddBtn Then
            ' The license already forbids Add, so a group that also forbids Delete, alone or with
            ' Add, removes both.
            If WindowAccess.DisableAddDelete = ButtonAccess.BothDisable OrElse
                  WindowAccess.DisableAddDelete = ButtonAccess.DisableDeleteBtn Then
                MainCtrl.UserCanAdd = False
                MainCtrl.UserCanDelete = False
            Else
                MainCtrl.UserCanAdd = False
                MainCtrl.UserCanDelete = True
            End If
        ElseIf LicWinAccess.DisableAddDelete = ButtonAccess.DisableDeleteBtn Then
            If WindowAccess.DisableAddDelete = ButtonAccess.BothDisable OrElse WindowAccess.DisableAddDelete = ButtonAccess.DisableAddBtn Then
                MainCtrl.UserCanAdd = False
                MainCtrl.UserCanDelete = False
            Else
                MainCtrl.UserCanAdd = True
                MainCtrl.UserCanDelete = False
            End If
        ElseIf LicWinAccess.DisableAddDelete = ButtonAccess.BothDisable Then
            MainCtrl.UserCanAdd = False
            MainCtrl.UserCanDelete = False
        End If
    End Sub

    ''' <summary>
    ''' Rows are looked up by the tab's own name: the group's row for this tab and the highest
    ''' license row for it.
    ''' </summary>
    Private Sub SetTabRights(UMWindowInfo As UMWindow, obj As UIObject, UMGroupInfo As UMGroup, LicenseGroup As UMGroup)
        'Get Info for Group for Tab
        Dim TabInfo = _rule.GetTabInfo(UMWindowInfo, obj.ObjName, UMGroupInfo)
        Dim licTabInfo = _rule.GetHighestLicTabAccess(UMWindowInfo, obj.ObjName, LicenseGroup)

        ' With either row missing, the tab keeps its designed state.
        If TabInfo Is Nothing OrElse licTabInfo Is Nothing Then Return

        If licTabInfo.Access = AccessType.Edit Then
            ' A hidden tab is disabled, not collapsed. Under an Edit license a ViewOnly group row
            ' changes nothing.
            If TabInfo.Access = AccessType.Hidden Then
                obj.UIElement.IsEnabled = False
            ElseIf TabInfo.Access = AccessType.Edit Then
                obj.UIElement.IsEnabled = True
            End If
        ElseIf licTabInfo.Access = AccessType.ViewOnly Then
            ' A ViewOnly license can only take a tab away, never enable one.
            If TabInfo.Access = AccessType.Hidden Then
                obj.UIElement.IsEnabled = False
            End If
        ElseIf licTabInfo.Access = AccessType.Hidden Then
            obj.UIElement.IsEnabled = False
        End If
    End Sub

    Private Sub SetTabEditButtonsRights(UMWindowInfo As UMWindow, obj As UIObject, UMGroupInfo As UMGroup, LicenseGroup As UMGroup)
        ' The caller checks for this exact type, so the cast does not fail when reached from
        ' ApplyWindowRights.
        Dim EditButtonsCtrl = CType(obj.UIElement, EditButtonsControl)

        'Get Info for Group for Tab
        Dim UMUserTabInfo = _rule.GetTabInfo(UMWindowInfo, CommandHelper.GetTabItemName(obj.Parent), UMGroupInfo)
        ' The buttons take their rows from the enclosing tab, named via
        ' CommandHelper.GetTabItemName on the parent.
        Dim licTabInfo = _rule.GetHighestLicTabAccess(UMWindowInfo, CommandHelper.GetTabItemName(obj.Parent), LicenseGroup)

        If UMUserTabInfo Is Nothing OrElse licTabInfo Is Nothing Then Return

        ' This combines the rows the same way as SetMainCtrlRights, but with tab rows in place of
        ' window rows.
        If licTabInfo.DisableAddDelete = ButtonAccess.BothEnable Then
            If UMUserTabInfo.DisableAddDelete = ButtonAccess.BothDisable Then
                EditButtonsCtrl.UserCanAdd = False
                EditButtonsCtrl.UserCanDelete = False
            ElseIf UMUserTabInfo.DisableAddDelete = ButtonAccess.DisableAddBtn Then
                EditButtonsCtrl.UserCanAdd = False
                EditButtonsCtrl.UserCanDelete = True
            ElseIf UMUserTabInfo.DisableAddDelete = ButtonAccess.DisableDeleteBtn Then
                EditButtonsCtrl.UserCanAdd = True
                EditButtonsCtrl.UserCanDelete = False
            ElseIf UMUserTabInfo.DisableAddDelete = ButtonAccess.BothEnable Then
                EditButtonsCtrl.UserCanAdd = True
                EditButtonsCtrl.UserCanDelete = True
            End If
        ElseIf licTabInfo.DisableAddDelete = ButtonAccess.DisableAddBtn Then
            If UMUserTabInfo.DisableAddDelete = ButtonAccess.BothDisable OrElse
                  UMUserTabInfo.DisableAddDelete = ButtonAccess.DisableDeleteBtn Then
                EditButtonsCtrl.UserCanAdd = False
                EditButtonsCtrl.UserCanDelete = False
            Else
                EditButtonsCtrl.UserCanAdd = False
                EditButtonsCtrl.UserCanDelete = True
            End If
        ElseIf licTabInfo.DisableAddDelete = ButtonAccess.DisableDeleteBtn Then
            If UMUserTabInfo.DisableAddDelete = ButtonAccess.BothDisable OrElse UMUserTabInfo.DisableAddDelete = ButtonAccess.DisableAddBtn Then
                EditButtonsCtrl.UserCanAdd = False
                EditButtonsCtrl.UserCanDelete = False
            Else
                EditButtonsCtrl.UserCanAdd = True
                EditButtonsCtrl.UserCanDelete = False
            End If
        ElseIf licTabInfo.DisableAddDelete = ButtonAccess.BothDisable Then
            EditButtonsCtrl.UserCanAdd = False
            EditButtonsCtrl.UserCanDelete = False
        End If
    End Sub

    ''' <summary>
    ''' It is reached only for elements whose direct parent in the tree is a tab. Deeper descendants
    ''' go through the window-level rules.
    ''' </summary>
    Private Sub SetElementInTabRights(UMWindowInfo As UMWindow, obj As UIObject, UMGroupInfo As UMGroup, LicenseGroup As UMGroup)
        'Get Info for Group for Tab
        Dim UMUserTabInfo = _rule.GetTabInfo(UMWindowInfo, CommandHelper.GetTabItemName(obj.Parent), UMGroupInfo)
        Dim licTabInfo = _rule.GetHighestLicTabAccess(UMWindowInfo, CommandHelper.GetTabItemName(obj.Parent), LicenseGroup)

        ' As for the tab itself: without both rows the element keeps its state.
        If UMUserTabInfo Is Nothing OrElse licTabInfo Is Nothing Then Return

        ' Both the group and the license must grant Edit. License Edit with group ViewOnly makes
        ' the element read-only.
        Dim isEditable As Boolean = (UMUserTabInfo.Access = AccessType.Edit AndAlso licTabInfo.Access = AccessType.Edit)

        ' Exact type checks, as in ApplyWindowRights: TextBox and ItemSelectControl become
        ' read-only, and everything else is disabled.
        If obj.UIElement.GetType Is GetType(TextBox) Then
            CType(obj.UIElement, TextBox).IsReadOnly = Not isEditable
        ElseIf obj.UIElement.GetType Is GetType(ItemSelectControl) Then
            CType(obj.UIElement, ItemSelectControl).IsReadOnly = Not isEditable
        Else
            obj.UIElement.IsEnabled = isEditable
        End If
    End Sub

    ''' <summary>
    ''' Rights are applied once the window has loaded and its children exist for the tree walk. Each
    ''' Loaded event reapplies them with a fresh rule.
    ''' </summary>
    Private Sub UMWindowRights_Loaded(sender As Object, e As RoutedEventArgs) Handles Me.Loaded
        ApplyWindowRights()
    End Sub
End Class
