' Wraps one WPF element of a licensed window as a node in a tree used for access control. At
' construction it reads the element's label, control name and kind, plus its bound command name
' when there is one. Each node keeps its LicWindow, its parent node and a Children list that
' outside code fills. GetAllObjectsInTree flattens such a tree, and ObjId builds a dotted path up
' to the window node. When a command binding exists, GetViewModelName uses reflection to find a
' view model exposing a property with that command's name and captures its DisplayName attribute.
Imports Ixtelix.Windows.Controls.Core
Imports System.Windows
Imports System.Windows.Controls
Imports System.Windows.Controls.Primitives
Imports System.Windows.Data
Imports System.Text.RegularExpressions
Imports System.Reflection
Imports Ixtelix.Windows.Controls
Imports System.ComponentModel

Public Class UIObject

    ''' <summary>
    ''' Shared across all instances and bumped once per constructed node, so SortOrder records
    ''' creation order over the whole process rather than within one window or tree.
    ''' </summary>
    Friend Shared Sort_Order As Integer = 0
    Public Sub New(ByVal ParentWindow As LicWindow, ByVal Parent As UIObject, ByVal UIElement As FrameworkElement)
        MyBase.New()

        _ParentWindow = ParentWindow
        _Parent = Parent
        _UIElement = UIElement
        ' The branches below compare this resolved type by identity, so an element whose resolved
        ' type matches none of them becomes an Unknown node keeping only its Name.
        Dim UIType As Type = LicWindowHelper.GetInheritedType(UIElement.GetType)

        If UIType Is GetType(ImageButton) Then
            Dim oImageButton As ImageButton = CType(UIElement, ImageButton)
            ' Image content turns into its type name through ToString, so that text, like an empty
            ' one, leaves Name as Nothing.
            _Name = If(String.IsNullOrEmpty(oImageButton.Text) OrElse oImageButton.Text = "System.Windows.Controls.Image", Nothing, oImageButton.Text)
            _ObjName = oImageButton.Name
            _ObjType = UIObjType.Button
            _ParentControl = LicWindowHelper.ParentControl(oImageButton)
            ' Only the last dotted segment of the binding path is kept, e.g. "Main.SaveCommand"
            ' becomes "SaveCommand"; _Command must be set before GetViewModelName, which matches
            ' view model properties against it.
            Dim oBinding As BindingExpression = oImageButton.GetBindingExpression(ButtonBase.CommandProperty)
            If oBinding IsNot Nothing Then
                _Command = oBinding.ParentBinding.Path.Path
                Dim cmdNames As String() = Command.Split(New Char() {"."c})
                If cmdNames.Length > 1 Then
                    _Command = cmdNames(cmdNames.Length - 1)
                End If
                ' Resolves only when ParentWindow.UIWindow is already set on the LicWindow;
                ' otherwise ViewModelName stays Nothing.
                ViewModelName = GetViewModelName()
            End If

        ElseIf UIType Is GetType(System.Windows.Controls.Button) Then

            Dim oButton As System.Windows.Controls.Button = CType(UIElement, System.Windows.Controls.Button)
            Dim lblName As String = ""
            ' When the content is a Panel-derived container, the label is its first text as found
            ' by LicWindowHelper.GetFirstText; any other content falls back to ToString, and null
            ' content gives Nothing.
            If If(oButton.Content?.GetType?.IsSubclassOf(GetType(Panel)), False) Then
                lblName = LicWindowHelper.GetFirstText(CType(oButton.Content, Panel))
            Else
                lblName = oButton.Content?.ToString()
            End If

            _Name = If(String.IsNullOrEmpty(lblName) OrElse lblName = "System.Windows.Controls.Image", Nothing, lblName)
            _ObjName = oButton.Name
            _ObjType = UIObjType.Button
            _ParentControl = LicWindowHelper.ParentControl(oButton)
            Dim oBinding As BindingExpression = oButton.GetBindingExpression(ButtonBase.CommandProperty)
            If oBinding IsNot Nothing Then
                _Command = oBinding.ParentBinding.Path.Path
                Dim cmdNames As String() = Command.Split(New Char() {"."c})
                If cmdNames.Length > 1 Then
                    _Command = cmdNames(cmdNames.Length - 1)
                End If
                ViewModelName = GetViewModelName()
            End If

        ElseIf UIType Is GetType(System.Windows.Controls.TabItem) Then

            Dim oTabItem As System.Windows.Controls.TabItem = CType(UIElement, System.Windows.Controls.TabItem)
            _Name = If(oTabItem.Header Is Nothing OrElse oTabItem.Header.ToString() = "System.Windows.Controls.Image", Nothing, oTabItem.Header.ToString)
            _ObjName = oTabItem.Name
            _ObjType = UIObjType.Tab
            _ParentControl = LicWindowHelper.ParentControl(oTabItem)
            Dim oBinding As BindingExpression = oTabItem.GetBindingExpression(ButtonBase.CommandProperty)
            If oBinding IsNot Nothing Then
                _Command = oBinding.ParentBinding.Path.Path
                Dim cmdNames As String() = Command.Split(New Char() {"."c})
                If cmdNames.Length > 1 Then
                    _Command = cmdNames(cmdNames.Length - 1)
                End If
                ViewModelName = GetViewModelName()
            End If

        ElseIf UIType Is GetType(System.Windows.Controls.MenuItem) Then

            Dim oMenuItem As System.Windows.Controls.MenuItem = CType(UIElement, System.Windows.Controls.MenuItem)
            _Name = If(oMenuItem.Header Is Nothing OrElse oMenuItem.Header.ToString() = "System.Windows.Controls.Image", Nothing, oMenuItem.Header.ToString)
            _ObjName = oMenuItem.Name
            _ObjType = UIObjType.MenuItem
            _ParentControl = LicWindowHelper.ParentControl(oMenuItem)
            Dim oBinding As BindingExpression = oMenuItem.GetBindingExpression(ButtonBase.CommandProperty)
            If oBinding IsNot Nothing Then
                _Command = oBinding.ParentBinding.Path.Path
                Dim cmdNames As String() = Command.Split(New Char() {"."c})
                If cmdNames.Length > 1 Then
                    _Command = cmdNames(cmdNames.Length - 1)
                End If
                ViewModelName = GetViewModelName()
            End If

        ElseIf UIType Is GetType(ToggleButton) Then

            Dim oToggleButton As ToggleButton = CType(UIElement, ToggleButton)
            Dim lblName As String = ""
            If If(oToggleButton.Content?.GetType?.IsSubclassOf(GetType(Panel)), False) Then
                lblName = LicWindowHelper.GetFirstText(CType(oToggleButton.Content, Panel))
            Else
                lblName = oToggleButton.Content?.ToString()
            End If

            _Name = If(String.IsNullOrEmpty(lblName) OrElse lblName = "System.Windows.Controls.Image", Nothing, lblName)
            _ObjName = oToggleButton.Name
            _ObjType = UIObjType.ToggleButton
            _ParentControl = LicWindowHelper.ParentControl(oToggleButton)
            Dim oBinding As BindingExpression = oToggleButton.GetBindingExpression(ButtonBase.CommandProperty)
            If oBinding IsNot Nothing Then
                _Command = oBinding.ParentBinding.Path.Path
                Dim cmdNames As String() = Command.Split(New Char() {"."c})
                If cmdNames.Length > 1 Then
                    _Command = cmdNames(cmdNames.Length - 1)
                End If
                ViewModelName = GetViewModelName()
            End If

        ElseIf UIType Is GetType(System.Windows.Window) Then

            Dim oWindow As Window = CType(UIElement, Window)
            _Name = oWindow.Title
            ' The window node takes its ObjName from the LicWindow rather than from the element,
            ' so every ObjId path starts with WinName; ParentWindow must not be Nothing here.
            _ObjName = ParentWindow.WinName
            _ObjType = UIObjType.Window

        ElseIf UIType Is GetType(MainControl) Then
            _Name = UIElement.Name
            _ObjName = UIElement.Name
            _ObjType = UIObjType.MainControl

        Else
            _Name = UIElement.Name
            _ObjName = UIElement.Name
            _ObjType = UIObjType.Unknown
            _ParentControl = LicWindowHelper.ParentControl(UIElement)
        End If

        ' Incremented before copying, so the first node ever built gets SortOrder 1.
        Sort_Order += 1
        _SortOrder = Sort_Order
    End Sub

    Private _ParentWindow As LicWindow
    Public ReadOnly Property ParentWindow() As LicWindow
        Get
            Return _ParentWindow
        End Get
    End Property
    Private _UIElement As FrameworkElement
    Public ReadOnly Property UIElement() As FrameworkElement
        Get
            Return _UIElement
        End Get
    End Property

    'GetType(ImageButton).Text, Header property, Menu, Toolbar Content
    Private _Name As String
    Public ReadOnly Property Name() As String
        Get
            Return _Name
        End Get
    End Property

    ''' <summary>
    ''' label in somewhere as display value
    ''' </summary>
    Private _cmdDisplayName As String
    ''' <summary>
    ''' Written by GetViewModelName from the matched command property's DisplayNameAttribute, or set
    ''' to Nothing when that property has none; left unchanged when no view model matches.
    ''' </summary>
    Public Property cmdDisplayName() As String
        Get
            Return _cmdDisplayName
        End Get
        Set(value As String)
            _cmdDisplayName = value
        End Set
    End Property

    Private _ObjName As String
    Public ReadOnly Property ObjName() As String
        Get
            Return _ObjName
        End Get
    End Property
    Private _Command As String
    Public ReadOnly Property Command() As String
        Get
            Return _Command
        End Get
    End Property

    Private _ObjType As UIObjType
    Public ReadOnly Property ObjType() As UIObjType
        Get
            Return _ObjType
        End Get
    End Property

    Private _ViewModelName As String
    Public Property ViewModelName() As String
        Get
            Return _ViewModelName
        End Get
        Set(ByVal value As String)
            _ViewModelName = value
        End Set
    End Property


    Private _ParentControl As FrameworkElement
    Public ReadOnly Property ParentControl() As FrameworkElement
        Get
            Return _ParentControl
        End Get
    End Property

    ''' <summary>
    ''' Not filled in this class; whoever builds the tree adds the child nodes, and
    ''' GetAllObjectsInTree walks them in list order.
    ''' </summary>
    Private _Children As New List(Of UIObject)
    Public ReadOnly Property Children() As List(Of UIObject)
        Get
            Return _Children
        End Get
    End Property

    Private _Parent As UIObject
    Public ReadOnly Property Parent() As UIObject
        Get
            Return _Parent
        End Get
    End Property

    Private _SortOrder As Integer
    Public ReadOnly Property SortOrder() As Integer
        Get
            Return _SortOrder
        End Get
    End Property
    ''' <summary>
    ''' Goes through ToString, so it equals Name and is Nothing when no label was found.
    ''' </summary>
    Public ReadOnly Property DisplayName() As String
        Get
            Return Me.ToString
        End Get
    End Property

    ''' <summary>
    ''' Recurses through Parent until it reaches a Window node, so every other node needs a Parent
    ''' chain ending in a window. E.g. window "Orders" holding button "btnSave" whose ParentControl
    ''' is a Grid gives "Orders.btnSave.Grid".
    ''' </summary>
    Public ReadOnly Property ObjId() As String
        Get
            If ObjType = UIObjType.Window Then
                Return ObjName
            Else
                Dim objectID As String = String.Format("{0}.{1}", Parent.ObjId, ObjName)
                If ParentControl Is Nothing Then
                    Return objectID
                Else
                    Return String.Format("{0}.{1}", objectID, ParentControl.GetType().Name)
                End If
            End If
        End Get
    End Property

    ''' <summary>
    ''' Pre-order depth-first: the node itself, then each child's whole subtree in Children order; a
    ''' root with children A (holding A1) and B yields root, A, A1, B.
    ''' </summary>
    Public Shared Function GetAllObjectsInTree(ByVal parent As UIObject) As IEnumerable(Of UIObject)
        Dim lstObjs As New List(Of UIObject)
        lstObjs.Add(parent)

        For Each child As UIObject In parent.Children
            lstObjs.AddRange(GetAllObjectsInTree(child))
        Next

        Return lstObjs
    End Function

    Public Overrides Function ToString() As String
        Return Name
    End Function

    ''' <summary>
    ''' Searches in three widening passes and returns the first matching type's name. A match is a
    ''' type with a public property named exactly Command. Returns Nothing when the window UI is not
    ''' set or nothing matches.
    ''' </summary>
    Public Function GetViewModelName() As String
        If ParentWindow.UIWindow Is Nothing Then Return Nothing

        ' get view model class name
        Dim type As Type = ParentWindow.UIWindow.GetType
        Dim viewName As String = type.Name
        ' Strips every "Window" occurrence ignoring case, so a view named "OrderWindow" looks for
        ' "OrderViewModel" in the first pass.
        If Not String.IsNullOrEmpty(viewName) AndAlso viewName.IndexOf("Window", StringComparison.OrdinalIgnoreCase) >= 0 Then
            viewName = Regex.Replace(viewName, "Window", "", RegexOptions.IgnoreCase)
        End If

        If type IsNot Nothing Then

            ' get view model type
            Dim Assm As System.Reflection.Assembly = type.Assembly
            ' The OrElse is evaluated last, so any type whose name contains "MainApp" is a
            ' candidate regardless of the ViewModel test; candidates are checked in GetTypes order
            ' and the first with the command wins.
            Dim viewModelTypes As List(Of Type) = (From type2 In Assm.GetTypes Where (Not String.Equals(type2.Name, "IViewModel") AndAlso type2.Name.Contains(viewName + "ViewModel")) OrElse type2.Name.Contains("MainApp")).ToList
            For Each type2 As Type In viewModelTypes

                ' check whether view model has command or not
                Dim propInfo As PropertyInfo = type2.GetProperties.FirstOrDefault(Function(prop) prop.Name = Command)
                If propInfo IsNot Nothing Then

                    ' get DisplayNameAttribute attribute
                    Dim attribute As DisplayNameAttribute = CType(propInfo.GetCustomAttributes(GetType(DisplayNameAttribute), True).FirstOrDefault, DisplayNameAttribute)
                    If attribute IsNot Nothing Then
                        cmdDisplayName = attribute.DisplayName
                    Else
                        cmdDisplayName = Nothing
                    End If

                    Return type2.Name

                End If
            Next 'ViewModel tipi icinde command varsa ona gore name kismini alir

            ' The second pass widens to any type containing "ViewModel" in the same assembly, so
            ' view models not named after the window are still found; first-pass types are checked
            ' again.
            viewModelTypes = (From type2 In Assm.GetTypes Where (Not String.Equals(type2.Name, "IViewModel") AndAlso type2.Name.Contains("ViewModel")) OrElse type2.Name.Contains("MainApp")).ToList
            For Each type2 As Type In viewModelTypes

                ' check whether view model has command or not
                Dim propInfo As PropertyInfo = type2.GetProperties.FirstOrDefault(Function(prop) prop.Name = Command)
                If propInfo IsNot Nothing Then

                    ' get DisplayNameAttribute attribute
                    Dim attribute As DisplayNameAttribute = CType(propInfo.GetCustomAttributes(GetType(DisplayNameAttribute), True).FirstOrDefault, DisplayNameAttribute)
                    If attribute IsNot Nothing Then
                        cmdDisplayName = attribute.DisplayName
                    Else
                        cmdDisplayName = Nothing
                    End If

                    Return type2.Name

                End If
            Next 'current assembly clear

            ' The third pass covers the other assemblies LicWindowHelper.GetAssemblies returns;
            ' the window's own assembly is removed because the first two passes already searched
            ' it.
            Dim assemblies As List(Of Reflection.Assembly) = LicWindowHelper.GetAssemblies()
            assemblies.Remove(type.Assembly)
            For Each Assm In assemblies
                viewModelTypes = (From type2 In Assm.GetTypes Where (Not String.Equals(type2.Name, "IViewModel") AndAlso type2.Name.Contains("ViewModel")) OrElse type2.Name.Contains("MainApp")).ToList
                For Each type2 As Type In viewModelTypes

                    ' check whether view model has command or not
                    Dim propInfo As PropertyInfo = type2.GetProperties.FirstOrDefault(Function(prop) prop.Name = Command)
                    If propInfo IsNot Nothing Then

                        ' get DisplayNameAttribute attribute
                        Dim attribute As DisplayNameAttribute = CType(propInfo.GetCustomAttributes(GetType(DisplayNameAttribute), True).FirstOrDefault, DisplayNameAttribute)
                        If attribute IsNot Nothing Then
                            cmdDisplayName = attribute.DisplayName
                        Else
                            cmdDisplayName = Nothing
                        End If

                        Return type2.Name

                    End If
                Next 'bir sonraki assembly icindeki viewmodel
            Next 'all assemblies

        End If

        Return Nothing
    End Function

End Class
