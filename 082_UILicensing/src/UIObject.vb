' Wraps one WPF element of a licensed window as a tree node. Each node records a caption, the
' control's Name, a kind (button, tab, menu item or window) and an enclosing control found by
' LicWindowHelper. Each node keeps a link to its LicWindow, its parent node and a child list that
' callers fill, and GetAllObjectsInTree flattens the tree. ObjId joins names from the window root
' downward, so each chain must end in a Window node. A shared counter gives each node a SortOrder
' in creation order.
Imports System.Windows
Imports System.Windows.Controls
Imports System.Windows.Controls.Primitives
Imports System.Text

Public Class UIObject
    Private _ParentWindow As LicWindow
    Private _UIElement As FrameworkElement
    Private _Name As String
    Private _ObjName As String
    Private _ObjType As UIObjType
    Private _ParentControl As FrameworkElement
    Private _Children As New List(Of UIObject)
    Private _Parent As UIObject
    Private _SortOrder As Integer
    ''' <summary>
    ''' This counter is shared by all instances and is never reset in this class, so SortOrder
    ''' numbers keep rising across every window built in the process.
    ''' </summary>
    Friend Shared Sort_Order As Integer = 0
    Public Sub New(ParentWindow As LicWindow, Parent As UIObject, UIElement As FrameworkElement)
        _ParentWindow = ParentWindow
        _Parent = Parent
        _UIElement = UIElement
        ' The resolved type is compared for an exact match. An element that fits no branch keeps
        ' Nothing names, no ParentControl and the enum's default ObjType.
        Dim type As Type = LicWindowHelper.GetInheritedType(UIElement.GetType())
        If type = GetType(Ixtelix.Windows.Controls.Core.ImageButton) Then
            Dim btn As Ixtelix.Windows.Controls.Core.ImageButton = CType(UIElement, Ixtelix.Windows.Controls.Core.ImageButton)
            _Name = If(String.IsNullOrEmpty(btn.Text), "NullContent", btn.Text)
            _ObjName = btn.Name
            _ObjType = UIObjType.Button
            _ParentControl = LicWindowHelper.ParentControl(btn)
        ElseIf type = GetType(Button) Then
            Dim btn As Button = CType(UIElement, Button)
            Dim objName As String = ""
            ' When Content is null, the null-conditional gives Nothing, so the Else branch runs
            ' and the name becomes "NullContent". When Content is a Panel subclass, the first text
            ' found inside it becomes the caption.
            If btn.Content?.GetType().IsSubclassOf(GetType(Panel)) Then
                objName = LicWindowHelper.GetFirstText(CType(btn.Content, Panel))
            Else
                objName = btn.Content?.ToString()
            End If
            _Name = If(String.IsNullOrEmpty(objName), "NullContent", objName)
            _ObjName = btn.Name
            _ObjType = UIObjType.Button
            _ParentControl = LicWindowHelper.ParentControl(btn)
        ElseIf type = GetType(TabItem) Then
            Dim tabItem As TabItem = CType(UIElement, TabItem)
            _Name = If(tabItem.Header Is Nothing, "NullHeader", tabItem.Header.ToString())
            _ObjName = tabItem.Name
            _ObjType = UIObjType.Tab
            _ParentControl = LicWindowHelper.ParentControl(tabItem)
        ElseIf type = GetType(MenuItem) Then
            Dim menuItem As MenuItem = CType(UIElement, MenuItem)
            _Name = If(menuItem.Header Is Nothing, "NullHeader", menuItem.Header.ToString())
            _ObjName = menuItem.Name
            _ObjType = UIObjType.MenuItem
            _ParentControl = LicWindowHelper.ParentControl(menuItem)
        ElseIf type = GetType(System.Windows.Window) Then
            Dim uiElementW As Window = CType(UIElement, Window)
            _Name = uiElementW.Title
            ' A window node takes its id from the LicWindow rather than from the element, and it
            ' has no ParentControl.
            _ObjName = ParentWindow.WinName
            _ObjType = UIObjType.Window
        End If
        Sort_Order += 1
        _SortOrder = Sort_Order
    End Sub
    Public ReadOnly Property ParentWindow() As LicWindow
        Get
            Return _ParentWindow
        End Get
    End Property
    Public ReadOnly Property UIElement() As FrameworkElement
        Get
            Return _UIElement
        End Get
    End Property
    Public ReadOnly Property Name() As String
        Get
            Return _Name
        End Get
    End Property
    Public ReadOnly Property ObjName() As String
        Get
            Return _ObjName
        End Get
    End Property
    Public ReadOnly Property ObjType() As UIObjType
        Get
            Return _ObjType
        End Get
    End Property
    Public ReadOnly Property ParentControl() As FrameworkElement
        Get
            Return _ParentControl
        End Get
    End Property
    Public ReadOnly Property Children() As List(Of UIObject)
        Get
            Return _Children
        End Get
    End Property
    Public ReadOnly Property Parent() As UIObject
        Get
            Return _Parent
        End Get
    End Property
    Public ReadOnly Property SortOrder() As Integer
        Get
            Return _SortOrder
        End Get
    End Property
    Public ReadOnly Property DisplayName() As String
        Get
            ' Einrücken
            Dim builder As New StringBuilder
            ' Three spaces are added per ancestor, so a button under a tab under the window
            ' displays as six spaces followed by "Save (B)".
            Dim p As UIObject = Parent
            While p IsNot Nothing
                builder.Append("   ")
                p = p.Parent
            End While
            builder.Append(ToString())
            Return builder.ToString()
        End Get
    End Property
    Public ReadOnly Property ObjId() As String
        Get
            If ObjType = UIObjType.Window Then
                Return ObjName
            Else
                ' Ids nest through every parent. For example, window "Main", tab "tabA" in a
                ' TabControl, and button "btnX" in a Grid give "Main.tabA.TabControl.btnX.Grid".
                Dim baseName As String = $"{Parent.ObjId}.{ObjName}"
                Return If(ParentControl Is Nothing, baseName, $"{baseName}.{ParentControl.GetType().Name}")
            End If
        End Get
    End Property
    ''' <summary>
    ''' Pre-order depth-first walk: each node is listed before all of its descendants, and children
    ''' keep their list order.
    ''' </summary>
    Friend Shared Function GetAllObjectsInTree(parent As UIObject) As IEnumerable(Of UIObject)
        Dim list As New List(Of UIObject)
        ' Parent aufnehmen
        list.Add(parent)
        For Each child As UIObject In parent.Children
            ' Child und alle Kinder aufnehmen
            list.AddRange(GetAllObjectsInTree(child))
        Next
        Return list
    End Function
    Public Overrides Function ToString() As String
        ' Only the first letter of the kind is shown: B for Button, T for Tab, M for MenuItem and
        ' W for Window.
        Return $"{Name} ({ObjType.ToString().First()})"
    End Function
End Class
