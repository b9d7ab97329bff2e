Imports System.IO
Imports System.Windows
Imports System.Windows.Controls
Imports Ixtelix.ReportServer.Api

''' <summary>
''' A tree of the report server (DataContext: the ReportServerManager): all groups and reports, or
''' with ShowFavorites the current user's favourite reports. A double click opens a report's
''' parameter dialog; the context menu keeps the favourites, exports and imports, and in admin
''' mode edits, copies, adds and deletes reports and groups.
''' </summary>
Public Class ReportTreesControl

    Public Sub New()
        ' This runs before InitializeComponent, so the theme is in place when the XAML content is
        ' built.
        ThemeSelector.ApplyTheme(Me, ReportServerManager.StyleTemplateNr)
        InitializeComponent()
    End Sub

    ''' <summary>True: the tree lists the favourite reports only.</summary>
    Public Property ShowFavorites As Boolean

    Private ReadOnly Property Manager As ReportServerManager
        Get
            Return TryCast(DataContext, ReportServerManager)
        End Get
    End Property

    Private ReadOnly Property SelectedNode As IReportTreeNode
        Get
            Return TryCast(tvMain.SelectedItem, IReportTreeNode)
        End Get
    End Property

    ''' <summary>The selected group, the selected report's group otherwise.</summary>
    Private ReadOnly Property SelectedGroup As ReportTree
        Get
            Dim rep = TryCast(SelectedNode, Report)
            ' A report yields its group and a group yields itself; with nothing selected the
            ' result is Nothing, and the New report and New group commands then do nothing.
            Return If(rep Is Nothing, TryCast(SelectedNode, ReportTree), rep.ReportTree)
        End Get
    End Property

    ''' <summary>Loads the report server's data again (e.g. after an import), creates its views and shows it.</summary>
    Public Sub RefreshTree()
        If Manager Is Nothing Then Return
        ' The order matters: data is reloaded first, the SQL views are recreated from it, and only
        ' then is the tree rebuilt.
        Manager.ReloadAllData()
        Manager.Views.CreateSqlViews()
        ShowNodes()
    End Sub

    Private Sub ShowNodes()
        ' The search panel is hidden in favourites mode, where the tree holds a flat list instead
        ' of groups.
        pnlSearch.Visibility = If(ShowFavorites, Visibility.Collapsed, Visibility.Visible)
        If Manager Is Nothing Then
            tvMain.ItemsSource = Nothing
        ElseIf ShowFavorites Then
            ' The favourites list is rebuilt as a new, name-sorted list on each call, so changes
            ' to favourites show only after ShowNodes runs again.
            tvMain.ItemsSource = Manager.Reports.Where(Function(rep) rep.IsFavorite).OrderBy(Function(rep) rep.DisplayName).ToList()
        Else
            ' The nodes are reset before binding, so the tree reflects the manager's current
            ' groups and reports.
            Manager.ResetNodes()
            tvMain.ItemsSource = Manager.Nodes
        End If
    End Sub

    Private Sub ReportTreesControl_DataContextChanged(sender As Object, e As DependencyPropertyChangedEventArgs) Handles Me.DataContextChanged
        ' Any new DataContext rebuilds the tree; a context that is not a ReportServerManager
        ' empties it.
        ShowNodes()
    End Sub

#Region "Search"

    Private Sub cmdFindNext_Click(sender As Object, e As RoutedEventArgs) Handles cmdFindNext.Click
        SelectNode(Manager.FindNext())
    End Sub

    Private Sub cmdFindPrev_Click(sender As Object, e As RoutedEventArgs) Handles cmdFindPrev.Click
        SelectNode(Manager.FindPrev())
    End Sub

    ''' <summary>Expands the groups down to the node and selects it.</summary>
    Private Sub SelectNode(node As IReportTreeNode)
        If node Is Nothing Then Return
        Dim path As New List(Of Object) From {node}
        ' For a report the walk starts at its group; for a group it starts at the parent found by
        ' ParentNodeKey.
        Dim grp As ReportTree = If(TypeOf node Is Report, DirectCast(node, Report).ReportTree, Manager.ReportTrees.FindItem("Key", DirectCast(node, ReportTree).ParentNodeKey))
        Do While grp IsNot Nothing
            ' Groups are inserted at the front, so for a report in group B under group A the path
            ' becomes A, B, report; the loop ends when a parent key finds no group.
            path.Insert(0, grp)
            grp = Manager.ReportTrees.FindItem("Key", grp.ParentNodeKey)
        Loop
        Dim parent As ItemsControl = tvMain
        For Each item In path
            ' Containers exist only for generated levels, so each level is looked up through
            ' FindNodeInTree's bound object, expanded, and laid out before its children can be
            ' found.
            Dim container = TryCast(parent.ItemContainerGenerator.ContainerFromItem(Manager.FindNodeInTree(DirectCast(item, IReportTreeNode))), TreeViewItem)
            ' If any level has no container, for example a node that is not in the current
            ' ItemsSource, the method stops without selecting anything.
            If container Is Nothing Then Return
            container.IsExpanded = True
            container.UpdateLayout()
            parent = container
        Next
        ' The path ends with the node itself, so parent is now the node's own TreeViewItem.
        DirectCast(parent, TreeViewItem).IsSelected = True
        parent.BringIntoView()
    End Sub

#End Region

#Region "Reports"

    Private Sub tvMain_MouseDoubleClick(sender As Object, e As Input.MouseButtonEventArgs) Handles tvMain.MouseDoubleClick
        OpenReport(TryCast(SelectedNode, Report))
    End Sub

    Private Sub mnuOpen_Click(sender As Object, e As RoutedEventArgs) Handles mnuOpen.Click
        OpenReport(TryCast(SelectedNode, Report))
    End Sub

    ''' <summary>Opens the parameter dialog of a report, unless its definition has errors.</summary>
    Private Sub OpenReport(rep As Report)
        If rep Is Nothing Then Return
        Dim win As New ReportParameterWindow With {.Title = rep.DisplayName, .Owner = Window.GetWindow(Me), .DataContext = rep}
        ' A dialog whose initialization reported errors is built but never shown.
        If Not win.HasInitError Then win.Show()
    End Sub

    Private Sub mnuAddToFav_Click(sender As Object, e As RoutedEventArgs) Handles mnuAddToFav.Click
        Dim rep = TryCast(SelectedNode, Report)
        ' A report already marked as a favourite is not added again.
        If rep Is Nothing OrElse rep.IsFavorite Then Return
        Dim fav As Favorite = Manager.Favorites.AddNew()
        fav.ReportKey = rep.Key
        fav.UserName = Manager.CurrentUser
        Manager.Favorites.Save(False)
        ' Only the favourites view lists favourites, so the tree is rebuilt only in that mode.
        If ShowFavorites Then ShowNodes()
    End Sub

    Private Sub mnuRemoveFromFav_Click(sender As Object, e As RoutedEventArgs) Handles mnuRemoveFromFav.Click
        Dim rep = TryCast(SelectedNode, Report)
        If rep Is Nothing OrElse Not rep.IsFavorite Then Return
        Manager.Favorites.Remove(Manager.Favorites.FindFavorite(rep.Key))
        Manager.Favorites.Save(False)
        If ShowFavorites Then ShowNodes()
    End Sub

    Private Async Sub mnuExport_Click(sender As Object, e As RoutedEventArgs) Handles mnuExport.Click
        ' With no report or group selected, neither branch runs and nothing is exported.
        Dim export As New ExportData(Manager)
        If TypeOf SelectedNode Is Report Then
            Await export.ExportAsync(DirectCast(SelectedNode, Report), Window.GetWindow(Me))
        ElseIf TypeOf SelectedNode Is ReportTree Then
            Await export.ExportAsync(DirectCast(SelectedNode, ReportTree), Window.GetWindow(Me))
        End If
    End Sub

    Private Async Sub mnuImport_Click(sender As Object, e As RoutedEventArgs) Handles mnuImport.Click
        Dim import As New ImportData(Manager)
        Dim done As Boolean
        If TypeOf SelectedNode Is Report Then
            done = Await import.ImportAsync(DirectCast(SelectedNode, Report), Window.GetWindow(Me))
        ElseIf TypeOf SelectedNode Is ReportTree Then
            done = Await import.ImportAsync(DirectCast(SelectedNode, ReportTree), Window.GetWindow(Me))
        End If
        ' The full reload runs only when the import reports that it completed.
        If done Then RefreshTree()
    End Sub

#End Region

#Region "Admin mode"

    Private Sub mnuDefinition_Click(sender As Object, e As RoutedEventArgs) Handles mnuDefinition.Click
        EditReport(TryCast(SelectedNode, Report))
    End Sub

    Private Sub EditReport(rep As Report)
        If rep Is Nothing Then Return
        Dim win As New ReportDefinitionWindow With {.Title = rep.DisplayName, .Owner = Window.GetWindow(Me), .DataContext = rep}
        win.ShowDialog()
        ' The tree is rebuilt after the dialog closes, whatever the user did in it.
        ShowNodes()
    End Sub

    Private Sub mnuNewReport_Click(sender As Object, e As RoutedEventArgs) Handles mnuNewReport.Click
        If SelectedGroup Is Nothing Then Return
        ' The new report joins the selected group, or the selected report's group, and is named by
        ' the placeholder text until the definition dialog changes it.
        Dim rep As Report = SelectedGroup.Reports.AddNew()
        rep.RptNameD = RptSrvUIStrings.MnuGrpNewReport
        EditReport(rep)
    End Sub

    Private Sub mnuNewGroup_Click(sender As Object, e As RoutedEventArgs) Handles mnuNewGroup.Click
        If SelectedGroup Is Nothing Then Return
        Dim grp As ReportTree = SelectedGroup.ReportTrees.AddNew()
        grp.NodeNbr = Manager.GetNextNodeNbr()
        grp.NodeDescD = RptSrvUIStrings.MnuGrpNewGroup
        ' The new group is saved at once, and the tree is rebuilt only when that save succeeds.
        If grp.Save() Then ShowNodes()
    End Sub

    ''' <summary>
    ''' Copies the selected report with its parameters, sort fields, tables, texts and views under
    ''' the names and the file name entered in ReportCopyInputNameWindow, and copies its file.
    ''' </summary>
    Private Sub mnuCopy_Click(sender As Object, e As RoutedEventArgs) Handles mnuCopy.Click
        Dim source = TryCast(SelectedNode, Report)
        If source Is Nothing Then Return
        Dim copy = source.ShallowCopy(Of Report)()
        ' The copy is added to the source's group before the dialog so that it can be edited
        ' there; Cancel undoes it when the dialog is not confirmed.
        source.ReportTree.Reports.Add(copy)
        Dim win As New ReportCopyInputNameWindow With {.Owner = Window.GetWindow(Me), .DataContext = copy}
        If Not win.ShowDialog().GetValueOrDefault() Then
            copy.Cancel()
            Return
        End If
        ' The report file is copied to the path derived from the entered file name and overwrites
        ' any existing file; this is skipped for NoReport entries and missing files.
        If Not source.NoReport AndAlso File.Exists(source.ReportPath) Then File.Copy(source.ReportPath, copy.ReportPath, True)
        ' Each collection is snapshotted with ToList, and every copied child gets its new parent's
        ' key, so parameters, details and selections form a chain under the copy across three
        ' levels.
        For Each par In source.Parameters.ToList()
            Dim parCopy = par.ShallowCopy(Of Parameter)()
            copy.Parameters.Add(parCopy)
            parCopy.ReportKey = copy.Key
            For Each det In par.ParameterDetails.ToList()
                Dim detCopy = det.ShallowCopy(Of ParameterDetail)()
                parCopy.ParameterDetails.Add(detCopy)
                detCopy.ParamKey = parCopy.Key
                For Each sel In det.ParamDetSelections.ToList()
                    Dim selCopy = sel.ShallowCopy(Of ParamDetSelection)()
                    detCopy.ParamDetSelections.Add(selCopy)
                    selCopy.ParamDetKey = detCopy.Key
                Next
            Next
        Next
        For Each sort In source.ReportSorts.ToList()
            ' Sort fields and tables get fresh rows carrying only the name, unlike the shallow
            ' copies made for the other children.
            copy.ReportSorts.AddNew().FieldName = sort.FieldName
        Next
        For Each tbl In source.Tables.ToList()
            copy.Tables.AddNew().TableName = tbl.TableName
        Next
        For Each txt In source.TextVars.ToList()
            Dim txtCopy = txt.ShallowCopy(Of TextVar)()
            copy.TextVars.Add(txtCopy)
            txtCopy.ReportKey = copy.Key
        Next
        For Each view In source.Views.ToList()
            Dim viewCopy = view.ShallowCopy(Of View)()
            copy.Views.Add(viewCopy)
            viewCopy.ReportKey = copy.Key
        Next
        ' The tree is refreshed only when saving the copy succeeds.
        If copy.Save() Then ShowNodes()
    End Sub

    Private Sub mnuDelete_Click(sender As Object, e As RoutedEventArgs) Handles mnuDelete.Click
        Dim node = SelectedNode
        ' The root is never deleted, and the confirmation defaults to No, so only an explicit Yes
        ' continues.
        If node Is Nothing OrElse node.IsRoot OrElse MessageBox.Show(String.Format(RptSrvUIStrings.MsgQstnSureDeleteFilePermanently, node.DisplayName), UIHelper.GetWindowTitle(Me), MessageBoxButton.YesNo, MessageBoxImage.Question, MessageBoxResult.No) <> MessageBoxResult.Yes Then Return
        Dim grp = TryCast(node, ReportTree)
        ' A group that still has child nodes is left untouched without any message.
        If grp IsNot Nothing AndAlso grp.Nodes.Count > 0 Then Return
        Dim row As Ixtelix.Data.IDataRowObject = DirectCast(node, Ixtelix.Data.IDataRowObject)
        ' The row is deleted and then the collection matching its type is saved, and the tree is
        ' rebuilt only when both steps succeed.
        If row.Delete() AndAlso If(grp Is Nothing, Manager.Reports.Save(False), Manager.ReportTrees.Save(False)) Then ShowNodes()
    End Sub

#End Region

End Class
