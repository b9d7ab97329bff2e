' Code-behind for a user control that shows a tree of system modules, working through a
' SystemParametersViewModel taken from DataContext. On load it selects the first tree item. A
' click on an item text copies the selected module's number into the view model's SelModuleNbr,
' and that number decides NewButtonVisibility. Context-menu handlers add, delete or edit modules
' through the view model, then refresh the tree and re-select the affected module by searching
' item containers. A right-click first selects the item under the mouse, so the menu acts on that
' item.
Imports System.ComponentModel
Imports System.Windows
Imports System.Windows.Controls
Imports System.Windows.Controls.Primitives
Imports System.Windows.Input
Imports System.Windows.Media
Imports Api.AppSettings
Imports Ixtelix.Windows.Tools

Public Class SystemParametersMainControl

#Region "Properties"

    ''' <summary>
    ''' Returns Nothing when DataContext is not a SystemParametersViewModel, and the handlers below
    ''' use it unchecked, so that DataContext must be set before they run.
    ''' </summary>
    Public ReadOnly Property ParametersViewModel() As SystemParametersViewModel
        Get
            Return TryCast(DataContext, SystemParametersViewModel)
        End Get
    End Property
#End Region
    Private Sub SystemParametersMainControl_Loaded(sender As Object, e As RoutedEventArgs) Handles Me.Loaded
        If DesignerProperties.GetIsInDesignMode(Me) Then Return
        ' ContainerFromIndex gives Nothing while containers are not yet generated, and then
        ' nothing is selected.
        Dim tvi As TreeViewItem = TryCast(tvModules.ItemContainerGenerator.ContainerFromIndex(0), TreeViewItem)
        If tvi IsNot Nothing Then
            tvi.IsSelected = True
        End If
        ButtonsVisibility()

    End Sub
    Private Sub TextBlock_MouseLeftButtonUp(sender As Object, e As MouseButtonEventArgs)
        Dim module1 As SystemModule = TryCast(tvModules.SelectedItem, SystemModule)
        If module1 Is Nothing Then
            ' No selected module maps to number 0, which ButtonsVisibility turns into a collapsed
            ' new button.
            ParametersViewModel.SelModuleNbr = 0
        Else
            ParametersViewModel.SelModuleNbr = module1.ModuleNbr
        End If
        ButtonsVisibility()

    End Sub
    Private Sub ButtonsVisibility()
        ' For example, module number 5 makes the button Visible, while 0 makes it Collapsed.
        Select Case ParametersViewModel.SelModuleNbr
            Case Is = 0
                NewButtonVisibility = Visibility.Collapsed
            Case Else
                NewButtonVisibility = Visibility.Visible
        End Select

    End Sub

    Private Sub tvModules_PreviewMouseRightButtonDown(ByVal sender As Object, ByVal e As MouseButtonEventArgs) Handles tvModules.PreviewMouseRightButtonDown
        ' OriginalSource is the innermost element hit, such as a text element inside the item
        ' template, so the search climbs from there to the owning item.
        Dim tvi As TreeViewItem = FindTreeItem(TryCast(e.OriginalSource, DependencyObject))

        If tvi IsNot Nothing Then
            tvi.IsSelected = True
            tvi.Focus()
            e.Handled = True
        End If
    End Sub

    Public Shared Function FindTreeItem(ByVal source As DependencyObject) As TreeViewItem
        ' GetParent returns Nothing at the top of the visual tree, so a click outside any item
        ' yields Nothing.
        While source IsNot Nothing AndAlso Not TypeOf (source) Is TreeViewItem
            source = VisualTreeHelper.GetParent(source)
        End While
        Return TryCast(source, TreeViewItem)
    End Function

    Private Shared Function FindTreeViewSelectedItemContainer(ByVal root As ItemsControl, ByVal selection As Object) As TreeViewItem
        If root Is Nothing Then Return Nothing
        ' Depth-first search that checks this level's generator first, then recurses into each
        ' child container; a child whose container was never generated passes Nothing and stops at
        ' the check above.
        Dim view As TreeViewItem = TryCast(root.ItemContainerGenerator.ContainerFromItem(selection), TreeViewItem)
        If view Is Nothing Then
            For Each item As Object In root.Items
                view = FindTreeViewSelectedItemContainer(DirectCast(root.ItemContainerGenerator.ContainerFromItem(item), TreeViewItem), selection)
                If view IsNot Nothing Then Exit For
            Next
        End If
        Return view
    End Function

    Private Sub SelectAndFocusItem(ByVal selection As Object)
        Dim tvi As TreeViewItem = FindTreeViewSelectedItemContainer(Me.tvModules, selection)
        If tvi IsNot Nothing Then
            tvi.IsSelected = True
            tvi.Focus()
        End If
    End Sub

    Private Sub RefreshTree(ByVal moduleToSelect As SystemModule)
        tviAllModules.Items.Refresh()

        ' UpdateLayout makes the refreshed items get containers before the search looks for the
        ' module.
        tvModules.UpdateLayout()
        SelectAndFocusItem(moduleToSelect)
    End Sub


    Private Sub MnuAddNewModule_Click(sender As Object, e As RoutedEventArgs)
        Dim mod1 As SystemModule = TryCast(tvModules.SelectedItem, SystemModule)
        ' Without a selection, or when the selected module has a nonzero parent, the module is
        ' added with mod1 as it is; only for a module with no parent or parent 0 is the user
        ' asked: Yes adds under it, No adds a root module, Cancel does nothing.
        If mod1 Is Nothing OrElse (mod1.ParentModuleNbr.HasValue AndAlso mod1.ParentModuleNbr.Value <> 0) Then
            Dim moduleToSelect As SystemModule = ParametersViewModel.AddModule(mod1, UIHelper.GetWindow(Me))
            If moduleToSelect IsNot Nothing Then
                RefreshTree(moduleToSelect)
            End If
            Return
        End If

        Select Case MessageBox.Show(AppSettingsStrings.MsgQuestionAddASubmoduleOrRootModule, _
                                    AppSettingsStrings.MsgTitleSystemModule, _
                                    MessageBoxButton.YesNoCancel, _
                                    MessageBoxImage.Question)
            Case MessageBoxResult.Yes
                Dim moduleToSelect As SystemModule = ParametersViewModel.AddModule(mod1, UIHelper.GetWindow(Me))
                If moduleToSelect IsNot Nothing Then
                    RefreshTree(moduleToSelect)
                End If
            Case MessageBoxResult.No
                Dim moduleToSelect As SystemModule = ParametersViewModel.AddModule(Nothing, UIHelper.GetWindow(Me))
                If moduleToSelect IsNot Nothing Then
                    RefreshTree(moduleToSelect)
                End If
        End Select

    End Sub
    Private Sub MnuDeleteModule_Click(sender As Object, e As RoutedEventArgs)

        Dim module1 As SystemModule = TryCast(tvModules.SelectedItem, SystemModule)
        If module1 IsNot Nothing Then
            UIServices.SetBusyState()
            If ParametersViewModel.DeleteModule(module1) Then
                ' Re-selects whichever module matches the number the view model holds in
                ' SelModuleNbr after the delete.
                Dim moduleToSelect As SystemModule = ParametersViewModel.SettingsManager.SystemModules.Find(ParametersViewModel.SelModuleNbr)
                RefreshTree(moduleToSelect)

            End If
        End If

    End Sub

    Private Sub MnuEditModule_Click(sender As Object, e As RoutedEventArgs)
        Dim module1 As SystemModule = TryCast(tvModules.SelectedItem, SystemModule)
        If module1 IsNot Nothing Then
            ' Unlike add and delete, editing does not refresh or re-select the tree.
            ParametersViewModel.EditModule(module1, UIHelper.GetWindow(Me))
        End If

    End Sub

    Private Sub cmdRefresh_Click(sender As Object, e As RoutedEventArgs) Handles cmdRefresh.Click
        UIServices.SetBusyState()
        ParametersViewModel.RefreshParameters()
    End Sub
End Class
