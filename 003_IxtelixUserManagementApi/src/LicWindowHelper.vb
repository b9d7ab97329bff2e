' Finds window types in UI assemblies, creates an instance of each, and walks its content to build
' a tree of UIObject nodes per window, which is then flattened into AccessInfo entries on one
' LicWindow per window. GetAssemblies picks assemblies by name and loads matching UI.*.dll files
' from the base directory. GetWindows creates every Window subclass and orders the instances by
' the number at the start of their Tag. GetChildren recurses through controls, using
' GetInheritedType to decide whether an element becomes a node, has its items expanded, or is a
' layout container that is passed through. UIObject.Sort_Order is shared state that is reset
' before each window.
Imports System.Reflection
Imports System.IO
Imports System.Windows
Imports System.Windows.Controls
Imports System.Windows.Documents
Imports Ixtelix.Windows.Controls
Imports Ixtelix.Windows.Interfaces
Imports Ixtelix.Windows.Controls.Core
Imports System.Windows.Controls.Primitives
Imports System.Windows.Controls.Ribbon
Imports System.Collections.ObjectModel

Public Module LicWindowHelper
    ''' <summary>
    ''' Produces one LicWindow per created window, in the order GetWindows sorted them, each
    ''' carrying one AccessInfo per node of that window's UIObject tree.
    ''' </summary>
    Friend Function CreateLicWindows(ByVal AccessInfoManager As AccessInfoManager) As IEnumerable(Of LicWindow)
        Dim rVal As New Collection(Of LicWindow)
        For Each wind As Window In GetWindows()
            ' Sort_Order is shared by all UIObjects, so it is reset before each window's tree is
            ' built; without the reset, values would carry over from the previous window.
            UIObject.Sort_Order = 0
            Dim LicWindow As New LicWindow(AccessInfoManager)
            LicWindow.WinName = wind.GetType().Name
            LicWindow.Tag = wind.Tag
            LicWindow.UIWindow = wind
            ' A title of zero or one character is treated as missing, and MenuName is used
            ' instead.
            If wind.Title.Length > 1 Then
                LicWindow.WinTitle = wind.Title
            Else
                LicWindow.WinTitle = LicWindow.MenuName
            End If

            ' Root node of the window's tree; it has no parent UIObject.
            Dim uiWind As New UIObject(LicWindow, Nothing, wind)

            GetChildren(wind, uiWind)

            ' GetAllObjectsInTree flattens the tree that GetChildren has just filled, so the order
            ' of these two steps matters.
            For Each itm As UIObject In UIObject.GetAllObjectsInTree(uiWind)
                LicWindow.AccessInfos.Add(New AccessInfo(itm))
            Next

            rVal.Add(LicWindow)
        Next
        Return rVal
    End Function

    ''' <summary>
    ''' Keeps loaded assemblies whose full name contains "UI." or the product type name, but drops
    ''' the product's ".Dal" assembly. For a product type Foo, "Foo.Core" is kept and "Foo.Dal" is
    ''' not. UI.*.dll files in the base directory that are not loaded yet are then loaded and
    ''' appended.
    ''' </summary>
    Friend Function GetAssemblies() As List(Of Assembly)
        Dim assemblies() As Reflection.Assembly = AppDomain.CurrentDomain.GetAssemblies()
        Dim rVal As List(Of Reflection.Assembly) = assemblies.Where(Function(itm)
                                                                        Return itm.FullName.Contains("UI.") OrElse
                                                                           (itm.FullName.Contains(UserMngmtManager.Instance.ProductType.ToString()) AndAlso
                                                                           Not itm.FullName.Contains(UserMngmtManager.Instance.ProductType.ToString() & ".Dal"))
                                                                    End Function).ToList
        Try
            'find other assemblies not loaded into AppDomain
            Dim miss = From itm In rVal Where Not itm.IsDynamic Select itm.Location
            'for each one found in dir path
            For Each item In Directory.GetFiles(AppDomain.CurrentDomain.BaseDirectory, "UI.*.dll").Where(
                Function(itm As String) Not miss.Contains(itm, StringComparer.InvariantCultureIgnoreCase)).ToList()
                'try to add it into AppDomain and the list
                Try
                    ' A file that fails to load is traced and skipped, and the rest are still
                    ' tried.
                    rVal.Add(AppDomain.CurrentDomain.Load(AssemblyName.GetAssemblyName(item)))
                Catch ex As Exception
                    Trace.WriteLine(ex.Message)
                End Try
            Next
        Catch ex As Exception
            ' If enumerating the directory fails, the assemblies gathered so far are still
            ' returned.
            Trace.WriteLine(ex.Message)
        End Try

        Return rVal
    End Function

    ''' <summary>
    ''' Creates one instance of every type deriving from Window in the selected assemblies, not
    ''' Window itself, and returns them sorted.
    ''' </summary>
    Private Function GetWindows() As List(Of Window)
        Dim types As List(Of Reflection.Assembly) = GetAssemblies()
        If types Is Nothing Then Return Nothing
        Dim rVal As New List(Of Window)
        For Each ass As Assembly In types
            Dim windowTypes = ass.GetTypes.Where(Function(type As Type) type.IsSubclassOf(GetType(Window)))

            For Each wtp As Type In windowTypes
                Try
                    ' CreateInstance uses the parameterless constructor; a window that throws is
                    ' traced and left out.
                    rVal.Add(ass.CreateInstance(wtp.FullName))
                Catch ex As Exception
                    Trace.WriteLine($"Error creating an instance of {wtp.FullName}", ex.Message)
                End Try
            Next
        Next

        ' Tags are expected to look like "n|…", and only the integer before the first "|" is
        ' compared. Windows without a Tag go after tagged ones. For example, "2|a" comes before
        ' "10|b" because 2 < 10 numerically. List.Sort is not stable, so windows with equal or
        ' missing numbers have no fixed relative order.
        rVal.Sort(Function(x As Window, y As Window)
                      If x.Tag Is Nothing AndAlso y.Tag Is Nothing Then Return 0
                      If x.Tag Is Nothing Then Return Int32.MaxValue
                      If y.Tag Is Nothing Then Return Int32.MinValue
                      Return CInt(x.Tag.ToString().Split("|"c).First()).CompareTo(CInt(y.Tag.ToString().Split("|"c).First()))
                  End Function)
        Return rVal
    End Function

    ''' <summary>
    ''' Adds UIObject nodes under ParentUIObj for the permission-relevant controls inside Parent. It
    ''' recurses into menus, tabs and ribbon tabs, and flattens layout containers so their contents
    ''' attach to the same parent node.
    ''' </summary>
    Public Sub GetChildren(Parent As FrameworkElement, ParentUIObj As UIObject, Optional ParentControl As DependencyObject = Nothing)
        Dim resultChildren As New List(Of Object)
        ' For MainControl subclasses, the children come from its three content slots. The
        ' MainControl gets its own node, but those children are still attached to ParentUIObj, not
        ' to that node.
        If Parent.GetType().IsSubclassOf(GetType(MainControl)) Then
            resultChildren = GetChilderen(Parent)
            Dim manco As New UIObject(ParentUIObj.ParentWindow, ParentUIObj, Parent)
            ParentUIObj.Children.Add(manco)
        Else
            ' UserControls also add context menus held in their ContextMenu property, resources
            ' and style setters, since these are not logical children.
            If Parent.GetType().IsSubclassOf(GetType(UserControl)) Then
                resultChildren.AddRange(UCGetChilderen(DirectCast(Parent, UserControl)))
            End If

            ' Exact-type match only, so subclasses of EntityDataGridWithDgMngr do not get their
            ' resource context menus collected here.
            If Parent.GetType() Is GetType(EntityDataGridWithDgMngr) Then
                resultChildren.AddRange(EntityDGGetChilderen(DirectCast(Parent, EntityDataGridWithDgMngr)))
            End If

            ' Logical children can include plain objects such as strings, so only
            ' DependencyObjects are kept.
            resultChildren.AddRange(
                LogicalTreeHelper.GetChildren(Parent).Cast(Of Object).Where(
                    Function(itm As Object)
                        Return itm.GetType().IsSubclassOf(GetType(DependencyObject)) _
                            OrElse itm.GetType() Is GetType(DependencyObject)
                    End Function).[Select](Function(itm As Object) itm).ToList())
        End If

        ' Only FrameworkElement subclasses are visited, and every other collected object is
        ' ignored.
        For Each OtherElement As FrameworkElement In resultChildren.Where(Function(itm As Object) itm.GetType().IsSubclassOf(GetType(FrameworkElement)))
            ' Nothing is returned for types not listed in GetInheritedType. These fall into the
            ' leaf branch below.
            Dim otherTyp = GetInheritedType(OtherElement.GetType())
            ' Buttons become leaf nodes with no recursion.
            If otherTyp Is GetType(ImageButton) OrElse
                    otherTyp Is GetType(Button) OrElse
                    otherTyp Is GetType(ToggleButton) Then
                ParentUIObj.Children.Add(New UIObject(ParentUIObj.ParentWindow, ParentUIObj, OtherElement))
            ElseIf otherTyp Is GetType(ContextMenu) Then
                Dim ctxMnu As ContextMenu = DirectCast(OtherElement, ContextMenu)
                ' Each MenuItem becomes a node and is recursed so submenus nest under it.
                ' Separators and other non-MenuItem entries are skipped.
                For Each itm In ctxMnu.Items
                    If TypeOf itm Is MenuItem Then
                        Dim mni As MenuItem = DirectCast(itm, MenuItem)
                        Dim meni As New UIObject(ParentUIObj.ParentWindow, ParentUIObj, mni)
                        GetChildren(mni, meni, ParentControl)
                        ParentUIObj.Children.Add(meni)
                    End If
                Next
            ElseIf otherTyp Is GetType(TabControl) Then
                ' Each tab becomes a node and its content is walked beneath it.
                For Each itm As TabItem In DirectCast(OtherElement, TabControl).Items
                    Dim duiObj = New UIObject(ParentUIObj.ParentWindow, ParentUIObj, itm)
                    GetChildren(itm, duiObj, ParentControl)
                    ParentUIObj.Children.Add(duiObj)
                Next
            ElseIf otherTyp Is GetType(RibbonTab) Then
                Dim rtt = DirectCast(OtherElement, RibbonTab)
                ' Each ribbon tab item, such as a group, becomes a node and is recursed.
                For Each itm In rtt.Items
                    Dim request = CType(itm, FrameworkElement)
                    Dim duiObj = New UIObject(ParentUIObj.ParentWindow, ParentUIObj, request)
                    GetChildren(request, duiObj, ParentControl)
                    ParentUIObj.Children.Add(duiObj)
                Next
            ElseIf otherTyp IsNot GetType(Panel) AndAlso
                    otherTyp IsNot GetType(UserControl) AndAlso
                    otherTyp IsNot GetType(MainControl) AndAlso
                    otherTyp IsNot GetType(Grid) AndAlso
                    otherTyp IsNot GetType(StackPanel) AndAlso
                    otherTyp IsNot GetType(Border) AndAlso
                    otherTyp IsNot GetType(HeaderedContentControl) AndAlso
                    otherTyp IsNot GetType(ScrollViewer) AndAlso
                    otherTyp IsNot GetType(Ribbon) AndAlso
                    otherTyp IsNot GetType(EntityDataGridWithDgMngr) Then
                ParentUIObj.Children.Add(New UIObject(ParentUIObj.ParentWindow, ParentUIObj, OtherElement))
            Else
                ' Containers get no node of their own; their children attach to the current
                ' ParentUIObj, which flattens layout nesting.
                GetChildren(OtherElement, ParentUIObj)
            End If
        Next
    End Sub

    ''' <summary>
    ''' Walks up the logical Parent chain to the nearest MainControl or UserControl subclass. It
    ''' returns Nothing when the chain ends or reaches a parent that is not a FrameworkElement.
    ''' </summary>
    Friend Function ParentControl(current As FrameworkElement) As FrameworkElement
        Dim par As FrameworkElement = TryCast(current.Parent, FrameworkElement)
        If par Is Nothing Then Return Nothing
        If par.GetType().IsSubclassOf(GetType(MainControl)) OrElse
            par.GetType().IsSubclassOf(GetType(UserControl)) Then
            Return par
        End If
        Return ParentControl(par)
    End Function

    ''' <summary>
    ''' Maps a type to the first listed base type it is or derives from, so the order of checks
    ''' decides the result. For example, a class derived from StackPanel maps to StackPanel, not
    ''' Panel, because StackPanel is tested first. Unlisted types such as TextBox give Nothing.
    ''' </summary>
    Friend Function GetInheritedType(typ As Type) As Type
        If typ Is GetType(Window) OrElse typ.IsSubclassOf(GetType(Window)) Then
            Return GetType(Window)
        ElseIf typ Is GetType(TabControl) OrElse typ.IsSubclassOf(GetType(TabControl)) Then
            Return GetType(TabControl)
        ElseIf typ Is GetType(TabItem) OrElse typ.IsSubclassOf(GetType(TabItem)) Then
            Return GetType(TabItem)
        ElseIf typ Is GetType(ContextMenu) OrElse typ.IsSubclassOf(GetType(ContextMenu)) Then
            Return GetType(ContextMenu)
        ElseIf typ Is GetType(MenuItem) OrElse typ.IsSubclassOf(GetType(MenuItem)) Then
            Return GetType(MenuItem)
        ElseIf typ Is GetType(ImageButton) OrElse typ.IsSubclassOf(GetType(ImageButton)) Then
            Return GetType(ImageButton)
        ElseIf typ Is GetType(Button) OrElse typ.IsSubclassOf(GetType(Button)) Then
            Return GetType(Button)
        ElseIf typ Is GetType(ToggleButton) OrElse typ.IsSubclassOf(GetType(ToggleButton)) Then
            Return GetType(ToggleButton)
        ElseIf typ Is GetType(Ribbon) OrElse typ.IsSubclassOf(GetType(Ribbon)) Then
            Return GetType(Ribbon)
        ElseIf typ Is GetType(RibbonTab) OrElse typ.IsSubclassOf(GetType(RibbonTab)) Then
            Return GetType(RibbonTab)
        ElseIf typ Is GetType(RibbonGroup) OrElse typ.IsSubclassOf(GetType(RibbonGroup)) Then
            Return GetType(RibbonGroup)
        ElseIf typ Is GetType(Grid) OrElse typ.IsSubclassOf(GetType(Grid)) Then
            Return GetType(Grid)
        ElseIf typ Is GetType(ScrollViewer) OrElse typ.IsSubclassOf(GetType(ScrollViewer)) Then
            Return GetType(ScrollViewer)
        ElseIf typ Is GetType(StackPanel) OrElse typ.IsSubclassOf(GetType(StackPanel)) Then
            Return GetType(StackPanel)
        ElseIf typ Is GetType(HeaderedContentControl) OrElse typ.IsSubclassOf(GetType(HeaderedContentControl)) Then
            Return GetType(HeaderedContentControl)
        ElseIf typ Is GetType(EntityDataGridWithDgMngr) OrElse typ.IsSubclassOf(GetType(EntityDataGridWithDgMngr)) Then
            Return GetType(EntityDataGridWithDgMngr)
        ElseIf typ Is GetType(Border) OrElse typ.IsSubclassOf(GetType(Border)) Then
            Return GetType(Border)
        ElseIf typ Is GetType(MainControl) OrElse typ.IsSubclassOf(GetType(MainControl)) Then
            Return GetType(MainControl)
        ElseIf typ Is GetType(UserControl) OrElse typ.IsSubclassOf(GetType(UserControl)) Then
            Return GetType(UserControl)
        ElseIf typ Is GetType(Panel) OrElse typ.IsSubclassOf(GetType(Panel)) Then
            Return GetType(Panel)
        Else
            Return Nothing
        End If
    End Function

    ''' <summary>
    ''' Gathers MainControl's button, footer and main content slots, skipping empty ones.
    ''' </summary>
    Private Function GetChilderen(ByVal mainCtrl As MainControl) As List(Of Object)
        Dim rVal As New List(Of Object)
        If mainCtrl.ButtonContent IsNot Nothing Then
            rVal.Add(mainCtrl.ButtonContent)
        End If
        If mainCtrl.ButtonFootContent IsNot Nothing Then
            rVal.Add(mainCtrl.ButtonFootContent)
        End If
        If mainCtrl.Content IsNot Nothing Then
            rVal.Add(mainCtrl.Content)
        End If
        Return rVal
    End Function

    ''' <summary>
    ''' Depth-first search for the first child whose exact type is TextBlock, descending into nested
    ''' panels. If none is found, it returns "".
    ''' </summary>
    Friend Function GetFirstText(ByVal Panel As Panel) As String
        Dim rVal As String = ""
        For Each ctrl As Object In Panel.Children
            If ctrl.GetType() Is GetType(TextBlock) Then
                rVal = GetText(ctrl)
                ' A direct TextBlock ends the search even if its text is empty. A nested panel
                ' that yields "" lets the search go on to the next sibling.
                Return rVal
            ElseIf ctrl.GetType.IsSubclassOf(GetType(Panel)) Then
                rVal = GetFirstText(ctrl)
                If Not String.IsNullOrEmpty(rVal) Then Return rVal
            End If
        Next
        Return rVal
    End Function

    ''' <summary>
    ''' Uses Text when it is non-empty; otherwise it falls back to the text of the first Run inline,
    ''' or "" if there is none.
    ''' </summary>
    Private Function GetText(txb As TextBlock) As String
        Dim rval As String = ""
        If String.IsNullOrEmpty(txb.Text) Then
            Dim runs = txb.Inlines.OfType(Of Run)()
            If runs.Count > 0 Then
                rval = runs.FirstOrDefault().Text
            End If
        Else
            rval = txb.Text
        End If
        Return rval
    End Function

    ''' <summary>
    ''' Collects context menus that the logical tree does not expose: the ContextMenu property,
    ''' ContextMenu resources, and context menus set through Style setters in resources.
    ''' </summary>
    Private Function UCGetChilderen(UserCtrl As UserControl) As List(Of Object)
        Dim rVal As New List(Of Object)
        If UserCtrl.ContextMenu IsNot Nothing Then
            rVal.Add(UserCtrl.ContextMenu)
        End If
        If UserCtrl.Resources IsNot Nothing Then
            For Each resource As Object In UserCtrl.Resources.Values
                If TypeOf resource Is ContextMenu Then rVal.Add(resource)
                If TypeOf resource Is Style Then ExploreStyleSetters(resource, rVal)
            Next
        End If
        Return rVal
    End Function

    ''' <summary>
    ''' Only ContextMenu resources are collected here; styles are not searched.
    ''' </summary>
    Public Function EntityDGGetChilderen(entityDataGrid As EntityDataGridWithDgMngr) As List(Of Object)
        Dim rVal As New List(Of Object)
        If entityDataGrid.Resources IsNot Nothing Then
            For Each resource As Object In entityDataGrid.Resources.Values
                If TypeOf resource Is ContextMenu Then rVal.Add(resource)
            Next
        End If
        Return rVal
    End Function


    ''' <summary>
    ''' Appends every ContextMenu found as a setter value, and recurses into setter values that are
    ''' themselves Styles. Only Setter entries of Setters are read.
    ''' </summary>
    Private Sub ExploreStyleSetters(style As Style, result As List(Of Object))
        For Each itm As Object In style.Setters
            If TypeOf itm Is Setter Then
                Dim sttr As Setter = itm
                Dim val As Object = sttr.Value
                If TypeOf val Is ContextMenu Then result.Add(val)
                If TypeOf val Is Style Then
                    ExploreStyleSetters(val, result)
                End If
            End If
        Next
    End Sub

End Module
