'''<summary>
'''ImportExportMainControl
'''</summary>
Partial Public Class ImportExportMainControl
    Inherits System.Windows.Controls.UserControl
    Implements System.Windows.Markup.IComponentConnector
    
    
    '''<summary>
    '''rbImport Name Field
    '''</summary>
    Friend WithEvents rbImport As System.Windows.Controls.RadioButton
    '''<summary>
    '''rbExport Name Field
    '''</summary>
    Friend WithEvents rbExport As System.Windows.Controls.RadioButton
    '''<summary>
    '''cboGroup Name Field
    '''</summary>
    Friend WithEvents cboGroup As System.Windows.Controls.ComboBox
    '''<summary>
    '''chbIsFilteredByGroup Name Field
    '''</summary>
    Friend WithEvents chbIsFilteredByGroup As System.Windows.Controls.CheckBox
    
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
        Dim resourceLocater As System.Uri = New System.Uri("/Ixtelix.UserManagement.UI;V9.0.0.0;component/controls/importexportmaincontrol.xaml", System.UriKind.Relative)
        
        #ExternalSource("..\..\..\Controls\ImportExportMainControl.xaml",1)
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
            Me.rbImport = CType(target,System.Windows.Controls.RadioButton)
            Return
        End If
        If (connectionId = 2) Then
            Me.rbExport = CType(target,System.Windows.Controls.RadioButton)
            Return
        End If
        If (connectionId = 3) Then
            Me.cboGroup = CType(target,System.Windows.Controls.ComboBox)
            Return
        End If
        If (connectionId = 4) Then
            Me.chbIsFilteredByGroup = CType(target,System.Windows.Controls.CheckBox)
            Return
        End If
        Me._contentLoaded = true
    End Sub
    
    Private _contentLoaded As Boolean
End Class
