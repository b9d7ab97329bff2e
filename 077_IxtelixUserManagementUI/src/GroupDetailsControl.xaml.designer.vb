'''<summary>
'''GroupDetailsControl
'''</summary>
Partial Public Class GroupDetailsControl
    Inherits System.Windows.Controls.UserControl
    Implements System.Windows.Markup.IComponentConnector
    
    
    '''<summary>
    '''GroupGrid Name Field
    '''</summary>
    Friend WithEvents GroupGrid As System.Windows.Controls.Grid
    '''<summary>
    '''tbGroupName Name Field
    '''</summary>
    Friend WithEvents tbGroupName As System.Windows.Controls.TextBox
    '''<summary>
    '''stkDefaultGrp Name Field
    '''</summary>
    Friend WithEvents stkDefaultGrp As System.Windows.Controls.StackPanel
    '''<summary>
    '''chbLoginInactive Name Field
    '''</summary>
    Friend WithEvents chbLoginInactive As System.Windows.Controls.CheckBox
    '''<summary>
    '''stkLicenseGrp Name Field
    '''</summary>
    Friend WithEvents stkLicenseGrp As System.Windows.Controls.StackPanel
    '''<summary>
    '''tbIsLicenseGrp Name Field
    '''</summary>
    Friend WithEvents tbIsLicenseGrp As System.Windows.Controls.TextBlock
    '''<summary>
    '''chbIsLicenseGrp Name Field
    '''</summary>
    Friend WithEvents chbIsLicenseGrp As System.Windows.Controls.CheckBox
    '''<summary>
    '''txtbAppCode Name Field
    '''</summary>
    Friend WithEvents txtbAppCode As System.Windows.Controls.TextBlock
    '''<summary>
    '''tbLicAppCode Name Field
    '''</summary>
    Friend WithEvents tbLicAppCode As System.Windows.Controls.TextBox
    '''<summary>
    '''tb_Observations Name Field
    '''</summary>
    Friend WithEvents tb_Observations As System.Windows.Controls.TextBox
    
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
        Dim resourceLocater As System.Uri = New System.Uri("/Ixtelix.UserManagement.UI;V9.0.0.0;component/controls/groupdetailscontrol.xaml", System.UriKind.Relative)
        
        #ExternalSource("..\..\..\Controls\GroupDetailsControl.xaml",1)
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
            Me.GroupGrid = CType(target,System.Windows.Controls.Grid)
            Return
        End If
        If (connectionId = 2) Then
            Me.tbGroupName = CType(target,System.Windows.Controls.TextBox)
            Return
        End If
        If (connectionId = 3) Then
            Me.stkDefaultGrp = CType(target,System.Windows.Controls.StackPanel)
            Return
        End If
        If (connectionId = 4) Then
            Me.chbLoginInactive = CType(target,System.Windows.Controls.CheckBox)
            Return
        End If
        If (connectionId = 5) Then
            Me.stkLicenseGrp = CType(target,System.Windows.Controls.StackPanel)
            Return
        End If
        If (connectionId = 6) Then
            Me.tbIsLicenseGrp = CType(target,System.Windows.Controls.TextBlock)
            Return
        End If
        If (connectionId = 7) Then
            Me.chbIsLicenseGrp = CType(target,System.Windows.Controls.CheckBox)
            Return
        End If
        If (connectionId = 8) Then
            Me.txtbAppCode = CType(target,System.Windows.Controls.TextBlock)
            Return
        End If
        If (connectionId = 9) Then
            Me.tbLicAppCode = CType(target,System.Windows.Controls.TextBox)
            
            #ExternalSource("..\..\..\Controls\GroupDetailsControl.xaml",342)
            AddHandler Me.tbLicAppCode.TextChanged, New System.Windows.Controls.TextChangedEventHandler(AddressOf Me.NumericTextBox_TextChanged)
            
            #End ExternalSource
            Return
        End If
        If (connectionId = 10) Then
            Me.tb_Observations = CType(target,System.Windows.Controls.TextBox)
            Return
        End If
        Me._contentLoaded = true
    End Sub
    
    Private _contentLoaded As Boolean
End Class
