Imports System.Windows.Controls

Partial Public Class ClientTestControl
    Inherits UserControl
End Class
