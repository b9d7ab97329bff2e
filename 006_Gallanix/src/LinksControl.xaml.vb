Imports System.Windows.Controls

Partial Public Class LinksControl
    Inherits UserControl

End Class
