<Microsoft.VisualBasic.CompilerServices.DesignerGenerated()>  _
Partial Public Class DispositionDashboardControl
    Inherits Global.System.Windows.Controls.UserControl
    Implements Global.System.Windows.Markup.IComponentConnector
    
    
    <Global.System.Diagnostics.CodeAnalysis.SuppressMessageAttribute("Microsoft.Performance", "CA1823:AvoidUnusedPrivateFields")>  _
    Friend WithEvents DispoDashboardCtrl As Global.UI.Disposition.DispositionDashboardControl
    
    <Global.System.Diagnostics.CodeAnalysis.SuppressMessageAttribute("Microsoft.Performance", "CA1823:AvoidUnusedPrivateFields")>  _
    Friend WithEvents dpVisualizedDate As Global.System.Windows.Controls.DatePicker
    
    <Global.System.Diagnostics.CodeAnalysis.SuppressMessageAttribute("Microsoft.Performance", "CA1823:AvoidUnusedPrivateFields")>  _
    Friend WithEvents dpEndVisualizedDate As Global.System.Windows.Controls.DatePicker
    
    <Global.System.Diagnostics.CodeAnalysis.SuppressMessageAttribute("Microsoft.Performance", "CA1823:AvoidUnusedPrivateFields")>  _
    Friend WithEvents btnToday As Global.System.Windows.Controls.Button
    
    <Global.System.Diagnostics.CodeAnalysis.SuppressMessageAttribute("Microsoft.Performance", "CA1823:AvoidUnusedPrivateFields")>  _
    Friend WithEvents slColumnWidth As Global.System.Windows.Controls.Slider
    
    <Global.System.Diagnostics.CodeAnalysis.SuppressMessageAttribute("Microsoft.Performance", "CA1823:AvoidUnusedPrivateFields")>  _
    Friend WithEvents btnShowDay As Global.System.Windows.Controls.Button
    
    <Global.System.Diagnostics.CodeAnalysis.SuppressMessageAttribute("Microsoft.Performance", "CA1823:AvoidUnusedPrivateFields")>  _
    Friend WithEvents btnShowWeek As Global.System.Windows.Controls.Button
    
    <Global.System.Diagnostics.CodeAnalysis.SuppressMessageAttribute("Microsoft.Performance", "CA1823:AvoidUnusedPrivateFields")>  _
    Friend WithEvents btnShowMonth As Global.System.Windows.Controls.Button
    
    <Global.System.Diagnostics.CodeAnalysis.SuppressMessageAttribute("Microsoft.Performance", "CA1823:AvoidUnusedPrivateFields")>  _
    Friend WithEvents ImgBtnRefresh As Global.Ixtelix.Windows.Controls.Core.ImageButton
    
    <Global.System.Diagnostics.CodeAnalysis.SuppressMessageAttribute("Microsoft.Performance", "CA1823:AvoidUnusedPrivateFields")>  _
    Friend WithEvents ImgBtnNavBack As Global.Ixtelix.Windows.Controls.Core.ImageButton
    
    <Global.System.Diagnostics.CodeAnalysis.SuppressMessageAttribute("Microsoft.Performance", "CA1823:AvoidUnusedPrivateFields")>  _
    Friend WithEvents ImgBtnNavNext As Global.Ixtelix.Windows.Controls.Core.ImageButton
    
    <Global.System.Diagnostics.CodeAnalysis.SuppressMessageAttribute("Microsoft.Performance", "CA1823:AvoidUnusedPrivateFields")>  _
    Friend WithEvents slRowHeight As Global.System.Windows.Controls.Slider
    
    <Global.System.Diagnostics.CodeAnalysis.SuppressMessageAttribute("Microsoft.Performance", "CA1823:AvoidUnusedPrivateFields")>  _
    Friend WithEvents ctrlDashboard As Global.Ixtelix.Windows.Controls.Dashboard.DashBoardControl
    
    <Global.System.Diagnostics.CodeAnalysis.SuppressMessageAttribute("Microsoft.Performance", "CA1823:AvoidUnusedPrivateFields")>  _
    Friend WithEvents cmdMap As Global.Ixtelix.Windows.Controls.Core.ImageButton
    
    <Global.System.Diagnostics.CodeAnalysis.SuppressMessageAttribute("Microsoft.Performance", "CA1823:AvoidUnusedPrivateFields")>  _
    Friend WithEvents cmdCloseWindow As Global.Ixtelix.Windows.Controls.Core.ImageButton
    
    Private _contentLoaded As Boolean
    
    '''<summary>
    '''InitializeComponent
    '''</summary>
    <Global.System.Diagnostics.DebuggerNonUserCodeAttribute(),  _
     Global.System.CodeDom.Compiler.GeneratedCodeAttribute("PresentationBuildTasks", "4.0.0.0")>  _
    Public Sub InitializeComponent() Implements Global.System.Windows.Markup.IComponentConnector.InitializeComponent
        If _contentLoaded Then
            Return
        End If
        _contentLoaded = true
        Dim resourceLocater As Global.System.Uri = New Global.System.Uri("/UI.Disposition;component/controls/dispositiondashboardcontrol.xaml", Global.System.UriKind.Relative)
        
        Global.System.Windows.Application.LoadComponent(Me, resourceLocater)
    End Sub
    
    '''<summary>
    '''Connect
    '''</summary>
    <Global.System.Diagnostics.DebuggerNonUserCodeAttribute(),  _
     Global.System.CodeDom.Compiler.GeneratedCodeAttribute("PresentationBuildTasks", "4.0.0.0"),  _
     Global.System.ComponentModel.EditorBrowsableAttribute(Global.System.ComponentModel.EditorBrowsableState.Never),  _
     Global.System.Diagnostics.CodeAnalysis.SuppressMessageAttribute("Microsoft.Design", "CA1033:InterfaceMethodsShouldBeCallableByChildTypes"),  _
     Global.System.Diagnostics.CodeAnalysis.SuppressMessageAttribute("Microsoft.Maintainability", "CA1502:AvoidExcessiveComplexity"),  _
     Global.System.Diagnostics.CodeAnalysis.SuppressMessageAttribute("Microsoft.Performance", "CA1800:DoNotCastUnnecessarily")>  _
    Public Sub Connect(ByVal connectionId As Integer, ByVal target As Object) Implements Global.System.Windows.Markup.IComponentConnector.Connect
        If (connectionId = 1) Then
            Me.DispoDashboardCtrl = CType(target,Global.UI.Disposition.DispositionDashboardControl)
            Return
        End If
        If (connectionId = 2) Then
            Me.dpVisualizedDate = CType(target,Global.System.Windows.Controls.DatePicker)
            Return
        End If
        If (connectionId = 3) Then
            Me.dpEndVisualizedDate = CType(target,Global.System.Windows.Controls.DatePicker)
            Return
        End If
        If (connectionId = 4) Then
            Me.btnToday = CType(target,Global.System.Windows.Controls.Button)
            Return
        End If
        If (connectionId = 5) Then
            Me.slColumnWidth = CType(target,Global.System.Windows.Controls.Slider)
            Return
        End If
        If (connectionId = 6) Then
            Me.btnShowDay = CType(target,Global.System.Windows.Controls.Button)
            Return
        End If
        If (connectionId = 7) Then
            Me.btnShowWeek = CType(target,Global.System.Windows.Controls.Button)
            Return
        End If
        If (connectionId = 8) Then
            Me.btnShowMonth = CType(target,Global.System.Windows.Controls.Button)
            Return
        End If
        If (connectionId = 9) Then
            Me.ImgBtnRefresh = CType(target,Global.Ixtelix.Windows.Controls.Core.ImageButton)
            Return
        End If
        If (connectionId = 10) Then
            Me.ImgBtnNavBack = CType(target,Global.Ixtelix.Windows.Controls.Core.ImageButton)
            Return
        End If
        If (connectionId = 11) Then
            Me.ImgBtnNavNext = CType(target,Global.Ixtelix.Windows.Controls.Core.ImageButton)
            Return
        End If
        If (connectionId = 12) Then
            Me.slRowHeight = CType(target,Global.System.Windows.Controls.Slider)
            Return
        End If
        If (connectionId = 13) Then
            Me.ctrlDashboard = CType(target,Global.Ixtelix.Windows.Controls.Dashboard.DashBoardControl)
            AddHandler Me.ctrlDashboard.PreviewMouseDoubleClick, New Global.System.Windows.Input.MouseButtonEventHandler(AddressOf Me.ctrlDashboard_PreviewMouseDoubleClick)
            Return
        End If
        If (connectionId = 14) Then
            Me.cmdMap = CType(target,Global.Ixtelix.Windows.Controls.Core.ImageButton)
            Return
        End If
        If (connectionId = 15) Then
            Me.cmdCloseWindow = CType(target,Global.Ixtelix.Windows.Controls.Core.ImageButton)
            Return
        End If
        Me._contentLoaded = true
    End Sub
End Class
