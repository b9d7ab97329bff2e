' A WPF user control that adds no members or behaviour of its own to UserControl.
Option Strict On
Public Class PaymentTermDetailsControl
    Inherits System.Windows.Controls.UserControl

End Class
