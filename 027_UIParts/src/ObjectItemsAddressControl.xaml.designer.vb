<Microsoft.VisualBasic.CompilerServices.DesignerGenerated()>
Partial Public Class ObjectItemsAddressControl
    Inherits Global.System.Windows.Controls.UserControl
    
    '''<summary>
    '''lblSupKey Name field
    '''</summary>
    Friend WithEvents lblSupKey As Global.System.Windows.Controls.Label
    
    '''<summary>
    '''iscSupKey Name field
    '''</summary>
    Friend WithEvents iscSupKey As Global.Ixtelix.Windows.Controls.ItemSelectControl
    
    '''<summary>
    '''btnSupOpen Name field
    '''</summary>
    Friend WithEvents btnSupOpen As Global.Ixtelix.Windows.Controls.Core.ImageButton
    
    '''<summary>
    '''lblSupContactKey Name field
    '''</summary>
    Friend WithEvents lblSupContactKey As Global.System.Windows.Controls.Label
    
    '''<summary>
    '''iscSupContactKey Name field
    '''</summary>
    Friend WithEvents iscSupContactKey As Global.Ixtelix.Windows.Controls.ItemSelectControl
    
    '''<summary>
    '''btnSupContOpen Name field
    '''</summary>
    Friend WithEvents btnSupContOpen As Global.Ixtelix.Windows.Controls.Core.ImageButton
    
    '''<summary>
    '''lblPlaceAdrKey Name field
    '''</summary>
    Friend WithEvents lblPlaceAdrKey As Global.System.Windows.Controls.Label
    
    '''<summary>
    '''iscPlaceAdrKey Name field
    '''</summary>
    Friend WithEvents iscPlaceAdrKey As Global.Ixtelix.Windows.Controls.ItemSelectControl
    
    '''<summary>
    '''btnPlaceOpen Name field
    '''</summary>
    Friend WithEvents btnPlaceOpen As Global.Ixtelix.Windows.Controls.Core.ImageButton
    
    '''<summary>
    '''lblPlaceContactKey Name field
    '''</summary>
    Friend WithEvents lblPlaceContactKey As Global.System.Windows.Controls.Label
    
    '''<summary>
    '''iscPlaceContactKey Name field
    '''</summary>
    Friend WithEvents iscPlaceContactKey As Global.Ixtelix.Windows.Controls.ItemSelectControl
    
    '''<summary>
    '''btnPlaceContOpen Name field
    '''</summary>
    Friend WithEvents btnPlaceContOpen As Global.Ixtelix.Windows.Controls.Core.ImageButton
    
    '''<summary>
    '''lblInvoiceAdrKey Name field
    '''</summary>
    Friend WithEvents lblInvoiceAdrKey As Global.System.Windows.Controls.Label
    
    '''<summary>
    '''iscInvoiceAdrKey Name field
    '''</summary>
    Friend WithEvents iscInvoiceAdrKey As Global.Ixtelix.Windows.Controls.ItemSelectControl
    
    '''<summary>
    '''btnInvoiceAdrOpen Name field
    '''</summary>
    Friend WithEvents btnInvoiceAdrOpen As Global.Ixtelix.Windows.Controls.Core.ImageButton
    
    '''<summary>
    '''lblInvoiceContactKey Name field
    '''</summary>
    Friend WithEvents lblInvoiceContactKey As Global.System.Windows.Controls.Label
    
    '''<summary>
    '''iscInvoiceContactKey Name field
    '''</summary>
    Friend WithEvents iscInvoiceContactKey As Global.Ixtelix.Windows.Controls.ItemSelectControl
    
    '''<summary>
    '''btnInvoiceContOpen Name field
    '''</summary>
    Friend WithEvents btnInvoiceContOpen As Global.Ixtelix.Windows.Controls.Core.ImageButton
    
    '''<summary>
    '''lblOwnerAdrKey Name field
    '''</summary>
    Friend WithEvents lblOwnerAdrKey As Global.System.Windows.Controls.Label
    
    '''<summary>
    '''iscOwnerAdrKey Name field
    '''</summary>
    Friend WithEvents iscOwnerAdrKey As Global.Ixtelix.Windows.Controls.ItemSelectControl
    
    '''<summary>
    '''btnOwnerAdrOpen Name field
    '''</summary>
    Friend WithEvents btnOwnerAdrOpen As Global.Ixtelix.Windows.Controls.Core.ImageButton
    
    '''<summary>
    '''lblOwnerContactKey Name field
    '''</summary>
    Friend WithEvents lblOwnerContactKey As Global.System.Windows.Controls.Label
    
    '''<summary>
    '''iscOwnerContactKey Name field
    '''</summary>
    Friend WithEvents iscOwnerContactKey As Global.Ixtelix.Windows.Controls.ItemSelectControl
    
    '''<summary>
    '''btnOwnerContOpen Name field
    '''</summary>
    Friend WithEvents btnOwnerContOpen As Global.Ixtelix.Windows.Controls.Core.ImageButton
End Class
