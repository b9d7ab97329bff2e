Imports System.Windows.Controls

''' <summary>
''' Interaction logic for VeVaCodesDetailsControl.xaml
''' </summary>
Partial Public Class VeVaCodesDetailsControl
    Inherits UserControl

End Class
