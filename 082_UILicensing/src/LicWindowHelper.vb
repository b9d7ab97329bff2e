' Builds licensing descriptions of the application's WPF windows by finding every Window subclass
' in loaded or on-disk UI assemblies. GetWindows creates one instance of each window type and
' orders them by the number at the start of their Tag. CreateLicWindows then turns each window
' into a UIObject tree through GetChildren. GetChildren keeps buttons, context-menu items and tab
' items as nodes and passes through panels and user controls, using GetInheritedType to sort each
' control into a base category. Every object in the tree gets one AccessInfo per AppType.
Imports System.Reflection
Imports System.Windows
Imports System.Windows.Controls
Imports System.Windows.Documents
Imports Ixtelix.ReportServer.UI
Imports Ixtelix.Windows.Controls
Imports Ixtelix.Windows.Controls.Core
Imports System.IO


Public Module LicWindowHelper

    Friend Function CreateLicWindows(AccessInfoManager As AccessInfoManager) As IEnumerable(Of LicWindow)
        Dim LicWindows As New ObjectModel.Collection(Of LicWindow)()

        Dim WinList = GetWindows()
        For Each win In WinList
            ' Sort_Order is a shared member of UIObject, so it is reset before each window's tree
            ' is built.
            UIObject.Sort_Order = 0
            Dim LicWindow As New LicWindow(AccessInfoManager)
            LicWindow.WinName = win.GetType.Name
            ' A window without a Tag gives Nothing here.
            LicWindow.Tag = CStr(win.Tag)

            ' The root node wraps the window itself and has no parent node.
            Dim tree As New UIObject(LicWindow, Nothing, win)
            GetChildren(win, tree)

            For Each obj In UIObject.GetAllObjectsInTree(tree)

                ' Each tree object gets two entries, so a tree of 5 objects adds 10 AccessInfos.
                LicWindow.AccessInfos.Add(New AccessInfo(obj, AppType.disposal))
                LicWindow.AccessInfos.Add(New AccessInfo(obj, AppType.Invocing_App))
            Next obj
            LicWindows.Add(LicWindow)
        Next win
        Return LicWindows
    End Function

    Private Function GetAssemblies() As List(Of Assembly)
        ' Starts from the assemblies already loaded whose full name contains "UI.".
        Dim AssemblyList = AppDomain.CurrentDomain.GetAssemblies.Where(Function(itm) itm.FullName.Contains("UI.")).ToList()
        'القراءة بشكل ديناميكي
        Try
            ' Dynamic assemblies have no file location, so they are left out before Location is
            ' read.
            Dim locations = AssemblyList.Where(Function(itm) Not itm.IsDynamic).Select(Function(itm) itm.Location)
            ' Keeps only files whose path matches no loaded assembly's location, ignoring case.
            Dim exclude As Func(Of String, Boolean) = Function(txt As String) Not locations.Contains(txt, StringComparer.InvariantCultureIgnoreCase)
            For Each file In IO.Directory.GetFiles(AppDomain.CurrentDomain.BaseDirectory, "UI.*.dll").Where(exclude).ToList
                Try
                    ' A file that fails to load is traced and skipped, and the remaining files are
                    ' still tried.
                    AssemblyList.Add(AppDomain.CurrentDomain.Load(AssemblyName.GetAssemblyName(file)))
                Catch ex As Exception
                    Trace.WriteLine(RptSrvUIStrings.ErrorWhenLoadingAssembly & ex.Message)
                End Try
            Next file
        Catch ex As Exception
            Trace.WriteLine(RptSrvUIStrings.ErrorWhenLoadingAssembly & ex.Message)
        End Try

        Return AssemblyList
    End Function

    Private Function GetWindows() As List(Of Window)
        Dim WinList As List(Of Window)
        Dim AssemblyList = GetAssemblies()

        If AssemblyList Is Nothing Then
            WinList = Nothing
        Else
            WinList = New List(Of Window)
            For Each assem In AssemblyList
                ' IsSubclassOf is strict, so only derived window types are taken and Window itself
                ' is not.
                Dim windowsList = assem.GetTypes.Where(Function(type As Type) type.IsSubclassOf(GetType(Window)))
                For Each WinTyp In windowsList
                    Try
                        ' The default constructor is used; a type that fails to construct is
                        ' traced and left out of the list.
                        WinList.Add(DirectCast(assem.CreateInstance(WinTyp.FullName), Window))
                    Catch ex As Exception
                        Trace.WriteLine($"Error creating an instance of {WinTyp.FullName}", ex.Message)
                    End Try
                Next WinTyp
            Next assem

            ' Orders by the integer before the first "|" in Tag, so "3|Orders" comes before
            ' "10|Setup". A window with no Tag sorts after the others. Any Tag that is present
            ' must start with an integer, because CInt is applied to that prefix.
            WinList.Sort(Function(x, y) If(x.Tag Is Nothing, Integer.MaxValue, If(y.Tag Is Nothing, Integer.MinValue, CInt(x.Tag.ToString.Split("|"c).First()).CompareTo(CInt(y.Tag.ToString.Split("|"c).First())))))

        End If

        Return WinList

    End Function

    ''' <summary>
    ''' Adds the qualifying descendants of Parent to ParentUIObj. Containers are walked through, so
    ''' their contents attach to the same node, while each tab item becomes its own node holding its
    ''' contents.
    ''' </summary>
    Friend Sub GetChildren(Parent As FrameworkElement, ParentUIObj As UIObject,
                        Optional ParentControl As DependencyObject = Nothing)
        Dim ChildrenList As New List(Of Object)()
        ' Subclasses of MainControl are read through their content slots instead of the logical
        ' tree.
        If Parent.GetType.IsSubclassOf(GetType(MainControl)) Then
            ChildrenList = GetChilderen(CType(Parent, MainControl))
        Else
            ' Drops logical children that are not dependency objects, such as plain text content.
            ChildrenList = LogicalTreeHelper.GetChildren(Parent).Cast(Of Object).Where(
            Function(itm)
                Return itm.GetType.IsSubclassOf(GetType(DependencyObject)) OrElse itm.GetType() = GetType(DependencyObject)
            End Function).ToList()
        End If

        For Each ChildElem As FrameworkElement In ChildrenList.Where(Function(itm) itm.GetType.IsSubclassOf(GetType(FrameworkElement)))
            Dim typ = GetInheritedType(ChildElem.GetType)

            ' Buttons without a Name are skipped.
            If typ = GetType(ImageButton) OrElse typ = GetType(Button) Then
                If Not String.IsNullOrEmpty(ChildElem.Name) Then
                    ParentUIObj.Children.Add(New UIObject(ParentUIObj.ParentWindow, ParentUIObj, ChildElem))
                End If
            ElseIf typ = GetType(ContextMenu) Then
                ' Every context-menu item is added, named or not, and each item must be a MenuItem
                ' for this cast.
                For Each CtxItm As MenuItem In CType(ChildElem, ContextMenu).Items
                    ParentUIObj.Children.Add(New UIObject(ParentUIObj.ParentWindow, ParentUIObj, CtxItm))
                Next CtxItm
            ElseIf typ = GetType(TabControl) Then
                For Each Itm As TabItem In CType(ChildElem, TabControl).Items
                    If Not String.IsNullOrEmpty(Itm.Name) Then
                        Dim TabUIObj = New UIObject(ParentUIObj.ParentWindow, ParentUIObj, Itm)
                        ' Recursing with TabUIObj nests the tab's contents under the tab rather
                        ' than under the window.
                        GetChildren(Itm, TabUIObj, ParentControl)
                        ParentUIObj.Children.Add(TabUIObj)
                    End If
                Next Itm
            ElseIf typ = GetType(Panel) OrElse typ = GetType(UserControl) OrElse typ = GetType(MainControl) Then
                GetChildren(ChildElem, ParentUIObj, Nothing)
            End If
        Next ChildElem
    End Sub

    ''' <summary>
    ''' Walks up the Parent chain to the nearest strict subclass of MainControl or UserControl. It
    ''' returns Nothing once a parent is missing or is not a FrameworkElement.
    ''' </summary>
    Friend Function ParentControl(current As FrameworkElement) As FrameworkElement
        Dim parent As FrameworkElement = TryCast(current.Parent, FrameworkElement)
        If parent Is Nothing Then
            Return Nothing
        ElseIf parent.GetType.IsSubclassOf(GetType(MainControl)) OrElse parent.GetType.IsSubclassOf(GetType(UserControl)) Then
            Return parent
        Else
            Return ParentControl(parent)
        End If
    End Function

    ''' <summary>
    ''' Checks run in the listed order and the first match wins. Any type outside these bases
    ''' returns Nothing, which GetChildren ignores.
    ''' </summary>
    Friend Function GetInheritedType(typ As Type) As Type
        If typ = GetType(Window) OrElse typ.IsSubclassOf(GetType(Window)) Then
            Return GetType(Window)
        ElseIf typ = GetType(TabItem) OrElse typ.IsSubclassOf(GetType(TabItem)) Then
            Return GetType(TabItem)
        ElseIf typ = GetType(MenuItem) OrElse typ.IsSubclassOf(GetType(MenuItem)) Then
            Return GetType(MenuItem)
        ElseIf typ = GetType(ImageButton) OrElse typ.IsSubclassOf(GetType(ImageButton)) Then
            Return GetType(ImageButton)
        ElseIf typ = GetType(Button) OrElse typ.IsSubclassOf(GetType(Button)) Then
            Return GetType(Button)
        ElseIf typ = GetType(TabControl) OrElse typ.IsSubclassOf(GetType(TabControl)) Then
            Return GetType(TabControl)
        ElseIf typ = GetType(ContextMenu) OrElse typ.IsSubclassOf(GetType(ContextMenu)) Then
            Return GetType(ContextMenu)
        ElseIf typ = GetType(MainControl) OrElse typ.IsSubclassOf(GetType(MainControl)) Then
            Return GetType(MainControl)
        ElseIf typ = GetType(UserControl) OrElse typ.IsSubclassOf(GetType(UserControl)) Then
            Return GetType(UserControl)
        ElseIf typ = GetType(Panel) OrElse typ.IsSubclassOf(GetType(Panel)) Then
            Return GetType(Panel)
        End If

        Return Nothing
    End Function

    ''' <summary>
    ''' Gathers ButtonContent, ButtonFootContent and Content in that order, skipping empty slots.
    ''' </summary>
    Private Function GetChilderen(mainCtrl As MainControl) As List(Of Object)
        Dim list = New List(Of Object)

        If mainCtrl.ButtonContent IsNot Nothing Then list.Add(mainCtrl.ButtonContent)
        If mainCtrl.ButtonFootContent IsNot Nothing Then list.Add(mainCtrl.ButtonFootContent)
        If mainCtrl.Content IsNot Nothing Then list.Add(mainCtrl.Content)

        Return list
    End Function

    ''' <summary>
    ''' Searches depth-first and returns the first text found. It only matches controls whose type
    ''' is exactly TextBlock. If a nested panel yields nothing, the search goes on to the next
    ''' child, and it returns an empty string when nothing is found.
    ''' </summary>
    Friend Function GetFirstText(Panel As Panel) As String
        Dim strText As String = ""
        For Each itm In Panel.Children
            If itm.GetType Is GetType(TextBlock) Then
                strText = GetText(CType(itm, TextBlock))
                Return strText
            ElseIf itm.GetType.IsSubclassOf(GetType(Panel)) Then
                strText = GetFirstText(CType(itm, Panel))
                If Not String.IsNullOrEmpty(strText) Then
                    Return strText
                End If
            End If
        Next
        Return strText
    End Function

    ''' <summary>
    ''' Prefers Text, falls back to the first Run inline, and returns an empty string when neither
    ''' is present.
    ''' </summary>
    Private Function GetText(txb As TextBlock) As String
        Dim s = ""
        If String.IsNullOrEmpty(txb.Text) Then
            Dim rns = txb.Inlines.OfType(Of Run)()
            If rns.Count > 0 Then s = rns.FirstOrDefault().Text
        Else
            s = txb.Text
        End If
        Return s
    End Function

End Module
