' Backs a WPF screen for user-management groups: it tracks the selected UMGroup, saves, cancels,
' deletes and copies groups, and opens related windows. The selected group is held both in
' _currentGroup and in the base class's Current, and CurrentGroupChanged and the CurrentChanged
' handler keep the two in step and raise the CurrentGroup change. Save checks for a duplicate
' name, validates and saves, clears another default group, then either completes window links for
' a new group or rebuilds command links when the license flag changed. Copying takes two commands:
' one opens CopyGroupWindow bound to this view model, the other calls CopyGroup.
Imports System.ComponentModel
Imports System.Windows
Imports System.Windows.Input
Imports Ixtelix.UserManagement.Api
Imports Ixtelix.Windows.Controls
Imports Ixtelix.Windows.Controls.Core
Imports Ixtelix.Data.Windows.Tools
Imports Ixtelix.Windows.Tools

Public Class GroupViewModel
    Inherits MainViewModel

#Region "MainViewModel Members"

    ''' <summary>
    ''' Raised only after a successful Save or a confirmed Delete, not after Cancel or CreateNew.
    ''' </summary>
    Public Event ChangedComplete As EventHandler

#End Region '"MainViewModel Members"

#Region "Private Members"

#Region "Authentication"

#Region "CurrentGroup"

    ''' <summary>
    ''' Backing field for CurrentGroup; while it is Nothing, the getter falls back to the base
    ''' Current row.
    ''' </summary>
    Private _currentGroup As UMGroup

#End Region 'CurrentGroup

#Region "AdminMode"

    Private _adminMode As Boolean
    ''' <summary>
    ''' Holds the IsLicenseGroup value of the current group as of its last selection, copy or save
    ''' attempt; Save compares it with the group's present value to decide whether the group's
    ''' command links must be rebuilt.
    ''' </summary>
    Private IsLicenseGrpChanged As Boolean

#End Region 'AdminMode

#End Region 'Authentication

    ''' <summary>
    ''' Name for the copy made by CopyGroup; the copy dialog edits it through its DataContext, and
    ''' it is reset to an empty string each time that dialog opens.
    ''' </summary>
    Private _newGroupName As String


#End Region 'Private Members

#Region "Ctor"

    ''' <summary>
    ''' The base class receives the manager's UMGroups as its item source, which CreateNew and
    ''' CopyGroup later cast back to UMGroups.
    ''' </summary>
    Public Sub New(manger As UserMngmtManager)

        MyBase.New(manger.UMGroups)

        _Manager = manger

        _TreeViewModel = New TreeViewModel(manger)

        ' Starts on the first group, or on no group when the collection is empty.
        Me.CurrentGroup = If(Me.Manager.UMGroups.Count > 0, Me.Manager.UMGroups.First, Nothing)
        ' Takes the license-flag snapshot for the starting group so an unchanged group does not
        ' trigger a command rebuild on its first Save.
        If Me.CurrentGroup IsNot Nothing Then Me.IsLicenseGrpChanged = Me.CurrentGroup.IsLicenseGroup

    End Sub 'New

#End Region '"Ctor"

#Region "Properties"


#Region "Manager"

    Private _Manager As UserMngmtManager
    Public ReadOnly Property Manager() As UserMngmtManager
        Get
            Return Me._Manager
        End Get
    End Property

#End Region '"Manager"

#Region "TreeViewModel"

    Private _TreeViewModel As TreeViewModel

    Public ReadOnly Property TreeViewModel() As TreeViewModel
        Get
            Return Me._TreeViewModel
        End Get
    End Property

#End Region 'TreeViewModel

#Region "Authentication"

#Region "CurrentGroup"

    Public Property CurrentGroup() As UMGroup
        Get
            ' A Nothing field is filled from the base Current on read, so the two stay aligned
            ' even before any selection has gone through the setter.
            If _currentGroup Is Nothing Then
                _currentGroup = DirectCast(Me.Current, UMGroup)
            End If
            Return _currentGroup
        End Get
        Set(ByVal value As UMGroup)
            ' Object.Equals lets the setter accept Nothing on either side and skip the sync and
            ' notification when the same group is assigned again.
            If Not Object.Equals(Me._currentGroup, value) Then
                _currentGroup = value
                Me.CurrentGroupChanged()
            End If
        End Set
    End Property

#End Region 'CurrentGroup


#Region "AdminMode"

    Public Property AdminMode() As Boolean
        Get
            Return _adminMode
        End Get
        Set(ByVal value As Boolean)

            ' Notifies only on a real change, so repeated assignments of the same mode do not
            ' refresh bindings.
            If (_adminMode <> value) Then
                _adminMode = value
                OnPropertyChanged("AdminMode")
            End If

        End Set
    End Property

#End Region 'AdminMode

#End Region 'Authentication
    Public Property NewGroupName() As String
        Get
            Return _newGroupName
        End Get
        Set(ByVal value As String)
            ' String.Equals treats two Nothing values as equal and compares ordinally, so only a
            ' different text raises NewGroupName.
            If String.Equals(_newGroupName, value) = False Then
                _newGroupName = value
                OnPropertyChanged("NewGroupName")
            End If
        End Set
    End Property
#End Region 'Properties

#Region "Methods"

    ''' <summary>
    ''' Pushes _currentGroup into the base Current when they differ and always raises CurrentGroup;
    ''' callers use it to refresh bindings even when the setter skipped an unchanged value.
    ''' </summary>
    Private Sub CurrentGroupChanged()

        If Me.Current IsNot Me._currentGroup Then
            Me.Current = Me._currentGroup
        End If

        OnPropertyChanged("CurrentGroup")

    End Sub

    ''' <summary>
    ''' Allows only one default group: after the current group is saved as default, any other group
    ''' still marked default is cleared and saved.
    ''' </summary>
    Private Sub ChangePreviusDefaultGroup()

        If Me.CurrentGroup.IsGroupDefault.GetValueOrDefault() Then
            ' The predicate reduces to IsGroupDefault being True; for example, with groups A
            ' (True), B (Nothing) and the current C (True), A is picked, while B and C are not.
            Dim previusDefault = Me.Manager.UMGroups.FirstOrDefault(Function(Group) (Group.IsGroupDefault Is Nothing OrElse Group.IsGroupDefault = False) = False AndAlso Group.Key <> Me.CurrentGroup.Key)
            If previusDefault IsNot Nothing Then
                previusDefault.IsGroupDefault = False
                previusDefault.Save(False)
            End If
        End If
    End Sub
    ''' <summary>
    ''' Runs from Save when an existing group's license flag changed; it drops every command link of
    ''' the group and then calls the manager's CreateDefaultWindowToGroups and
    ''' CreateDefaultGroupToCommands.
    ''' </summary>
    Private Sub UpdateCurrentGroupToCommands()
        ' Both link collections are requeried first, so the filter below and the manager calls
        ' work from their requeried contents.
        Me.Manager.UMGroupsToCommands.Requery()
        Me.Manager.UMWindowsToGroups.Requery()

        ' ToList takes a fixed list before the loop, because removing rows while enumerating the
        ' live collection would change it during enumeration.
        Dim GrpToCmds As List(Of UMGroupsToCommand) = (From GrpToCmd In Manager.UMGroupsToCommands Where GrpToCmd.GroupKey = Me.CurrentGroup.Key).ToList

        For Each GrpToCmd In GrpToCmds
            Me.Manager.UMGroupsToCommands.Remove(GrpToCmd)
        Next

        ' Saves the removals before the manager calls create the default links.
        Me.Manager.UMGroupsToCommands.Save(False)
        Me.Manager.CreateDefaultWindowToGroups()
        Me.Manager.CreateDefaultGroupToCommands()
    End Sub
#End Region 'Methods

#Region "Base Methods"

    Private Sub GroupViewModel_CurrentChanged(ByVal sender As Object, ByVal e As EventArgs) Handles Me.CurrentChanged
        ' The identity check stops the sync when Current already is the group, so
        ' CurrentGroupChanged setting Current does not lead back into another assignment here.
        If Me.Current IsNot Me.CurrentGroup Then
            Me.CurrentGroup = DirectCast(Me.Current, UMGroup)
            If (Me.CurrentGroup IsNot Nothing) Then
                ' A new selection takes a fresh license-flag snapshot; a Nothing selection keeps
                ' the previous value.
                Me.IsLicenseGrpChanged = Me.CurrentGroup.IsLicenseGroup
            End If
        End If
    End Sub
    Public Overrides Function CreateNew() As Boolean
        Dim result As Boolean
        Dim row = DirectCast(Me.ItemsSource, UMGroups).AddNew

        ' The row added to UMGroups becomes the selection; the extra CurrentGroupChanged call
        ' raises the CurrentGroup change even if the setter found nothing to update.
        Me.CurrentGroup = row
        CurrentGroupChanged()
        Return result
    End Function

    Public Overrides Function Save() As Boolean

        If Me.CurrentGroup Is Nothing Then
            Return False
        End If

        ' Read before saving, since the branch after Save needs to know whether the row was new
        ' when saving started.
        Dim isNewGroup = Me.CurrentGroup.IsNew()
        Dim isSaved As Boolean

        ' The Key comparison excludes the group itself, so saving a group under its unchanged name
        ' is not reported as a duplicate.
        If Manager.UMGroups.FirstOrDefault(Function(grp) grp.Groupname = CurrentGroup.Groupname AndAlso Not Object.Equals(grp.Key, CurrentGroup.Key)) IsNot Nothing Then
            MessageBox.Show(UserManagementStrings.MsgDuplicateGroupName, UserManagementStrings.TitleDuplicateGroupName, MessageBoxButton.OK, MessageBoxImage.Exclamation)
            Return False
        End If

        ' Saving goes ahead only when CheckData returns True; otherwise isSaved stays False.
        If DataUIHelper.CheckData(Me.CurrentGroup, UserManagementStrings.UserWindowTitle, False, False) Then

            UIServices.SetBusyState()

            isSaved = Me.CurrentGroup.Save(False)
            If isSaved Then
                ' Clears any other default group only after this save succeeded, so a failed save
                ' leaves the old default in place.
                ChangePreviusDefaultGroup()
                Me.CurrentGroupChanged()

                If isNewGroup = True Then
                    Me.Manager.UMWindowsToGroups.Requery()
                    ' The count covers the whole requeried collection, not only rows of this
                    ' group.
                    If Me.Manager.UMWindowsToGroups.Count > 0 Then 'group was copied
                        For Each WinToMod In Me.Manager.UMWindowsToModules
                            ' Each window-to-module entry that has no window-to-group row for this
                            ' group and window gets one; entries already linked are skipped, so
                            ' existing links are not duplicated.
                            If Manager.UMWindowsToGroups.FirstOrDefault(Function(WinToGrp) WinToGrp.GroupKey = Me.CurrentGroup.Key AndAlso WinToGrp.WindowKey = WinToMod.WindowKey) Is Nothing Then
                                'create missing window to group relation entry
                                Dim um_Window As UMWindow = Manager.UMWindows.ItemByPk(WinToMod.WindowKey)
                                ' The system module is matched by UMRowNbr against the entry's
                                ' SysModuleNbr; FirstOrDefault leaves SystemModule Nothing when no
                                ' module matches.
                                Dim WinToModLocal As WinToModule = New WinToModule With {
                                    .SystemModule = Manager.SysModulesCollection.FirstOrDefault(Function(SysMod) SysMod.UMRowNbr = WinToMod.SysModuleNbr)
                                }
                                TreeViewModel.CreateWindowToGroupRelation(um_Window, WinToModLocal)
                            End If
                        Next

                    End If
                Else
                    ' For an existing group, a license flag that differs from the snapshot, for
                    ' example False when selected and True now, rebuilds its command links.
                    If (Me.IsLicenseGrpChanged <> Me.CurrentGroup.IsLicenseGroup) Then
                        UpdateCurrentGroupToCommands()
                    End If
                End If
                RaiseEvent ChangedComplete(Me, EventArgs.Empty)
            End If
        End If
        ' Runs whether or not the save succeeded, so the next Save compares against the flag as it
        ' stood at this attempt.
        Me.IsLicenseGrpChanged = Me.CurrentGroup.IsLicenseGroup
        Return isSaved

    End Function

    Public Overrides Function Cancel() As Boolean

        If Me.CurrentGroup Is Nothing Then
            Return False
        End If

        ' Lets the group row undo its pending changes, then re-raises CurrentGroup so bound fields
        ' show the restored values; True is returned whenever a group was selected.
        Me.CurrentGroup.Cancel()
        Me.CurrentGroupChanged()

        Return True

    End Function

    Public Overrides Function Delete() As Boolean
        If Me.CurrentGroup Is Nothing Then
            Return False
        End If

        ' A group named Administrator or flagged as license group can only be deleted in admin
        ' mode; the name is tested first, so a license group named Administrator gets the
        ' administrator warning.
        If Me.CurrentGroup.Groupname = "Administrator" OrElse Me.CurrentGroup.IsLicenseGroup Then
            If Not AdminMode Then
                If Me.CurrentGroup.Groupname = "Administrator" Then
                    MessageBox.Show(UserManagementStrings.WarningDeletingAdminGrp, UserManagementStrings.TitleWarning, MessageBoxButton.OK, MessageBoxImage.Exclamation)
                Else
                    MessageBox.Show(UserManagementStrings.WarningDeletingLicenseGrp, UserManagementStrings.TitleWarning, MessageBoxButton.OK, MessageBoxImage.Exclamation)
                End If
                Return False
            End If
        End If

        ' The selection moves only when DeleteWithMsg returns True; otherwise the same group stays
        ' selected.
        If DataUIHelper.DeleteWithMsg(Me.CurrentGroup, UserManagementStrings.GroupWindowTitle) Then

            ' Falls back to the first remaining group, or to Nothing when no group is left.
            Me.CurrentGroup = Manager.UMGroups.FirstOrDefault()
            Me.CurrentGroupChanged()
            RaiseEvent ChangedComplete(Me, EventArgs.Empty)
            Return True
        Else
            ' Still raises CurrentGroup so bindings refresh after a declined or failed delete.
            Me.CurrentGroupChanged()
            Return False
        End If
    End Function


#End Region 'Base Methods

#Region "CommandDefinition"

#Region "Implementations"

#Region "OpenCommandDefinitionWindowCommand"

    Private _OpenCommandDefinitionWindowCommand As ICommand

    Public ReadOnly Property OpenCommandDefinitionWindowCommand() As ICommand
        Get
            If (_OpenCommandDefinitionWindowCommand Is Nothing) Then
                ' Enabled only for a selected group that is not new, since a new row is not yet
                ' saved.
                _OpenCommandDefinitionWindowCommand = New RelayCommand(Sub() Me.OpenCmdDefWin(),
                                                                            Function() If(Me.CurrentGroup Is Nothing, False, If(Me.CurrentGroup.IsNew, False, True)))
            End If
            Return _OpenCommandDefinitionWindowCommand
        End Get
    End Property
    Private Sub OpenCmdDefWin()
        Dim viewModel = New CommandDefinitionViewModel(Me.Manager, Me.CurrentGroup)
        ' Both settings are passed on only in admin mode; otherwise the child view model keeps its
        ' own values.
        If AdminMode = True Then
            viewModel.IsOpeningWindow = AdminMode
            viewModel.AdminMode = AdminMode
        End If
        WindowsManager.OpenWindow(Of CommandDefinitionWindow)(viewModel, False, "", Nothing)
    End Sub

#End Region 'OpenCommandDefinitionWindowCommand
#Region "OpenCopyGroupWindowCommand"

    Private _OpenCopyGroupWindow As ICommand

    Public ReadOnly Property OpenCopyGroupWindowCommand() As ICommand
        Get
            If (_OpenCopyGroupWindow Is Nothing) Then
                ' The command parameter is taken as the owner window; a parameter that is not a
                ' Window reaches OpenCopyCurrentGroupWin as Nothing.
                _OpenCopyGroupWindow = New RelayCommand(Of Object)(Sub(win) Me.OpenCopyCurrentGroupWin(TryCast(win, Window)),
                                                                Function(win)
                                                                    Dim result As Boolean

                                                                    If win Is Nothing Then
                                                                        result = False
                                                                    ElseIf Me.CurrentGroup IsNot Nothing AndAlso Me.CurrentGroup.IsLicenseGroup AndAlso Not Me.AdminMode Then
                                                                        result = False
                                                                    Else
                                                                        result = If(Me.CurrentGroup Is Nothing, False, Not Me.CurrentGroup.IsNew)
                                                                    End If

                                                                    Return result
                                                                End Function)
            End If
            Return _OpenCopyGroupWindow
        End Get
    End Property
    Private Sub OpenCopyCurrentGroupWin(win As Window)
        ' Clears the name from an earlier copy so the dialog opens empty.
        Me.NewGroupName = String.Empty

        Dim CopyGoupWin As New CopyGroupWindow
        Dim ViewModel = Me
        ' The dialog binds to this same instance, so its name field writes NewGroupName and its
        ' commands run here.
        CopyGoupWin.DataContext = ViewModel
        CopyGoupWin.Owner = win
        ' ShowDialog returns a nullable Boolean; the success message appears only for True, not
        ' for False or Nothing.
        If CopyGoupWin.ShowDialog Then
            MessageBox.Show(win, UserManagementStrings.MsgCopySuccess, UserManagementStrings.TitleCopySuccess, MessageBoxButton.OK, MessageBoxImage.Asterisk)
        End If
    End Sub
#End Region 'CopyGroupWindowCommand

#Region "CopyCurrentGroupCommand"

    Private _CopyCurrentGroup As ICommand

    Public ReadOnly Property CopyCurrentGroupCommand() As ICommand
        Get
            If _CopyCurrentGroup Is Nothing Then
                _CopyCurrentGroup = New RelayCommand(Of Object)(Sub(win) Me.CopyCurrentGroup(TryCast(win, Window)),
                                                                     Function(win)
                                                                         Dim result As Boolean

                                                                         ' Enabled whenever a window is passed; the checks on
                                                                         ' the name and the group happen when it runs.
                                                                         If win Is Nothing Then
                                                                             result = False
                                                                         Else
                                                                             result = True
                                                                         End If

                                                                         Return result
                                                                     End Function)
            End If
            Return _CopyCurrentGroup
        End Get
    End Property
    Private Sub CopyCurrentGroup(win As Window)
        If Me.CurrentGroup IsNot Nothing Then
            ' Compares the new name against every existing group, unlike Save, which excludes the
            ' group itself.
            If Manager.UMGroups.FirstOrDefault(Function(grp) grp.Groupname = Me.NewGroupName) IsNot Nothing Then
                MessageBox.Show(UserManagementStrings.MsgDuplicateGroupName, UserManagementStrings.TitleDuplicateGroupName, MessageBoxButton.OK, MessageBoxImage.Exclamation)
                Return
            End If
            Try
                CopyGroup()

                ' DialogResult is set only after CopyGroup returns, so a failed copy leaves the
                ' window open; when the passed window is the dialog from OpenCopyCurrentGroupWin,
                ' its ShowDialog then returns True.
                win.DialogResult = True
                win.Close()
            Catch ex As Exception
                ' Wraps any failure in InvalidOperationException, keeping the original error as
                ' inner exception.
                Throw New InvalidOperationException("Fehler beim Kopieren der aktuellen Gruppe.", ex)
            End Try

        End If
    End Sub

    ''' <summary>
    ''' Copies the current group under NewGroupName with its command and window rights, and makes
    ''' the copy the current group. No WPF type, so the copy runs without a window.
    ''' </summary>
    Friend Sub CopyGroup()
        ' The source group is kept because CurrentGroup switches to the copy below, while the link
        ' queries still need the source key.
        Dim CurrGroup = Me.CurrentGroup
        Dim NewGrp As UMGroup = DirectCast(Me.ItemsSource, UMGroups).AddNew
        NewGrp.Groupname = Me.NewGroupName
        NewGrp.GroupRemarks = CurrGroup.GroupRemarks
        NewGrp.IsGroupDefault = CurrGroup.IsGroupDefault
        NewGrp.IsLicenseGroup = CurrGroup.IsLicenseGroup
        ' The new group is saved before its Key is written into the copied link rows.
        NewGrp.Save(False)
        Me.CurrentGroup = NewGrp
        CurrentGroupChanged()
        ' The snapshot now matches the copy, so a later Save of an unchanged copy does not rebuild
        ' its commands.
        Me.IsLicenseGrpChanged = Me.CurrentGroup.IsLicenseGroup

        ' ToList fixes the source rows first, because AddNew inside the loop adds to the same
        ' collection being read.
        Dim GrpToCmds As List(Of UMGroupsToCommand) = (From grpTocmd In Manager.UMGroupsToCommands Where grpTocmd.GroupKey = CurrGroup.Key).ToList

        For Each item In GrpToCmds
            If item IsNot Nothing Then
                Dim mNewGrpToCmd = Me.Manager.UMGroupsToCommands.AddNew

                mNewGrpToCmd.CommandKey = item.CommandKey
                mNewGrpToCmd.GroupKey = NewGrp.Key
                mNewGrpToCmd.SysModuleNbr = item.SysModuleNbr
                mNewGrpToCmd.Access = item.Access
                mNewGrpToCmd.Save(False)
            End If
        Next

        ' Fixed with ToList for the same reason; each copied row keeps window, tab, module, access
        ' and add-delete settings and only changes GroupKey.
        Dim winToGrps As List(Of UMWindowsToGroup) = (From winTogrp In Manager.UMWindowsToGroups Where winTogrp.GroupKey = CurrGroup.Key).ToList

        For Each item In winToGrps
            If item IsNot Nothing Then
                Dim mNewWinToGrp = Me.Manager.UMWindowsToGroups.AddNew

                mNewWinToGrp.GroupKey = NewGrp.Key
                mNewWinToGrp.WindowKey = item.WindowKey
                mNewWinToGrp.TabKey = item.TabKey
                mNewWinToGrp.SysModuleNbr = item.SysModuleNbr
                mNewWinToGrp.Access = item.Access
                mNewWinToGrp.DisableAddDelete = item.DisableAddDelete
                mNewWinToGrp.Save(False)
            End If
        Next
    End Sub
#End Region 'CopyCurrentGroupCommand
#End Region 'Implementations

#End Region 'CommandDefinition

End Class
