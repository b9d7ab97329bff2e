' Lists windows and lets the user drag them onto modules in the window-to-module tree, or drag
' tree windows back onto the list to unlink them. The drag state is held in the draggedWindow,
' draggedModule and IsCopyWindow fields, reached through WinToModuleTreeViewControl. Pressing a
' list item records the window and clears the module. Moving with the left button held starts the
' drag. A drop on the list removes the pairing only when a module was recorded. Holding left Shift
' turns on copy mode for drops in the tree.
Imports Ixtelix.Windows.Tools
Imports Ixtelix.UserManagement.Api
Imports System.Windows
Imports System.Windows.Controls
Imports System.Windows.Input
Imports System.Windows.Markup
Imports System.Windows.Media.Animation

Public Class WinModuleDefinitionMainControl

    Public ReadOnly Property WinModuleDefViewModel As WinModuleDefViewModel
        Get
            Return TryCast(DataContext, WinModuleDefViewModel)
        End Get
    End Property

    Private Sub WinModuleDefinitionMainControl_Loaded(sender As Object, e As RoutedEventArgs) _
    Handles Me.Loaded
        If WinModuleDefViewModel IsNot Nothing AndAlso lvWindows.Items.Count > 0 Then
            ' Preselects the first window; an empty list is left with no selection.
            lvWindows.SelectedIndex = 0
        End If
    End Sub

    Private Sub WinModuleDefinitionMainControl_PreviewKeyDown(sender As Object, e As KeyEventArgs) _
    Handles Me.PreviewKeyDown
        ' Only the left Shift key toggles copy mode, and repeated key-down events while it is held
        ' do not set it again.
        If e.Key = Key.LeftShift AndAlso Not WinToModuleTreeViewControl.IsCopyWindow Then
            WinToModuleTreeViewControl.IsCopyWindow = True
        End If
    End Sub

    Private Sub WinModuleDefinitionMainControl_PreviewKeyUp(sender As Object, e As KeyEventArgs) _
    Handles Me.PreviewKeyUp
        If e.Key = Key.LeftShift AndAlso WinToModuleTreeViewControl.IsCopyWindow Then
            WinToModuleTreeViewControl.IsCopyWindow = False
        End If
    End Sub

    Private Sub ListViewItem_PreviewMouseLeftButtonDown(sender As Object, e As MouseButtonEventArgs)
        Dim item = UIHelper.FindVisualParent(Of ListViewItem)(DirectCast(e.OriginalSource, DependencyObject))
        If item IsNot Nothing Then
            Dim windowMod As ModuleToWin = TryCast(item.DataContext, ModuleToWin)
            WinToModuleTreeViewControl.draggedWindow = windowMod.Window
            ' Clearing the module marks the drag as coming from the list, so a drop on the tree
            ' adds the window instead of moving it.
            WinToModuleTreeViewControl.draggedModule = Nothing
        End If
    End Sub

    Private Sub ListViewItem_PreviewMouseMove(sender As Object, e As MouseEventArgs)
        If e.LeftButton = MouseButtonState.Pressed Then
            If WinToModuleTreeViewControl.draggedWindow IsNot Nothing Then
                Dim data As New DataObject(GetType(Object), WinToModuleTreeViewControl.draggedWindow)
                DragDrop.DoDragDrop(DirectCast(sender, DependencyObject), data, DragDropEffects.Move)
            End If
        End If
    End Sub

    Private Sub ListBox_Drop(sender As Object, e As DragEventArgs)
        If WinModuleDefViewModel IsNot Nothing Then
            If WinToModuleTreeViewControl.draggedWindow IsNot Nothing AndAlso
            WinToModuleTreeViewControl.draggedModule IsNot Nothing Then
                ' Matches the link by the source module's SystemModule.UMRowNbr and the window
                ' Key. A drag that started in the list has no module and removes nothing.
                Dim winToRem = WinModuleDefViewModel.Manager.UMWindowsToModules.FirstOrDefault(
                Function(WinToMod) WinToMod.SysModuleNbr = WinToModuleTreeViewControl.draggedModule.SystemModule.UMRowNbr _
               AndAlso WinToMod.WindowKey = WinToModuleTreeViewControl.draggedWindow.Key)
                If winToRem IsNot Nothing Then
                    WinModuleDefViewModel.Manager.UMWindowsToModules.Remove(winToRem)
                    ' The removal is saved at once, and then the tree collections and the tree
                    ' selection are updated to match.
                    WinModuleDefViewModel.Manager.UMWindowsToModules.Save(False)
                    WinModuleDefViewModel.TreeViewModel.RemoveFromCollections(WinToModuleTreeViewControl.draggedModule, WinToModuleTreeViewControl.draggedWindow)
                    WinModuleDefViewModel.TVSelectedWin = Nothing
                    WinToModuleTreeViewControl.draggedModule = Nothing
                End If
            End If
            ' Cleared whether or not anything was removed, so a later drop cannot reuse a stale
            ' window.
            WinToModuleTreeViewControl.draggedWindow = Nothing
        End If

    End Sub


End Class
