' Code-behind for a main control whose view model comes from DataContext. On load it has the view
' model load file info, selects the first tree node, binds the file grid and sets Current to the
' root directory. Clicking a tree label makes the selected node both SelDir and Current. The copy,
' transfer and restore buttons stay enabled only while at most one grid row is selected.
Imports System.ComponentModel
Imports System.Windows
Imports System.Windows.Controls
Imports System.Windows.Input
Imports Api.MobileSync
Imports Ixtelix.Windows.Controls

''' <summary>
''' Interaction logic for MobileMonitorMainControl.xaml
''' </summary>
Partial Public Class MobileMonitorMainControl
    Inherits MainControl

#Region "Properties"

    ''' <summary>
    ''' Returns Nothing when DataContext is missing or of another type, which is why the Loaded
    ''' handler checks it first.
    ''' </summary>
    Public ReadOnly Property MobileMonitorViewModel As MobileMonitorViewModel
        Get
            Return TryCast(DataContext, MobileMonitorViewModel)
        End Get
    End Property


#End Region

#Region "Constructors"

    Public Sub New()
        ' This call is required by the designer.
        InitializeComponent()
        ' Add any initialization after the InitializeComponent() call.
    End Sub

#End Region

#Region "Private Methods"

    Private Sub ScanMonitorMainControl_Loaded(sender As Object, e As RoutedEventArgs) Handles Me.Loaded
        If MobileMonitorViewModel IsNot Nothing Then
            MobileMonitorViewModel.LoadFileInfo()
            ' ContainerFromIndex gives Nothing if the tree is empty or its containers are not
            ' generated yet, so the first node is not selected instead of failing.
            Dim tvItm As TreeViewItem = TryCast(tvMobiles.ItemContainerGenerator.ContainerFromIndex(0), TreeViewItem)
            If tvItm IsNot Nothing Then
                tvItm.IsSelected = True
            End If
            dgFiles.ItemsSource = MobileMonitorViewModel.FileListView
            Current = MobileMonitorViewModel.RootDir
        End If
    End Sub

    Private Sub TextBlock_MouseLeftButtonUp(sender As Object, e As MouseButtonEventArgs)
        ' If the selected node is not a DirectoryInfoExt, both SelDir and Current become Nothing.
        MobileMonitorViewModel.SelDir = TryCast(tvMobiles.SelectedItem, DirectoryInfoExt)
        Current = MobileMonitorViewModel.SelDir
    End Sub

    ''' <summary>
    ''' Zero or one selected row enables all five buttons, and two or more disable them all.
    ''' </summary>
    Private Sub dgFiles_SelectionChanged(sender As Object, e As SelectionChangedEventArgs) Handles dgFiles.SelectionChanged
        If dgFiles.SelectedItems.Count > 1 Then
            cmdCopyToMobile.IsEnabled = False
            cmdCopyFromMobile.IsEnabled = False
            cmdToMobile.IsEnabled = False
            cmdFromMobile.IsEnabled = False
            cmdRestore.IsEnabled = False
        Else
            cmdCopyToMobile.IsEnabled = True
            cmdCopyFromMobile.IsEnabled = True
            cmdToMobile.IsEnabled = True
            cmdFromMobile.IsEnabled = True
            cmdRestore.IsEnabled = True
        End If
    End Sub

#End Region

End Class
