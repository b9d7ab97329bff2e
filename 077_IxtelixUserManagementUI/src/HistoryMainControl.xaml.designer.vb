'''<summary>
'''HistoryMainControl
'''</summary>
Partial Public Class HistoryMainControl
    Inherits System.Windows.Controls.UserControl
    Implements System.Windows.Markup.IComponentConnector
    
    
    '''<summary>
    '''ctrlHistory Name Field
    '''</summary>
    Friend WithEvents ctrlHistory As HistoryMainControl
    '''<summary>
    '''iscUserlogin Name Field
    '''</summary>
    Friend WithEvents iscUserlogin As Ixtelix.Windows.Controls.ItemSelectControl
    '''<summary>
    '''tbNoFoundMsg Name Field
    '''</summary>
    Friend WithEvents tbNoFoundMsg As System.Windows.Controls.TextBlock
    '''<summary>
    '''dg_Observations Name Field
    '''</summary>
    Friend WithEvents dg_Observations As Ixtelix.Windows.Controls.EntityDataGrid
    
    '''<summary>
    '''InitializeComponent
    '''</summary>
    <System.Diagnostics.DebuggerNonUserCodeAttribute(),  _
     System.CodeDom.Compiler.GeneratedCodeAttribute("PresentationBuildTasks", "10.0.10.0")>  _
    Public Sub InitializeComponent() Implements System.Windows.Markup.IComponentConnector.InitializeComponent
        If _contentLoaded Then
            Return
        End If
        _contentLoaded = true
        Dim resourceLocater As System.Uri = New System.Uri("/Ixtelix.UserManagement.UI;V9.0.0.0;component/controls/historymaincontrol.xaml", System.UriKind.Relative)
        
        #ExternalSource("..\..\..\Controls\HistoryMainControl.xaml",1)
        System.Windows.Application.LoadComponent(Me, resourceLocater)
        
        #End ExternalSource
    End Sub
    
    <System.Diagnostics.DebuggerNonUserCodeAttribute(),  _
     System.CodeDom.Compiler.GeneratedCodeAttribute("PresentationBuildTasks", "10.0.10.0"),  _
     System.ComponentModel.EditorBrowsableAttribute(System.ComponentModel.EditorBrowsableState.Never),  _
     System.Diagnostics.CodeAnalysis.SuppressMessageAttribute("Microsoft.Design", "CA1033:InterfaceMethodsShouldBeCallableByChildTypes"),  _
     System.Diagnostics.CodeAnalysis.SuppressMessageAttribute("Microsoft.Maintainability", "CA1502:AvoidExcessiveComplexity"),  _
     System.Diagnostics.CodeAnalysis.SuppressMessageAttribute("Microsoft.Performance", "CA1800:DoNotCastUnnecessarily")>  _
    Sub System_Windows_Markup_IComponentConnector_Connect(ByVal connectionId As Integer, ByVal target As Object) Implements System.Windows.Markup.IComponentConnector.Connect
        If (connectionId = 1) Then
            Me.ctrlHistory = CType(target,HistoryMainControl)
            Return
        End If
        If (connectionId = 2) Then
            Me.iscUserlogin = CType(target,Ixtelix.Windows.Controls.ItemSelectControl)
            Return
        End If
        If (connectionId = 3) Then
            Me.tbNoFoundMsg = CType(target,System.Windows.Controls.TextBlock)
            Return
        End If
        If (connectionId = 4) Then
            Me.dg_Observations = CType(target,Ixtelix.Windows.Controls.EntityDataGrid)
            Return
        End If
        Me._contentLoaded = true
    End Sub
    
    Private _contentLoaded As Boolean
End Class
