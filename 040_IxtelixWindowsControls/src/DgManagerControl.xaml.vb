' Edits the DgSetting held in DataContext, which holds a data grid's column settings. Users
' reorder columns by drag and drop, tick check boxes, and then save, cancel, reset, import or
' export through DgManager.Current. The setting is read lazily from DataContext and the cached
' copy is dropped whenever the context changes, so the WithEvents field moves its
' HasChangesChanged subscription to the new object. Pending changes meet the same Yes/No/Cancel
' prompt when the window closes and when the user switches between user and global settings: Yes
' saves, No rolls back, and Cancel aborts. Switching calls SwitchUser and then sets DataContext to
' DgManager.Current.CurrentDgSetting.
Imports Ixtelix.Windows.Tools
Imports Ixtelix.Windows.Controls.Core
Imports Microsoft.Win32
Imports Ixtelix.Core
Imports System.ComponentModel

''' <summary>
''' Interaktionslogik für DgManagerControl.xaml
''' </summary>
Partial Public Class DgManagerControl
    Public Sub New()
        InitializeComponent()
    End Sub

    ''' <summary>
    ''' Cached copy of DataContext as a DgSetting. Because it is WithEvents, each assignment moves
    ''' the HasChangesChanged handler to the new object or, when it is set to Nothing, detaches it.
    ''' </summary>
    Private WithEvents _dgSetting As DgSetting
    ''' <summary>
    ''' Casts DataContext only when the cache is empty. If DataContext is not a DgSetting the result
    ''' is Nothing, and the cast is tried again on the next access.
    ''' </summary>
    Public ReadOnly Property DgSetting() As DgSetting
        Get
            If IsNothing(_dgSetting) Then _dgSetting = TryCast(Me.DataContext, DgSetting)
            Return _dgSetting
        End Get
    End Property

#Region "Interne Window Events"

    ''' <summary>
    ''' The control has no Closing event of its own, so it subscribes to its host window's Closing
    ''' once loaded. If no Window is found, closing shows no prompt.
    ''' </summary>
    Private Sub DataGridColMngrWindow_Loaded(ByVal sender As System.Object, ByVal e As System.Windows.RoutedEventArgs) Handles MyBase.Loaded
        Dim theWnd As Window = UIHelper.GetWindow(Me)
        If Not theWnd Is Nothing Then AddHandler theWnd.Closing, AddressOf Window_Closing
    End Sub


    ''' <summary>
    ''' Cancel is also the default result, so dismissing the prompt keeps the window open by setting
    ''' e.Cancel.
    ''' </summary>
    Private Sub Window_Closing(ByVal sender As System.Object, ByVal e As System.ComponentModel.CancelEventArgs)
        If Me.DgSetting.HasChanges Then
            Select Case MessageBox.Show("Sie haben Änderungen vorgenommen, möchten Sie diese übernehmen?",
                                        "Einstellugen Datagrid", MessageBoxButton.YesNoCancel, MessageBoxImage.Question,
                                        MessageBoxResult.Cancel)
                Case MessageBoxResult.Yes
                    Save()
                Case MessageBoxResult.No
                    Cancel()
                Case MessageBoxResult.Cancel
                    e.Cancel = True
            End Select
        End If
    End Sub

#End Region ' Interne Window Events


    ''' <summary>
    ''' Clearing the cache makes the next DgSetting access read the new DataContext. This is skipped
    ''' in the designer and when the old and new values are equal.
    ''' </summary>
    Private Sub DgManagerControl_DataContextChanged(ByVal sender As Object, ByVal e As System.Windows.DependencyPropertyChangedEventArgs) Handles Me.DataContextChanged
        If System.ComponentModel.DesignerProperties.GetIsInDesignMode(Me) = False Then
            If Not Object.Equals(e.NewValue, e.OldValue) Then
                _dgSetting = Nothing
            End If
        End If
    End Sub

    ''' <summary>
    ''' Only the change to having edits is passed to the button bar. The way back to no edits goes
    ''' through the explicit ManageButtonsActivity(DataAction.AdditionalKind) calls in Cancel and in
    ''' the refused save.
    ''' </summary>
    Private Sub _dgSetting_HasChangesChanged(sender As Object, e As HasChangesEventArgs) Handles _dgSetting.HasChangesChanged
        If e.HasChanges Then
            btnControls.ManageButtonsActivity(DataAction.Changed)
        End If
    End Sub

#Region "DataGridColMngr Sorting"


    ''' <summary>
    ''' Every drop onto the grid itself starts as invalid and becomes valid only when the dragged
    ''' row and the target row are both DgColSetting with different Index values. For example, Index
    ''' 2 onto Index 5 is allowed, but Index 3 onto Index 3 is refused. Events raised by nested
    ''' elements are left untouched.
    ''' </summary>
    Private Sub DGColMngr_CheckDropTarget(ByVal sender As Object, ByVal e As CheckDropTargetRoutedEventArgs) Handles DGColMngr.CheckDropTarget
        If e.OriginalSource Is DGColMngr Then
            e.Handled = True
            e.IsValid = False

            If Not e.DraggedItem Is Nothing Then
                Dim sourceDgColSetting As DgColSetting = TryCast(e.DraggedItem.Item, DgColSetting)
                If Not sourceDgColSetting Is Nothing Then
                    If Not e.TargetItem Is Nothing Then
                        Dim targetDgColSetting As DgColSetting = TryCast(e.TargetItem.Item, DgColSetting)
                        If Not targetDgColSetting Is Nothing AndAlso sourceDgColSetting.Index <> targetDgColSetting.Index Then e.IsValid = True
                    End If
                End If
            End If
        End If
    End Sub


    ''' <summary>
    ''' Columns.Move receives both settings, so both must belong to the current DgSetting's Columns.
    ''' DataContext is cast directly here instead of going through the cached property.
    ''' </summary>
    Private Sub DGColMngr_DroppedSuccessful(ByVal sender As Object, ByVal e As DroppedSuccessfulRoutedEventArgs) Handles DGColMngr.DroppedSuccessful
        If Not e.DraggedItem Is Nothing Then
            Dim sourceDgColSetting As DgColSetting = TryCast(e.DraggedItem.Item, DgColSetting)
            If Not sourceDgColSetting Is Nothing Then
                If Not e.TargetItem Is Nothing Then
                    Dim targetDgColSetting As DgColSetting = TryCast(e.TargetItem.Item, DgColSetting)
                    If Not targetDgColSetting Is Nothing Then
                        ' Move reorders the collection, so the selected item is saved first and
                        ' put back afterwards.
                        Dim selectedItem As Object = DGColMngr.SelectedItem
                        DirectCast(Me.DataContext, DgSetting).Columns.Move(sourceDgColSetting, targetDgColSetting)
                        DGColMngr.SelectedItem = selectedItem

                        If DGColMngr.SelectedItems.Count > 0 Then
                            ' Focuses the cell in column index 2 (the third column) of the
                            ' selected row, so keyboard focus follows the moved item.
                            Dim cell As DataGridCell = DataGridExtensions.GetCell(DGColMngr, DGColMngr.SelectedIndex, 2)
                            If Not cell Is Nothing Then cell.Focus()
                        End If

                        e.Handled = True
                    End If
                End If
            End If
        End If
    End Sub

#End Region

    ''' <summary>
    ''' Checking and unchecking both recompute the aggregate tab-order and hidden selections from
    ''' the individual rows.
    ''' </summary>
    Private Sub HandleCheck(ByVal sender As Object, ByVal e As RoutedEventArgs)
        If Me.DgSetting IsNot Nothing Then
            Me.DgSetting.UpdateAllTabOrderSelected()
            Me.DgSetting.UpdateAllHiddenSelected()
        End If
    End Sub

    Private Sub HandleUnchecked(ByVal sender As Object, ByVal e As RoutedEventArgs)
        If Me.DgSetting IsNot Nothing Then
            Me.DgSetting.UpdateAllTabOrderSelected()
            Me.DgSetting.UpdateAllHiddenSelected()
        End If
    End Sub


#Region "btnControls Clicks"

    ''' <summary>
    ''' CheckSelHiddenitm decides whether saving is allowed. When it returns False nothing is saved:
    ''' the user is warned and the current edits are accepted as the new baseline. The edits stay on
    ''' screen, but HasChanges no longer triggers the close prompt.
    ''' </summary>
    Private Sub BtnControls_SaveButtonClick(sender As Object, e As CancelRoutedEventArgs) Handles btnControls.SaveButtonClick
        If Me.DgSetting.CheckSelHiddenitm() Then
            Save()
        Else
            MessageBox.Show("Sie müssen mindestens eine Spalte sichtbar lassen, um die Daten zu speichern",
                            "Kann nicht speichern", MessageBoxButton.OK, MessageBoxImage.Exclamation)
            UIHelper.SetWaitCursor()
            btnControls.ManageButtonsActivity(DataAction.AdditionalKind)
            Me.DgSetting.AcceptChanges()
            UIHelper.RemoveWaitCursor()
        End If
    End Sub

    Private Sub BtnControls_CloseButtonClick(sender As Object, e As CancelRoutedEventArgs) Handles btnControls.CloseButtonClick
        UIHelper.GetWindow(Me).Close()
    End Sub

    Private Sub BtnControls_CancelButtonClick(sender As Object, e As CancelRoutedEventArgs) Handles btnControls.CancelButtonClick
        Cancel()
    End Sub

    ''' <summary>
    ''' No is the default answer, so dismissing the box leaves the settings unchanged.
    ''' </summary>
    Private Sub BtnReset_Click(sender As Object, e As RoutedEventArgs)
        If MessageBox.Show("Möchten Sie die Einstellungen wirklich mit den Standard-Werten ersetzen?",
                           "Einstellungen zurücksetzen?", MessageBoxButton.YesNo, MessageBoxImage.Question,
                           MessageBoxResult.No) = MessageBoxResult.Yes Then
            Reset()
        End If
    End Sub

#End Region

    ''' <summary>
    ''' Saving goes through the manager as a whole, not through this DgSetting alone.
    ''' </summary>
    Private Sub Save()
        UIHelper.SetWaitCursor()
        DgManager.Current.Save()
        UIHelper.RemoveWaitCursor()
    End Sub

    ''' <summary>
    ''' RejectChanges restores the earlier values. AcceptChanges then clears the change state, so
    ''' HasChanges is False afterwards. The buttons are reset between the two calls.
    ''' </summary>
    Private Sub Cancel()
        UIHelper.SetWaitCursor()
        Me.DgSetting.RejectChanges()
        btnControls.ManageButtonsActivity(DataAction.AdditionalKind)
        Me.DgSetting.AcceptChanges()
        UIHelper.RemoveWaitCursor()
    End Sub

    ''' <summary>
    ''' Finds the matching setting in the global user by namespace, window name and name. Its
    ''' columns are passed first and the current columns second, the same order Import uses.
    ''' </summary>
    Private Sub Reset()
        UIHelper.SetWaitCursor()
        Dim globalDgSetting As DgSetting = DgManager.Current.GetGlobalDgUser().DgSettings.Find(Me.DgSetting.NameSpace,
                                                                                               Me.DgSetting.WindowName,
                                                                                               Me.DgSetting.Name)
        DgManager.Current.UpdateDgColSettings(globalDgSetting.Columns, Me.DgSetting.Columns)
        UIHelper.RemoveWaitCursor()

    End Sub

#Region " Import Export "

    ''' <summary>
    ''' If Import returns Nothing, the method stops silently after restoring the cursor. Otherwise
    ''' the imported columns are passed to UpdateDgColSettings together with the current ones.
    ''' </summary>
    Private Sub BtnImport_Click(ByVal sender As Object, ByVal e As RoutedEventArgs)
        Dim dlg As New OpenFileDialog With {.Title = "Import DataGrid Settings", .DefaultExt = ".xml",
                                            .InitialDirectory = System.Environment.GetFolderPath(Environment.SpecialFolder.MyDocuments),
                                            .FilterIndex = 0, .Filter = "XML Files (*.xml)|*.xml"}
        Dim result? As Boolean = dlg.ShowDialog()

        If result = True Then
            UIHelper.SetWaitCursor()
            Dim filename As String = dlg.FileName
            Dim ds As DgSetting = DgManager.Current.Import(filename)
            If ds Is Nothing Then
                UIHelper.RemoveWaitCursor()
                Exit Sub
            End If
            DgManager.Current.UpdateDgColSettings(ds.Columns, Me.DgSetting.Columns)

            UIHelper.RemoveWaitCursor()
        End If
    End Sub

    Private Sub BtnExport_Click(ByVal sender As Object, ByVal e As RoutedEventArgs)
        ' The default file name starts with a timestamp of year, month, day, hour, minute and
        ' second, so repeated exports get different suggested names.
        Dim currentDate As String = DateTime.Now.ToString("yyyyMMddhhmmss")
        Dim fileName As String = $"{currentDate}_ExportDgSettings.xml"

        Dim dlg As New SaveFileDialog With {.Title = "Export DataGrid Settings", .DefaultExt = ".xml",
                                            .Filter = "XML File (*.xml)|*.xml", .FileName = fileName,
                                            .RestoreDirectory = True,
                                            .InitialDirectory =
                                                System.Environment.GetFolderPath(
                                                    Environment.SpecialFolder.MyDocuments)}
        Dim result? As Boolean = dlg.ShowDialog()

        If result = True Then
            UIHelper.SetWaitCursor()
            Dim selectedFileName As String = dlg.FileName
            DgManager.Current.Export(Me.DgSetting, selectedFileName)
            UIHelper.RemoveWaitCursor()
        End If
    End Sub

#End Region ' Import Export

    ''' <summary>
    ''' On Cancel the radio button is set back to chkGlobal and the method returns, so neither the
    ''' switch nor enabling Reset happens.
    ''' </summary>
    Private Sub ChkUser_Click(ByVal sender As Object, ByVal e As RoutedEventArgs)
        If Me.DgSetting.HasChanges Then
            Select Case MessageBox.Show("Sie haben Änderungen vorgenommen, möchten Sie diese übernehmen?",
                                        "Einstellugen Datagrid", MessageBoxButton.YesNoCancel, MessageBoxImage.Question,
                                        MessageBoxResult.Cancel)
                Case MessageBoxResult.Yes
                    Save()
                    ChangeUserToGlobal()
                Case MessageBoxResult.No
                    Cancel()
                    ChangeUserToGlobal()
                Case MessageBoxResult.Cancel
                    chkGlobal.IsChecked = True
                    Exit Sub
            End Select
        Else
             Me.ChangeUserToGlobal()
        End If

        ' This is skipped when the prompt was cancelled. Reset stays disabled until chkUser is
        ' clicked, and chkGlobal disables it again.
        BtnReset.IsEnabled = True
    End Sub

    ''' <summary>
    ''' Both switch directions call the same SwitchUser. Setting DataContext raises
    ''' DataContextChanged, which clears the cached DgSetting so later calls see the new setting.
    ''' </summary>
    Private Sub ChangeUserToGlobal()
        UIHelper.SetWaitCursor()
        DgManager.Current.SwitchUser()
        Me.DataContext = DgManager.Current.CurrentDgSetting
        UIHelper.RemoveWaitCursor()
    End Sub

    ''' <summary>
    ''' Mirrors ChkUser_Click. Cancel sets the radio button back to chkUser, and a completed switch
    ''' disables Reset.
    ''' </summary>
    Private Sub ChkGlobal_Click(ByVal sender As Object, ByVal e As RoutedEventArgs)
        If Me.DgSetting.HasChanges Then
            Select Case MessageBox.Show("Sie haben Änderungen vorgenommen, möchten Sie diese übernehmen?",
                                        "Einstellugen Datagrid", MessageBoxButton.YesNoCancel, MessageBoxImage.Question,
                                        MessageBoxResult.Cancel)
                Case MessageBoxResult.Yes
                    Save()
                    ChangeGlobalToUser()
                Case MessageBoxResult.No
                    Cancel()
                    ChangeGlobalToUser()
                Case MessageBoxResult.Cancel
                    chkUser.IsChecked = True
                    Exit Sub
            End Select
        Else
            ChangeGlobalToUser()
        End If

        BtnReset.IsEnabled = False
    End Sub

    Private Sub ChangeGlobalToUser()
        UIHelper.SetWaitCursor()
        DgManager.Current.SwitchUser()
        Me.DataContext = DgManager.Current.CurrentDgSetting
        UIHelper.RemoveWaitCursor()
    End Sub

    ''' <summary>
    ''' Turning admin mode on stores whatever AdminModeHelper.AdminMode returns, so it can stay
    ''' False. Turning it off needs no check. The menu check mark then shows the resulting state.
    ''' </summary>
    Private Sub AdminMenuItem_Click(ByVal sender As Object, ByVal e As RoutedEventArgs)
        If Me.DgSetting.Manager.AdminMode = False Then
            Me.DgSetting.Manager.AdminMode = AdminModeHelper.AdminMode()
        Else
            Me.DgSetting.Manager.AdminMode = False
        End If
        AdminMenuItem.IsChecked = Me.DgSetting.Manager.AdminMode
    End Sub

    ''' <summary>
    ''' ViewDefault chooses which click path runs. Calling a handler directly does not set
    ''' IsChecked, so the matching radio button is set here only when DataContext actually changed.
    ''' If the prompt was cancelled, the handler has already restored the other radio button.
    ''' </summary>
    Private Sub ViewDefaultMenuItem_Click(ByVal sender As Object, ByVal e As RoutedEventArgs)
        Dim previousContext As Object = Me.DataContext
        If DgManager.Current.ViewDefault Then
            ' Calling a click handler directly does not change IsChecked, so the radio is set
            ' explicitly afterwards when the context was switched.
            ChkGlobal_Click(sender, e)
            If Not Object.Equals(Me.DataContext, previousContext) Then chkGlobal.IsChecked = True
        Else
            ChkUser_Click(sender, e)
            If Not Object.Equals(Me.DataContext, previousContext) Then chkUser.IsChecked = True
        End If
    End Sub

    ''' <summary>
    ''' When a check-box cell gets focus, edit mode starts and the box is flipped, so a single click
    ''' toggles it. An unset (Nothing) IsChecked stays Nothing, because Not on a Nothing Boolean?
    ''' gives Nothing.
    ''' </summary>
    Private Sub DGColMngr_GotFocus(ByVal sender As Object, ByVal e As RoutedEventArgs)
        Dim clickCell As DataGridCell = TryCast(e.OriginalSource, DataGridCell)
        If Not clickCell Is Nothing Then
            If TypeOf (clickCell.Column) Is DataGridCheckBoxColumn Then
                DGColMngr.BeginEdit()
                Dim cellCheckBox As CheckBox = TryCast(clickCell.Content, CheckBox)
                If Not cellCheckBox Is Nothing Then
                    cellCheckBox.IsChecked = Not cellCheckBox.IsChecked
                End If
            End If
        End If
    End Sub

End Class
