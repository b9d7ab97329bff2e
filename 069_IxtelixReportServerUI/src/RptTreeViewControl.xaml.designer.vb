Partial Public Class RptTreeViewControl
    
    '''<summary>
    '''RptTreeViewControl Name field
    '''</summary>
    Friend WithEvents RptTreeViewControl As Global.Ixtelix.ReportServer.UI.RptTreeViewControl
    
    '''<summary>
    '''tbIsAdminModeActiv Name field
    '''</summary>
    Friend WithEvents tbIsAdminModeActiv As Global.System.Windows.Controls.TextBlock
    
    '''<summary>
    '''tbCtrlRptTrees Name field
    '''</summary>
    Friend WithEvents tbCtrlRptTrees As Global.System.Windows.Controls.TabControl
    
    '''<summary>
    '''tbitmFavRptTree Name field
    '''</summary>
    Friend WithEvents tbitmFavRptTree As Global.System.Windows.Controls.TabItem
    
    '''<summary>
    '''FavReportTree Name field
    '''</summary>
    Friend WithEvents FavReportTree As Global.Ixtelix.ReportServer.UI.ReportTreesControl
    
    '''<summary>
    '''tbItmMainRptTree Name field
    '''</summary>
    Friend WithEvents tbItmMainRptTree As Global.System.Windows.Controls.TabItem
    
    '''<summary>
    '''MainRptTree Name field
    '''</summary>
    Friend WithEvents MainRptTree As Global.Ixtelix.ReportServer.UI.ReportTreesControl
End Class
