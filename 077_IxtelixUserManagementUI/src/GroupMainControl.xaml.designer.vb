'''<summary>
'''GroupMainControl
'''</summary>
Partial Public Class GroupMainControl
    Inherits Ixtelix.Windows.Controls.MainControl
    Implements System.Windows.Markup.IComponentConnector
    
    
    '''<summary>
    '''CtrlGrpDetails Name Field
    '''</summary>
    Friend WithEvents CtrlGrpDetails As GroupDetailsControl
    '''<summary>
    '''chkAdminMode Name Field
    '''</summary>
    Friend WithEvents chkAdminMode As System.Windows.Controls.CheckBox
    '''<summary>
    '''cmdCopyGroup Name Field
    '''</summary>
    Friend WithEvents cmdCopyGroup As Ixtelix.Windows.Controls.Core.ImageButton
    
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
        Dim resourceLocater As System.Uri = New System.Uri("/Ixtelix.UserManagement.UI;V9.0.0.0;component/controls/groupmaincontrol.xaml", System.UriKind.Relative)
        
        #ExternalSource("..\..\..\Controls\GroupMainControl.xaml",1)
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
            Me.CtrlGrpDetails = CType(target,GroupDetailsControl)
            Return
        End If
        If (connectionId = 2) Then
            Me.chkAdminMode = CType(target,System.Windows.Controls.CheckBox)
            
            #ExternalSource("..\..\..\Controls\GroupMainControl.xaml",18)
            AddHandler Me.chkAdminMode.Checked, New System.Windows.RoutedEventHandler(AddressOf Me.chkAdminMode_Checked)
            
            #End ExternalSource
            
            #ExternalSource("..\..\..\Controls\GroupMainControl.xaml",21)
            AddHandler Me.chkAdminMode.Unchecked, New System.Windows.RoutedEventHandler(AddressOf Me.chkAdminMode_UnChecked)
            
            #End ExternalSource
            Return
        End If
        If (connectionId = 3) Then
            Me.cmdCopyGroup = CType(target,Ixtelix.Windows.Controls.Core.ImageButton)
            Return
        End If
        Me._contentLoaded = true
    End Sub
    
    Private _contentLoaded As Boolean
End Class
