<Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class ReportTableControl
    Inherits System.Windows.Controls.UserControl
    Implements System.Windows.Markup.IComponentConnector
    
    '''<summary>
    '''cmdAdd Name field.
    '''</summary>
    '''<remarks>
    '''Auto-generated field.
    '''To modify move field declaration from designer file to code-behind file.
    '''</remarks>
    Friend WithEvents cmdAdd As Global.System.Windows.Controls.Button
    
    '''<summary>
    '''cmdRemove Name field.
    '''</summary>
    '''<remarks>
    '''Auto-generated field.
    '''To modify move field declaration from designer file to code-behind file.
    '''</remarks>
    Friend WithEvents cmdRemove As Global.System.Windows.Controls.Button
    
    '''<summary>
    '''cmdUpdateTables Name field.
    '''</summary>
    '''<remarks>
    '''Auto-generated field.
    '''To modify move field declaration from designer file to code-behind file.
    '''</remarks>
    Friend WithEvents cmdUpdateTables As Global.System.Windows.Controls.Button
    
    '''<summary>
    '''dgTables Name field.
    '''</summary>
    '''<remarks>
    '''Auto-generated field.
    '''To modify move field declaration from designer file to code-behind file.
    '''</remarks>
    Friend WithEvents dgTables As Global.System.Windows.Controls.DataGrid
    
    Private _contentLoaded As Boolean
    
    '''<summary>
    '''InitializeComponent
    '''</summary>
    <Global.System.Diagnostics.DebuggerNonUserCodeAttribute(),  _
     Global.System.CodeDom.Compiler.GeneratedCodeAttribute("PresentationBuildTasks", "10.0.11.0")>  _
    Public Sub InitializeComponent() Implements Global.System.Windows.Markup.IComponentConnector.InitializeComponent
        If _contentLoaded Then
            Return
        End If
        _contentLoaded = true
        Dim resourceLocater As System.Uri = New System.Uri("/Ixtelix.ReportServer.UI;V1.0.0.0;component/controls/reportdefinition/reporttableco"& _ 
                "ntrol.xaml", System.UriKind.Relative)
        
        #ExternalSource("..\..\..\Controls\ReportDefinition\ReportTableControl.xaml",1)
        System.Windows.Application.LoadComponent(Me, resourceLocater)
        
        #End ExternalSource
    End Sub
    
    <Global.System.Diagnostics.DebuggerNonUserCodeAttribute(),  _
     Global.System.CodeDom.Compiler.GeneratedCodeAttribute("PresentationBuildTasks", "10.0.11.0"),  _
     Global.System.ComponentModel.EditorBrowsableAttribute(Global.System.ComponentModel.EditorBrowsableState.Never),  _
     Global.System.Diagnostics.CodeAnalysis.SuppressMessageAttribute("Microsoft.Design", "CA1033:InterfaceMethodsShouldBeCallableByChildTypes"),  _
     Global.System.Diagnostics.CodeAnalysis.SuppressMessageAttribute("Microsoft.Maintainability", "CA1502:AvoidExcessiveComplexity"),  _
     Global.System.Diagnostics.CodeAnalysis.SuppressMessageAttribute("Microsoft.Performance", "CA1800:DoNotCastUnnecessarily")>  _
    Sub Connect(ByVal connectionId As Integer, ByVal target As Object) Implements Global.System.Windows.Markup.IComponentConnector.Connect
        If (connectionId = 1) Then
            Me.cmdAdd = CType(target,Global.System.Windows.Controls.Button)
            Return
        End If
        If (connectionId = 2) Then
            Me.cmdRemove = CType(target,Global.System.Windows.Controls.Button)
            Return
        End If
        If (connectionId = 3) Then
            Me.cmdUpdateTables = CType(target,Global.System.Windows.Controls.Button)
            Return
        End If
        If (connectionId = 4) Then
            Me.dgTables = CType(target,Global.System.Windows.Controls.DataGrid)
            Return
        End If
        Me._contentLoaded = true
    End Sub
End Class
