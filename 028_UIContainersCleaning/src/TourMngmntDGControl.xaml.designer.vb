<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class TourMngmntDGControl
    Inherits System.Windows.Controls.UserControl

    '''<summary>
    '''TourMngmntDGControl-Steuerelement.
    '''</summary>
    '''<remarks>
    '''Auto-generated field.
    '''To modify move field declaration from designer file to code-behind file.
    '''</remarks>
    Friend WithEvents TourMngmntDGControl As Global.UI.ContainersCleaning.TourMngmntDGControl

    '''<summary>
    '''cmdAdd-Steuerelement.
    '''</summary>
    '''<remarks>
    '''Auto-generated field.
    '''To modify move field declaration from designer file to code-behind file.
    '''</remarks>
    Friend WithEvents cmdAdd As Global.System.Windows.Controls.Button

    '''<summary>
    '''cmdRemove-Steuerelement.
    '''</summary>
    '''<remarks>
    '''Auto-generated field.
    '''To modify move field declaration from designer file to code-behind file.
    '''</remarks>
    Friend WithEvents cmdRemove As Global.System.Windows.Controls.Button

    '''<summary>
    '''tbMirror-Steuerelement.
    '''</summary>
    '''<remarks>
    '''Auto-generated field.
    '''To modify move field declaration from designer file to code-behind file.
    '''</remarks>
    Friend WithEvents tbMirror As Global.System.Windows.Controls.TextBlock

    '''<summary>
    '''cbxTours-Steuerelement.
    '''</summary>
    '''<remarks>
    '''Auto-generated field.
    '''To modify move field declaration from designer file to code-behind file.
    '''</remarks>
    Friend WithEvents cbxTours As Global.System.Windows.Controls.ComboBox

    '''<summary>
    '''chkDisplayInactiveContainers-Steuerelement.
    '''</summary>
    '''<remarks>
    '''Auto-generated field.
    '''To modify move field declaration from designer file to code-behind file.
    '''</remarks>
    Friend WithEvents chkDisplayInactiveContainers As Global.System.Windows.Controls.CheckBox

    '''<summary>
    '''dgObjectItems-Steuerelement.
    '''</summary>
    '''<remarks>
    '''Auto-generated field.
    '''To modify move field declaration from designer file to code-behind file.
    '''</remarks>
    Friend WithEvents dgObjectItems As Global.System.Windows.Controls.DataGrid
End Class
