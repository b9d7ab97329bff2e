' Hosts a favorites report tree and a main report tree in a tab control, and handles top-menu
' commands that open translation and admin windows or run export and import through ExportData and
' ImportData. The DataContext is expected to be a ReportServerManager, and every handler reads it
' through the private property. The FavoriteTabVisibility dependency property decides whether the
' tab headers show, forces the main tab while they are hidden, and raises a bubbling routed event.
' SelectedTabIndex keeps the tab control in step and saves the last tab to ControlSettings, but
' only while favorites are visible.
Imports System.Windows
Imports System.Windows.Controls
Imports System.Windows.Forms.Integration
Imports Ixtelix.ReportServer.Api
Imports Ixtelix.ReportServer.Utility
Partial Public Class RptTreeViewControl
    Inherits UserControl

    Private _isInEditMode As Boolean = False
    Private oldText As String
    Private _copyClicked As Boolean
    Private _selectedTabIndex As Integer


    Public Sub New()
        ThemeSelector.ApplyTheme(Me, ReportServerManager.StyleTemplateNr)

        InitializeComponent()
    End Sub

    ''' <summary>
    ''' TryCast yields Nothing when the DataContext is unset or of another type, and the handlers
    ''' below dereference the result without checking.
    ''' </summary>
    Private ReadOnly Property ReportServerManager As ReportServerManager
        Get
            Return TryCast(DataContext, ReportServerManager)
        End Get
    End Property

    ''' <summary>
    ''' Defaults to Visible and binds two-way by default, so a bound source sees changes made here.
    ''' The callback forwards real changes to the instance method.
    ''' </summary>
    Public Shared ReadOnly FavoriteTabVisibilityProperty As DependencyProperty = DependencyProperty.Register(
       NameOf(FavoriteTabVisibility),
       GetType(Visibility),
       GetType(RptTreeViewControl),
       New FrameworkPropertyMetadata(
           Visibility.Visible, FrameworkPropertyMetadataOptions.BindsTwoWayByDefault, New PropertyChangedCallback(AddressOf OnFavoriteTabVisibilityChanged)
     ))

    Public Shared ReadOnly FavoriteTabVisibilityChangedEvent As RoutedEvent = EventManager.RegisterRoutedEvent("FavoriteTabVisibilityChanged", RoutingStrategy.Bubble, GetType(RoutedEventHandler), GetType(RptTreeViewControl))

    Public Property FavoriteTabVisibility As Visibility
        Get
            Return GetValue(FavoriteTabVisibilityProperty)
        End Get
        Set(ByVal value As Visibility)
            SetValue(FavoriteTabVisibilityProperty, value)
        End Set
    End Property

    Public Property SelectedTabIndex As Integer
        Get
            Return _selectedTabIndex
        End Get
        Set
            ' Only a changed value does anything. Because the field starts at 0, assigning 0 first
            ' leaves the tab control at its markup index. The callback sets visibility before it
            ' forces index 1, so that forced index is never saved while favorites are hidden.
            If _selectedTabIndex <> Value Then
                _selectedTabIndex = Value
                tbCtrlRptTrees.SelectedIndex = Value
                If FavoriteTabVisibility = Visibility.Visible AndAlso ControlSettings.Default.LastTabIndex <> _selectedTabIndex Then
                    ControlSettings.Default.LastTabIndex = _selectedTabIndex
                    ControlSettings.Default.Save()
                End If
            End If
        End Set
    End Property


    Private Shared Sub OnFavoriteTabVisibilityChanged(ByVal source As DependencyObject, ByVal e As DependencyPropertyChangedEventArgs)
        ' A coerced or re-applied value that equals the old one raises no routed event.
        If Not Equals(e.OldValue, e.NewValue) Then
            CType(source, RptTreeViewControl).OnFavoriteTabVisibilityChanged()
        End If
    End Sub

    Private Sub RptTreeViewControl_Loaded(sender As Object,
e As System.Windows.RoutedEventArgs) Handles Me.Loaded
        CrRepHelpers.CheckCrystalReportsVersion()
        If FavoriteTabVisibility = Visibility.Visible Then
            ' Only the tree's top-level items are counted. For example, zero favorites selects tab
            ' 1, the main tree, instead of restoring the saved tab.
            Dim itmCount = (From itm In FavReportTree.tvMain.Items
                         Where TryCast(itm, IReportTreeNode).IsFavorite = True).Count
            If itmCount = 0 Then
                SelectedTabIndex = 1
            Else
                SelectedTabIndex = ControlSettings.Default.LastTabIndex
            End If
        End If
    End Sub

    Private Sub MnuTopGroupsTranslate_Click(sender As System.Object, e As System.Windows.RoutedEventArgs)

        Dim frm = New RptGroupsLanguagesWindow With {
                 .DataContext = ReportServerManager
            }
        ' Lets the modeless WPF window receive keyboard input when this control is hosted inside
        ' Windows Forms.
        ElementHost.EnableModelessKeyboardInterop(frm)
        frm.Show()

    End Sub

    Private Sub MnuTopAdminMode_Click(sender As System.Object, e As System.Windows.RoutedEventArgs)

        Dim frm = New AdminWindow With {
             .DataContext = DataContext
        }
        ' Modal, so the menu handler blocks until the admin window closes. The window gets the raw
        ' DataContext rather than the cast manager.
        frm.ShowDialog()

    End Sub

    Protected Sub OnFavoriteTabVisibilityChanged()
        Dim e = New RoutedEventArgs(FavoriteTabVisibilityChangedEvent)
        ' Both tab headers share one visibility, so hiding favorites hides the main header too and
        ' leaves only the main tree's content.
        tbitmFavRptTree.Visibility = FavoriteTabVisibility
        tbItmMainRptTree.Visibility = FavoriteTabVisibility

        If FavoriteTabVisibility = Visibility.Collapsed OrElse FavoriteTabVisibility = Visibility.Hidden Then
            SelectedTabIndex = 1
            ' Removes the border while the headers are hidden. ClearValue below restores the
            ' styled border instead of fixing a brush.
            tbCtrlRptTrees.BorderBrush = Nothing
            FavReportTree.IsEnabled = False
        Else
            tbCtrlRptTrees.ClearValue(Control.BorderBrushProperty)
            FavReportTree.IsEnabled = True
        End If

        ' Raised last, so handlers see the updated tabs and selection.
        Me.RaiseEvent(e)
    End Sub
    ''' <summary>
    ''' Maps the CLR event onto the routed event so both XAML and code can subscribe.
    ''' </summary>
    Public Custom Event FavoriteTabVisibilityChanged As RoutedEventHandler
        AddHandler(ByVal value As RoutedEventHandler)
            Me.AddHandler(FavoriteTabVisibilityChangedEvent, value)
        End AddHandler
        RemoveHandler(ByVal value As RoutedEventHandler)
            Me.RemoveHandler(FavoriteTabVisibilityChangedEvent, value)
        End RemoveHandler
        RaiseEvent(ByVal sender As Object, ByVal e As RoutedEventArgs)
            Me.RaiseEvent(e)
        End RaiseEvent
    End Event

    ''' <summary>
    ''' Async Sub returns to the dispatcher at the first Await, so the menu stays responsive during
    ''' export.
    ''' </summary>
    Private Async Sub MnuTopExportAll_Click(sender As Object, e As RoutedEventArgs)
        CloseWindows(False)
        Dim export = New ExportData(ReportServerManager)
        Await export.ExportAllAsync(Window.GetWindow(Me))
    End Sub

    Private Async Sub MnuTopExportDefault_Click(sender As Object, e As RoutedEventArgs)
        ' With no default group, the command quietly does nothing.
        If ReportServerManager.DefaultGroup Is Nothing Then
            Return
        End If
        CloseWindows(False)
        Dim export = New ExportData(ReportServerManager)
        Await export.ExportAsync(ReportServerManager.DefaultGroup, Window.GetWindow(Me))
    End Sub

    Private Async Sub MnuTopExportUser_Click(sender As Object, e As RoutedEventArgs)
        If ReportServerManager.UserGroup Is Nothing Then
            Return
        End If

        CloseWindows(False)
        Dim export = New ExportData(ReportServerManager)
        Await export.ExportAsync(ReportServerManager.UserGroup, Window.GetWindow(Me))
    End Sub
    Private Async Sub MnuTopExportVariables_Click(sender As Object, e As RoutedEventArgs)
        CloseWindows(False)
        Dim export = New ExportData(ReportServerManager)
        Await export.ExportVariablesAsync(Window.GetWindow(Me), Nothing)
    End Sub

    Private Async Sub MnuTopImportAll_Click(sender As Object, e As RoutedEventArgs)
        CloseWindows(False)


        Dim import = New ImportData(ReportServerManager)
        Dim result = Await import.ImportAllAsync(Window.GetWindow(Me))

        ' The main tree is reloaded only when the import reports success. The favorites tree is
        ' not refreshed here.
        If result Then
            MainRptTree.RefreshTree()
        End If


    End Sub
End Class
