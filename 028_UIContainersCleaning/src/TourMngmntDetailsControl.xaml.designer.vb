<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class TourMngmntDetailsControl
    Inherits System.Windows.Controls.UserControl

    '''<summary>
    '''lblGrpBasics-Steuerelement.
    '''</summary>
    '''<remarks>
    '''Auto-generated field.
    '''To modify move field declaration from designer file to code-behind file.
    '''</remarks>
    Friend WithEvents lblGrpBasics As Global.System.Windows.Controls.Label

    '''<summary>
    '''lblTour-Steuerelement.
    '''</summary>
    '''<remarks>
    '''Auto-generated field.
    '''To modify move field declaration from designer file to code-behind file.
    '''</remarks>
    Friend WithEvents lblTour As Global.System.Windows.Controls.Label

    '''<summary>
    '''iscTour-Steuerelement.
    '''</summary>
    '''<remarks>
    '''Auto-generated field.
    '''To modify move field declaration from designer file to code-behind file.
    '''</remarks>
    Friend WithEvents iscTour As Global.Ixtelix.Windows.Controls.ItemSelectControl

    '''<summary>
    '''lblInvAddr-Steuerelement.
    '''</summary>
    '''<remarks>
    '''Auto-generated field.
    '''To modify move field declaration from designer file to code-behind file.
    '''</remarks>
    Friend WithEvents lblInvAddr As Global.System.Windows.Controls.Label

    '''<summary>
    '''iscInvAddr-Steuerelement.
    '''</summary>
    '''<remarks>
    '''Auto-generated field.
    '''To modify move field declaration from designer file to code-behind file.
    '''</remarks>
    Friend WithEvents iscInvAddr As Global.Ixtelix.Windows.Controls.ItemSelectControl

    '''<summary>
    '''lblRemarks-Steuerelement.
    '''</summary>
    '''<remarks>
    '''Auto-generated field.
    '''To modify move field declaration from designer file to code-behind file.
    '''</remarks>
    Friend WithEvents lblRemarks As Global.System.Windows.Controls.Label

    '''<summary>
    '''tbxRemarks-Steuerelement.
    '''</summary>
    '''<remarks>
    '''Auto-generated field.
    '''To modify move field declaration from designer file to code-behind file.
    '''</remarks>
    Friend WithEvents tbxRemarks As Global.System.Windows.Controls.TextBox

    '''<summary>
    '''lblGrpDetails-Steuerelement.
    '''</summary>
    '''<remarks>
    '''Auto-generated field.
    '''To modify move field declaration from designer file to code-behind file.
    '''</remarks>
    Friend WithEvents lblGrpDetails As Global.System.Windows.Controls.Label

    '''<summary>
    '''lblSamel-Steuerelement.
    '''</summary>
    '''<remarks>
    '''Auto-generated field.
    '''To modify move field declaration from designer file to code-behind file.
    '''</remarks>
    Friend WithEvents lblSamel As Global.System.Windows.Controls.Label

    '''<summary>
    '''cbxSamel-Steuerelement.
    '''</summary>
    '''<remarks>
    '''Auto-generated field.
    '''To modify move field declaration from designer file to code-behind file.
    '''</remarks>
    Friend WithEvents cbxSamel As Global.System.Windows.Controls.CheckBox

    '''<summary>
    '''lblIsSamm-Steuerelement.
    '''</summary>
    '''<remarks>
    '''Auto-generated field.
    '''To modify move field declaration from designer file to code-behind file.
    '''</remarks>
    Friend WithEvents lblIsSamm As Global.System.Windows.Controls.Label

    '''<summary>
    '''rdbIsSamm-Steuerelement.
    '''</summary>
    '''<remarks>
    '''Auto-generated field.
    '''To modify move field declaration from designer file to code-behind file.
    '''</remarks>
    Friend WithEvents rdbIsSamm As Global.System.Windows.Controls.RadioButton

    '''<summary>
    '''lblSammIs-Steuerelement.
    '''</summary>
    '''<remarks>
    '''Auto-generated field.
    '''To modify move field declaration from designer file to code-behind file.
    '''</remarks>
    Friend WithEvents lblSammIs As Global.System.Windows.Controls.Label

    '''<summary>
    '''rdbSammIs-Steuerelement.
    '''</summary>
    '''<remarks>
    '''Auto-generated field.
    '''To modify move field declaration from designer file to code-behind file.
    '''</remarks>
    Friend WithEvents rdbSammIs As Global.System.Windows.Controls.RadioButton

    '''<summary>
    '''iscSamel-Steuerelement.
    '''</summary>
    '''<remarks>
    '''Auto-generated field.
    '''To modify move field declaration from designer file to code-behind file.
    '''</remarks>
    Friend WithEvents iscSamel As Global.Ixtelix.Windows.Controls.ItemSelectControl

    '''<summary>
    '''lblScanId-Steuerelement.
    '''</summary>
    '''<remarks>
    '''Auto-generated field.
    '''To modify move field declaration from designer file to code-behind file.
    '''</remarks>
    Friend WithEvents lblScanId As Global.System.Windows.Controls.Label

    '''<summary>
    '''txtScanId-Steuerelement.
    '''</summary>
    '''<remarks>
    '''Auto-generated field.
    '''To modify move field declaration from designer file to code-behind file.
    '''</remarks>
    Friend WithEvents txtScanId As Global.System.Windows.Controls.TextBox

    '''<summary>
    '''lblGrpEinheiten-Steuerelement.
    '''</summary>
    '''<remarks>
    '''Auto-generated field.
    '''To modify move field declaration from designer file to code-behind file.
    '''</remarks>
    Friend WithEvents lblGrpEinheiten As Global.System.Windows.Controls.Label

    '''<summary>
    '''lblcbxDistPrice-Steuerelement.
    '''</summary>
    '''<remarks>
    '''Auto-generated field.
    '''To modify move field declaration from designer file to code-behind file.
    '''</remarks>
    Friend WithEvents lblcbxDistPrice As Global.System.Windows.Controls.Label

    '''<summary>
    '''cbxDistPrice-Steuerelement.
    '''</summary>
    '''<remarks>
    '''Auto-generated field.
    '''To modify move field declaration from designer file to code-behind file.
    '''</remarks>
    Friend WithEvents cbxDistPrice As Global.System.Windows.Controls.CheckBox

    '''<summary>
    '''tbxDistancePrice-Steuerelement.
    '''</summary>
    '''<remarks>
    '''Auto-generated field.
    '''To modify move field declaration from designer file to code-behind file.
    '''</remarks>
    Friend WithEvents tbxDistancePrice As Global.System.Windows.Controls.TextBox

    '''<summary>
    '''lblIsActive-Steuerelement.
    '''</summary>
    '''<remarks>
    '''Auto-generated field.
    '''To modify move field declaration from designer file to code-behind file.
    '''</remarks>
    Friend WithEvents lblIsActive As Global.System.Windows.Controls.Label

    '''<summary>
    '''cbxIsActive-Steuerelement.
    '''</summary>
    '''<remarks>
    '''Auto-generated field.
    '''To modify move field declaration from designer file to code-behind file.
    '''</remarks>
    Friend WithEvents cbxIsActive As Global.System.Windows.Controls.CheckBox

    '''<summary>
    '''lblCleaning-Steuerelement.
    '''</summary>
    '''<remarks>
    '''Auto-generated field.
    '''To modify move field declaration from designer file to code-behind file.
    '''</remarks>
    Friend WithEvents lblCleaning As Global.System.Windows.Controls.Label

    '''<summary>
    '''cbxCleaning-Steuerelement.
    '''</summary>
    '''<remarks>
    '''Auto-generated field.
    '''To modify move field declaration from designer file to code-behind file.
    '''</remarks>
    Friend WithEvents cbxCleaning As Global.System.Windows.Controls.CheckBox
End Class
