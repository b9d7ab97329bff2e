' Shows system modules as a tree of windows and tabs, keeps the selection in whichever view model
' owns the tree, and handles dragging windows between modules. A press on a window's text records
' that window and the module above it in draggedWindow and draggedModule. A mouse move with the
' left button held starts the drag, and a drop on any text inside a module assigns the window
' there. These fields and IsCopyWindow are Friend, so the window list control can set them for
' drags that start outside the tree. GetSysModuleTreeItem finds the module item above any text in
' the tree.
Imports Ixtelix.UserManagement.Api
Imports Ixtelix.Windows.Tools
Imports System.Windows
Imports System.Windows.Controls
Imports System.Windows.Input

Public Class WinToModTreeViewControl
    ''' <summary>
    ''' Window being dragged; it is cleared after each drop that reaches a target module.
    ''' </summary>
    Friend draggedWindow As UMWindow
    ''' <summary>
    ''' Module the dragged window came from. Nothing means the drag started outside the tree, so a
    ''' drop adds the window instead of moving it.
    ''' </summary>
    Friend draggedModule As WinToModule
    ''' <summary>
    ''' Passed to MoveOrCopyDroppedWindow; WinModuleDefinitionMainControl sets it while left Shift
    ''' is held.
    ''' </summary>
    Friend IsCopyWindow As Boolean

    Public ReadOnly Property TreeViewModel As TreeViewModel
        Get
            Return TryCast(DataContext, TreeViewModel)
        End Get
    End Property

    Private Sub TreeViewItem_Drop(sender As Object, e As DragEventArgs)

        If TreeViewModel IsNot Nothing Then

            Dim item As TextBlock = TryCast(sender, TextBlock)

            If item IsNot Nothing Then
                Dim Mod2Win As WinToModule
                Mod2Win = TryCast(item.DataContext, WinToModule)
                ' A TextBlock whose DataContext is not a WinToModule belongs to a window or tab,
                ' so the target module is taken from the nearest module item above it.
                If Mod2Win Is Nothing Then
                    Dim modTreeItem = GetSysModuleTreeItem(item)
                    ' The target module is expanded in both branches, so its windows show after
                    ' the drop.
                    If modTreeItem.IsExpanded = False Then
                        modTreeItem.IsExpanded = True
                    End If
                    Mod2Win = TryCast(modTreeItem.DataContext, WinToModule)
                Else
                    Dim modTreeItem = GetSysModuleTreeItem(item)
                    If modTreeItem.IsExpanded = False Then
                        modTreeItem.IsExpanded = True
                    End If
                End If

                If Mod2Win IsNot Nothing AndAlso
                draggedWindow IsNot Nothing Then
                    ' If the target module already has a window with the same Key, the drop is
                    ' cancelled and the drag state cleared, so no duplicate is added.
                    If Mod2Win.WindowInfos.FirstOrDefault(
               Function(WinInfo) WinInfo.Key = draggedWindow.Key) IsNot Nothing Then
                        draggedWindow = Nothing
                        draggedModule = Nothing
                        Return
                    End If
                    ' A drag from another module goes to MoveOrCopyDroppedWindow with the copy
                    ' flag. A drag from the list has no module and is added through
                    ' AddToCollections.
                    If draggedModule IsNot Nothing AndAlso
                    IsCopyWindow Then
                        TreeViewModel.MoveOrCopyDroppedWindow(draggedModule, draggedWindow, Mod2Win, IsCopyWindow)
                        draggedWindow = Nothing
                        draggedModule = Nothing
                    Else
                        If draggedModule IsNot Nothing Then
                            TreeViewModel.MoveOrCopyDroppedWindow(draggedModule, draggedWindow, Mod2Win, IsCopyWindow)
                            draggedWindow = Nothing
                            draggedModule = Nothing
                        Else
                            TreeViewModel.AddToCollections(draggedWindow, Mod2Win, Nothing, False)
                            draggedWindow = Nothing
                            draggedModule = Nothing
                        End If
                    End If
                End If
            End If
        End If
    End Sub

    Private Sub SysModuleTextBlock_MouseLeftButtonDown(sender As Object, e As MouseButtonEventArgs)
        If TreeViewModel IsNot Nothing Then
            Dim TextBlock As TextBlock = TryCast(sender, TextBlock)
            If TreeViewModel.WinModuleDefViewModel IsNot Nothing Then
                ' Clicking a module header selects the module and clears any window or tab
                ' selection. The WinModuleDefViewModel owner is checked before the
                ' CommandDefinitionViewModel one.
                TreeViewModel.WinModuleDefViewModel.SelectedSysMod = TryCast(TextBlock.DataContext, WinToModule)
                TreeViewModel.WinModuleDefViewModel.TVSelectedWin = Nothing
            ElseIf TreeViewModel.CommandDefinitionViewModel IsNot Nothing Then
                TreeViewModel.CommandDefinitionViewModel.SelectedSysMod = TryCast(TextBlock.DataContext, WinToModule)
                TreeViewModel.CommandDefinitionViewModel.SelectedWinToMod = Nothing
                TreeViewModel.CommandDefinitionViewModel.SelectedTabItem = Nothing
            End If

        End If
    End Sub

    Private Sub WindowTextBlock_PreviewMouseLeftButtonDown(sender As Object, e As MouseButtonEventArgs)
        Dim TextBlock As TextBlock = TryCast(DirectCast(e.OriginalSource, DependencyObject), TextBlock)

        If TextBlock IsNot Nothing Then
            Dim treeViewItem = GetSysModuleTreeItem(TextBlock)
            ' Recording the source module here lets a later drop move the window rather than add a
            ' new link.
            draggedModule = TryCast(treeViewItem.DataContext, WinToModule)
            draggedWindow = TryCast(TextBlock.DataContext, UMWindow)
            ' Unlike the other handlers, this one checks the command-definition owner first.
            If TreeViewModel.CommandDefinitionViewModel IsNot Nothing Then
                TreeViewModel.CommandDefinitionViewModel.SelectedSysMod = TryCast(treeViewItem.DataContext, WinToModule)
                TreeViewModel.CommandDefinitionViewModel.SelectedWinToMod = TryCast(TextBlock.DataContext, UMWindow)
                TreeViewModel.CommandDefinitionViewModel.SelectedTabItem = Nothing
            ElseIf TreeViewModel.WinModuleDefViewModel IsNot Nothing Then
                TreeViewModel.WinModuleDefViewModel.SelectedSysMod = TryCast(treeViewItem.DataContext, WinToModule)
                TreeViewModel.WinModuleDefViewModel.TVSelectedWin = TryCast(TextBlock.DataContext, UMWindow)
            End If
        End If
    End Sub

    Private Sub TabItem_PreviewMouseLeftButtonDown(sender As Object, e As MouseButtonEventArgs)
        If TreeViewModel IsNot Nothing Then
            Dim TextBlock As TextBlock = TryCast(DirectCast(e.OriginalSource, DependencyObject), TextBlock)

            If TextBlock IsNot Nothing Then
                Dim treeViewItem = GetSysModuleTreeItem(TextBlock)
                If TreeViewModel.WinModuleDefViewModel IsNot Nothing Then
                    TreeViewModel.WinModuleDefViewModel.SelectedSysMod = TryCast(treeViewItem.DataContext, WinToModule)
                    TreeViewModel.WinModuleDefViewModel.TVSelectedWin = Nothing
                ElseIf TreeViewModel.CommandDefinitionViewModel IsNot Nothing Then
                    TreeViewModel.CommandDefinitionViewModel.SelectedSysMod = TryCast(treeViewItem.DataContext, WinToModule)
                    TreeViewModel.CommandDefinitionViewModel.SelectedWinToMod = Nothing
                    TreeViewModel.CommandDefinitionViewModel.SelectedTabItem = TryCast(TextBlock.DataContext, UMTab)
                End If
            End If
        End If
    End Sub

    Private Sub WindowTextBlock_PreviewMouseMove(sender As Object, e As MouseEventArgs)
        ' Dragging is off when the tree belongs to a CommandDefinitionViewModel; there, presses
        ' only change the selection.
        If TreeViewModel IsNot Nothing AndAlso
        TreeViewModel.CommandDefinitionViewModel Is Nothing AndAlso
        e.LeftButton = MouseButtonState.Pressed Then
            If draggedWindow IsNot Nothing Then
                Dim data As New DataObject(GetType(Object), draggedWindow)
                ' DoDragDrop blocks until the drop completes. The drop handlers ignore the data
                ' object and read draggedWindow directly.
                DragDrop.DoDragDrop(DirectCast(sender, DependencyObject), data, DragDropEffects.Move)
            End If
        End If
    End Sub

    Private Function GetSysModuleTreeItem(ByVal TargetElement As TextBlock) As TreeViewItem
        ' Walks up the TreeViewItem ancestors and returns the first whose DataContext is exactly a
        ' WinToModule. For a window's text, the window's own item is skipped and the module item
        ' above it is returned. Returns Nothing when no such ancestor exists.
        Dim current As DependencyObject = UIHelper.TryFindParent(Of TreeViewItem)(TargetElement)
        While current IsNot Nothing
            If current.GetType() Is GetType(TreeViewItem) Then
                Dim item = DirectCast(current, TreeViewItem)
                If item IsNot Nothing AndAlso
                item.DataContext.GetType = GetType(WinToModule) Then
                    Return item
                End If
            End If
            current = UIHelper.TryFindParent(Of TreeViewItem)(current)
        End While
        Return Nothing
    End Function

End Class
